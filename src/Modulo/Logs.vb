Imports System.IO

Public Class MeuLog
    ' Grava o texto como conteúdo novo do arquivo (comando no ENT.txt do monitor).
    Shared Sub log(texto As String, arquivo As String)
        File.WriteAllText(arquivo, texto)
    End Sub
End Class

Public Class LogSefaz
    ' Grava o texto ini inteiro (sat.ini, NFE\<nota>.txt).
    Shared Sub log(texto As String, arquivo As String)
        File.WriteAllText(arquivo, texto)
    End Sub
End Class
