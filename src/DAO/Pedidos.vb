Namespace DAO

    ''' <summary>
    ''' Loads an order and its item lines into one list of Model.Pedidos.
    ''' </summary>
    Public Class Pedidos

        ''' <summary>
        ''' Element 0 is the order header (table pedidos), the elements after it the order's item
        ''' lines (table itenspedido, in item order). Nothing when the order doesn't exist.
        ''' </summary>
        Public Function ConsultarPedido(ByVal numero As String) As List(Of Model.Pedidos)

            ' The header is read first, so the list starts with it.
            MySql = "select * from pedidos where número = ?"
            Dim lista As List(Of Model.Pedidos) = Consultar(MySql, AddressOf AtualizaCampos, numero)
            ' A missing header returns Nothing before items are queried, so item rows without a
            ' header are never returned.
            If lista Is Nothing Then Return Nothing

            ' MySql is reused for the item query, ordered by item.
            MySql = "select * from itenspedido where número = ? order by item"
            Dim itens As List(Of Model.Pedidos) = Consultar(MySql, AddressOf AtualizaItens, numero)
            ' Items are appended after the header. With no items the list holds only the header,
            ' and with three items it holds 4 elements.
            If itens IsNot Nothing Then lista.AddRange(itens)
            Return lista

        End Function

        Private Function AtualizaCampos() As Model.Pedidos
            Dim Pedido As New Model.Pedidos
            ' número is read straight from MyDR without Campo, so no default applies to it.
            Pedido.número = MyDR.Item("número")
            Pedido.valor = Campo("valor", 0)
            Pedido.desconto = Campo("desconto", 0)
            Pedido.cliente = Campo("cliente", 0)
            Pedido.obs = Campo("obs")
            Pedido.Operação = Campo("operação", 0)
            Pedido.status = Campo("status")
            ' cupom falls back to False when null. The other numeric fields fall back to 0 and the
            ' text fields to Campo's default.
            Pedido.cupom = Campo("cupom", False)
            Return Pedido
        End Function

        ''' <summary>
        ''' Item rows reuse Model.Pedidos, and only número, product, description, quantity, value
        ''' and discount are filled.
        ''' </summary>
        Private Function AtualizaItens() As Model.Pedidos
            Dim Pedido As New Model.Pedidos
            Pedido.número = MyDR.Item("número")
            Pedido.produto = Campo("produto")
            Pedido.Descrição = Campo("descrição")
            Pedido.qte = Campo("qte", 0)
            Pedido.valor = Campo("valor", 0)
            Pedido.desconto = Campo("desconto", 0)
            Return Pedido
        End Function

    End Class

End Namespace
