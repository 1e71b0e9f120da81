Namespace BLL

    Public Class Regras

        ''' <summary>
        ''' Calls the DAO's singular ConsultarRegraPorNatureza; cmdCFe_Click reports a Nothing
        ''' result as a product with no rule.
        ''' </summary>
        Public Function ConsultarRegrasPorNatureza(ByVal natureza As String, ByVal pessoa As String, ByVal cst As String) As List(Of Model.Regras)
            Return New DAO.Regras().ConsultarRegraPorNatureza(natureza, pessoa, cst)
        End Function

    End Class

End Namespace
