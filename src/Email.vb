Imports System.Net.Mail

Public Class Email

    Dim ws_erro As Integer
    Public ws_anexoEmail As System.Net.Mail.Attachment
    Public Mailmsg As New MailMessage


    ''' <summary>
    ''' Mailmsg is a field, disposed with its attachment once the send is tried, so callers make a
    ''' new Email for each message. An empty subject returns before anything is added.
    ''' </summary>
    Public Function EnviaEmail(ByVal Destino As String, ByVal Assunto As String, ByVal Mensagem As String,
                               ByVal Anexo As String, ByVal AnexoPDF As String, ByVal Docto As String)
        Dim SmtpMail As SmtpClient
        ws_erro = 0
        Dim Smtps As String = "smtplw.com.br"
        Dim Remetente As String = "sistema@loja.example"

        If Assunto = "" Then
            MsgBox("Informe o assunto do email ...!!!", vbInformation, "Envia Email")
            Exit Function
        End If


        ' Destino is parsed outside the Try, so an invalid address throws to the caller and does
        ' not show the error box.
        Mailmsg.To.Add(New MailAddress(Destino))
        Mailmsg.Bcc.Add(New MailAddress("sistema@loja.example"))

        Mailmsg.From = New MailAddress(Remetente)
        'Criar um email no formato html - otional
        Mailmsg.IsBodyHtml = True
        'Assunto da mensagem
        Mailmsg.Subject = Assunto
        ' An empty AnexoPDF sends without an attachment, but Nothing would throw here, outside the
        ' Try.
        If AnexoPDF.Length > 0 Then
            Mailmsg.Attachments.Add(New System.Net.Mail.Attachment(AnexoPDF))
        End If


        'A mensagem a ser enviada
        Mailmsg.Body = Mensagem

        Try
            SmtpMail = New SmtpClient(Smtps)
            SmtpMail.Credentials = New System.Net.NetworkCredential("SMTP_USER", "SMTP_PASSWORD")
            SmtpMail.EnableSsl = True
            SmtpMail.Port = 587
            ' Timeout is in milliseconds: 600000 = 10 minutes.
            SmtpMail.Timeout = 600000
            SmtpMail.Send(Mailmsg)
        Catch ex As Exception
            MsgBox("Erro Durante Envio de Email. " & Err.Description, MsgBoxStyle.Critical)
            ws_erro = 1
        Finally
            ' The success box appears only when Send did not throw.
            If ws_erro = 0 Then
                MsgBox("E-mail Enviado Com Sucesso", vbInformation)
            End If
            Mailmsg.Dispose()
        End Try

    End Function
End Class
