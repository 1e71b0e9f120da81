Namespace BLL

    Public Class Caixa

        ''' <summary>
        ''' Each call builds a new DAO.Caixa; BtnReceber_Click treats any non-Nothing result as an
        ''' order already received.
        ''' </summary>
        Public Function ConsultarcaixaPorDocumento(ByVal documento As String) As List(Of Model.Caixa)
            Return New DAO.Caixa().ConsultarcaixaPorDocumento(documento)
        End Function

        ''' <summary>
        ''' The date travels as a String and is not parsed here.
        ''' </summary>
        Public Function ConsultarCaixaPorRecebimento(ByVal data As String) As List(Of Model.Caixa)
            Return New DAO.Caixa().ConsultarCaixaPorRecebimento(data)
        End Function

    End Class

End Namespace
