Namespace Model
    ''' <summary>
    ''' idUsuario is an Integer starting at 0; Nome starts as Nothing.
    ''' </summary>
    Public Class usuarios
        Public Property idUsuario As Integer
        Public Property Nome As String

    End Class
End Namespace
