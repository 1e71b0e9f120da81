' Reads a result log line by line and sets shared values by the mode in ws_função: ws_ok tells
' whether an "OK" line was found, and Xmotivo, Chave or WS_Opção get text cut from fixed
' positions. Callers set ws_função before calling log and read those values after it returns.
Imports System.IO

Public Class LerLog
    Shared Sub log(msg As String, nomearquivo As String)
        If File.Exists(nomearquivo) <> False Then

            Dim objreader As New StreamReader(nomearquivo)

            Do While objreader.EndOfStream = False

                Dim str As String

                ' A line without "OK" sets ws_ok False and the next line is tried, so any later
                ' "OK" line still wins.
                If ws_função = "Ativo" Then
                    str = objreader.ReadLine
                    If InStr(str, "OK") <> 0 Then
                        ws_ok = True
                        objreader.Close()
                        Exit Sub
                    Else
                        ws_ok = False
                    End If
                End If

                If ws_função = "Inutilização" Then
                    str = objreader.ReadLine
                    If InStr(str, "OK") <> 0 Then
                        ws_ok = True
                        ' Mid from position 5 to the end drops the first four characters of the OK
                        ' line.
                        Xmotivo = Mid(str, 5, str.Length)
                        Do
                            ' Reads on for the line holding "NomeArquivo"; from position 13, Chave
                            ' skips those 11 letters and one more character.
                            str = objreader.ReadLine
                            If InStr(str, "NomeArquivo") <> 0 Then
                                Chave = Mid(str, 13, str.Length)
                                objreader.Close()
                                Exit Sub
                            End If
                        Loop While objreader.EndOfStream = False

                        objreader.Close()
                        Exit Sub
                    Else
                        ws_ok = False
                    End If


                End If

                If ws_função = "CNPJ" Then
                    str = objreader.ReadLine
                    If InStr(str, "OK") <> 0 Then
                        ws_ok = True
                        ' At most 14 characters, positions 5 to 18.
                        Xmotivo = Mid(str, 5, 14)
                        objreader.Close()
                        Exit Sub
                    Else
                        ws_ok = False
                    End If
                End If

                If ws_função = "Certificado" Then
                    str = objreader.ReadLine
                    If InStr(str, "OK") <> 0 Then
                        ws_ok = True
                        Xmotivo = Mid(str, 5, 10)

                        objreader.Close()
                        Exit Sub
                    Else
                        ws_ok = False
                    End If

                End If

                If ws_função = "Imprimir" Then
                    str = objreader.ReadLine
                    ' This mode never stops early, so Xmotivo keeps the last "OK" or "ERRO" line.
                    If str.Contains("OK") Then
                        Xmotivo = str
                        WS_Opção = Mid(str, 24, str.Length)
                    End If
                    If str.Contains("ERRO") Then
                        Xmotivo = str
                    End If


                End If


                If objreader.EndOfStream = True Then
                    objreader.Close()
                    Exit Sub
                End If

            Loop
            objreader.Close()

        Else    ' Arquivo não existe
            ' The shared values keep what they held before.
            MessageBox.Show("Arquivo não existe")
        End If
    End Sub
End Class
