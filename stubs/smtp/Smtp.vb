' Stands in for the SMTP server Email.vb sends through (smtplw.com.br, port 587): STARTTLS, any AUTH, each message kept as a .eml file.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates

Module Smtp
    Const Host As String = "smtplw.com.br"

    ' Arguments: [folder for the .eml files, default Recebidos beside the program] [port, default 587].
    Sub Main(args As String())
        Dim pasta = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Recebidos")), porta = If(args.Length > 1, CInt(args(1)), 587)
        ' One certificate per user (~/.config/smtp-caixa), whichever copy of the stand-in runs.
        Dim dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "smtp-caixa")
        Directory.CreateDirectory(pasta)
        Directory.CreateDirectory(dir)
        If Not File.Exists(Path.Combine(dir, "smtp.pfx")) Then
            ' First run: a self-signed certificate for the host; smtp.crt is what the machine must trust.
            Openssl("req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=" & Host & " -addext subjectAltName=DNS:" & Host & " -keyout smtp.key -out smtp.crt", dir)
            Openssl("pkcs12 -export -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 -passout pass:smtp -inkey smtp.key -in smtp.crt -out smtp.pfx", dir)
        End If
        Dim cert As New X509Certificate2(Path.Combine(dir, "smtp.pfx"), "smtp")
        Dim l As New TcpListener(IPAddress.Any, porta)
        l.Start()
        Console.WriteLine("SMTP em " & porta & ", mensagens em " & pasta)
        Do
            Dim c = l.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Atender(c, cert, pasta))
        Loop
    End Sub

    Sub Openssl(a As String, dir As String)
        Using p = Process.Start(New ProcessStartInfo("openssl", a) With {.WorkingDirectory = dir, .UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    Sub Atender(c As TcpClient, cert As X509Certificate2, pasta As String)
        Try
            Using c
                Dim s As Stream = c.GetStream, r As StreamReader = Nothing, w As StreamWriter = Nothing
                Dim abrir = Sub()
                                r = New StreamReader(s)
                                w = New StreamWriter(s) With {.AutoFlush = True, .NewLine = vbCrLf}
                            End Sub
                abrir()
                w.WriteLine("220 " & Host & " ESMTP")
                Dim de = "", para As New List(Of String)
                Do
                    Dim l = r.ReadLine
                    If l Is Nothing Then Exit Do
                    Dim cmd = l.ToUpper
                    If cmd.StartsWith("EHLO") Then
                        w.Write("250-" & Host & vbCrLf & If(TypeOf s Is SslStream, "", "250-STARTTLS" & vbCrLf) & "250 AUTH LOGIN PLAIN" & vbCrLf)
                    ElseIf cmd = "STARTTLS" Then
                        w.WriteLine("220 Pronto para TLS")
                        Dim ssl As New SslStream(s)
                        ssl.AuthenticateAsServer(cert)
                        s = ssl
                        abrir()
                    ElseIf cmd.StartsWith("AUTH LOGIN") Then
                        If cmd = "AUTH LOGIN" Then w.WriteLine("334 VXNlcm5hbWU6") : r.ReadLine()
                        w.WriteLine("334 UGFzc3dvcmQ6") : r.ReadLine()
                        w.WriteLine("235 Autenticado")
                    ElseIf cmd.StartsWith("AUTH PLAIN") Then
                        If cmd = "AUTH PLAIN" Then w.WriteLine("334 ") : r.ReadLine()
                        w.WriteLine("235 Autenticado")
                    ElseIf cmd.StartsWith("MAIL FROM:") Then
                        de = l.Substring(10).Trim
                        para.Clear()
                        w.WriteLine("250 OK")
                    ElseIf cmd.StartsWith("RCPT TO:") Then
                        para.Add(l.Substring(8).Trim)
                        w.WriteLine("250 OK")
                    ElseIf cmd = "DATA" Then
                        w.WriteLine("354 Termine com <CRLF>.<CRLF>")
                        Dim m As New Text.StringBuilder("X-Envelope-From: " & de & vbCrLf & "X-Envelope-To: " & String.Join(", ", para) & vbCrLf)
                        Do
                            l = r.ReadLine
                            If l Is Nothing OrElse l = "." Then Exit Do
                            m.Append(If(l.StartsWith("."), l.Substring(1), l) & vbCrLf)
                        Loop
                        File.WriteAllText(Path.Combine(pasta, Now.ToString("yyyyMMdd-HHmmss-fffffff") & ".eml"), m.ToString)
                        w.WriteLine("250 OK")
                    ElseIf cmd = "QUIT" Then
                        w.WriteLine("221 Até logo")
                        Exit Do
                    Else
                        ' Any command not handled above gets 250 OK, where an RFC 5321 server
                        ' answers 500 or 502 to a command it does not recognise.
                        w.WriteLine("250 OK")
                    End If
                Loop
            End Using
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        End Try
    End Sub
End Module
