Namespace BLL

    Public Class Empresa

        ''' <summary>
        ''' CarregarEmpresas treats a Nothing result as an unknown company and retries with code 1.
        ''' </summary>
        Public Function ConsultarEmpresaPorCódigo(ByVal codigo As String) As Model.Empresa
            Return New DAO.Empresa().ConsultarEmpresaPorCódigo(codigo)
        End Function

    End Class

End Namespace
