Namespace BLL

    Public Class Status

        ''' <summary>
        ''' Takes no filter and returns one Model.Status from a new DAO.Status.
        ''' </summary>
        Public Function ConsultarStatus() As Model.Status
            Return New DAO.Status().ConsultarStatus()
        End Function

    End Class

End Namespace
