Namespace BLL

    Public Class Endereços

        ''' <summary>
        ''' Both the client key and the address tipo go unchanged to a new DAO.Endereços.
        ''' </summary>
        Public Function ConsultarEndereçoPorCódigo(ByVal cliente As String, ByVal tipo As Integer) As Model.Endereços
            Return New DAO.Endereços().ConsultarEndereçoPorCódigo(cliente, tipo)
        End Function

    End Class

End Namespace
