Imports System.IO

Public Class LerLogACBR
    ''' <summary>
    ''' Reads the monitor's reply in SAI.txt: an "OK: text" or "ERRO: reason" line, then "Name=value"
    ''' lines. The OK/ERRO line gives ws_ok and Xmotivo (a later XMotivo= replaces the text); ERRO also
    ''' sets Rejeição. Chave= gives ws_chave; Recibo=, Protocolo= and CStat= give Recibo, Protocolo and
    ''' Status; a DTVALIDADE= already past turns ValidadeCertificado False. For "Enviar", a CStat other
    ''' than 100 is a rejection too. A missing file only shows a message, as in LerLog.
    ''' </summary>
    Shared Sub log(msg As String, nomearquivo As String)
        If File.Exists(nomearquivo) <> False Then
            If ws_função = "Enviar" Then
                Recibo = ""
                Protocolo = ""
                Status = ""
            End If
            ws_ok = False

            Dim objreader As New StreamReader(nomearquivo)

            Do While objreader.EndOfStream = False
                Dim str As String = objreader.ReadLine

                If str.StartsWith("OK") Then
                    ws_ok = True
                    Xmotivo = Mid(str, 5).Trim
                ElseIf str.StartsWith("ERRO") Then
                    ws_ok = False
                    Rejeição = True
                    Xmotivo = Mid(str, 7).Trim
                ElseIf InStr(str, "=") <> 0 Then
                    Dim valor As String = Mid(str, InStr(str, "=") + 1).Trim
                    Select Case UCase(Mid(str, 1, InStr(str, "=") - 1).Trim)
                        Case "CHAVE" : ws_chave = valor
                        Case "RECIBO" : Recibo = valor
                        Case "PROTOCOLO" : Protocolo = valor
                        Case "CSTAT" : Status = valor
                        Case "XMOTIVO" : Xmotivo = valor
                        Case "DTVALIDADE"
                            If IsDate(valor) AndAlso CDate(valor) < Today Then
                                ValidadeCertificado = False
                                Xmotivo = "Certificado do SAT vencido em " & valor
                            End If
                    End Select
                End If
            Loop
            objreader.Close()

            If ws_função = "Enviar" And ws_ok And Status <> "100" Then Rejeição = True

        Else    ' Arquivo não existe
            MessageBox.Show("Arquivo não existe")
        End If
    End Sub
End Class
