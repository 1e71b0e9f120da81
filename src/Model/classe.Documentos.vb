Namespace Model
    ''' <summary>
    ''' Four String properties; insererecebimento and receberpago are typed as text, not Boolean.
    ''' </summary>
    Public Class Documentos
        Public Property documento As String
        Public Property descrição As String
        Public Property insererecebimento As String
        Public Property receberpago As String

    End Class
End Namespace
