Namespace Model
    ''' <summary>
    ''' Address fields, all Strings, so CEP and CodMunicípio keep leading zeros and need no numeric
    ''' conversion; nothing is validated here.
    ''' </summary>
    Public Class Endereços
        Public Property Rua As String
        Public Property Numero As String
        Public Property Complemento As String
        Public Property Bairro As String
        Public Property Cidade As String
        Public Property Estado As String
        Public Property CEP As String
        Public Property CodMunicípio As String

    End Class
End Namespace
