Namespace Model
    ''' <summary>
    ''' Declares no members, so an instance carries no data at all.
    ''' </summary>
    Public Class Natureza

    End Class
End Namespace
