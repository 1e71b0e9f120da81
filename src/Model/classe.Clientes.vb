Namespace Model
    ''' <summary>
    ''' Customer fields as plain String properties, each Nothing until set; the class has no logic.
    ''' </summary>
    Public Class Clientes
        Public Property CgcCpf As String
        Public Property RazaoSocial As String
        Public Property Email As String
        Public Property Pessoa As String
        Public Property Rg_inscr As String

    End Class
End Namespace
