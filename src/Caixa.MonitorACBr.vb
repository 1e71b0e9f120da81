' Issues an electronic invoice for a stored invoice number and drives a separate monitor program
' through text files. ProcessarNota finds the invoice, then builds, signs, validates and sends the
' XML. It writes the returned status to the fatura and pedidos tables, then copies the authorized
' XML and asks the monitor to print it. Verificar_ACBR must run first, because it resolves
' PathAcBrNfeMonitor and sets PathSaiNfe, PathEntNfe and ArquivoIniACBR, which every later routine
' reads. Each monitor exchange calls LimparLog on the reply file, writes a command with MeuLog,
' polls once a second until the reply file exists, reads it, and then checks the shared ws_ok and
' Xmotivo.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Data.OleDb
Imports Caixa.UI
Imports Caixa.Model
Imports Caixa.BLL
Imports Caixa.DAL
Imports BllNFe
Imports WallegNFe
Imports WallegNFe.Nota
Imports WallegNFe.BuscaNota
Imports WallegNFe.BuscaNota.Protocolo
Imports WallegNFe.BuscaNota.Status
Imports WallegNFe.BuscaNota.Ambiente
Imports WallegNFe.BuscaNota.AutorizacaoNFe
Imports WallegNFe.BuscaNota.Validacao
Imports WallegNFe.BuscaNota.Assinatura
Imports WallegNFe.BuscaNota.AutorizacaoNFe.AtualizaXMLAutorizado
Imports WallegNFe.BuscaNota.AutorizacaoNFe.Autorizacao
Imports WallegNFe.Retorno
Imports WallegNFe.BuscaNota.NFeValidacoes
Imports System.Security.Cryptography.X509Certificates
Imports Caixa.DalTextos
Imports MessagingToolkit.QRCode.Codec.Util

Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the invoice number as text, looks it up under the current Modelo, and runs the full
    ''' build, sign, send, record and print sequence on the UI thread.
    ''' </summary>
    Public Sub ProcessarNota(ws_Nota As String)
        Dim xFatura As New BLL.Fatura
        Dim RegFatura As Model.Fatura

        ' A missing invoice only shows a message, and the method stops before any cursor or
        ' connection change.
        RegFatura = xFatura.ConsultarFaturaPorNúmero(ws_Nota, Modelo)
        If RegFatura Is Nothing Then
            MsgBox("Nota Fiscal Não Encontrada.")
            Exit Sub
        End If

        ' Status "100" counts as already authorized, so nothing is resent. Answering No to the
        ' reprint question falls through to the end of the method and does nothing.
        If RegFatura.Status = "100" Then
            MsgBox("Atenção, Esta NFe, Já Esta Autorizada, Chave: " + RegFatura.Chave)
            If (MsgBox("Deseja Reimprimir ?", vbYesNo + vbQuestion)) = vbNo Then
            Else
                ImprimirDanfeACBR(RegFatura.Chave)
                Exit Sub
            End If
        Else
            ' The wait cursor is restored on each later exit: the validation stop, the rejection
            ' path and the end.
            Me.Cursor = Cursors.WaitCursor

            Dim c As X509Certificate2
            Dim bus As New Certificado.Certificado()
            ' The signing certificate is chosen by the serial in [NotaFiscal] SerialCert, read
            ' through a 300-character buffer.
            c = bus.buscaPorSerial(Util.Fu_le_Meuini(ArquivoIni, "NotaFiscal", "SerialCert", 300))
            bllXmlNota = New MontarNota(App_Path)
            ' The invoice number is padded to eight digits, so "123" becomes "00000123".
            ' Integer.Parse throws on non-numeric text. The returned access key names the XML file
            ' opened below.
            Dim acessachave As String = bllXmlNota.CriaXmlNfe(Format(Integer.Parse(ws_Nota), "00000000")) 'importante
            RegFatura.Chave = acessachave
            Dim assinar As New AssinarNota()

            ' The XML is expected at App_Path\NFE\<key>-nfe.xml, the name built from the key
            ' CriaXmlNfe just returned.
            Dim notaFiscal As New Nota(App_Path() + "\NFE\" + acessachave + "-nfe.xml")
            notaFiscal.NotaId = acessachave
            ' Signing uses the certificate plus the CSC and idCSC values from the [NFC] section.
            notaFiscal = assinar.assinaNota(notaFiscal, c, Util.Fu_le_Meuini(ArquivoIni, "NFC", "CSC", 100), Util.Fu_le_Meuini(ArquivoIni, "NFC", "idCSC", 100))
            Dim validador As New ValidarNota
            ' When validarNota returns True the method stops here with the cursor restored, and
            ' nothing is sent.
            If validador.validarNota(notaFiscal, App_Path & "\NFeSchemas\3.1.0\nfe_v3.10.xsd") Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Dim retEnvio As New RetEnvioNota

            ' env is Homologacao only when [NotaFiscal] Homologacao trims to exactly "S".
            ' Lowercase "s", blank or any other value selects Producao.
            Dim env As TipoAmbiente
            Dim atualizaXml As New AtualizaXMLAutorizado

            'Homologacao
            If Fu_le_Meuini("NotaFiscal", "Homologacao", 3).Trim = "S" Then
                env = TipoAmbiente.Homologacao
            Else
                env = TipoAmbiente.Producao
            End If

            Dim envia As New EnviarNota
            ' The first call submits the signed note and returns a receipt. The second call uses
            ' prot.Recibo to fetch the processing result, so their order is fixed.
            Dim prot As Retorno.Recepcao = envia.Enviar(notaFiscal, ws_Nota, "33", "3.10", c, env)
            Dim ret As Retorno.RetRecepcao = retEnvio.Enviar(prot.Recibo, "33", "3.10", c, env, notaFiscal)

            ' Only status "100" continues to the database, copy and print steps. Before that, the
            ' XML is updated with the return data and saved as authorized.
            If ret.Status = "100" Then
                notaFiscal.ConteudoXml = atualizaXml.atualizaXMLAutorizado(notaFiscal, "3.10", ret)
                atualizaXml.salvarNotaAutorizada(notaFiscal)
                MsgBox(ret.Motivo, MsgBoxStyle.Information)
                RegFatura.Chave = acessachave
                RegFatura.Motivo = ret.Motivo
                RegFatura.Protocolo = ret.nProt
                RegFatura.Recibo = ret.Recibo
                ' When the return carries no receipt, the protocol number is stored in its place
                ' so the Recibo column is not left empty.
                If RegFatura.Recibo Is Nothing Then
                    RegFatura.Recibo = ret.nProt
                End If
                RegFatura.Status = ret.Status

            Else
                ' On any other status the return data is set on RegFatura but the method exits
                ' before the update below, so this path writes nothing to the tables.
                RegFatura.Chave = acessachave
                RegFatura.Motivo = ret.Motivo
                RegFatura.Protocolo = ret.nProt
                RegFatura.Recibo = ret.Recibo
                If RegFatura.Recibo Is Nothing Then
                    RegFatura.Recibo = ret.nProt
                End If
                RegFatura.Status = ret.Status
                MsgBox(ret.Motivo, MsgBoxStyle.Information)
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Me.Cursor = Cursors.Default

            'Update no Banco
            Conexao = New OleDbConnection(ConnectionString)
            ' A new connection is created on every call, so it is always closed at this point and
            ' is opened here.
            If Conexao.State = ConnectionState.Closed Then
                Conexao.Open()
            End If

            Try
                ' OleDb binds "?" placeholders by position, not by name, so the AddWithValue calls
                ' must stay in placeholder order with número last.
                MySql = " update fatura set chave =?,Recibo=?,Motivo=?,Protocolo=?,Status=? where número =?"
                cmd = New OleDbCommand(MySql, Conexao)
                ' If(x, "") stores an empty string instead of Nothing for each missing return
                ' field.
                cmd.Parameters.AddWithValue("@chave", If(RegFatura.Chave, ""))
                cmd.Parameters.AddWithValue("@recibo", If(RegFatura.Recibo, ""))
                cmd.Parameters.AddWithValue("@motivo", If(RegFatura.Motivo, ""))
                cmd.Parameters.AddWithValue("@protocolo", If(RegFatura.Protocolo, ""))
                cmd.Parameters.AddWithValue("@status", If(RegFatura.Status, ""))
                cmd.Parameters.AddWithValue("@numero", ws_Nota)
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                ' A failed fatura update is only reported. Execution still goes on to the pedidos
                ' update, copy and print.
                MsgBox(" Erro Atualizando Informações em Fatura: " & Err.Description)
            End Try

            'pega o pedido para atulizar todos os envolvidos
            Try
                ' The connection is still open unless the first block failed before opening it, so
                ' it is reopened only when closed.
                If Conexao.State = ConnectionState.Closed Then
                    Conexao.Open()
                End If

                ' Marks the order linked to this invoice as status '1', stamps it with the
                ' cash-register date as a short date string, and stores the invoice number in
                ' comanda.
                Sql = "update pedidos set status = '1',data=?,comanda=? where número = ?"
                cmd = New OleDbCommand(Sql, Conexao)
                cmd.Parameters.AddWithValue("@data", FormatDateTime(DataDoCaixa.Value, DateFormat.ShortDate))
                cmd.Parameters.AddWithValue("@comanda", If(RegFatura.Número, ""))
                cmd.Parameters.AddWithValue("@numero", RegFatura.Pedido)
                cmd.ExecuteNonQuery()
                ' The connection is closed here on success or in the Catch below, so it is not
                ' left open after either path.
                If Conexao.State = ConnectionState.Open Then
                    Conexao.Close()
                End If

            Catch ex As Exception
                MsgBox("Erro Mudando Status. " & ex.Message)
                Conexao.Close()

            End Try

            '' Copiar arquivo para nfe
            CopiaXMLAutorizados(RegFatura.Chave)
            ' The print command points the monitor at the copy in RespostasDanfe\Autorizadas, so
            ' the copy just above must run first. Both build that folder from PathAcBrNfeMonitor,
            ' the monitor folder that Verificar_ACBR resolved.
            ImprimirDanfeACBR(RegFatura.Chave)

            ' This confirmation appears after printing, even if one of the table updates above
            ' failed.
            MsgBox("Operação Concluída. ", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the monitor folder from [caixa], then [NotaFiscal], then C:\ACBrMonitor. It starts
    ''' the monitor if needed, sets the shared paths, and confirms through file handshakes that the
    ''' monitor answers and the certificate matches the company.
    ''' </summary>
    Sub Verificar_ACBR()
        If Fu_le_Meuini("caixa", "PathAcBrNfeMonitor", 200).Trim <> "" Then
            PathAcBrNfeMonitor = Fu_le_Meuini("caixa", "PathAcBrNfeMonitor", 200)
        Else
            PathAcBrNfeMonitor = Fu_le_Meuini("NotaFiscal", "PathAcBrNfeMonitor", 200)
        End If
        If Trim(PathAcBrNfeMonitor) = "" Then
            PathAcBrNfeMonitor = "C:\ACBrMonitor"
        End If
        ' Dir returns an empty string when no file matches, so a folder without ACBrMonitor.exe
        ' ends the check before any shared path is set.
        If Dir(PathAcBrNfeMonitor & "\ACBrMonitor.exe") = "" Then
            MsgBox("Pasta " & PathAcBrNfeMonitor & " Não Encontrada, Verificar PathAcBrNfeMonitor no Estoque.ini [NotaFiscal] ", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A folder found in [NotaFiscal] or by default is written to [caixa], so later runs take
        ' the first branch.
        If Fu_le_Meuini("caixa", "PathAcBrNfeMonitor", 200).Trim = "" Then
            WritePrivateProfileString("caixa", "PathAcBrNfeMonitor", PathAcBrNfeMonitor, ArquivoIni)
        End If
        Me.Cursor = Cursors.WaitCursor

        'Verifica se existe o ACBr Monitor se não tiver inicia.
        ws_erro = 1
        ' ws_erro works as a flag: it starts at 1 and drops to 0 when any ACBrMonitor process is
        ' running.
        For Each P As Process In Process.GetProcessesByName("ACBrMonitor")
            ws_erro = 0
        Next
        If ws_erro = 1 Then
            If Dir(PathAcBrNfeMonitor & "\ACBrMonitor.exe") <> "" Then
                ' Shell with Wait set to False returns at once. Whether the monitor is ready is
                ' learned later from the "NFE.ativo" handshake.
                Shell(PathAcBrNfeMonitor & "\ACBrMonitor.exe", AppWinStyle.MinimizedFocus, False)
            Else
                Me.Cursor = Cursors.Default
                MsgBox("Atenção! Monitor de NFe Não Encontrado em : " & PathAcBrNfeMonitor & "\ACBrMonitor.exe, Entrar em Contato com o Suporte.")
            End If
        End If

        ArquivoIniACBR = PathAcBrNfeMonitor & "\ACBrMonitor.ini"
        If Dir(PathAcBrNfeMonitor & "\ACBrMonitor.ini") = "" Then
            Me.Cursor = Cursors.Default
            MsgBox("Atenção! Arquivo INI do ACBR, Não Encontrado, Verificar PathAcBrNfeMonitor no Estoque.ini[NotFiscal]", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ArquivoIniACBR = PathAcBrNfeMonitor & "\ACBrMonitor.ini"
        PathSaiNfe = PathAcBrNfeMonitor & "\SAI.txt"
        PathEntNfe = PathAcBrNfeMonitor & "\ENT.txt"
        PathLog = PathAcBrNfeMonitor & "\LOG.TXT"
        PathLogs = PathAcBrNfeMonitor & "\RespostasDanfe"
        ' PathCFe is read from the monitor's own ini, so it relies on ArquivoIniACBR being set
        ' above.
        PathCFe = Fu_le_MeuiniACBR("SAT", "PathCFe", 200)
        pathAcbrMonitor = PathAcBrNfeMonitor
        ws_pathCfe = PathCFe

        ' The activity handshake allows about 100 seconds: the loop gives up when Contador reaches
        ' 101 after 101 one-second sleeps.
        Contador = 0
        ws_função = "Ativo"
        LimparLog.log(PathSaiNfe)
        MeuLog.log("NFE.ativo", PathEntNfe)

        While Dir(PathSaiNfe) = ""
            System.Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then
                Me.Cursor = Cursors.Default
                MsgBox("- Monitor ACBR Não esta Ativo " & vbNewLine)
                Exit While
            End If
        End While
        System.Threading.Thread.Sleep(1000)

        ' The reply is read even after a timeout, and ws_ok alone decides whether the "not active"
        ' message appears.
        LerLog.log(ws_nota, PathSaiNfe)
        If ws_ok = False Then
            MsgBox("- *** Monitor ACBR Não esta Ativo ***")
        End If
        Contador = 0

        ' Certificate and CNPJ checks run only when NFCeAtivo is True.
        If NFCeAtivo = True Then
            'Verifica se o certificado Digita esta instalado e se o cgc confere'
            ws_ok = False
            ws_função = "Certificado"
            LimparLog.log(PathSaiNfe)
            MeuLog.log("NFE.CertificadoDataVencimento", PathEntNfe)

            ws_erro = 0
            While Dir(PathSaiNfe) = ""
                System.Threading.Thread.Sleep(1000)
                Contador = Contador + 1

                ' This wait is shorter: it gives up after 11 one-second sleeps, about 11 seconds.
                If Contador > 10 Then
                    MsgBox("*** Erro na Leitura do Certificado *** " & Xmotivo, MsgBoxStyle.Critical)
                    ws_ok = False
                    Exit While
                End If
            End While
            System.Threading.Thread.Sleep(1000)

            LerLog.log(ws_nota, PathSaiNfe)
            ' On success Xmotivo holds the expiry reply, which is appended to the form title after
            ' 20 spaces and also shown in a message.
            If ws_ok = True Then
                Text = Text & Space(20) & " *** Validade do Certificado: " & Xmotivo & " ***"
                MsgBox("*** Validade do Certificado: " & Xmotivo & " ***", MsgBoxStyle.Critical)

                'Verificar CNPJ
                ws_função = "CNPJ"
                LimparLog.log(PathSaiNfe)
                MeuLog.log("NFe.CNPJCertificado", PathEntNfe)
                ' Like the certificate query, this wait gives up after about 10 seconds.
                Contador = 0
                While Dir(PathSaiNfe) = ""
                    System.Threading.Thread.Sleep(1000)
                    Contador = Contador + 1
                    If Contador > 10 Then
                        ws_ok = False
                        Exit While
                    End If
                End While

                LerLog.log(ws_nota, PathSaiNfe)
                If ws_ok = True Then
                    ' The certificate CNPJ is compared with the company cgc after punctuation is
                    ' stripped, so "12.345.678/0001-90" must match "12345678000190". A CNPJ
                    ' timeout leaves ws_ok False, which skips this comparison without a message.
                    If Xmotivo <> EliminaPontoseBarras(Empresas.cgc) Then
                        MsgBox("Atenção! CNPJ do certificado: " & Xmotivo & " , difere do cadastro da empresa: " & Empresas.cgc, MsgBoxStyle.Critical)
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
            Else
                MsgBox(" Erro Verificando Validade do Certificado..." & Xmotivo, MsgBoxStyle.Critical)
                MsgBox("Verique se o Certificado esta conectado no Computador.", MsgBoxStyle.Critical)
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends three SAT commands in a fixed order: Inicializar, ConsultarSAT and an optional
    ''' ConsultarStatusOperacional. Replies are read with LerLogACBR instead of LerLog, and the wait
    ''' cursor is not changed here.
    ''' </summary>
    Function VerificarSAT_ACBR()
        'Inicializa o SAT'
        ws_função = "Inicializar"
        LimparLog.log(PathSaiNfe)
        MeuLog.log("SAT.Inicializar", PathEntNfe)

        ' Each SAT wait gives up after about 10 seconds, as the certificate query does, and counts
        ' as a failed reply.
        Contador = 0
        While Dir(PathSaiNfe) = ""
            System.Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 10 Then
                ws_ok = False
                Exit While
            End If
        End While
        System.Threading.Thread.Sleep(1000)

        LerLogACBR.log(ws_nota, PathSaiNfe)
        If ws_ok = False Then
            MsgBox("*** ACBrSAT não foi inicializado corretamente ***", MsgBoxStyle.Critical)
        End If
        LimparLog.log(PathSaiNfe)

        'Consulta o SAT'
        ws_função = "Inicializar"
        LimparLog.log(PathSaiNfe)
        MeuLog.log("SAT.ConsultarSAT", PathEntNfe)
        Contador = 0
        While Dir(PathSaiNfe) = ""
            System.Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 10 Then
                ws_ok = False
                Exit While
            End If
        End While
        System.Threading.Thread.Sleep(1000)

        LerLogACBR.log(ws_nota, PathSaiNfe)
        If ws_ok = False Then
            MsgBox(Xmotivo, MsgBoxStyle.Critical)
        End If
        LimparLog.log(PathSaiNfe)

        'Verifica se o SAT esta operacional'

        If Fu_le_Meuini("caixa", "VerificarStatusOperacional", 3).Trim.ToUpper <> "N" Then
            ' ValidadeCertificado is preset to True, so the message below appears only if reading
            ' the reply clears it.
            ValidadeCertificado = True
            ws_função = "StatusOperacional"
            LimparLog.log(PathSaiNfe)
            MeuLog.log("SAT.ConsultarStatusOperacional", PathEntNfe)

            Contador = 0
            While Dir(PathSaiNfe) = ""
                System.Threading.Thread.Sleep(1000)
                Contador = Contador + 1
                If Contador > 10 Then
                    ws_ok = False
                    Exit While
                End If
            End While
            System.Threading.Thread.Sleep(1000)

            LerLogACBR.log(ws_nota, PathSaiNfe)
            If ws_ok = False Then
                MsgBox("Erro: " & Xmotivo, MsgBoxStyle.Critical)
            End If

            If ValidadeCertificado = False Then
                MsgBox(Xmotivo, MsgBoxStyle.Critical)
            End If
            LimparLog.log(PathSaiNfe)
        End If

        LimparLog.log(PathSaiNfe)
        ' The reply file is passed to LimparLog once more, then the monitor's logs folder goes to
        ' DeletarArquivosAntigos with the "*.*" pattern.
        DeletarArquivosAntigos(PathAcBrNfeMonitor & "\logs", "*.*")
    End Function

    ''' <summary>
    ''' Reads a key from the monitor's ini (ArquivoIniACBR), not the application's. Values longer
    ''' than VL_Size - 1 characters are cut off.
    ''' </summary>
    Function Fu_le_MeuiniACBR(ByVal VL_Sec As String, ByVal VL_Key As String, ByVal VL_Size As Integer) As String
        On Error GoTo Err_Fu_le_MeuiniACBR
        Dim VL_Default As String
        Dim VL_triStr As String
        Dim VL_Len As Integer
        VL_Default = ""
        ' The buffer is filled with spaces. After the API call it holds the value, a null
        ' terminator and leftover spaces. Trim drops the trailing spaces and Replace removes the
        ' null.
        VL_triStr = Space(VL_Size)
        VL_Len = Len(VL_triStr)

        GetPrivateProfileString(VL_Sec, VL_Key, VL_Default, VL_triStr, VL_Len, ArquivoIniACBR)
        VL_triStr = VL_triStr.Trim.Replace(vbNullChar, "")
        Fu_le_MeuiniACBR = VL_triStr
        Exit Function

Err_Fu_le_MeuiniACBR:
        ' On any error the result becomes the empty default, and Resume Next continues at the
        ' statement after the one that failed.
        Fu_le_MeuiniACBR = VL_Default
        Resume Next

    End Function

    ''' <summary>
    ''' Copies the signed XML to the local autorizadas folder and to the monitor's
    ''' RespostasDanfe\Autorizadas folder. Nothing happens if the source file is missing. Windows
    ''' paths ignore case, so "\NFe" and "\nfe" name the same folder.
    ''' </summary>
    Private Sub CopiaXMLAutorizados(chave As String)
        Dim arquivo As String = chave + "-nfe.xml"
        If System.IO.File.Exists(App_Path() & "\NFe" & "\" & arquivo) Then
            FileCopy(App_Path() + "\Nfe\" + arquivo, App_Path() & "\nfe\NFCe\xml\autorizadas\" & arquivo)
            ' The destination is under the monitor folder that Verificar_ACBR resolved.
            FileCopy(App_Path() & "\nfe\" & arquivo, PathAcBrNfeMonitor.Trim + "\respostasdanfe\Autorizadas\" + arquivo)
        End If
    End Sub

    ''' <summary>
    ''' Asks the monitor to print from its Autorizadas copy of the XML, then blocks the UI thread
    ''' until the reply file appears or about 100 seconds pass.
    ''' </summary>
    Public Sub ImprimirDanfeACBR(chave As String)
        Me.Cursor = Cursors.WaitCursor
        ws_função = "Imprimir"
        ' Refresh draws the wait cursor before the blocking loop starts.
        Me.Refresh()
        Contador = 0
        LimparLog.log(PathSaiNfe)
        MeuLog.log("NFE.ImprimirDanfe(" + PathAcBrNfeMonitor.Trim + "\RespostasDanfe\Autorizadas\" + chave + "-nfe.xml)", PathEntNfe)
        While Dir(PathSaiNfe) = ""
            System.Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            ' A timeout ends the wait without a message, and the reply reader is still called with
            ' the key in place of ws_nota.
            If Contador > 100 Then
                Exit While
            End If
        End While
        System.Threading.Thread.Sleep(1000)

        LerLog.log(chave, PathSaiNfe)
        Me.Cursor = Cursors.Default
    End Sub

End Class
