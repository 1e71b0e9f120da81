Namespace Model
    ''' <summary>
    ''' One cash entry as plain properties; valor is Decimal and lancamento an Integer that starts
    ''' at 0.
    ''' </summary>
    Public Class Caixa
        Public Property Recebimento As String
        Public Property valor As Decimal
        Public Property lancamento As Integer
        Public Property Credenciadora As String
        Public Property Autorização As String

    End Class
End Namespace
