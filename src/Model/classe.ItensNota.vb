Namespace Model
    ''' <summary>
    ''' One invoice line as plain properties; codes such as Cfop, CEST and the CST fields are
    ''' Strings, and quantities, prices, rates and values are Decimals starting at 0.
    ''' </summary>
    Public Class ItensNota
        Public Property Código As String
        Public Property Descrição As String
        ''' <summary>
        ''' Total is stored, not computed, so it stays 0 unless set; nothing here derives it from
        ''' Qtde, Unitário or desconto.
        ''' </summary>
        Public Property Qtde As Decimal
        Public Property Unitário As Decimal
        Public Property Total As Decimal
        Public Property desconto As Decimal
        Public Property Cfop As String
        Public Property CEST As String
        Public Property Sittributária As String
        Public Property SitTribIpi As String
        Public Property CSTPis As String
        Public Property CSTCofins As String
        ''' <summary>
        ''' PedidoCompra and ItemCompra are Strings, so values with leading zeros are kept exactly
        ''' as assigned.
        ''' </summary>
        Public Property PedidoCompra As String
        Public Property ItemCompra As String
        Public Property RateioFrete As Decimal
        Public Property RateioDespesas As Decimal
        Public Property Imposto As Decimal
        Public Property BaseIcms As Decimal
        ''' <summary>
        ''' Each rate property and its matching base and value are assigned separately; the class
        ''' never works out one from the others, so they can disagree.
        ''' </summary>
        Public Property PercIcms As Decimal
        Public Property ValIcms As Decimal
        Public Property PercRedBaseIcms As Decimal
        Public Property BaseIcmsSubst As Decimal
        Public Property MargemIcmsSubst As Decimal
        Public Property ValorIcmsSubst As Decimal
        Public Property BaseIpi As Decimal
        Public Property PerIpi As Decimal
        Public Property ValIpi As Decimal
        Public Property ValPis As Decimal
        Public Property ValCofins As Decimal
        Public Property pIPIDevolvido As Decimal
        Public Property vIPIDevolvido As Decimal
        Public Property vBCFCPST As Decimal
        Public Property pFCPST As Decimal
        Public Property vFCPST As Decimal
        Public Property vBCFCPSTRet As Decimal
        Public Property vFCPSTRet As Decimal
        Public Property vFCPUFDest As Decimal
        ''' <summary>
        ''' The IBSUF, IBSMun and CBS pairs likewise keep a rate and a value side by side with no
        ''' link between them.
        ''' </summary>
        Public Property IBSUF_pIBSUF As Decimal
        Public Property IBSUF_vIBSUF As Decimal
        Public Property IBSMun_pIBSMun As Decimal
        Public Property IBSMun_vIBSMun As Decimal
        Public Property CBS_pCBS As Decimal
        Public Property CBS_vCBS As Decimal

    End Class
End Namespace
