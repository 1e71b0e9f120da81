Namespace BLL

    Public Class Clientes

        ''' <summary>
        ''' Passes the code straight to a fresh DAO.Clientes and returns its result unchanged.
        ''' </summary>
        Public Function ConsultarClientePorCódigo(ByVal codigo As String) As Model.Clientes
            Return New DAO.Clientes().ConsultarClientePorCódigo(codigo)
        End Function

    End Class

End Namespace
