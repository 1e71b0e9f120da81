Namespace Model
    ''' <summary>
    ''' Declares no members, so an instance carries no data at all.
    ''' </summary>
    Public Class FormaPagto

    End Class
End Namespace
