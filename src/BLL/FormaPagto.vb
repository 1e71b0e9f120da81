Namespace BLL

    ''' <summary>
    ''' Declares no members, so it holds no state and offers no operations.
    ''' </summary>
    Public Class FormaPagto

    End Class

End Namespace
