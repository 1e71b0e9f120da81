' Reads and seeds the program's INI settings, formats currency text boxes and adds missing columns
' to the local SAT Access database. Carrega_Dados_do_EstoqueIni reads each key through
' Fu_le_Meuini. When a key is empty it writes a default with WritePrivateProfileString into
' ArquivoIni and keeps that default in memory. It then sets shared globals (mVariaveisConfig,
' FuncaoSAT, ModoSAT and others) and enables or disables controls on the Caixa and frmConfigCaixa
' forms. VerificaCamposNoBancoSAT depends on mVariaveisConfig.SATEcfAtivo, so it only does work
' after the settings loader has run.
Imports System.IO
Imports System.Data.OleDb

Public Class Utils

    ''' <summary>
    ''' Returns True only when more than one process named "Caixa" exists. A count of exactly one,
    ''' such as a single running instance, returns False.
    ''' </summary>
    Public Function Verifica_Se_Ja_Existe_Processo_em_Execucao() As Boolean
        Dim retorno_verificacao As Boolean
        If Process.GetProcessesByName("Caixa").Length > 1 Then
            retorno_verificacao = True
        Else
            retorno_verificacao = False
        End If
        Verifica_Se_Ja_Existe_Processo_em_Execucao = retorno_verificacao
    End Function

    ''' <summary>
    ''' Most keys follow one pattern: read the key, and if the result is empty, write a default to
    ''' the INI and use it in memory. Later steps depend on earlier ones, for example the NFCe check
    ''' re-enabling a button after the SAT block.
    ''' </summary>
    Public Sub Carrega_Dados_do_EstoqueIni()

        mVariaveisConfig.SATEcfAtivo = Fu_le_Meuini("SAT", "Ativo", 3)
        If mVariaveisConfig.SATEcfAtivo = vbNullString Then
            WritePrivateProfileString("SAT", "Ativo", "N", ArquivoIni)
            mVariaveisConfig.SATEcfAtivo = "N"
        End If

        If Fu_le_Meuini("SAT", "Versao", 10) = vbNullString Then
            WritePrivateProfileString("SAT", "Versao", "0.06", ArquivoIni)
        End If

        If Fu_le_Meuini("SAT", "signAC", 450) = vbNullString Then
            WritePrivateProfileString("SAT", "signAC", "", ArquivoIni)
        End If

        If Fu_le_Meuini("SAT", "SerialSAT", 10) = vbNullString Then
            WritePrivateProfileString("SAT", "SerialSAT", "", ArquivoIni)
        End If

        If Fu_le_Meuini("SAT", "CNPJ", 15) = vbNullString Then
            WritePrivateProfileString("SAT", "CNPJ", "", ArquivoIni)
        End If

        If Fu_le_Meuini("SAT", "InscricaoEstadual", 15) = vbNullString Then
            WritePrivateProfileString("SAT", "InscricaoEstadual", "", ArquivoIni)
        End If

        If Fu_le_Meuini("SAT", "InscricaoMunicipal", 15) = vbNullString Then
            WritePrivateProfileString("SAT", "InscricaoMunicipal", "", ArquivoIni)
        End If

        SenhaSAT = Fu_le_Meuini("SAT", "SenhaSAT", 10)
        If SenhaSAT = vbNullString Then
            WritePrivateProfileString("SAT", "SenhaSAT", "bema1234", ArquivoIni)
            SenhaSAT = "bema1234"
        End If

        ' The password of the SAT settings dialog (FrmSenha_ConfigSAT), first "SenhaNova".
        If Fu_le_Meuini("SAT", "SenhaConfig", 50) = vbNullString Then
            WritePrivateProfileString("SAT", "SenhaConfig", "SenhaNova", ArquivoIni)
        End If

        ' ModuloSAT is re-read for each comparison. It must match one of four exact,
        ' case-sensitive names. Any other value, including empty, leaves FuncaoSAT as it was
        ' before the call.
        If Fu_le_Meuini("SAT", "ModuloSAT", 10) = "Bematech" Then
            FuncaoSAT = New classFuncoesSAT_BemaSAT()
        ElseIf Fu_le_Meuini("SAT", "ModuloSAT", 10) = "Sweda" Then
            FuncaoSAT = New classFuncoesSAT_Sweda()
        ElseIf Fu_le_Meuini("SAT", "ModuloSAT", 10) = "Elgin" Then
            FuncaoSAT = New classFuncoesSAT_Elgin
        ElseIf Fu_le_Meuini("SAT", "ModuloSAT", 10) = "Dimep" Then
            FuncaoSAT = New ClassFuncoesSAT_Dimep
        End If

        If mVariaveisConfig.SATEcfAtivo = "S" Then
            My.Forms.Caixa.cmdSATCFe.Enabled = True
            My.Forms.frmConfigCaixa.gbSAT.Enabled = True
        Else
            My.Forms.Caixa.cmdSATCFe.Enabled = False
            My.Forms.frmConfigCaixa.gbSAT.Enabled = False
        End If

        ' This runs after the SAT block on purpose: an NFCe value of "S" enables cmdSATCFe even
        ' when SAT is inactive. Trim and ToUpper make " s " count as enabled.
        If Fu_le_Meuini("Caixa", "NFCe", 3).Trim.ToUpper = "S" Then
            mVariaveisConfig.NFCeAtivo = True
            My.Forms.Caixa.cmdSATCFe.Enabled = True
        End If

        ModoSAT = Fu_le_Meuini("SAT", "ModoSAT", 15)
        If ModoSAT = "" Then
            WritePrivateProfileString("SAT", "ModoSAT", "Homologacao", ArquivoIni)
            ModoSAT = "Homologacao"
        End If

        mVariaveisConfig.ImpressaoAutoSAT = Fu_le_Meuini("SAT", "ImpAutomaticaSAT", 4)
        ' An empty value is seeded as "N" and also enables cmdCFe. A stored value other than "S"
        ' or "N" leaves BtnReceber in its current state.
        If mVariaveisConfig.ImpressaoAutoSAT = "" Then
            WritePrivateProfileString("SAT", "ImpAutomaticaSAT", "N", ArquivoIni)
            mVariaveisConfig.ImpressaoAutoSAT = "N"
            My.Forms.Caixa.cmdCFe.Enabled = True
            My.Forms.Caixa.BtnReceber.Enabled = False
        ElseIf mVariaveisConfig.ImpressaoAutoSAT = "S" Then
            My.Forms.Caixa.BtnReceber.Enabled = True
        ElseIf mVariaveisConfig.ImpressaoAutoSAT = "N" Then
            My.Forms.Caixa.BtnReceber.Enabled = False
        End If

        ' The key is read twice when set. A blank value is written back as an empty entry, and the
        ' logo path becomes "".
        If Fu_le_Meuini("SAT", "LogoMarcaCFe", 500) = vbNullString Then
            WritePrivateProfileString("SAT", "LogoMarcaCFe", "", ArquivoIni)
            CaminhoLogoMarca = ""
        Else
            CaminhoLogoMarca = Fu_le_Meuini("SAT", "LogoMarcaCFe", 500)
        End If

        ' The messages are trimmed before the check, so whitespace-only values are rewritten as a
        ' single space.
        If Trim(Fu_le_Meuini("SAT", "Msg1", 45)) = String.Empty Then
            WritePrivateProfileString("SAT", "Msg1", " ", ArquivoIni)
        End If

        If Trim(Fu_le_Meuini("SAT", "Msg2", 45)) = String.Empty Then
            WritePrivateProfileString("SAT", "Msg2", " ", ArquivoIni)
        End If

        If Trim(Fu_le_Meuini("SAT", "Msg3", 45)) = String.Empty Then
            WritePrivateProfileString("SAT", "Msg3", " ", ArquivoIni)
        End If

        If Trim(Fu_le_Meuini("SAT", "Msg4", 45)) = String.Empty Then
            WritePrivateProfileString("SAT", "Msg4", " ", ArquivoIni)
        End If

        If Trim(Fu_le_Meuini("SAT", "Msg5", 45)) = String.Empty Then
            WritePrivateProfileString("SAT", "Msg5", " ", ArquivoIni)
        End If

        mVariaveisConfig.BaixaEstoqueCaixa = Fu_le_Meuini("Caixa", "BaixarEstoque ", 3)
        If mVariaveisConfig.BaixaEstoqueCaixa = "" Then
            WritePrivateProfileString("Caixa", "BaixarEstoque", "N", ArquivoIni)
            mVariaveisConfig.BaixaEstoqueCaixa = "N"
        End If
        mVariaveisConfig.VisualizaCupomSAT = Fu_le_Meuini("SAT", "VisualizaCupomSAT", 3)
        If mVariaveisConfig.VisualizaCupomSAT = "" Then
            WritePrivateProfileString("SAT", "VisualizaCupomSAT", "N", ArquivoIni)
            mVariaveisConfig.VisualizaCupomSAT = "N"
        End If

        mVariaveisConfig.ImpressaoManualCFe = Fu_le_Meuini("Caixa", "ImpressaoManualCFe", 3)
        If mVariaveisConfig.ImpressaoManualCFe = "" Then
            WritePrivateProfileString("Caixa", "ImpressaoManualCFe", "N", ArquivoIni)
            mVariaveisConfig.ImpressaoManualCFe = "N"
        End If

        ' "NaoAtualizar" turns the timer off. Any other value goes through CInt and becomes the
        ' timer interval in milliseconds. For example, "30000" gives refreshes 30 seconds apart.
        _AtualizaPedidosGrid = Fu_le_Meuini("Caixa", "TempoAtualizaPedAuto", 20)
        If _AtualizaPedidosGrid = "" Then
            WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "NaoAtualizar", ArquivoIni)
            _AtualizaPedidosGrid = "NaoAtualizar"
            TempoDeAtualizacaoDePedidos = _AtualizaPedidosGrid
        Else
            TempoDeAtualizacaoDePedidos = _AtualizaPedidosGrid
        End If

        If TempoDeAtualizacaoDePedidos = "NaoAtualizar" Then
            My.Forms.Caixa.Timer1.Stop()
            My.Forms.Caixa.Timer1.Enabled = False
        Else
            My.Forms.Caixa.Timer1.Interval = CInt(TempoDeAtualizacaoDePedidos)
            My.Forms.Caixa.Timer1.Start()
            My.Forms.Caixa.Timer1.Enabled = True
        End If

        If Fu_le_Meuini("sistema", "BaixarEstoquePedido", 3) = "S" Then
            baixaNoPedido = True
            My.Forms.Caixa.cmdSegundaVia.Enabled = True
        Else
            baixaNoPedido = False
            My.Forms.Caixa.cmdSegundaVia.Enabled = False
        End If

        ' An empty supersimples value is written back empty and counts as not Simples. A value
        ' other than "S" or "N" leaves Regime_Simples unchanged.
        If Fu_le_Meuini("NotaFiscal", "supersimples", 3) = vbNullString Then
            WritePrivateProfileString("NotaFiscal", "supersimples", "", ArquivoIni)
            Regime_Simples = False
        ElseIf Fu_le_Meuini("NotaFiscal", "supersimples", 3) = "S" Then
            Regime_Simples = True
        ElseIf Fu_le_Meuini("NotaFiscal", "supersimples", 3) = "N" Then
            Regime_Simples = False
        End If

        mVariaveisConfig.PerguntarImprimirCFe = Fu_le_Meuini("Caixa", "PerguntarImprimir", 3)
        If mVariaveisConfig.PerguntarImprimirCFe = "" Then
            WritePrivateProfileString("Caixa", "PerguntarImprimir", "N", ArquivoIni)
            mVariaveisConfig.PerguntarImprimirCFe = "N"
        End If

        mVariaveisConfig.PerguntarSatAposReceber = Fu_le_Meuini("Caixa", "PerguntarSatAposReceber", 3)
        If mVariaveisConfig.PerguntarSatAposReceber = "" Then
            WritePrivateProfileString("Caixa", "PerguntarSatAposReceber", "N", ArquivoIni)
            mVariaveisConfig.PerguntarSatAposReceber = "N"
        End If

        mVariaveisConfig.MostraBaixados = Fu_le_Meuini("Caixa", "MostrarMaximoBaixados", 5)
        If mVariaveisConfig.MostraBaixados = "" Then
            WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "1D", ArquivoIni)
            mVariaveisConfig.MostraBaixados = "1D"
        End If

        mVariaveisConfig.PerguntarImprimirNaoFiscal = Fu_le_Meuini("Caixa", "PerguntarImprimirNaoFiscal", 3)
        If mVariaveisConfig.PerguntarImprimirNaoFiscal = "" Then
            WritePrivateProfileString("Caixa", "PerguntarImprimirNaoFiscal", "N", ArquivoIni)
            mVariaveisConfig.PerguntarImprimirNaoFiscal = "N"
        End If
    End Sub

    ''' <summary>
    ''' Treats every digit typed as part of a value in cents. For example, "1.234,5" strips to
    ''' "12345", which becomes 123.45 and is shown with the current culture's N format. Any
    ''' exception is swallowed, and the text stays as typed.
    ''' </summary>
    Public Shared Sub TextBoxMoeda(ByRef txt As TextBox)
        Dim strnum As String = String.Empty
        Dim numero As Double = 0
        Try
            strnum = txt.Text.Replace(",", "").Replace(".", "")
            ' Empty input becomes "000", which gives 0 formatted with two decimals.
            If ((strnum.Equals(""))) Then
                strnum = "000"
            End If

            strnum = strnum.PadLeft(3, "0"c)
            ' Only one leading zero is dropped per call. Typing 6 after "0,05" gives "0056", then
            ' "056", then 0.56, so the value shifts left as digits are added.
            If strnum.Length > 3 And strnum.Substring(0, 1) = "0" Then
                strnum = strnum.Substring(1, strnum.Length - 1)
            End If

            numero = (Convert.ToDouble(strnum) / 100)
            txt.Text = String.Format("{0:N}", numero)
            ' Moves the caret to the end so the next keystroke appends digits.
            txt.SelectionStart = txt.Text.Length

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the shared ConexaoSAT only when sat.mdb exists next to the application and SAT is
    ''' active ("S"). Otherwise it does nothing.
    ''' </summary>
    Public Sub VerificaCamposNoBancoSAT()
        Dim ArquivoLocal As String = App_Path() & "\sat.mdb"
        If File.Exists(ArquivoLocal) Then
            Dim Tabela As DataTable
            Dim coluna As String = String.Empty
            Dim ColunasNaTabela As String = String.Empty

            If mVariaveisConfig.SATEcfAtivo = "S" Then

                ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
                ConexaoSAT.Open()
                ' The restriction array is catalog, schema, table and column, so only the
                ' PedidosSAT table's columns are returned.
                Tabela = ConexaoSAT.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "PedidosSAT", Nothing})
                For Col As Integer = 0 To Tabela.Rows.Count - 1
                    Console.WriteLine(Tabela.Rows(Col)("COLUMN_NAME").ToString)
                    coluna = Tabela.Rows(Col)("COLUMN_NAME").ToString
                    ' Column names are joined as "a, b, " so that a single substring search can
                    ' test for each name.
                    ColunasNaTabela &= coluna & ", "
                Next
                Try
                    ' InStr with CompareMethod.Text is a case-insensitive substring test. Any
                    ' column whose name contains "nCFe" or "Valor", such as "ValorTotal", counts
                    ' as present, and then no column is added.
                    If InStr(ColunasNaTabela, "nCFe", CompareMethod.Text) = 0 Then
                        Sql = "ALTER TABLE PedidosSAT add nCFe int"
                        cmd = New OleDbCommand(Sql, ConexaoSAT)
                        cmd.ExecuteNonQuery()
                    End If

                    If InStr(ColunasNaTabela, "Valor", CompareMethod.Text) = 0 Then
                        Sql = "ALTER TABLE PedidosSAT add Valor money"
                        cmd = New OleDbCommand(Sql, ConexaoSAT)
                        cmd.ExecuteNonQuery()
                        ' Existing rows get 0 so the new money column has no nulls. Any ALTER or
                        ' UPDATE failure is reported in a message box, and the rest of the block
                        ' is skipped.
                        Sql = "update PedidosSAT set Valor = 0"
                        cmd = New OleDbCommand(Sql, ConexaoSAT)
                        cmd.ExecuteNonQuery()
                    End If
                Catch ex As Exception
                    MsgBox("Erro Verificando Campos no Banco SAT. " & ex.Message)
                End Try
            End If
        End If

    End Sub

End Class
