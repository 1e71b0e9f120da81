Imports System.Data.OleDb
Imports System.IO

Module CaixaModulo
    Public Conexao, ConexaoSAT, ConexaoEmpresa, conexaoNfe As OleDbConnection
    Public ConnectionString, ConnectionStringSAT, ConnectionStringNFe, ConnectionStringMovto, ConnectionStringReceber As String
    ''' <summary>
    ''' This is built when the module is first used, so App_Path must end with a separator for the
    ''' file name to join correctly.
    ''' </summary>
    Public ConnectionStringEmpresa As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & App_Path() & "Empresa.mdb;User Id=admin;Password=;"
    Public cmd As OleDbCommand
    Public MyDR, MyDrCódigo, MyDrVerificar As OleDbDataReader
    Public MySql, Sql As String
    Public da As OleDbDataAdapter
    Public ds As DataSet
    Public TipoBcoDados, TipoDataSql, Servidor, NomeDoBanco, UsuarioSql, senhaSQL, BancoDeDados, NomeDoBancoDados As String
    Public CodEmpresa, CódigoDaEmpresa, CodigoDoUsuario, NomeDoUsuário, PathSistema, Pathempresa, PastaSistema As String
    Public ContadorCaixa, ContadorMovimento, contadorSAT, CodVenda, Contador As Integer
    ''' <summary>
    ''' When one of these flags is set, the code supplies the contador column value itself;
    ''' InserirRegistroSAT reads CriarLançamentosSAT and then advances contadorSAT.
    ''' </summary>
    Public CriarLançamentosCaixa, CriarLançamentosMovimento, CriarLançamentosSAT As Boolean

    Public ArquivoIni, ArquivoIniACBR, PathAcBrNfeMonitor, PathEntNfe, PathSaiNfe, PathResposta, PathPDF, NomeArquivo As String
    Public ws_pathCfe, NomeArquivoSat, CaminhoLogoMarca, ws_função, Xmotivo, Chave, WS_Opção, ws_chave, ws_nota As String
    Public Protocolo, Recibo, Status As String
    Public ws_ok, Rejeição, ValidadeCertificado As Boolean
    Public ws_erro As Integer

    Public UltimoPedido, NúmeroDoPedido, ws_cpf, ImpCpfCnpj, cCNPJCPF, cNomeCli, ws_linha, Modelo As String
    Public EscCNPJ, EmitirSat As Boolean
    Public descontos, Decimais As Integer
    Public ws_totalimposto, ws_DescontoTotal, PercCofins, ws_percRPA As Decimal
    Public Tipo, idDest, indFinal, IndIEDest, indPres, Obs, ws_ObsIcmsRed As String
    Public ws_DataEmissão, ws_DataSaída As Date
    Public CartaoCredito_SAT, CartaoDebito_SAT, Cheque_SAT, Dinheiro_SAT, PIX_SAT, Deposito_SAT, Transferencia_SAT, Outros_SAT, ValorPagtoSat As Decimal
    Public FormaPagtoSAT As String

    Public baixaNoPedido, Regime_Simples As Boolean
    Public ModoSAT, SenhaSAT, TempoDeAtualizacaoDePedidos, _AtualizaPedidosGrid As String
    Public PermissãoParaAlterar, PermissãoParaExcluir, PermissãoParaConsultar, senhadesconto As Boolean
    Public FuncaoSAT As Interfaces.IFuncoesSAT

    Function App_Path() As String
        ' Trailing slashes are removed and exactly one separator is added, so "C:\App\" and
        ' "C:\App" both give "C:\App\".
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & IO.Path.DirectorySeparatorChar
    End Function

    Function Fu_le_Meuini(ByVal VL_Sec As String, ByVal VL_Key As String, ByVal VL_Size As Integer) As String
        On Error GoTo Err_Fu_le_Meuini
        Dim VL_Default As String
        Dim VL_triStr As String
        Dim VL_Len As Integer
        Dim mArquivoIniCaixa As String
        VL_Default = ""
        ' The buffer of VL_Size spaces limits the result, so longer INI values are cut off.
        VL_triStr = Space(VL_Size)
        VL_Len = Len(VL_triStr)
        mArquivoIniCaixa = ArquivoIni

        GetPrivateProfileString(VL_Sec, VL_Key, VL_Default, VL_triStr, VL_Len, mArquivoIniCaixa)
        ' The API writes the value and a null character into the space-filled buffer, and trimming
        ' spaces then removing nulls leaves only the value.
        VL_triStr = VL_triStr.Trim.Replace(vbNullChar, "")
        Fu_le_Meuini = VL_triStr
        Exit Function

