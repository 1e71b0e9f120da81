' Cashier-form code that picks and opens the company database, checks recent NFC-e numbers for
' gaps and unauthorised notes, adds missing columns and an index to existing databases, and maps
' function keys to the till's actions. CarregarEmpresas loads the company record into Empresas.
' AbreBancoDados then either builds SQL Server connection strings from that record, or reads
' Empresa.mdb and uses VerificarNomeDoBancoDados to derive PastaSistema before building the
' Access, SAT and NFe paths. The methods pass nothing to each other: they share module-level
' Conexao, cmd, MyDR, MySql and Sql, and each one assigns these before using them. A company that
' cannot be found even under code 1, or an Access database file that does not exist, ends the
' application.
Imports System.Data.OleDb
Imports System.IO
Imports BarcodeLib
Imports Reports.Conexao
Imports System.Drawing.Printing
Imports MessagingToolkit.QRCode.Codec
Imports System.ComponentModel
Imports Caixa.BLL

Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the NFC-e rows of the last ten days in number order and builds one message listing
    ''' every missing number and every note whose motivo shows it was neither authorised, cancelled
    ''' nor voided (INUTIL). The result is shown to the operator and emailed to support.
    ''' </summary>
    Private Sub VerificarNotasPuladas()

        Dim Mes As String = DateAndTime.Month(Today)
        ' Both branches run the same query, and the one parameter is bound by position, so the
        ' date placeholder must stay the only "?".
        If Empresas.TipoBcoDados = "SQL" Then
            MySql = "   select * from fatura where emissão >= ? and natureza='NFC-e' order by número "
        Else
            MySql = "   SELECT *  FROM fatura  WHERE emissão >= ? AND natureza = 'NFC-e'  ORDER BY número "
        End If

        ' The shared connection is replaced with one built from the current ConnectionString;
        ' CommandBehavior.CloseConnection closes it again when MyDR.Close runs.
        Conexao.Close()
        Conexao = New OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()
        cmd = New OleDbCommand(MySql, Conexao)
        ' Lower bound on emissão: ten days before today, so a check run on the 15th covers rows
        ' issued from the 5th onward.
        cmd.Parameters.Add("?", OleDbType.Date).Value = Today.AddDays(-10)
        MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Dim ultimo As Double
        Dim contador As Integer
        Dim ListaDeMensagem As String
        ' With no rows in the window there is nothing to compare, so the method ends without a
        ' message.
        If MyDR.Read Then
        Else
            MyDR.Close()
            Exit Sub
        End If
        ' The first row only sets the starting number; its own motivo is not examined.
        ultimo = Val(MyDR.Item("número"))
        contador = 0
        ListaDeMensagem = "Atenção! verificar com o suporte as ocorrências abaixo: <br>" & vbCrLf & vbCrLf
        Dim oEmail As New Email

        While MyDR.Read
            ' ultimo becomes the number the current row should have if the sequence has no gap.
            ultimo = ultimo + 1

            If Not ultimo = Val(MyDR.Item("número")) Then


                ' Each skipped number is listed with the motivo of the next existing row, unless
                ' that row is a cancellation or an INUTIL. Example: rows 100, 101, 104 list 102 and
                ' 103 when row 104's motivo is empty or holds neither text.
                While ultimo < Val(MyDR.Item("número"))
                    If IsDBNull(MyDR.Item("motivo")) OrElse Not (MyDR.Item("Motivo").ToString.Contains("Cancelamento") Or MyDR.Item("Motivo").ToString.Contains("INUTIL") Or MyDR.Item("Motivo").ToString.Contains("INUTIL.")) Then
                        ListaDeMensagem = ListaDeMensagem & " - NFC-e " & ultimo & " não autorizada: " & MyDR.Item("Motivo") & "<br>" & vbCrLf
                        contador += 1
                    End If

                    ultimo = ultimo + 1
                End While
            End If
            ' After any gap, the current row is checked on its own. A null motivo is not listed;
            ' otherwise it is listed unless the text contains "Autorizado", "Cancelamento" or
            ' "INUTIL". For example, a row whose motivo holds only a rejection text is listed
            ' under its own number.
            If Not IsDBNull(MyDR.Item("motivo")) Then
                If Not MyDR.Item("motivo").ToString.Contains("Autorizado") Then

                    If Not (MyDR.Item("Motivo").ToString.Contains("Cancelamento") Or MyDR.Item("Motivo").ToString.Contains("INUTIL") Or MyDR.Item("Motivo").ToString.Contains("INUTIL.")) Then
                        ListaDeMensagem = ListaDeMensagem & " - NFC-e " & ultimo & " não autorizada: " & MyDR.Item("Motivo") & "<br>" & vbCrLf
                        contador += 1
                    End If


                End If

            End If

            ' Reading stops once 101 entries have been collected, which bounds the message size.
            If contador > 100 Then Exit While

        End While
        MyDR.Close()

        ' No entries means no message or email. More than 20 entries produce a fixed warning plus
        ' an email carrying the full list; 1 to 20 show the list itself in the message box and
        ' send it by email.
        If contador > 0 Then
            If contador > 20 Then
                MsgBox("Atenção! existem mais de 20 números de notas pendentes, entrar em contado com o suporte.", MsgBoxStyle.Critical)
                oEmail.EnviaEmail("suporte@fornecedor.example", Empresas.Fantasia & " - Existem mais de 100 notas pendentes", "Existem mais de 100 notas pendentes<br>" & vbCrLf & ListaDeMensagem, "", "", "")
            Else

                MsgBox(ListaDeMensagem, MsgBoxStyle.Critical)
                oEmail.EnviaEmail("suporte@fornecedor.example", Empresas.Fantasia & " - NFC-e com erro", "Verificar as notas abaixo: <br>" & vbCrLf & ListaDeMensagem, "", "", "")

            End If
        End If


    End Sub

    Private Sub Corrige_pedidos_recebidos()

    End Sub

    ''' <summary>
    ''' Sets ConnectionString and the SAT, NFe, Movto and Receber strings for the selected company.
    ''' The SQL branch reads the server fields from Empresas, so CarregarEmpresas must have run
    ''' first.
    ''' </summary>
    Public Sub AbreBancoDados(Empresa As String)
        'CÓDIGO DA EMPRESA 

        If Mid(CaixaModulo.TipoBcoDados, 1, 3) = "SQL" Then

            Servidor = Empresas.Servidor
            NomeDoBanco = Empresas.NomeDoBanco
            UsuarioSql = Empresas.Usuario
            senhaSQL = Empresas.Senha
            TipoDataSql = Empresas.TipoDataSQL
            TipoBcoDados = Empresas.TipoBcoDados

            ' The stored password goes through CripSenha before it is placed in the string. The
            ' Movto and Receber strings below repeat this same SQL Server target.
            ConnectionString = "Provider=SQLOLEDB.1;Persist Security Info=False;Connect Timeout=900; User ID=" & UsuarioSql & ";Password=" & CripSenha(senhaSQL) & ";Initial Catalog=" & NomeDoBanco & ";Data Source=" & Servidor

            Conexao = New OleDb.OleDbConnection(ConnectionString)
            ' Even on SQL Server, SAT.mdb and NFe01.mdb are Access files under PastaSistema, so
            ' PastaSistema must already hold a folder ending in a backslash.
            ConnectionStringSAT = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "SAT.mdb;User Id=admin;Password=;"
            ConnectionStringNFe = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "NFe01.mdb;User Id=admin;Password=;"
            ConnectionStringMovto = "Provider=SQLOLEDB.1;Persist Security Info=False;Connect Timeout=900; User ID=" & UsuarioSql & ";Password=" & CripSenha(senhaSQL) & ";Initial Catalog=" & NomeDoBanco & ";Data Source=" & Servidor
            ConnectionStringReceber = "Provider=SQLOLEDB.1;Persist Security Info=False;Connect Timeout=900; User ID=" & UsuarioSql & ";Password=" & CripSenha(senhaSQL) & ";Initial Catalog=" & NomeDoBanco & ";Data Source=" & Servidor
            ' Leaving here skips the database-file check at the end, which applies only to the
            ' Access branch.
            Exit Sub

        Else

            Dim ConnectionStringempresa As String
            Dim Conexaempresa As OleDbConnection

            ' The company list is read from Empresa.mdb in the application folder.
            ConnectionStringempresa = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & App_Path() & "Empresa.mdb;User Id=admin;Password=;"
            Conexaempresa = New OleDbConnection(ConnectionStringempresa)

            MySql = " select código,empresa,bancodedados from empresa where código = ?"

            cmd = New OleDbCommand(MySql, Conexaempresa)
            ' Val turns a non-numeric company code into 0, which then matches no row and leads to
            ' the error message below.
            cmd.Parameters.AddWithValue("?", Val(CaixaModulo.CódigoDaEmpresa))

            Try
                cmd.Connection.Open()
                MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                If MyDR.Read Then

                    CaixaModulo.CodEmpresa = MyDR.Item("código")
                    CaixaModulo.BancoDeDados = MyDR.Item("bancodedados")
                    ' Must run before the SAT and NFe strings are built, because it is what sets
                    ' PastaSistema from the database path.
                    VerificarNomeDoBancoDados()

                    ' The main, Movto and Receber strings all point at the same .mdb file read
                    ' from the company row.
                    ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & CaixaModulo.BancoDeDados & ";User Id=admin;Password=;"
                    ConnectionStringSAT = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "SAT.mdb;User Id=admin;Password=;"
                    ConnectionStringNFe = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "NFe01.mdb;User Id=admin;Password=;"
                    ConnectionStringMovto = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & CaixaModulo.BancoDeDados & ";User Id=admin;Password=;"
                    ConnectionStringReceber = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & CaixaModulo.BancoDeDados & ";User Id=admin;Password=;"
                Else
                    MsgBox("Erro Durante Leitura do Arquivo Empresa.mdb.", MsgBoxStyle.Information, "Catálogo de Produtos")
                End If
            Catch erro As Exception
                MsgBox(Err.Description)
                MsgBox("Erro Durante Leitura da Tabela Empresa.", MsgBoxStyle.Critical)

            Finally
                ' The reader is not closed explicitly, so the Finally block closes the connection
                ' whenever it is still open, on success or error.
                If Conexaempresa.State = ConnectionState.Open Then
                    Conexaempresa.Close()
                End If
            End Try
        End If

        'FIM DO CÓDIGO DA EMPRESA 
        'BANCO DE DADOS
        If Dir(CaixaModulo.BancoDeDados, FileAttribute.Normal) = "" Then
            ' After the message, End terminates the whole application instead of continuing
            ' without a database.
            MsgBox("Atenção! Banco de Dados: " & CaixaModulo.BancoDeDados & ", Não Encontrado.", MsgBoxStyle.Critical)
            End
        End If

        'FIM DO BANCO DE DADOS

    End Sub
    ''' <summary>
    ''' Splits the BancoDeDados path at its last backslash. It scans backward and prepends
    ''' characters to NomeDoBancoDados until it reaches "\". Example: "C:\Dados\Loja.mdb" stops at i
    ''' = 9, giving NomeDoBancoDados "Loja.mdb" and PastaSistema "C:\Dados\".
    ''' </summary>
    Private Sub VerificarNomeDoBancoDados()
        NomeDoBancoDados = ""
        PastaSistema = ""
        Dim i As Integer
        For i = BancoDeDados.Length To 1 Step -1
            If Mid(BancoDeDados, i, 1) = "\" Then
                Exit For

            End If
            NomeDoBancoDados = Mid(BancoDeDados, i, 1) + NomeDoBancoDados
        Next
        ' When the path has no backslash, the loop ends with i = 0. PastaSistema is then empty and
        ' NomeDoBancoDados holds the whole string.
        PastaSistema = Mid(BancoDeDados, 1, i)


    End Sub

    ''' <summary>
    ''' Loads the company record for the configured code. If it is missing, the code falls back to
    ''' company 1 and writes 1 back into CódigoDaEmpresa; if that is missing too, the application
    ''' ends.
    ''' </summary>
    Private Sub CarregarEmpresas()

        Empresas = oempresas.ConsultarEmpresaPorCódigo(CaixaModulo.CódigoDaEmpresa)


        If Empresas Is Nothing Then
            MsgBox("Empresa " & CaixaModulo.CódigoDaEmpresa & " não localizada, configurando empresa padrão(1).", MsgBoxStyle.Critical)
            CaixaModulo.CódigoDaEmpresa = 1
            Empresas = oempresas.ConsultarEmpresaPorCódigo(CaixaModulo.CódigoDaEmpresa)
            If Empresas Is Nothing Then
                MsgBox("Empresa " & CaixaModulo.CódigoDaEmpresa & " não localizada.", MsgBoxStyle.Critical)
                End
            End If
        End If
        ' Only "SQL" and "POSTGRESQL" are copied; any other value leaves TipoBcoDados as it was.
        If Empresas.TipoBcoDados = "SQL" Then
            TipoBcoDados = "SQL"
        ElseIf Empresas.TipoBcoDados = "POSTGRESQL" Then

            TipoBcoDados = "POSTGRESQL"

        End If

        TipoDataSql = Empresas.TipoDataSQL
        Cursor = Cursors.Default


    End Sub

    Private Sub cbxSelecionaEmpresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbxSelecionaEmpresa.KeyPress
        ' The keystroke is discarded whenever Sonada returns 0 for the character's code.
        If Sonada(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub

    Private Sub cbxSelecionaEmpresa_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxSelecionaEmpresa.SelectedIndexChanged

        ' The cash-opening check runs before the grids are refreshed for the newly selected
        ' company.
        VerificarAberturaCaixa()
        Atualizar()
    End Sub
    Private Sub Caixa_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode

            Case Keys.F2

                ' F2 refreshes the list, or shows the settled entries (Baixados) when
                ' baixaNoPedido is set.
                If baixaNoPedido = False Then
                    Atualizar()
                Else
                    Baixados()
                End If

            Case Keys.F3

                LocalizarPedidos.ShowDialog()

            Case Keys.F10

                BtnReceber.PerformClick()

            Case Keys.F11
                ' F11 needs at least one row in DataGridView1, since the current rows of both
                ' grids are read below.
                If DataGridView1.RowCount = 0 Then Exit Sub


                ' The confirmation and the customer document prompt run only when
                ' PerguntarImprimirCFe is "S"; otherwise printing goes straight to the
                ' cancellation check.
                If PerguntarImprimirCFe = "S" Then

                    If MsgBox("Deseja Imprimir Cupom Fiscal?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "PerguntarImprimirCFe") = MsgBoxResult.No Then
                        Exit Sub
                    End If

                    ' A document is collected only when cell 2 of the current product row is
                    ' greater than zero.
                    If dgvProdutos.CurrentRow.Cells(2).Value > 0 Then
                        ' The generic "Consumidor" customer has no document on file, so the
                        ' CPF/CNPJ form is opened; if the user escapes it (EscCNPJ), printing
                        ' stops.
                        If Trim(DataGridView1.CurrentRow.Cells(1).Value.ToString.ToUpper) = "Consumidor".ToUpper Then
                            frmCpfCnpj.ShowDialog()
                            If EscCNPJ Then Exit Sub

                        Else

                            ImpCpfCnpj = DataGridView1.CurrentRow.Cells(0).Value

                            If Trim(ImpCpfCnpj) = String.Empty Then

                                frmCpfCnpj.ShowDialog()
                                If EscCNPJ Then Exit Sub
                            Else
                                ' Punctuation is stripped so only digits remain, for example
                                ' "123.456.789-01" becomes "12345678901".
                                ImpCpfCnpj = Replace(ImpCpfCnpj, ".", "").Replace(",", "").Replace("-", "").Replace("/", "")

                            End If

                        End If
                    End If


                End If

                ' A cancelled sale stops here, before any payment form or printing.
                If Verifica_Cancelado() Then Exit Sub

                If baixaNoPedido = True Then
                    frmFormasPagtoDireto.ShowDialog()
                    ' EscCNPJ is reset here so that escaping the payment form does not also block
                    ' the next F11.
                    If EscCNPJ Then
                        EscCNPJ = False
                        Exit Sub
                    Else
                        Classe_ImpManual.Verifica_Metodo_Impressao_CFe()
                    End If
                Else
                    Classe_ImpManual.Verifica_Metodo_Impressao_CFe()

                End If


            Case Keys.F12

                CaixaModulo.ws_função = "Ativo"
                ' LimparLog is given the output path and MeuLog writes the NFE.EncerrarMonitor
                ' command to the input path. The three-second wait gives the monitor time to act
                ' on that command before the executable is started again, minimised.
                LimparLog.log(PathSaiNfe)
                MeuLog.log("NFE.EncerrarMonitor", PathEntNfe)
                System.Threading.Thread.Sleep(3000)

                If File.Exists(PathAcBrNfeMonitor & "\ACBrMonitor.exe") Then

                    Shell(PathAcBrNfeMonitor & "\ACBrMonitor.exe", AppWinStyle.MinimizedFocus)

                Else
                    Cursor = Cursors.Default
                    MsgBox("Atenção! Monitor não encontrado em : " & PathAcBrNfeMonitor & "\ACBrMonitor.exe, Entrar em Contato com o Suporte.")
                    Exit Sub
                End If

                MsgBox("Monitor reiniciado.", MsgBoxStyle.Information)

            ' Return and Escape both open the Comanda dialog.
            Case Keys.Return

                Comanda.ShowDialog()

            Case Keys.Escape

                Comanda.ShowDialog()


            Case Else

        End Select

    End Sub
    ''' <summary>
    ''' Brings an existing database up to date. It adds the Tipo, InsereRecebimento, ReceberPago and
    ''' Documento columns to FormaPagto when missing, creates an index on pedidos(data), and adds
    ''' nCFe to PedidosSAT in the SAT database. Each failure is shown and the next step still runs.
    ''' </summary>
    Public Sub CriaNovosCampos()
        Conexao = New OleDbConnection(ConnectionString)
        Conexao.Open()
        'Cria nome do campo:
        MySql = "Select * from formapagto"
        Try

            cmd = New OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' Columns are checked only when FormaPagto has at least one row.
            If MyDR.Read Then

                Dim StrNome As String
                Dim strListaDeCampos As String = ""
                Dim TbCampos As DataTable

                ' The schema table lists FormaPagto's columns, and their names are joined into one
                ' comma-separated string for the checks below.
                TbCampos = Conexao.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "FormaPagto", Nothing})
                For intCt As Integer = 0 To TbCampos.Rows.Count - 1
                    Console.WriteLine(TbCampos.Rows(intCt).Item("COLUMN_NAME").ToString)


                    StrNome = TbCampos.Rows(intCt).Item("COLUMN_NAME").ToString
                    strListaDeCampos = strListaDeCampos & StrNome & ", "
                Next intCt

                Conexao.Close()
                Console.ReadLine()


                ' The connection is reopened because the ALTER TABLE commands below run on it.
                Conexao.Open()
                ' Presence is tested by a case-insensitive substring search of the joined names,
                ' so any column whose name contains "Tipo" counts as existing.
                If InStr(strListaDeCampos, "Tipo", CompareMethod.Text) Then
                    MsgBox("Coluna - Tipo - Já Existe No Banco de Dados", MsgBoxStyle.Information, "GARMEVIO")
                Else

                    Sql = "ALTER TABLE Formapagto add Tipo Char(3)"
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.ExecuteNonQuery()

                    Sql = "update formapagto set tipo = ' ' "
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.CommandText = Sql
                    cmd.ExecuteNonQuery()

                    MsgBox("Coluna - Tipo. Criado Com Sucesso!", MsgBoxStyle.Information, "GARMEVIO")

                End If
                'coluna InsereRecebimento
                If InStr(strListaDeCampos, "InsereRecebimento", CompareMethod.Text) Then
                    MsgBox("Coluna - InsereRecebimento - Já Existe No Banco de Dados", MsgBoxStyle.Information, "GARMEVIO")
                Else

                    Sql = "ALTER TABLE Formapagto add InsereRecebimento Bit"
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.ExecuteNonQuery()

                    MsgBox("Coluna - InsereRecebimento. Criado Com Sucesso!", MsgBoxStyle.Information, "GARMEVIO")

                End If
                'coluna ReceberPago
                If InStr(strListaDeCampos, "ReceberPago", CompareMethod.Text) Then
                    MsgBox("Coluna - ReceberPago - Já Existe No Banco de Dados", MsgBoxStyle.Information, "GARMEVIO")
                Else

                    Sql = "ALTER TABLE Formapagto add ReceberPago Bit"
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.ExecuteNonQuery()

                    MsgBox("Coluna - ReceberPago. Criado Com Sucesso!", MsgBoxStyle.Information, "GARMEVIO")

                End If
                If InStr(strListaDeCampos, "Documento", CompareMethod.Text) Then
                    MsgBox("Coluna - Documento - Já Existe No Banco de Dados", MsgBoxStyle.Information, "GARMEVIO")
                Else

                    Sql = "ALTER TABLE Formapagto add Documento double  "
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.ExecuteNonQuery()

                    Sql = "update formapagto set Documento = 0 "
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.CommandText = Sql
                    cmd.ExecuteNonQuery()

                    MsgBox("Coluna - Documento. Criado Com Sucesso! ", MsgBoxStyle.Information, "GARMEVIO")

                End If


                MsgBox("Função Executada Com Sucesso!", MsgBoxStyle.Information, "GARMEVIO")
            Else
                ' Closing the empty select's reader closes the connection, which the index below needs.
                MyDR.Close()
                Conexao.Open()
            End If


        Catch erro As Exception
            MsgBox("Erro Ao Criar Colunas! " & Err.Description, MsgBoxStyle.Critical, "ATENÇÃO!")

        End Try

        Try
            ' Reuses cmd, which is still bound to Conexao. Any failure, such as an index that
            ' already exists, only shows a message.
            Sql = "CREATE INDEX dataIndex ON pedidos (data)"
            cmd.CommandText = Sql
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("Erro Cria Novos Campos. " & ex.Message)
        End Try


        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = ConnectionState.Closed Then ConexaoSAT.Open()


            ' Unlike the FormaPagto columns, nothing checks for nCFe first, so any error,
            ' including a column already present, goes to the Catch and shows a message.
            Sql = "ALTER TABLE PedidosSAT add nCFe integer"
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.ExecuteNonQuery()

            MsgBox("Campo nCFe Criado com sucesso na tabela PedidosSAT", MsgBoxStyle.Information, "")
            If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()

        Catch ex As Exception
            MsgBox("Erro Cria Novos Campos (Alter Table) " & ex.Message, MsgBoxStyle.Exclamation, "Atenção")
            If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
        End Try


        Conexao.Close()

    End Sub

End Class
