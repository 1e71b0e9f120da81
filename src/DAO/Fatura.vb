Namespace DAO

    Public Class Fatura

        ''' <summary>The invoice número of the given modelo ("65" for NFC-e), or Nothing.</summary>
        Public Function ConsultarFaturaPorNúmero(ByVal numero As String, ByVal modelo As String) As Model.Fatura
            ' numero and modelo bind in that order to the two ? marks. The same número under
            ' another modelo is a different invoice, so both are needed.
            MySql = "select * from fatura where número = ? and modelo = ?"
            ' Only the first match is returned, or Nothing when none exists.
            Return ConsultarUm(MySql, AddressOf AtualizaCampos, numero, modelo)
        End Function

        ''' <summary>
        ''' Consultar calls this for each row read. Identification and status columns use Campo's
        ''' text default. Every value column from TotalNota on passes 0, so a null total reads as
        ''' zero rather than DBNull.
        ''' </summary>
        Private Function AtualizaCampos() As Model.Fatura
            Dim Fatura As New Model.Fatura
            Fatura.Número = Campo("Número")
            Fatura.Pedido = Campo("Pedido")
            Fatura.Chave = Campo("Chave")
            Fatura.Recibo = Campo("Recibo")
            Fatura.Protocolo = Campo("Protocolo")
            Fatura.Motivo = Campo("Motivo")
            Fatura.Status = Campo("Status")
            Fatura.Emissão = Campo("Emissão")
            Fatura.Saída = Campo("Saída")
            Fatura.Estado = Campo("Estado")
            Fatura.Natureza = Campo("Natureza")
            Fatura.tipo = Campo("tipo")
            ' The invoice totals come next: products, discount, expenses, freight, ICMS and
            ' substitution bases and values, and IPI.
            Fatura.TotalNota = Campo("TotalNota", 0)
            Fatura.TotalProdutos = Campo("TotalProdutos", 0)
            Fatura.Desconto = Campo("Desconto", 0)
            Fatura.Despesa = Campo("Despesa", 0)
            Fatura.Frete = Campo("Frete", 0)
            Fatura.BaseIcms = Campo("BaseIcms", 0)
            Fatura.ValorIcms = Campo("ValorIcms", 0)
            Fatura.BaseSubst = Campo("BaseSubst", 0)
            Fatura.IcmSubst = Campo("IcmSubst", 0)
            Fatura.ValorIpi = Campo("ValorIpi", 0)
            ' The returned IPI, the FCP amounts, the destination and sender state ICMS shares and
            ' the total tax also default to 0.
            Fatura.vIPIDevolvido = Campo("vIPIDevolvido", 0)
            Fatura.vFCPST = Campo("vFCPST", 0)
            Fatura.vFCPSTRet = Campo("vFCPSTRet", 0)
            Fatura.vFCPUFDest = Campo("vFCPUFDest", 0)
            Fatura.vICMSUFDest = Campo("vICMSUFDest", 0)
            Fatura.vICMSUFRemet = Campo("vICMSUFRemet", 0)
            Fatura.vTotTrib = Campo("vTotTrib", 0)
            ' The IBS and CBS totals and their shared base default to 0, so rows where these
            ' columns are null give zero.
            Fatura.IBS_vIBS = Campo("IBS_vIBS", 0)
            Fatura.CBSTot_vCBS = Campo("CBSTot_vCBS", 0)
            Fatura.IBSCBS_vBCIBSCBS = Campo("IBSCBS_vBCIBSCBS", 0)
            Return Fatura
        End Function

    End Class

End Namespace