Err_Fu_le_Meuini:
        Fu_le_Meuini = VL_Default
        Resume Next

    End Function

    Sub EscreveIni(secao As String, chave As String, valor As String)
        ' This writes to the same ArquivoIni that Fu_le_Meuini reads, so a later read of the same
        ' section and key returns this value.
        WritePrivateProfileString(secao, chave, valor, ArquivoIni)
    End Sub

    ' Data para literal do SQL Server conforme TipoDataSql da empresa (DMY, MDY); senão yyyyMMdd.
    Function ConverteDataSQL(d As Date) As String
        ' The comparison ignores case and surrounding spaces, so " dmy " selects day-first, and an
        ' empty TipoDataSql falls to yyyyMMdd.
        Select Case UCase(Trim(TipoDataSql))
            Case "DMY" : Return Format(d, "dd/MM/yyyy")
            Case "MDY" : Return Format(d, "MM/dd/yyyy")
            Case Else : Return Format(d, "yyyyMMdd")
        End Select
    End Function

    ' Embaralha/desembaralha a senha (a mesma chamada faz e desfaz).
    Function CripSenha(senha As String) As String
        Dim r As String = ""
        ' Reversing the string and mapping each code x from 33 to 126 to 159 minus x both undo
        ' themselves, so a second call restores the input; for example, "Ab" reverses to "bA", 'b'
        ' (98) becomes '=' (61), 'A' (65) becomes '^' (94), and the result is "=^".
        For Each c As Char In StrReverse(senha)
            r &= If(AscW(c) >= 33 AndAlso AscW(c) <= 126, ChrW(159 - AscW(c)), c)
        Next
        Return r
    End Function

    Function EliminaPontoseBarras(s As String) As String
        ' For example, "12.345/6-7" becomes "1234567".
        Return Replace(Replace(Replace(s, ".", ""), "/", ""), "-", "")
    End Function

    Function Ean13(codigo As String) As Boolean
        codigo = Trim(codigo)
        ' The pattern accepts exactly 13 digits, and any other length or any non-digit returns
        ' False.
        If Not codigo Like "#############" Then Return False
        Dim soma As Integer
        For i As Integer = 0 To 11
            ' Even positions weigh 1 and odd positions weigh 3; a sum of 87 requires check digit
            ' 3, and a sum of 90 gives (10 - 0) Mod 10 = 0.
            soma += Val(codigo(i)) * If(i Mod 2 = 0, 1, 3)
        Next
        Return (10 - soma Mod 10) Mod 10 = Val(codigo(12))
    End Function

    Function RetornaNúmero(s As String) As String
        Dim r As String = ""
        For Each c As Char In If(s, "")
            If c Like "#" Then r &= c
        Next
        Return r
    End Function

    Function SubstituiAcentos(s As String) As String
        Const De As String = "áàâãäéèêëíìîïóòôõöúùûüçñÁÀÂÃÄÉÈÊËÍÌÎÏÓÒÔÕÖÚÙÛÜÇÑ"
        Const Para As String = "aaaaaeeeeiiiiooooouuuucnAAAAAEEEEIIIIOOOOOUUUUCN"
        Dim r As String = ""
        For Each c As Char In If(s, "")
            ' Each character found in De becomes the letter at the same index in Para, so both
            ' constants must keep equal length and order; "Ação" becomes "Acao".
            r &= If(De.IndexOf(c) >= 0, Para(De.IndexOf(c)), c)
        Next
        Return r
    End Function

    Function TrocaPontoVirgula(s As String) As String
        ' "12,50" becomes "12.50", but "1.234,50" becomes "1.234.50".
        Return Replace(s, ",", ".")
    End Function

    ' Filtro de teclas do combo de empresas: só passam Enter, Esc, Backspace e Tab.
    Function Sonada(keyAscii As Integer) As Short
        ' Every control code below 32 passes unchanged, and printable keys return 0.
        If keyAscii < 32 Then Return keyAscii
        Return 0
    End Function

    Sub DeletarArquivosAntigos(pasta As String, mascara As String)
        If Not Directory.Exists(pasta) Then Exit Sub
        ' Every file matching mascara is deleted regardless of its age; a missing folder does
        ' nothing, and a file that fails to delete is skipped silently.
        For Each arquivo As String In Directory.GetFiles(pasta, mascara)
            Try
                File.Delete(arquivo)
            Catch
            End Try
        Next
    End Sub

    ' Registra em PedidosSAT (SAT.mdb) o CF-e emitido: contador, pedido, flag, nCFe (nCF da chave) e Valor,
    ' e marca o pedido como a NFC-e: cupom emitido e a chave do CF-e.
    Sub InserirRegistroSAT(valor As Decimal, pedido As Integer)
        Try
            ' Each call replaces the module-level ConexaoSAT and cmd, and the Finally block closes
            ' ConexaoSAT even when the insert fails.
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If CriarLançamentosSAT Then
                Sql = "insert into PedidosSAT (contador, pedido, flag, nCFe, Valor) values (?, ?, ?, ?, ?)"
            Else
                Sql = "insert into PedidosSAT (pedido, flag, nCFe, Valor) values (?, ?, ?, ?)"
            End If
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            ' Parameters are positional, so they must follow the placeholder order, and contador
            ' comes first only when its column is in the insert.
            If CriarLançamentosSAT Then cmd.Parameters.AddWithValue("?", contadorSAT)
            cmd.Parameters.AddWithValue("?", pedido)
            cmd.Parameters.AddWithValue("?", "1")
            ' nCFe is digits 32 to 37 of the key after non-digits are removed, and a key shorter
            ' than 32 digits yields 0.
            cmd.Parameters.AddWithValue("?", CInt(Val(Mid(RetornaNúmero(ws_chave), 32, 6))))
            cmd.Parameters.AddWithValue("?", valor)
            ConexaoSAT.Open()
            cmd.ExecuteNonQuery()
            ' The counter advances only after a successful insert, so a failure reuses the same
            ' number next time.
            If CriarLançamentosSAT Then contadorSAT += 1
            ' If the insert throws, this update is skipped and the message box shows the error.
            Using cn As New OleDbConnection(ConnectionString)
                cmd = New OleDbCommand("update pedidos set cupom = '1', chave = ? where número = ?", cn)
                cmd.Parameters.AddWithValue("?", RetornaNúmero(ws_chave))
                cmd.Parameters.AddWithValue("?", pedido)
                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            MsgBox("Erro inserindo registro no SAT. " & ex.Message, MsgBoxStyle.Critical)
        Finally
            If ConexaoSAT IsNot Nothing AndAlso ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
        End Try
    End Sub

    Sub log(texto As String, arquivo As String)
        ' Adds one line, and creates the file if it is missing.
        File.AppendAllText(arquivo, texto & vbCrLf)
    End Sub
End Module
