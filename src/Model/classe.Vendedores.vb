Namespace Model
    ''' <summary>
    ''' Código is kept as a String; both properties start as Nothing.
    ''' </summary>
    Public Class Vendedores
        Public Property Código As String
        Public Property Nome As String

    End Class
End Namespace
