Namespace BLL

    Public Class Estados

        ''' <summary>
        ''' Looks a state up by its sigla through a new DAO.Estados on each call.
        ''' </summary>
        Public Function ConsultarEstadoPorsigla(ByVal sigla As String) As Model.Estados
            Return New DAO.Estados().ConsultarEstadoPorsigla(sigla)
        End Function

    End Class

End Namespace
