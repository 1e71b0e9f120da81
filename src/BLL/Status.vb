Namespace BLL

    Public Class Status

        Public Function ConsultarStatus() As Model.Status
            Return New DAO.Status().ConsultarStatus()
        End Function

        Public Function AtualizarStatus(ByVal mysql As String) As Boolean
            Return New DAO.Status().AtualizarStatus(mysql)
        End Function

    End Class

End Namespace
