Public Class LerLog_NFCe
    ''' <summary>
    ''' The NFC-e replies (CriarSefaz, Assinar, Validar, Enviar) have the same form as the SAT ones.
    ''' </summary>
    Shared Sub log(msg As String, nomearquivo As String)
        LerLogACBR.log(msg, nomearquivo)
    End Sub
End Class
