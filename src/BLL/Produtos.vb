Namespace BLL

    Public Class Produtos

        ''' <summary>
        ''' Forwards the product code to a new DAO.Produtos and returns the single model unchanged.
        ''' </summary>
        Public Function ConsultarProdutoPorCódigo(ByVal codigo As String) As Model.Produtos
            Return New DAO.Produtos().ConsultarProdutoPorCódigo(codigo)
        End Function

    End Class

End Namespace
