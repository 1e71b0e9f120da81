Namespace BLL

    Public Class ItensNota

        ''' <summary>
        ''' Returns the item list for a note number and tipo straight from a new DAO.ItensNota.
        ''' </summary>
        Public Function ConsultarItensNota(ByVal numero As String, ByVal tipo As String) As List(Of Model.ItensNota)
            Return New DAO.ItensNota().ConsultarItensNota(numero, tipo)
        End Function

    End Class

End Namespace
