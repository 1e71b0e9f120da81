Namespace BLL

    Public Class Fatura

        ''' <summary>
        ''' The invoice is keyed by both number and modelo, both passed as strings to DAO.Fatura.
        ''' </summary>
        Public Function ConsultarFaturaPorNúmero(ByVal numero As String, ByVal modelo As String) As Model.Fatura
            Return New DAO.Fatura().ConsultarFaturaPorNúmero(numero, modelo)
        End Function

    End Class

End Namespace
