Namespace BLL

    Public Class Pedidos

        ''' <summary>
        ''' metodo_receber and cmdCFe_Click treat a Nothing result as an order not found.
        ''' </summary>
        Public Function ConsultarPedido(ByVal numero As String) As List(Of Model.Pedidos)
            Return New DAO.Pedidos().ConsultarPedido(numero)
        End Function

    End Class

End Namespace
