Namespace BLL

    Public Class usuario

        Public Function ConsultarUsuarioPorCódigo(ByVal Código As Integer) As Model.usuarios
            Return New DAO.Usuario().ConsultarUsuarioPorCódigo(Código)
        End Function

        Public Function ConsultarUsuarioPorNome(ByVal Nome As String) As Model.usuarios
            Return New DAO.Usuario().ConsultarUsuarioPorNome(Nome)
        End Function

    End Class

End Namespace
