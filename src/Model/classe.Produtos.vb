Namespace Model
    ''' <summary>
    ''' Product fields as auto-implemented properties; every one is a String except tributo, a
    ''' Decimal that starts at 0.
    ''' </summary>
    Public Class Produtos
        ''' <summary>
        ''' estoque_codigo, estoque_CodBarras and NCM are Strings, so codes with leading zeros are
        ''' kept as assigned.
        ''' </summary>
        Public Property estoque_codigo As String
        Public Property estoque_descrição As String
        Public Property estoque_descrição2 As String
        Public Property estoque_memo As String
        Public Property estoque_referência As String
        Public Property estoque_unidade As String
        Public Property estoque_CodBarras As String
        Public Property NCM As String
        Public Property cest As String
        Public Property SitTributária As String
        Public Property CSTPis As String
        Public Property CSTCofins As String
        Public Property tributo As Decimal

    End Class
End Namespace
