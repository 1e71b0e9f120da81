Namespace DAO

    ''' <summary>
    ''' Reads the item lines of one invoice from the itensnota table.
    ''' </summary>
    Public Class ItensNota

        ''' <summary>The invoice's item lines in item order, or Nothing.</summary>
        Public Function ConsultarItensNota(ByVal numero As String, ByVal tipo As String) As List(Of Model.ItensNota)
            ' Ordering by item keeps the list in line sequence. numero binds to the first ? and
            ' tipo to the second.
            MySql = "select * from itensnota where número = ? and tipo = ? order by item"
            ' Every matching row is returned, not just the first. With no rows the result is
            ' Nothing rather than an empty list, so callers must check before looping.
            Return Consultar(MySql, AddressOf AtualizaCampos, numero, tipo)
        End Function

        ''' <summary>
        ''' Consultar calls this once per row, and each call builds a new item object from the
        ''' current MyDR row.
        ''' </summary>
        Private Function AtualizaCampos() As Model.ItensNota
            Dim Item As New Model.ItensNota
            ' Product code, description and the text columns up to ItemCompra use Campo's text
            ' default when null.
            Item.Código = Campo("Código")
            Item.Descrição = Campo("Descrição")
            ' Quantity, unit price, line total and discount default to 0 when null.
            Item.Qtde = Campo("Qtde", 0)
            Item.Unitário = Campo("Unitário", 0)
            Item.Total = Campo("Total", 0)
            Item.desconto = Campo("desconto", 0)
            Item.Cfop = Campo("Cfop")
            Item.CEST = Campo("CEST")
            Item.Sittributária = Campo("Sittributária")
            Item.SitTribIpi = Campo("SitTribIpi")
            Item.CSTPis = Campo("CSTPis")
            Item.CSTCofins = Campo("CSTCofins")
            Item.PedidoCompra = Campo("PedidoCompra")
            Item.ItemCompra = Campo("ItemCompra")
            ' The freight and expense shares, tax, ICMS, substitution, IPI, PIS and COFINS columns
            ' also fall back to 0.
            Item.RateioFrete = Campo("RateioFrete", 0)
            Item.RateioDespesas = Campo("RateioDespesas", 0)
            Item.Imposto = Campo("Imposto", 0)
            Item.BaseIcms = Campo("BaseIcms", 0)
            Item.PercIcms = Campo("PercIcms", 0)
            Item.ValIcms = Campo("ValIcms", 0)
            Item.PercRedBaseIcms = Campo("PercRedBaseIcms", 0)
            Item.BaseIcmsSubst = Campo("BaseIcmsSubst", 0)
            Item.MargemIcmsSubst = Campo("MargemIcmsSubst", 0)
            Item.ValorIcmsSubst = Campo("ValorIcmsSubst", 0)
            Item.BaseIpi = Campo("BaseIpi", 0)
            Item.PerIpi = Campo("PerIpi", 0)
            Item.ValIpi = Campo("ValIpi", 0)
            Item.ValPis = Campo("ValPis", 0)
            Item.ValCofins = Campo("ValCofins", 0)
            ' The returned IPI and the FCP substitution, withheld and destination columns default
            ' to 0.
            Item.pIPIDevolvido = Campo("pIPIDevolvido", 0)
            Item.vIPIDevolvido = Campo("vIPIDevolvido", 0)
            Item.vBCFCPST = Campo("vBCFCPST", 0)
            Item.pFCPST = Campo("pFCPST", 0)
            Item.vFCPST = Campo("vFCPST", 0)
            Item.vBCFCPSTRet = Campo("vBCFCPSTRet", 0)
            Item.vFCPSTRet = Campo("vFCPSTRet", 0)
            Item.vFCPUFDest = Campo("vFCPUFDest", 0)
            ' The per-item IBS state and municipal rates and values, and the CBS rate and value,
            ' default to 0.
            Item.IBSUF_pIBSUF = Campo("IBSUF_pIBSUF", 0)
            Item.IBSUF_vIBSUF = Campo("IBSUF_vIBSUF", 0)
            Item.IBSMun_pIBSMun = Campo("IBSMun_pIBSMun", 0)
            Item.IBSMun_vIBSMun = Campo("IBSMun_vIBSMun", 0)
            Item.CBS_pCBS = Campo("CBS_pCBS", 0)
            Item.CBS_vCBS = Campo("CBS_vCBS", 0)
            Return Item
        End Function

    End Class

End Namespace
