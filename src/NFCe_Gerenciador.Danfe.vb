' Produces and archives the DANFE for the current note by driving an external component through
' files. Each step passes a command string with the request path PathEntNfe, polls once a second
' for a reply file at PathSaiNfe, then reads that reply with LerLinha. ImprimirDanfe requests the
' PDF and copies it into NFC-e\PDF. Unless printing is configured off, it then requests printing
' and calls CopiaXMLAutorizados, which archives the reply XML into a month folder only after
' VerificarXMLAutorizado accepts its protocol. CriarPDF is a separate PDF path that files into
' NFE\PDF by month. All methods share form-level state such as ws_chave, Modelo, Contador and the
' path settings, so ws_chave must name the current note before any of them runs.
Imports System.IO
Imports BllNFe
Imports System.Threading.Thread
Imports Caixa.Model

Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NomeArquivo and the request are built from ws_chave. The copied file name comes from Nomexml
    ''' with "xml" replaced by "pdf", so "123-nfe.xml" becomes "123-nfe.pdf".
    ''' </summary>
    Private Sub CriarPDF(ByVal Nomexml As String, ByVal chave As String)
        txtMensagens.Text = txtMensagens.Text & "Gerando PDF..." & vbCrLf
        Me.Show()
        log(Now & " - Gerando PDF. " & Err.Description, App_Path() & "LogPedidosServer.dat")

        '    caminho xml Nota a ser impressa
        NomeArquivo = PathResposta & "\" & ws_chave & "-nfe.xml"

        ' The command names the reply XML under PathResposta; the component's answer is awaited at
        ' PathSaiNfe below.
        MeuLog.log("NFE.ImprimirDanfePdf(" & NomeArquivo & ")", PathEntNfe)

        Sleep(2000)

        Contador = 0
        ' Allows up to 101 one-second waits, so roughly 100 seconds plus the fixed 2, 3 and 6
        ' second pauses around the loop, before the method goes on regardless.
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""

            Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do

        Loop

        Sleep(3000)

        LerLinha.LerLinhalog(PathSaiNfe)
        Sleep(6000)

        ''caminho onde o pdf será salvo
        Dim CaminhoArquivoSalvarPDF As String

        ' The month is zero-padded, so March gives "03-" followed by the four-digit year, one
        ' folder per month.
        CaminhoArquivoSalvarPDF = PastaSistema & "\NFE\PDF\" & Format(Month(Today), "00") & "-" & Year(Today) & "\" 'nomear de acordo com o mes/ano

        If Not Directory.Exists(CaminhoArquivoSalvarPDF) Then
            Directory.CreateDirectory(CaminhoArquivoSalvarPDF)
        End If

        Nomexml = Replace(Nomexml, "xml", "pdf")
        If File.Exists(PathPDF & "\" & Nomexml) Then

            ' An older file of the same name is deleted first so the month folder holds the newest
            ' PDF.
            If File.Exists(CaminhoArquivoSalvarPDF & "\" & Nomexml) Then
                File.Delete(CaminhoArquivoSalvarPDF & "\" & Nomexml)
            End If
            Try
                FileCopy(PathPDF & "\" & Nomexml, CaminhoArquivoSalvarPDF & Nomexml)
            Catch ex As Exception
                txtMensagens.Text = txtMensagens.Text & "Erro ao criar PDF..." & vbCrLf
            End Try

        Else

            MsgBox("PDF não encontrado em " & PathPDF, MsgBoxStyle.Information)
        End If


    End Sub
    Public Sub ImprimirDanfe()

        log(Now & " - Iniciando impressão da Nota " & ListadePedidos(0).número, App_Path() & "LOGCaixa.dat")
        Me.Cursor = Cursors.WaitCursor
        '    caminho xml Nota a ser impressa
        NomeArquivo = PathResposta & "\" & ws_chave & "-nfe.xml"

        LimparLog.log(PathSaiNfe)
        ' Model "55" sends the extended form of the PDF request with extra positional arguments;
        ' any other model sends the plain form.
        If Modelo = "55" Then

            Dim StrImpressoraCupom As String = Fu_le_Meuini("NotaFiscal", "ImpressoraCupom", 300).Trim
            Dim NumeroCupomVias As Integer = 1
            ' Val returns 0 for blank or non-numeric text, so the vias count stays 1 unless the
            ' setting holds a positive number; "2" gives 2 copies.
            If Val(Fu_le_Meuini("NotaFiscal", "CupomVias", 10).Trim) > 0 Then NumeroCupomVias = CInt(Val(Fu_le_Meuini("NotaFiscal", "cupomvias", 10).Trim))

            MeuLog.log("NFE.ImprimirDanfePDF(" & NomeArquivo & ",,,,1)", PathEntNfe)

        Else
            MeuLog.log("NFE.ImprimirDanfePDF(" & NomeArquivo & ")", PathEntNfe)
        End If


        ' Polls once a second and gives up after about 100 seconds without a reply file; the read
        ' below then reports the missing file.
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""

            Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do

        Loop


        Sleep(1000)

        LerLinha.LerLinhalog(PathSaiNfe)
        Me.Cursor = Cursors.Default
        Me.Refresh()

        Dim CaminhoArquivoSalvarPDF As String

        ' Unlike CriarPDF, this PDF folder has no month subfolder.
        CaminhoArquivoSalvarPDF = PastaSistema & "\NFC-e\PDF\"

        If Not Directory.Exists(CaminhoArquivoSalvarPDF) Then
            Directory.CreateDirectory(CaminhoArquivoSalvarPDF)
        End If


        ' The copy is attempted only if the component produced "<key>-nfe.pdf"; when that file is
        ' absent, nothing is reported.
        If Dir(PathPDF & "\" & ws_chave & "-nfe.pdf", FileAttribute.Normal) <> "" Then
            Try
                FileCopy(PathPDF & "\" & ws_chave & "-nfe.pdf", CaminhoArquivoSalvarPDF & ws_chave & "-nfe.pdf")
                log(Now & " - PDF copiado para pasta autorizados.", App_Path() & "LOGCaixa.dat")
            Catch ex As Exception
                txtMensagens.Text = txtMensagens.Text & " - PDF não copiado para pasta \NFC-e\PDF\" & vbCrLf
            End Try

        End If

        ' Only "N" (trimmed, any case) turns printing off. The authorized XML is archived either
        ' way: ProcessarNotaACBR copies it before calling this, and the copy below repeats it.
        If UCase(Trim(Fu_le_Meuini("Caixa", "ImprimirDanfe", 3))) <> "N" Then
            txtMensagens.Text = txtMensagens.Text & " - Imprimindo Danfe..." & vbCrLf
            log(Now & " - Imprimindo Danfe...", App_Path() & "LOGCaixa.dat")
            ' ws_ok and Contador are reset before the print request so a success flag or count
            ' left from the PDF step isn't carried over.
            ws_ok = False
            Contador = 0
            LimparLog.log(PathSaiNfe)
            If Modelo = "55" Then
                Dim StrImpressoraCupom As String = Fu_le_Meuini("NotaFiscal", "ImpressoraCupom", 300).Trim
                Dim NumeroCupomVias As Integer = 1
                If Val(Fu_le_Meuini("NotaFiscal", "CupomVias", 10).Trim) > 0 Then NumeroCupomVias = CInt(Val(Fu_le_Meuini("NotaFiscal", "cupomvias", 10).Trim))

                ' The printer name and copy count read from the NotaFiscal section are embedded as
                ' positional arguments in the model-55 print command.
                MeuLog.log("NFE.ImprimirDanfe(" & PathResposta & "\" & ws_chave & "-nfe.xml," & StrImpressoraCupom & "," & NumeroCupomVias & ",,,,,1)", PathEntNfe)
            Else
                MeuLog.log("NFE.ImprimirDanfe(" & PathResposta & "\" & ws_chave & "-nfe.xml)", PathEntNfe)
            End If

            Sleep(2000)
            Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                Sleep(1000)
                Contador = Contador + 1
                If Contador > 100 Then Exit Do
            Loop


            Sleep(1000)


            LerLinha.LerLinhalog(PathSaiNfe)
            If ws_ok Then
                log(Now & " - Danfe Impresso.", App_Path() & "LOGCaixa.dat")
            End If
            LimparLog.log(PathSaiNfe)

            Me.Refresh()
            CopiaXMLAutorizados()

            Me.Cursor = Cursors.Default

        End If
    End Sub
    ''' <summary>
    ''' The authorization check runs only when the reply XML exists. A missing file goes on to the
    ''' copy, whose failure is caught and reported in txtMensagens and the log.
    ''' </summary>
    Public Sub CopiaXMLAutorizados()
        Me.Cursor = Cursors.WaitCursor
        Dim nfeCancelamento As New NFe()
        Dim Nomexml As String = ws_chave & "-nfe.xml"
        'verifica o arquivos no diretório de saida
        Try
            If File.Exists(PathResposta & "\" & Nomexml) Then
                If Not VerificarXMLAutorizado(PathResposta & "\" & Nomexml) Then
                    MsgBox("Arquivo XML não autorizado, não copiado para pasta Autorizadas:  " & PathResposta & "\" & Nomexml)
                    txtMensagens.Text = txtMensagens.Text & " - Arquivo XML não autorizado, não copiado para pasta Autorizadas: " & PathResposta & "\" & Nomexml & vbCrLf
                    log(Now & " - Arquivo XML não autorizado, não copiado para pasta Autorizadas: " & PathResposta & "\" & Nomexml, App_Path() & "LOGCaixa.dat")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MsgBox("Erro Localizando Arquivo XML:  " & PathResposta & "\" & Nomexml & " " & Err.Description)
            Exit Sub
        End Try


        txtMensagens.Text = txtMensagens.Text & " - Copiando XML Autorizado: " & vbCrLf
        log(Now & " - Copiando XML Autorizado. ", App_Path() & "LOGCaixa.dat")

        Dim PathXMLautorizados As String = ""

        PathXMLautorizados = PastaSistema & "\NFC-e\Xml\" & Format(Month(Today), "00") & "-" & Year(Today) & "\" 'nomear de acordo com o mes/ano

        If Not Directory.Exists(PathXMLautorizados) Then
            Directory.CreateDirectory(PathXMLautorizados)
        End If

        Try

            If File.Exists(PathXMLautorizados & "\" & Nomexml) Then
                File.Delete(PathXMLautorizados & "\" & Nomexml)
            End If

            ' The target folder already ends with a backslash, so the file name is appended
            ' directly.
            FileCopy(PathResposta & "\" & Nomexml, PathXMLautorizados & Nomexml)
            txtMensagens.Text = txtMensagens.Text & " - Arquivo XML Copiado para a pasta Enviadas." & vbCrLf
            log(Now & " - Arquivo XML Copiado para a pasta Enviadas.", App_Path() & "LOGCaixa.dat")
        Catch ex As Exception
            txtMensagens.Text = txtMensagens.Text & Now() & " - Erro Durante Envio do XML para Pasta Enviadas: " & Err.Description & vbCrLf
            log(Now & " - Erro Durante Envio do XML para Pasta Enviadas. " & Err.Description, App_Path() & "LOGCaixa.dat")
        End Try

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Treats the XML as authorized unless both the reason text and the status code differ from the
    ''' authorized values; status "100" with any reason text returns True. Load errors show a
    ''' message and return False.
    ''' </summary>
    Public Function VerificarXMLAutorizado(Path As String)

        Dim NotaXml As New NFe
        'verifica o arquivos no diretório de saida
        Try
            If File.Exists(Path) Then
                NotaXml.LoadXml(Path)
                If NotaXml.infProtNFe.xMotivo <> "Autorizado o uso da NF-e" And NotaXml.infProtNFe.sCtat <> "100" Then
                    Return False
                End If

                Return True
            Else
                MsgBox("Arquivo não encontrado em: " & Path, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox("Erro Localizando Arquivo XML: " & Path & " " & Err.Description)
            Return False
        End Try
    End Function
    Private Sub txtMensagens_TextChanged(sender As Object, e As EventArgs) Handles txtMensagens.TextChanged
        If Trim(txtMensagens.Text) = "" Then Exit Sub
        ' Empty text is skipped, which also avoids setting SelectionStart to -1. Otherwise the
        ' caret moves to the last character and the box scrolls there, so the newest message stays
        ' visible.
        txtMensagens.SelectionStart = txtMensagens.Text.Length - 1
        txtMensagens.Focus()
        txtMensagens.ScrollToCaret()
        Me.Show()
    End Sub
End Class
