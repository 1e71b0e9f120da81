' Declares the state of a Windows Forms window: business-layer objects from BLL, each paired with
' a Model object or list of the same kind, lists of orders, file and folder paths, and working
' values for discounts, taxes and codes. Every field is per instance, so it lives as long as the
' form, and the public ones can be read or changed from outside it. The constructor only builds
' the designer controls.
Imports Caixa.BLL
Imports Caixa.caixabd
Imports Caixa.DAL
Imports Caixa.Interfaces
Imports Caixa.Model
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Threading
Imports BarcodeLib
Imports System
Imports MessagingToolkit.QRCode.Codec

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    'fazendo notas
    Dim bllXmlNota As BllNFe.MontarNota
    Dim CaminhoXML As String

    Dim ImprimeSAT As Boolean


    Dim ListaDeErros As String
    'FAZENDO nota - Fim

    Dim Utilidades As New Utils
    'tirando rateio
    Dim ws_MaiorPedido As Double
    Dim ws_valor As Decimal

    ''' <summary>
    ''' OPedidos and OPedido are two separate BLL.Pedidos instances created with the form, so they
    ''' share nothing through these fields.
    ''' </summary>
    Public OPedidos As New BLL.Pedidos

    ''' <summary>
    ''' The order lists start empty, not Nothing, so they can be added to or looped over without a
    ''' null check.
    ''' </summary>
    Public ListaDePedidos As List(Of Model.Pedidos) = New List(Of Model.Pedidos)

    Public ListaDePedidos2 As List(Of Model.Pedidos) = New List(Of Model.Pedidos)
    Public OPedido As New BLL.Pedidos
    Public ListaPedido As List(Of Model.Pedidos) = New List(Of Model.Pedidos)
    Public OCliente As New BLL.Clientes
    Public Cliente As New Model.Clientes
    Public OEndereço As New BLL.Endereços
    Public Endereço As New Model.Endereços
    Public oProduto As New BLL.Produtos
    Public Produto As New Model.Produtos
    Public oRegras As New BLL.Regras
    Public Regras As List(Of Model.Regras) = New List(Of Model.Regras)
    Public oFormaDePagto As New BLL.FormaPagto
    Public FormaDePagto As New Model.FormaPagto
    Public oCaixaNFCe As New BLL.Caixa
    ''' <summary>
    ''' Unlike Caixax below, CaixaNFCe has no initializer and stays Nothing until something assigns
    ''' a list.
    ''' </summary>
    Public CaixaNFCe As List(Of Model.Caixa)
    Public oUsuarios As New BLL.usuario
    Public Usuarios As New Model.usuarios
    ''' <summary>
    ''' oempresas and oempresa, like oCaixa and oCaixax, are distinct instances of the same BLL
    ''' class.
    ''' </summary>
    Public oempresas As New BLL.Empresa
    Public Empresas As New Model.Empresa
    Public oempresa As New BLL.Empresa
    Public Empresa As New Model.Empresa
    Public oCaixa As New BLL.Caixa
    Public oCaixax As New BLL.Caixa
    Public Caixax As List(Of Model.Caixa) = New List(Of Model.Caixa)
    Public PathEntNfe As String
    Public PathLog As String
    Public PathLogs As String
    Public PathSaiNfe As String
    Public PathCFe As String
    Public pathAcbrMonitor As String
    Public ArquivoIniACBR As String
    Public VL_FileNameACBR As String
    Public ws_linha As String
    ''' <summary>
    ''' Numeric fields without an initializer start at 0 and Boolean ones at False when the form is
    ''' created.
    ''' </summary>
    Public ws_DescontoTotal As Decimal
    Public ws_Item As Decimal  '' não necessário apagar também no descontos
    Public ws_SomatorioDescontos As Decimal
    Public ws_DescontoRateado As Decimal
    Public ws_Regras As Boolean  ''não necessário apagar mas apagar no pedidos
    Public ws_TotItem As Decimal
    Public ws_PercRateioDesconto As Decimal
    Public ws_imposto As Decimal
    Public ws_percIcms As Decimal
    Public ImpressoraPadrão As String
    Public DescontoPedido As Decimal
    Public CodRetirada As String
    Public CodNota As String
    Public ItensDesconto As Integer
    Public Analitico As Boolean
    Public ws_cfop As String
    Public ws_cst As String
    Public ws_lctoDesconto As New List(Of String)
    Public ws_descontoTroca As Decimal
    ''' <summary>
    ''' Private and not initialized, so Nothing until a list is assigned.
    ''' </summary>
    Private ListaItensParaRemover As List(Of String)
    Public ArquivoLog As String
    Public LInhaLog As String
    Public ws_DescontoUnitário As Decimal
    Public UltimoBotão As String
    Private Contagem_Timer As Integer = 0

    'Exigido pelo Windows Form Designer
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent creates and lays out the designer controls, so it must run before any
    ''' control is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
