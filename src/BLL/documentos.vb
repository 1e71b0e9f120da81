Namespace BLL

    Public Class documentos

        Public Function ConsultarDocumentosPorNome(ByVal Nome As String) As Model.Documentos
            Return New DAO.Documentos().ConsultarDocumentosPorNome(Nome)
        End Function

        Public Function ConsultarDocumentos() As List(Of Model.Documentos)
            Return New DAO.Documentos().ConsultarDocumentos()
        End Function

    End Class

End Namespace
