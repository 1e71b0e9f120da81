Namespace Model
    ''' <summary>
    ''' One order row as plain properties; cliente and Operação are Integers, while número is a
    ''' String.
    ''' </summary>
    Public Class Pedidos
        Public Property número As String
        Public Property valor As Decimal
        Public Property desconto As Decimal
        Public Property cliente As Integer
        Public Property obs As String
        Public Property Operação As Integer
        Public Property status As String
        ''' <summary>
        ''' cupom is a Boolean and starts as False on a new instance.
        ''' </summary>
        Public Property cupom As Boolean
        Public Property produto As String
        Public Property Descrição As String
        Public Property qte As Decimal

    End Class
End Namespace
