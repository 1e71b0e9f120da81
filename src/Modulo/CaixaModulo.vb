Imports System.Data.OleDb
Imports System.IO

Module CaixaModulo
    Public Conexao, ConexaoSAT, ConexaoEmpresa, conexaoNfe As OleDbConnection
    Public ConnectionString, ConnectionStringSAT, ConnectionStringNFe, ConnectionStringMovto, ConnectionStringReceber As String
    Public ConnectionStringEmpresa As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & App_Path() & "Empresa.mdb;User Id=admin;Password=;"
    Public cmd As OleDbCommand
    Public MyDR, MyDrCódigo, MyDrVerificar As OleDbDataReader
    Public MySql, Sql As String
    Public da As OleDbDataAdapter
    Public ds As DataSet
    Public TipoBcoDados, TipoDataSql, Servidor, NomeDoBanco, UsuarioSql, senhaSQL, BancoDeDados, NomeDoBancoDados As String
    Public CodEmpresa, CódigoDaEmpresa, CodigoDoUsuario, NomeDoUsuário, PathSistema, Pathempresa, PastaSistema As String
    Public ContadorCaixa, ContadorMovimento, contadorSAT, CodVenda, Contador As Integer
    Public CriarLançamentosCaixa, CriarLançamentosMovimento, CriarLançamentosSAT As Boolean

    Public ArquivoIni, ArquivoIniACBR, PathAcBrNfeMonitor, PathEntNfe, PathSaiNfe, PathResposta, PathPDF, NomeArquivo As String
    Public ws_pathCfe, NomeArquivoSat, CaminhoLogoMarca, ws_função, Xmotivo, Chave, WS_Opção, ws_chave, ws_nota As String
    Public Protocolo, Recibo, Status As String
    Public ws_ok, Rejeição, ValidadeCertificado As Boolean
    Public ws_erro As Integer

    Public UltimoPedido, NúmeroDoPedido, ws_cpf, ImpCpfCnpj, cCNPJCPF, cNomeCli, ws_linha, Modelo As String
    Public EscCNPJ, EmitirSat As Boolean
    Public descontos, Decimais As Integer
    Public ws_totalimposto, ws_DescontoTotal, PercCofins, ws_percRPA As Decimal
    Public Tipo, idDest, indFinal, IndIEDest, indPres, Obs, ws_ObsIcmsRed As String
    Public ws_DataEmissão, ws_DataSaída As Date
    Public CartaoCredito_SAT, CartaoDebito_SAT, Cheque_SAT, Dinheiro_SAT, PIX_SAT, ValorPagtoSat As Decimal
    Public FormaPagtoSAT As String

    Public baixaNoPedido, Regime_Simples As Boolean
    Public ModoSAT, SenhaSAT, TempoDeAtualizacaoDePedidos, _AtualizaPedidosGrid As String
    Public PermissãoParaAlterar, PermissãoParaExcluir, PermissãoParaConsultar, senhadesconto As Boolean
    Public FuncaoSAT As Interfaces.IFuncoesSAT

    Function App_Path() As String
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    Function Fu_le_Meuini(ByVal VL_Sec As String, ByVal VL_Key As String, ByVal VL_Size As Integer) As String
        Return ""
    End Function

    Sub EscreveIni(secao As String, chave As String, valor As String)
    End Sub

    Function ConverteDataSQL(d As Date) As String
        Return ""
    End Function

    Function CripSenha(senha As String) As String
        Return senha
    End Function

    Function EliminaPontoseBarras(s As String) As String
        Return s
    End Function

    Function Ean13(codigo As String) As Boolean
        Return False
    End Function

    Function RetornaNúmero(s As String) As String
        Return s
    End Function

    Function SubstituiAcentos(s As String) As String
        Return s
    End Function

    Function TrocaPontoVirgula(s As String) As String
        Return s
    End Function

    Function Sonada(keyAscii As Integer) As Short
        Return keyAscii
    End Function

    Sub DeletarArquivosAntigos(pasta As String, mascara As String)
    End Sub

    Sub InserirRegistroSAT(valor As Decimal, pedido As Integer)
    End Sub

    Sub SetPrinterDefault(nome As String)
    End Sub

    Sub log(texto As String, arquivo As String)
    End Sub
End Module
