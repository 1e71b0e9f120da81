Namespace Model
    ''' <summary>
    ''' One rule row as properties: codigoNFE is the only Integer, three flags are Booleans starting
    ''' False, and every other field, cfop included, is a String.
    ''' </summary>
    Public Class Regras
        Public Property cfop As String
        Public Property codigoNFE As Integer
        Public Property cofins As String
        ''' <summary>
        ''' compoeTotal, operacaoPropria and permiteIcms carry no logic here; the code that reads
        ''' them decides what each flag does.
        ''' </summary>
        Public Property compoeTotal As Boolean
        Public Property estado As String
        Public Property natureza As String
        Public Property operacaoPropria As Boolean
        Public Property permiteIcms As Boolean
        Public Property pessoa As String
        Public Property pis As String
        Public Property sitTribIpi As String
        Public Property sitTributaria As String
        Public Property sitTributariaNfe As String
        Public Property tipoCofins As String
        Public Property tipoPis As String

    End Class
End Namespace
