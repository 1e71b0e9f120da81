Namespace Model
    ''' <summary>
    ''' Invoice header fields and totals as auto-implemented properties with no logic; a new
    ''' instance has Nothing in each String and 0 in each Decimal.
    ''' </summary>
    Public Class Fatura
        ''' <summary>
        ''' Número, Pedido and the dates Emissão and Saída are Strings, so any formatting or parsing
        ''' is left to whoever fills them.
        ''' </summary>
        Public Property Número As String
        Public Property Pedido As String
        Public Property Chave As String
        Public Property Recibo As String
        Public Property Protocolo As String
        Public Property Motivo As String
        Public Property Status As String
        Public Property Emissão As String
        Public Property Saída As String
        Public Property Estado As String
        Public Property Natureza As String
        Public Property tipo As String
        ''' <summary>
        ''' The Decimal totals are stored independently; nothing here keeps TotalNota in step with
        ''' TotalProdutos, Desconto, Frete or the tax values.
        ''' </summary>
        Public Property TotalNota As Decimal
        Public Property TotalProdutos As Decimal
        Public Property Desconto As Decimal
        Public Property Despesa As Decimal
        Public Property Frete As Decimal
        Public Property BaseIcms As Decimal
        Public Property ValorIcms As Decimal
        Public Property BaseSubst As Decimal
        Public Property IcmSubst As Decimal
        Public Property ValorIpi As Decimal
        Public Property vIPIDevolvido As Decimal
        Public Property vFCPST As Decimal
        Public Property vFCPSTRet As Decimal
        Public Property vFCPUFDest As Decimal
        Public Property vICMSUFDest As Decimal
        Public Property vICMSUFRemet As Decimal
        Public Property vTotTrib As Decimal
        Public Property IBS_vIBS As Decimal
        Public Property CBSTot_vCBS As Decimal
        Public Property IBSCBS_vBCIBSCBS As Decimal

    End Class
End Namespace
