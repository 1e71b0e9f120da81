' Loading the cash-register form runs the whole startup sequence. It reads the company, user and
' path settings from the registry, letting command-line arguments override the company and user,
' and ends the program if a second copy is running or the database cannot be opened. It then loads
' the ini data, looks up the operation codes, creates folders and the monthly log, and runs the
' optional SAT/ACBr checks. Next it fills the order list, asks about the monthly XML sending,
' optionally purges old records and seeds the entry counters. The work shares the module-level
' Conexao, cmd, Sql and reader variables, and the connection is reopened before each later block
' of database work.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    Public Sub Caixa_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The title shows the last-write time of caixa.ex when that file exists, and otherwise
        ' that of caixa.exe, both taken from the application folder.
        If File.Exists(App_Path() & "caixa.ex") = False Then
            Me.Text = "Caixa - " & File.GetLastWriteTime(App_Path() & "caixa.exe")
        Else
            Me.Text = "Caixa - " & File.GetLastWriteTime(App_Path() & "caixa.ex")
        End If

        Try
            ' GetSetting returns the given empty default for a missing key instead of throwing.
            ' The Catch only handles other registry failures, and End there stops the whole
            ' application, not just this form.
            CódigoDaEmpresa = GetSetting("Garmevio", "Empresa", "CódigoDaEmpresa", "")
            CodigoDoUsuario = GetSetting("Garmevio", "Usuário", "CódigoDoUsuário", "")
            PathSistema = GetSetting("Garmevio", "Empresa", "PathSistema", "")
            Pathempresa = GetSetting("Garmevio", "Empresa", "Path", "")
        Catch
            MsgBox(("Empresa Não Localizada."), MsgBoxStyle.Critical)
            End
        End Try

        Dim ProcessosExistentes As Integer = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length
        ' The process list includes this instance, so an upper bound above 0 means at least one
        ' other process with the same name is running.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).GetUpperBound(0) > 0 Then
            MsgBox("Este Aplicativo Já Esta Aberto.", MsgBoxStyle.Information)
            End
        End If

        ' Element 0 is the executable path, so args(1) is the company code and args(2) the user
        ' code. Each one replaces the registry value read above when it is present.
        Dim args() As String = System.Environment.GetCommandLineArgs()
        If System.Environment.GetCommandLineArgs.Length > 1 Then
            CódigoDaEmpresa = args(1)
            If args.Length > 2 Then CodigoDoUsuario = args(2)
        End If

        ' ArquivoIni must be set before Carrega_Dados_do_EstoqueIni and before every ini read and
        ' WritePrivateProfileString call further down.
        ArquivoIni = App_Path() & "estoque.ini"

        Utilidades.Carrega_Dados_do_EstoqueIni()

        If PastaSistema Is Nothing Then
            PastaSistema = App_Path()
        End If

        CarregarEmpresas()

        ' ConnectionString is used right after AbreBancoDados is called with the company code. A
        ' failure to open the connection ends the application.
        AbreBancoDados(CódigoDaEmpresa)
        Try
            Conexao = New OleDb.OleDbConnection(ConnectionString)
            If Conexao.State = ConnectionState.Closed Then
                Conexao.Open()
            End If
        Catch ex As Exception
            MsgBox("verificar conexão do banco de dados. " & Err.Description)
            End
        End Try

        Try
            ' SQL Server uses upper() and the other back end uses ucase(), so the match on the
            ' description is case-insensitive either way. The first matching row supplies the
            ' code.
            If TipoBcoDados = "SQL" Then
                Sql = "SELECT códigooperação,descrOperação FROM operação where upper(descrOperação)='VENDA' "
            Else
                Sql = "SELECT códigooperação,descrOperação FROM operação where ucase(descrOperação)='VENDA' "

            End If
            cmd = New OleDbCommand(Sql, Conexao)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                CodVenda = MyDR.Item("códigooperação")
            Else
                ' When no 'VENDA' row exists the sale code defaults to 1, while the withdrawal and
                ' invoice lookups below fall back to 0. If the query throws, the variable keeps
                ' whatever value it already had.
                CodVenda = 1
            End If
            MyDR.Close()

        Catch ex As Exception
            MsgBox("Erro verificando código de venda. " & ex.Message)
        End Try

        Try
            If TipoBcoDados = "SQL" Then
                Sql = "SELECT códigooperação,descrOperação FROM operação where upper(descrOperação)='RETIRADA' "
            Else
                Sql = "SELECT códigooperação,descrOperação FROM operação where ucase(descrOperação)='RETIRADA' "

            End If
            cmd = New OleDbCommand(Sql, Conexao)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                CodRetirada = MyDR.Item("códigooperação")
            Else
                CodRetirada = 0
            End If
            MyDR.Close()

        Catch ex As Exception
            MsgBox("Erro verificando código de venda(Retirada). " & ex.Message)
        End Try

        Try
            If TipoBcoDados = "SQL" Then
                Sql = "SELECT códigooperação,descrOperação FROM operação where upper(descrOperação)='NOTA' "
            Else
                Sql = "SELECT códigooperação,descrOperação FROM operação where ucase(descrOperação)='NOTA' "

            End If
            cmd = New OleDbCommand(Sql, Conexao)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                CodNota = MyDR.Item("códigooperação")
            Else
                CodNota = 0
            End If
            MyDR.Close()

        Catch ex As Exception
            MsgBox("Erro verificando código de venda(Nota). " & ex.Message)
        End Try

        Permissões()
        Permissão()

        ' The second-copy button starts disabled.
        cmdSegundaVia.Enabled = False

        ' The month folder name is the zero-padded month, a hyphen and the year. For March 2024
        ' the path is SAT\Autorizadas\03-2024.
        If Not Directory.Exists(PastaSistema & "\imagens\") Then
            Directory.CreateDirectory(PastaSistema & "\imagens")
        End If

        If Not Directory.Exists(PastaSistema & "\SAT") Then
            Directory.CreateDirectory(PastaSistema & "\SAT")
            Directory.CreateDirectory(PastaSistema & "\SAT\Autorizadas")
            Directory.CreateDirectory(PastaSistema & "\SAT\Autorizadas\" & Format(Today.Month, "#00") & "-" & Today.Year)
        End If
        ' This runs even when the SAT folder already existed, so a new month gets its folder on
        ' the first start of that month.
        If Not Directory.Exists(PastaSistema & "\SAT\Autorizadas\" & Format(Today.Month, "#00") & "-" & Today.Year) Then
            Directory.CreateDirectory(PastaSistema & "\SAT\Autorizadas\" & Format(Today.Month, "#00") & "-" & Today.Year)
        End If
        If Not Directory.Exists("c:\log") Then
            Directory.CreateDirectory("c:\log")
        End If
        If Not Directory.Exists(App_Path() & "\log") Then
            Directory.CreateDirectory(App_Path() & "\log")
        End If
        ' Month and year are joined without padding, so March 2024 gives LogCaixa-32024.dat and
        ' December 2024 gives LogCaixa-122024.dat. File.Create returns an open stream, which Close
        ' releases at once so the file is not left locked.
        ArquivoLog = App_Path() & "\log\LogCaixa-" & Month(Today) & Year(Today) & ".dat"
        If Not File.Exists(ArquivoLog) Then
            File.Create(ArquivoLog).Close()
        End If

        If Trim(Fu_le_Meuini("SAT2", "Ativo", 3)).Trim.ToUpper = "S" Then
            SelecionarSAT.ShowDialog()
        End If

        If Fu_le_Meuini("Caixa", "NFCe", 3).ToUpper = "S" Then
            Verificar_ACBR()
        End If

        If Trim(Fu_le_Meuini("SAT", "Ativo", 10)) = "S" Then

            ' An empty monitor path in the caixa section is copied from the notafiscal section
            ' before the ACBr check runs.
            If Fu_le_Meuini("caixa", "PathAcBrNfeMonitor", 200).Trim = "" Then
                EscreveIni("caixa", "PathAcBrNfeMonitor", Fu_le_Meuini("notafiscal", "PathAcBrNfeMonitor", 100))
                Verificar_ACBR()
            End If

            If Directory.Exists(Fu_le_Meuini("caixa", "PathAcBrNfeMonitor", 200).Trim) Then
                Verificar_ACBR()  ' the monitor's paths, which the CF-e needs, with the status check on or off
                ' The equipment status check runs only when this flag is set, and only then is
                ' today's date stored as UltimaVerificacao. The splash form text is updated so the
                ' user sees progress.
                If Fu_le_Meuini("caixa", "VerificarStatusOperacional", 3).Trim.ToUpper = "S" Then
                    VerificarSAT.Show()
                    FrmAbertura.txtAbertura.Text = "Verificando equipamento SAT Fiscal..."
                    FrmAbertura.Refresh()
                    Cursor = Cursors.WaitCursor
                    Refresh()
                    VerificarSAT_ACBR()
                    Cursor = Cursors.Default
                    WritePrivateProfileString("sat", "UltimaVerificacao", Today.ToShortDateString, ArquivoIni)
                    VerificarSAT.Close()
                End If
            End If

        End If

        FrmAbertura.txtAbertura.Text = "Verificando pedidos em aberto..."
        FrmAbertura.Refresh()

        ' The initial list depends on baixaNoPedido: either the Baixados button's click handler
        ' runs, or Atualizar runs with UltimoBotão set to "DODIA". The receive button is enabled
        ' in both cases.
        If baixaNoPedido Then
            BtnReceber.Enabled = True
            BtnBaixados.PerformClick()
        Else
            BtnReceber.Enabled = True
            UltimoBotão = "DODIA"
            Atualizar()
        End If


        ' A fixed past date is stored when the key is empty, so the CDate calls below always get a
        ' value to parse.
        If Fu_le_Meuini("SAT", "DataEnvioXML", 3).Trim = "" Then
            WritePrivateProfileString("SAT", "DataEnvioXML", "01/01/2020", ArquivoIni)
        End If

        ' The prompt here needs both the year and the month to differ from the last stored date.
        ' With rMonth, January wraps to December for the month named in the question. Cancel
        ' stores today so the question is not repeated. No stores nothing, so the question comes
        ' back on the next start. Yes opens the NFC-e or the SAT XML manager depending on
        ' NFCeAtivo.
        If Not Year(Today) = Year(CDate(Fu_le_Meuini("SAT", "DataEnvioXML", 20))) Then
            If Not Format(Month(Today), "00") = Format(Month(CDate(Fu_le_Meuini("SAT", "DataEnvioXML", 20))), "00") Then
                Dim rMonth As Integer = Month(Today) - 1
                Dim rYear As Integer = Year(Today)
                If rMonth < 1 Then
                    rMonth = 12
                    rYear = rYear - 1
                End If
                Dim retorno As DialogResult = MsgBox("Deseja enviar os XMLS ref ao SAT Fiscal do mês de " & MonthName(rMonth, False) & " para contabilidade ?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
                If retorno = Windows.Forms.DialogResult.Cancel Then
                    WritePrivateProfileString("SAT", "DataEnvioXML", Today.ToShortDateString, ArquivoIni)
                ElseIf retorno = Windows.Forms.DialogResult.Yes Then

                    If NFCeAtivo Then
                        GerenciarXML.ShowDialog()
                    Else
                        GerenciarXML_SAT.ShowDialog()
                    End If
                End If
            End If
        End If

        ' The months are compared as zero-padded text, so "05" > "04" holds as it would for
        ' numbers, and the year is ignored. January can never pass this test, which keeps
        ' Month(Today) - 1 below at 1 or more.
        If Format(Month(Today), "00") > Format(Month(CDate(Fu_le_Meuini("SAT", "DataEnvioXML", 20))), "00") Then

            ' When the ini has no CF-e path yet, it is filled from the ACBr configuration before
            ' the XML prompt.
            If Fu_le_Meuini("SAT", "Pathcfe", 200).Trim = "" Then
                ' An ACBr path containing "c:\" (either case) is stored as it is. Any other path is
                ' joined to PathAcBrNfeMonitor.
                If Fu_le_MeuiniACBR("sat", "PathCFe", 200).ToLower.Contains("c:\") Then
                    WritePrivateProfileString("SAT", "pathcfe", Fu_le_MeuiniACBR("sat", "PathCFe", 200).Trim, ArquivoIni)
                Else
                    WritePrivateProfileString("SAT", "pathcfe", PathAcBrNfeMonitor & "\" & Fu_le_MeuiniACBR("sat", "PathCFe", 200).Trim, ArquivoIni)
                End If
            End If

            Dim retorno As DialogResult = MsgBox("Deseja enviar os XMLS ref ao SAT Fiscal do mês de " & MonthName(Month(Today) - 1, False) & " para contabilidade ?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
            If retorno = Windows.Forms.DialogResult.Cancel Then
                WritePrivateProfileString("SAT", "DataEnvioXML", Today.ToShortDateString, ArquivoIni)
            ElseIf retorno = Windows.Forms.DialogResult.Yes Then

                If NFCeAtivo Then
                    GerenciarXML.ShowDialog()
                Else
                    GerenciarXML_SAT.ShowDialog()
                End If

            End If
        End If

        ' The cleanup runs only when it is switched on and a last-cleanup date is stored. An empty
        ' date shows a message and skips the purge.
        If Fu_le_Meuini("caixa", "LimparRegistrosAuto", 3).Trim.ToUpper = "S" Then

            Dim DataDeLimpeza As String = Fu_le_Meuini("caixa", "DataLimpezaRegistros", 12)
            If DataDeLimpeza.Trim = "" Then
                MsgBox("Verificar data de limpeza de pedidos no caixa, operação cancelada.", MsgBoxStyle.Information)
            Else
                ' The day count runs from the stored cleanup date to today. With a stored date 100
                ' days back it is 100, which is above 90, so the purge is offered. With one 60
                ' days back nothing happens.
                If DateDiff("d", DataDeLimpeza, Today.ToShortDateString) > 90 Then
                    MsgBox("ATENÇÃO! **** O sistema irá realizar uma limpeza nos registros antigos de caixa e pedidos **** ", MsgBoxStyle.Information)

                    MsgBox("ATENÇÃO! **** Verifique se a data do seu computador esta correta antes de realizar esta tarefa. **** " & Today, MsgBoxStyle.Critical)
                    ' The current computer date is recorded before the purge, next to the warning
                    ' asking the user to check it.
                    WritePrivateProfileString("Caixa", "DataDoComputador", Today.ToShortDateString, ArquivoIni)

                    ' Rows dated on or before the cut-off (today minus 90 days) are deleted from
                    ' caixa and then from pedidos, only after the user confirms.
                    Dim DataCorte As Date = DateAdd("d", -90, Today.ToShortDateString)
                    If MsgBox("Atenção! o sistema irá processar uma limpeza nos registros até a data: " & DataCorte & " Confirma esta operação ?", MsgBoxStyle.Question _
                        + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor
                        Try
                            ' The connection is closed and recreated before each delete, and each
                            ' delete has its own Try. A failure on caixa still lets the pedidos
                            ' delete run.
                            Conexao.Close()
                            Conexao = New OleDb.OleDbConnection(ConnectionString)
                            If Conexao.State = ConnectionState.Closed Then
                                Conexao.Open()
                            End If
                            If TipoBcoDados = "SQL" Then
                                Sql = " delete from caixa where data <= ?"
                            Else
                                ' The non-SQL back end uses the "delete *" form, while the SQL
                                ' branch uses plain "delete from". OleDb binds the ? marker by
                                ' position, so the "@data" name has no effect on matching.
                                Sql = " delete * from caixa where data <= ?"
                            End If
                            cmd = New OleDbCommand(Sql, Conexao)
                            cmd.CommandText = Sql
                            cmd.Parameters.Add("@data", OleDbType.Date).Value = DataCorte
                            cmd.ExecuteNonQuery()
                            Me.Cursor = Cursors.Default
                        Catch EX As Exception
                            Me.Cursor = Cursors.Default
                            MsgBox("Erro excluindo registros caixa. " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Erro")
                        End Try

                        Try
                            Conexao.Close()
                            Conexao = New OleDb.OleDbConnection(ConnectionString)
                            If Conexao.State = ConnectionState.Closed Then
                                Conexao.Open()
                            End If
                            If TipoBcoDados = "SQL" Then
                                Sql = " delete from pedidos where data <= ?"
                            Else
                                Sql = " delete * from pedidos where data <= ?"
                            End If
                            cmd = New OleDbCommand(Sql, Conexao)
                            cmd.CommandText = Sql
                            cmd.Parameters.Add("@data", OleDbType.Date).Value = DataCorte
                            cmd.ExecuteNonQuery()
                            Me.Cursor = Cursors.Default
                            MsgBox("operação concluída.", MsgBoxStyle.Information)
                        Catch EX As Exception
                            Me.Cursor = Cursors.Default
                            MsgBox("Erro excluindo registros pedidos. " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Erro")
                        End Try
                        ' The stored value is today, so the next cleanup comes 90 days later. It is
                        ' written whether or not the deletes succeeded.
                        WritePrivateProfileString("Caixa", "DataLimpezaRegistros", Today.ToShortDateString, ArquivoIni)
                    End If
                End If

            End If
        End If

        ' A fresh connection is opened for the counter queries that follow.
        Conexao.Close()
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then
            Conexao.Open()
        End If
        If Fu_le_Meuini("caixa", "AtualizarLancamento", 3).Trim.ToUpper = "S" Then
            'criar lancamentos na tabela caixa
            Try
                ' The next entry number is the table's maximum plus one. For a maximum of 57 the
                ' counter starts at 58, and an empty table returns DBNull, which gives 1.
                ' CriarLançamentosCaixa is set True whether or not this query succeeded.
                MySql = " select max(Lançamento) as [CodigoMax] from Caixa "
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                MyDrCódigo = cmd.ExecuteReader
                If MyDrCódigo.Read Then
                    If IsDBNull(MyDrCódigo.Item("CodigoMax")) Then
                        ContadorCaixa = 1
                    Else
                        ContadorCaixa = MyDrCódigo.Item("CodigoMax") + 1
                    End If
                End If
            Catch ex As Exception
                MsgBox("Erro verificando lançamento(Max) Caixa. " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End Try
            CriarLançamentosCaixa = True
        Else
            CriarLançamentosCaixa = False
        End If

        If Fu_le_Meuini("caixa", "AtualizarLancamentoMovimento", 3).Trim.ToUpper = "S" Then
            'criar lancamentos na tabela Movimento
            Try
                MySql = " select max(Lançamento) as [CodigoMax] from movimento "
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                MyDrCódigo = cmd.ExecuteReader
                If MyDrCódigo.Read Then
                    ' The same max-plus-one rule seeds the movimento counter, with DBNull giving
                    ' 1.
                    ContadorMovimento = If(IsDBNull(MyDrCódigo.Item("CodigoMax")), 1, MyDrCódigo.Item("CodigoMax") + 1)
                End If
            Catch ex As Exception
                MsgBox("Erro verificando lançamento(Max) Movimento. " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End Try

            CriarLançamentosMovimento = True
        Else

            CriarLançamentosMovimento = False
        End If


        If Fu_le_Meuini("caixa", "AtualizarLancamentoSAT", 3).Trim.ToUpper = "S" Then
            'criar lancamentos na tabela Pedidos SAT 
            Try
                ' The SAT order counter is read through its own connection from
                ' ConnectionStringSAT, which is closed after the read.
                ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
                If ConexaoSAT.State = ConnectionState.Closed Then
                    ConexaoSAT.Open()
                End If

                MySql = " select max(contador) as [CodigoMax] from PedidosSat "
                cmd = New OleDb.OleDbCommand(MySql, ConexaoSAT)
                MyDrCódigo = cmd.ExecuteReader
                If MyDrCódigo.Read Then
                    contadorSAT = If(IsDBNull(MyDrCódigo.Item("CodigoMax")), 1, MyDrCódigo.Item("CodigoMax") + 1)
                End If

                ConexaoSAT.Close()
            Catch ex As Exception
                MsgBox("Erro verificando lançamento(Max) SAT. " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End Try

            CriarLançamentosSAT = True
        Else
            CriarLançamentosSAT = False
        End If
        VerificarNotasPuladas()

        ' The splash form, whose text was updated during startup, is closed once all startup steps
        ' have run.
        FrmAbertura.Close()

    End Sub

End Class
