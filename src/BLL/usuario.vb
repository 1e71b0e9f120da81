Namespace BLL

    Public Class usuario

        ''' <summary>
        ''' Unlike the other lookups, the code is an Integer, passed unchanged to DAO.Usuario.
        ''' </summary>
        Public Function ConsultarUsuarioPorCódigo(ByVal Código As Integer) As Model.usuarios
            Return New DAO.Usuario().ConsultarUsuarioPorCódigo(Código)
        End Function

    End Class

End Namespace
