' Deletes the named log file if it exists, ignoring any error.
Imports System.IO

Public Class LimparLog
    Shared Sub log(NomeArquivo As String)
        Try
            If File.Exists(NomeArquivo) <> False Then
                File.Delete(NomeArquivo)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
