' Same job as LimparLog.log (delete the monitor's SAI.txt before a command), under the names the NFC-e and SAT code call.
Public Class LimparLog2
    Shared Sub logEvento(NomeArquivo As String)
        LimparLog.log(NomeArquivo)
    End Sub
End Class

Public Class LimparLogSAT
    Shared Sub logEvento(NomeArquivo As String)
        LimparLog.log(NomeArquivo)
    End Sub
End Class
