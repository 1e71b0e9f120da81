Namespace DAO

    ''' <summary>
    ''' Reads one product from the produtos table by its stock code.
    ''' </summary>
    Public Class Produtos

        Public Function ConsultarProdutoPorCódigo(ByVal codigo As String) As Model.Produtos
            ' The key column is estoque_codigo.
            MySql = "select * from produtos where estoque_codigo = ?"
            ' Only the first matching row is returned, or Nothing when the code is unknown.
            Return ConsultarUm(MySql, AddressOf AtualizaCampos, codigo)
        End Function

        ''' <summary>
        ''' Consultar calls this for the current MyDR row. Descriptions, codes, NCM, CEST and tax
        ''' situation codes use Campo's text default when null.
        ''' </summary>
        Private Function AtualizaCampos() As Model.Produtos
            Dim Produto As New Model.Produtos
            Produto.estoque_codigo = Campo("estoque_codigo")
            Produto.estoque_descrição = Campo("estoque_descrição")
            Produto.estoque_descrição2 = Campo("estoque_descrição2")
            Produto.estoque_memo = Campo("estoque_memo")
            Produto.estoque_referência = Campo("estoque_referência")
            Produto.estoque_unidade = Campo("estoque_unidade")
            Produto.estoque_CodBarras = Campo("estoque_CodBarras")
            Produto.NCM = Campo("NCM")
            Produto.cest = Campo("cest")
            Produto.SitTributária = Campo("SitTributária")
            Produto.CSTPis = Campo("CSTPis")
            Produto.CSTCofins = Campo("CSTCofins")
            ' tributo is the only column read with a numeric default, 0.
            Produto.tributo = Campo("tributo", 0)
            Return Produto
        End Function

    End Class

End Namespace
