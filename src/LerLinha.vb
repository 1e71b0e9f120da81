Imports System.IO

Public Class LerLinha
    ''' <summary>
    ''' Reply to a DANFE print or PDF: ws_ok and Xmotivo come from its "OK: text" or "ERRO: reason" line.
    ''' </summary>
    Shared Sub LerLinhalog(arquivo As String)
        If File.Exists(arquivo) <> False Then
            ws_ok = False
            Dim objreader As New StreamReader(arquivo)
            Do While objreader.EndOfStream = False
                Dim str As String = objreader.ReadLine
                If str.StartsWith("OK") Then
                    ws_ok = True
                    Xmotivo = Mid(str, 5).Trim
                ElseIf str.StartsWith("ERRO") Then
                    Xmotivo = Mid(str, 7).Trim
                End If
            Loop
            objreader.Close()
        Else    ' Arquivo não existe
            MessageBox.Show("Arquivo não existe")
        End If
    End Sub
End Class
