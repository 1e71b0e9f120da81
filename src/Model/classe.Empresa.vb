' Holds one company row as filled by DAO.Empresa.AtualizaCampos. Every property is a String, so
' numeric columns arrive as text, and nulls arrive as "" or as that method's defaults.
Namespace Model
    Public Class Empresa
        Public Property Código As String
        Public Property Empresa As String
        Public Property cgc As String
        Public Property IEstadual As String
        Public Property Endereço As String
        Public Property Numero As String
        Public Property Bairro As String
        Public Property Cidade As String
        Public Property Estado As String
        Public Property Cep As String
        Public Property Contato As String
        Public Property Fone As String
        Public Property Fax As String
        Public Property EndCobrança As String
        Public Property EndEntrega As String
        Public Property Atualiza_Pedido As String
        Public Property Ibge As String
        Public Property Fantasia As String
        Public Property CodMunicipio As String
        ''' <summary>
        ''' Filled with "1" when the column is null.
        ''' </summary>
        Public Property Regime As String
        Public Property BancoDeDados As String
        Public Property NomeDoUsuario As String
        Public Property Servidor As String
        Public Property NomeDoBanco As String
        Public Property Usuario As String
        Public Property Senha As String
        Public Property TipoDataSQL As String
        Public Property TipoBcoDados As String
        Public Property Porta As String
        ''' <summary>
        ''' Not read from any column. It equals Empresa once a lookup returns.
        ''' </summary>
        Public Property NomeEmpresa As String
        Public Property Identificadores As String

    End Class
End Namespace
