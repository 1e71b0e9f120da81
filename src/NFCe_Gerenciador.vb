' Works as a one-shot NFC-e runner form. When it loads it makes sure the PDF and NFE folders exist
' under the application path. It then builds the ACBr monitor file and folder paths from
' PathAcBrNfeMonitor and zeroes the IBPT totals. Finally it calls Gerar_NFCe with the current
' order number and CPF and closes itself. The public BLL and Model pairs and the running tax
' totals are fields that Gerar_NFCe can share during that single run.
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zeroed again in Load just before Gerar_NFCe, so each generation starts from a clean total.
    ''' </summary>
    Public Ws_TotalimpostoIBPT As Decimal = 0
    Public Ws_impostoIBPT As Decimal = 0
    Public FormaPagtoNFC As New List(Of String)
    ''' <summary>
    ''' Each BLL object below is paired with the Model instance or list it fills or reads.
    ''' </summary>
    Public opedido As New BLL.Pedidos
    Public ListadePedidos As New List(Of Model.Pedidos)
    Public Oprodutos As New BLL.Produtos
    Public Produto As New Model.Produtos
    Public oFormaPagto As New BLL.FormaPagto
    Public FormaPagto As New Model.FormaPagto
    Public Ocliente As New BLL.Clientes
    Public Cliente As New Model.Clientes
    Public Oendereço As New BLL.Endereços
    Public Endereço As New Model.Endereços
    Public oEstados As New BLL.Estados
    Public Estado As New Model.Estados
    Public ORegras As New BLL.Regras
    Public Regras As New List(Of Model.Regras)
    Public oNatureza As New BLL.Natureza
    Public Natureza As New Model.Natureza
    Public OEmpresa As New BLL.Empresa
    Public Empresa As New Model.Empresa
    Public Ocaixa As New BLL.Caixa
    Public caixax As New List(Of Model.Caixa)
    Public oFatura As New BLL.Fatura
    Public Fatura As New Model.Fatura
    Public oListaItensNota As New BLL.ItensNota
    Public ListaItensNota As New List(Of Model.ItensNota)
    Public OStatus As New BLL.Status
    Public TbStatus As New Model.Status
    Public ODocumento As New BLL.documentos
    Public Documento As New Model.Documentos

    Public ws_lctoDesconto As New List(Of String)
    Public ws_descontoTroca As Decimal

    Public lançam As Integer

    Public BaseIcms As Decimal
    Public VrIcms As Decimal
    Public ws_TotalICMS As Decimal
    Public ws_TotalBaseICMS As Decimal
    Public ws_TotalPis As Decimal
    Public ws_TotalCofins As Decimal
    Public BasePISCofins As Decimal
    Public TotalBasePisCofins As Decimal
    Public VrPis As Decimal
    Public VrCofins As Decimal
    Public PercPis As Decimal
    Public PerCofins As Decimal
    Public NumeroDaNOta As Double
    Public ws_totalItem As Decimal
    Public PathLog As String
    Public PathLogs As String
    Public pathAcbrMonitor As String
    Public PathCFe As String

    ''' <summary>
    ''' Unlike the IBS/CBS value and total fields after them, these two rates start with preset
    ''' values, and Load does not reset them.
    ''' </summary>
    Public ws_pIBSUF As Decimal = 0.1D
    Public ws_pCBS As Decimal = 0.9D

    Public ws_vIBSUF As Decimal
    Public ws_vCBS As Decimal
    Public ws_TvIBSUF As Decimal
    Public ws_TvCBS As Decimal

    Public ws_BC_IBSCBS As Decimal
    Public ws_totBC_IBSCBS As Decimal

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base disposal run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer. 
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NFCe_Gerenciador))
        Me.txtMensagens = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txtMensagens
        '
        Me.txtMensagens.BackColor = System.Drawing.SystemColors.HotTrack
        Me.txtMensagens.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMensagens.ForeColor = System.Drawing.SystemColors.Window
        Me.txtMensagens.Location = New System.Drawing.Point(0, 0)
        Me.txtMensagens.Multiline = True
        Me.txtMensagens.Name = "txtMensagens"
        Me.txtMensagens.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMensagens.Size = New System.Drawing.Size(795, 264)
        Me.txtMensagens.TabIndex = 0
        '
        'NFCe_Gerenciador
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 264)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtMensagens)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "NFCe_Gerenciador"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gerenciador NFC-e"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' This is the form's only control, a multiline box that nearly fills the borderless window.
    ''' </summary>
    Friend WithEvents txtMensagens As System.Windows.Forms.TextBox

    Private Sub NFCe_Gerenciador_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Creating the folder up front means later writes into PDF or NFE do not fail on a missing
        ' directory.
        If Directory.Exists(App_Path() & "\PDF") = False Then
            Directory.CreateDirectory(App_Path() & "\PDF")
        End If

        If Directory.Exists(App_Path() & "\NFE") = False Then
            Directory.CreateDirectory(App_Path() & "\NFE")
        End If

        ' Every monitor path here depends on PathAcBrNfeMonitor being set before this form loads.
        ArquivoIniACBR = PathAcBrNfeMonitor & "\ACBrMonitor.ini"
        PathSaiNfe = PathAcBrNfeMonitor & "\SAI.txt"
        PathEntNfe = PathAcBrNfeMonitor & "\ENT.txt"
        PathResposta = PathAcBrNfeMonitor & "\RespostasDanfe\Autorizadas"
        PathLog = PathAcBrNfeMonitor & "\LOG.TXT"
        PathLogs = PathAcBrNfeMonitor & "\Logs"
        ' My.Forms.Caixa returns the Caixa default instance and creates it if none exists yet.
        PathCFe = My.Forms.Caixa.Fu_le_MeuiniACBR("SAT", "PathCFe", 200)

        pathAcbrMonitor = PathAcBrNfeMonitor

        ws_pathCfe = PathCFe
        PathPDF = PathAcBrNfeMonitor & "\Autorizadas\PDF"

        Ws_impostoIBPT = 0
        Ws_TotalimpostoIBPT = 0

        ' The call runs synchronously inside Load, so Close only happens after generation returns.
        Gerar_NFCe(NúmeroDoPedido, ws_cpf)
        Me.Close()
    End Sub
End Class
