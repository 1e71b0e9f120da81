<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigCaixa
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabCFe = New System.Windows.Forms.TabPage()
        Me.lblImpressoraECF = New System.Windows.Forms.Label()
        Me.cboxImpressoraECF = New System.Windows.Forms.ComboBox()
        Me.chkImpManual = New System.Windows.Forms.CheckBox()
        Me.chkImpAutoSAT = New System.Windows.Forms.CheckBox()
        Me.chkPerguntarImprimir = New System.Windows.Forms.CheckBox()
        Me.CheckPerguntarSatApósReceber = New System.Windows.Forms.CheckBox()
        Me.CheckVisualizarReimpressão = New System.Windows.Forms.CheckBox()
        Me.chkCodBarras = New System.Windows.Forms.CheckBox()
        Me.tabCupomNaoFiscal = New System.Windows.Forms.TabPage()
        Me.chkSelecionaImpCupVen = New System.Windows.Forms.CheckBox()
        Me.chkVisualizaPedImpresso = New System.Windows.Forms.CheckBox()
        Me.chkPerguntaImpNaoFiscal = New System.Windows.Forms.CheckBox()
        Me.chkImpDiretaNaoFical = New System.Windows.Forms.CheckBox()
        Me.lblCabecalho = New System.Windows.Forms.Label()
        Me.txtCab1 = New System.Windows.Forms.TextBox()
        Me.txtCab2 = New System.Windows.Forms.TextBox()
        Me.txtCab3 = New System.Windows.Forms.TextBox()
        Me.txtCab4 = New System.Windows.Forms.TextBox()
        Me.txtCab5 = New System.Windows.Forms.TextBox()
        Me.tabSAT = New System.Windows.Forms.TabPage()
        Me.chkSATAtivo = New System.Windows.Forms.CheckBox()
        Me.CheckNFCe = New System.Windows.Forms.CheckBox()
        Me.gbSAT = New System.Windows.Forms.GroupBox()
        Me.lblModuloSat = New System.Windows.Forms.Label()
        Me.cboxModuloSat = New System.Windows.Forms.ComboBox()
        Me.lblVersaoXML = New System.Windows.Forms.Label()
        Me.txtVersãoXML = New System.Windows.Forms.TextBox()
        Me.chkVisualizaCupomSAT = New System.Windows.Forms.CheckBox()
        Me.CheckPerguntarImprimir = New System.Windows.Forms.CheckBox()
        Me.CheckVerificarErrosSAT = New System.Windows.Forms.CheckBox()
        Me.CheckBloquearSatSemReceber = New System.Windows.Forms.CheckBox()
        Me.CheckAtualiarItensNota = New System.Windows.Forms.CheckBox()
        Me.lblEmailContabilidade = New System.Windows.Forms.Label()
        Me.txtEmailContabilidade = New System.Windows.Forms.TextBox()
        Me.CheckRetirarDescontoBaseICMS = New System.Windows.Forms.CheckBox()
        Me.CheckRetirarICMSPisCofins = New System.Windows.Forms.CheckBox()
        Me.CheckCakcularIBS = New System.Windows.Forms.CheckBox()
        Me.CheckPedirCpf = New System.Windows.Forms.CheckBox()
        Me.CheckEncerrarACBR = New System.Windows.Forms.CheckBox()
        Me.checkVerificarACBR = New System.Windows.Forms.CheckBox()
        Me.CheckStatusAcbr = New System.Windows.Forms.CheckBox()
        Me.tabGeral = New System.Windows.Forms.TabPage()
        Me.CheckResumo40 = New System.Windows.Forms.CheckBox()
        Me.chkBaixaEstoque = New System.Windows.Forms.CheckBox()
        Me.CheckReceberDataCombo = New System.Windows.Forms.CheckBox()
        Me.CheckAtualizarLançamentoCaixa = New System.Windows.Forms.CheckBox()
        Me.CheckAtualizarLancamentoMovimento = New System.Windows.Forms.CheckBox()
        Me.CheckAtualizarLancamentoSAT = New System.Windows.Forms.CheckBox()
        Me.CheckExibirRetiras = New System.Windows.Forms.CheckBox()
        Me.CheckExibirNotas = New System.Windows.Forms.CheckBox()
        Me.CheckLimparRegistros = New System.Windows.Forms.CheckBox()
        Me.CheckAgruparPedidos = New System.Windows.Forms.CheckBox()
        Me.lblTotalLinhasGrid = New System.Windows.Forms.Label()
        Me.txtTotalLinhasGrid = New System.Windows.Forms.TextBox()
        Me.lblAtualizaPedidos = New System.Windows.Forms.Label()
        Me.cboxAtualizaPedidos = New System.Windows.Forms.ComboBox()
        Me.lblDiasBaixados = New System.Windows.Forms.Label()
        Me.cboxDiasBaixados = New System.Windows.Forms.ComboBox()
        Me.cmdGravar = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tabCFe.SuspendLayout()
        Me.tabCupomNaoFiscal.SuspendLayout()
        Me.tabSAT.SuspendLayout()
        Me.gbSAT.SuspendLayout()
        Me.tabGeral.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabCFe)
        Me.TabControl1.Controls.Add(Me.tabCupomNaoFiscal)
        Me.TabControl1.Controls.Add(Me.tabSAT)
        Me.TabControl1.Controls.Add(Me.tabGeral)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(500, 300)
        '
        'tabCFe
        '
        Me.tabCFe.Controls.Add(Me.lblImpressoraECF)
        Me.tabCFe.Controls.Add(Me.cboxImpressoraECF)
        Me.tabCFe.Controls.Add(Me.chkImpManual)
        Me.tabCFe.Controls.Add(Me.chkImpAutoSAT)
        Me.tabCFe.Controls.Add(Me.chkPerguntarImprimir)
        Me.tabCFe.Controls.Add(Me.CheckPerguntarSatApósReceber)
        Me.tabCFe.Controls.Add(Me.CheckVisualizarReimpressão)
        Me.tabCFe.Controls.Add(Me.chkCodBarras)
        Me.tabCFe.Name = "tabCFe"
        Me.tabCFe.Text = "Cupom Fiscal / CF-e"
        '
        'lblImpressoraECF
        '
        Me.lblImpressoraECF.AutoSize = True
        Me.lblImpressoraECF.Location = New System.Drawing.Point(10, 15)
        Me.lblImpressoraECF.Name = "lblImpressoraECF"
        Me.lblImpressoraECF.Text = "Impressora fiscal"
        '
        'cboxImpressoraECF
        '
        Me.cboxImpressoraECF.Location = New System.Drawing.Point(130, 12)
        Me.cboxImpressoraECF.Name = "cboxImpressoraECF"
        Me.cboxImpressoraECF.Size = New System.Drawing.Size(150, 21)
        '
        'chkImpManual
        '
        Me.chkImpManual.AutoSize = True
        Me.chkImpManual.Location = New System.Drawing.Point(10, 45)
        Me.chkImpManual.Name = "chkImpManual"
        Me.chkImpManual.Text = "Impressão manual do CF-e"
        '
        'chkImpAutoSAT
        '
        Me.chkImpAutoSAT.AutoSize = True
        Me.chkImpAutoSAT.Location = New System.Drawing.Point(10, 70)
        Me.chkImpAutoSAT.Name = "chkImpAutoSAT"
        Me.chkImpAutoSAT.Text = "Impressão automática do SAT"
        '
        'chkPerguntarImprimir
        '
        Me.chkPerguntarImprimir.AutoSize = True
        Me.chkPerguntarImprimir.Location = New System.Drawing.Point(10, 95)
        Me.chkPerguntarImprimir.Name = "chkPerguntarImprimir"
        Me.chkPerguntarImprimir.Text = "Perguntar se imprime o cupom"
        '
        'CheckPerguntarSatApósReceber
        '
        Me.CheckPerguntarSatApósReceber.AutoSize = True
        Me.CheckPerguntarSatApósReceber.Location = New System.Drawing.Point(10, 120)
        Me.CheckPerguntarSatApósReceber.Name = "CheckPerguntarSatApósReceber"
        Me.CheckPerguntarSatApósReceber.Text = "Perguntar pelo SAT após receber"
        '
        'CheckVisualizarReimpressão
        '
        Me.CheckVisualizarReimpressão.AutoSize = True
        Me.CheckVisualizarReimpressão.Location = New System.Drawing.Point(10, 145)
        Me.CheckVisualizarReimpressão.Name = "CheckVisualizarReimpressão"
        Me.CheckVisualizarReimpressão.Text = "Visualizar a reimpressão"
        '
        'chkCodBarras
        '
        Me.chkCodBarras.AutoSize = True
        Me.chkCodBarras.Location = New System.Drawing.Point(10, 170)
        Me.chkCodBarras.Name = "chkCodBarras"
        Me.chkCodBarras.Text = "Imprimir código de barras no cupom"
        '
        'tabCupomNaoFiscal
        '
        Me.tabCupomNaoFiscal.Controls.Add(Me.chkSelecionaImpCupVen)
        Me.tabCupomNaoFiscal.Controls.Add(Me.chkVisualizaPedImpresso)
        Me.tabCupomNaoFiscal.Controls.Add(Me.chkPerguntaImpNaoFiscal)
        Me.tabCupomNaoFiscal.Controls.Add(Me.chkImpDiretaNaoFical)
        Me.tabCupomNaoFiscal.Controls.Add(Me.lblCabecalho)
        Me.tabCupomNaoFiscal.Controls.Add(Me.txtCab1)
        Me.tabCupomNaoFiscal.Controls.Add(Me.txtCab2)
        Me.tabCupomNaoFiscal.Controls.Add(Me.txtCab3)
        Me.tabCupomNaoFiscal.Controls.Add(Me.txtCab4)
        Me.tabCupomNaoFiscal.Controls.Add(Me.txtCab5)
        Me.tabCupomNaoFiscal.Name = "tabCupomNaoFiscal"
        Me.tabCupomNaoFiscal.Text = "Cupom não fiscal"
        '
        'chkSelecionaImpCupVen
        '
        Me.chkSelecionaImpCupVen.AutoSize = True
        Me.chkSelecionaImpCupVen.Location = New System.Drawing.Point(10, 12)
        Me.chkSelecionaImpCupVen.Name = "chkSelecionaImpCupVen"
        Me.chkSelecionaImpCupVen.Text = "Selecionar a impressora"
        '
        'chkVisualizaPedImpresso
        '
        Me.chkVisualizaPedImpresso.AutoSize = True
        Me.chkVisualizaPedImpresso.Location = New System.Drawing.Point(10, 37)
        Me.chkVisualizaPedImpresso.Name = "chkVisualizaPedImpresso"
        Me.chkVisualizaPedImpresso.Text = "Visualizar o pedido impresso"
        '
        'chkPerguntaImpNaoFiscal
        '
        Me.chkPerguntaImpNaoFiscal.AutoSize = True
        Me.chkPerguntaImpNaoFiscal.Location = New System.Drawing.Point(10, 62)
        Me.chkPerguntaImpNaoFiscal.Name = "chkPerguntaImpNaoFiscal"
        Me.chkPerguntaImpNaoFiscal.Text = "Perguntar se imprime"
        '
        'chkImpDiretaNaoFical
        '
        Me.chkImpDiretaNaoFical.AutoSize = True
        Me.chkImpDiretaNaoFical.Location = New System.Drawing.Point(10, 87)
        Me.chkImpDiretaNaoFical.Name = "chkImpDiretaNaoFical"
        Me.chkImpDiretaNaoFical.Text = "Impressão direta"
        '
        'lblCabecalho
        '
        Me.lblCabecalho.AutoSize = True
        Me.lblCabecalho.Location = New System.Drawing.Point(10, 120)
        Me.lblCabecalho.Name = "lblCabecalho"
        Me.lblCabecalho.Text = "Cabeçalho do pedido"
        '
        'txtCab1
        '
        Me.txtCab1.Location = New System.Drawing.Point(10, 140)
        Me.txtCab1.Name = "txtCab1"
        Me.txtCab1.Size = New System.Drawing.Size(470, 20)
        '
        'txtCab2
        '
        Me.txtCab2.Location = New System.Drawing.Point(10, 166)
        Me.txtCab2.Name = "txtCab2"
        Me.txtCab2.Size = New System.Drawing.Size(470, 20)
        '
        'txtCab3
        '
        Me.txtCab3.Location = New System.Drawing.Point(10, 192)
        Me.txtCab3.Name = "txtCab3"
        Me.txtCab3.Size = New System.Drawing.Size(470, 20)
        '
        'txtCab4
        '
        Me.txtCab4.Location = New System.Drawing.Point(10, 218)
        Me.txtCab4.Name = "txtCab4"
        Me.txtCab4.Size = New System.Drawing.Size(470, 20)
        '
        'txtCab5
        '
        Me.txtCab5.Location = New System.Drawing.Point(10, 244)
        Me.txtCab5.Name = "txtCab5"
        Me.txtCab5.Size = New System.Drawing.Size(470, 20)
        '
        'tabSAT
        '
        Me.tabSAT.Controls.Add(Me.chkSATAtivo)
        Me.tabSAT.Controls.Add(Me.CheckNFCe)
        Me.tabSAT.Controls.Add(Me.gbSAT)
        Me.tabSAT.Controls.Add(Me.lblEmailContabilidade)
        Me.tabSAT.Controls.Add(Me.txtEmailContabilidade)
        Me.tabSAT.Controls.Add(Me.CheckRetirarDescontoBaseICMS)
        Me.tabSAT.Controls.Add(Me.CheckRetirarICMSPisCofins)
        Me.tabSAT.Controls.Add(Me.CheckCakcularIBS)
        Me.tabSAT.Controls.Add(Me.CheckPedirCpf)
        Me.tabSAT.Controls.Add(Me.CheckEncerrarACBR)
        Me.tabSAT.Controls.Add(Me.checkVerificarACBR)
        Me.tabSAT.Controls.Add(Me.CheckStatusAcbr)
        Me.tabSAT.Name = "tabSAT"
        Me.tabSAT.Text = "SAT"
        '
        'chkSATAtivo
        '
        Me.chkSATAtivo.AutoSize = True
        Me.chkSATAtivo.Location = New System.Drawing.Point(10, 10)
        Me.chkSATAtivo.Name = "chkSATAtivo"
        Me.chkSATAtivo.Text = "SAT ativo"
        '
        'CheckNFCe
        '
        Me.CheckNFCe.AutoSize = True
        Me.CheckNFCe.Location = New System.Drawing.Point(160, 10)
        Me.CheckNFCe.Name = "CheckNFCe"
        Me.CheckNFCe.Text = "NFC-e ativa"
        '
        'gbSAT
        '
        Me.gbSAT.Controls.Add(Me.lblModuloSat)
        Me.gbSAT.Controls.Add(Me.cboxModuloSat)
        Me.gbSAT.Controls.Add(Me.lblVersaoXML)
        Me.gbSAT.Controls.Add(Me.txtVersãoXML)
        Me.gbSAT.Controls.Add(Me.chkVisualizaCupomSAT)
        Me.gbSAT.Controls.Add(Me.CheckPerguntarImprimir)
        Me.gbSAT.Controls.Add(Me.CheckVerificarErrosSAT)
        Me.gbSAT.Controls.Add(Me.CheckBloquearSatSemReceber)
        Me.gbSAT.Controls.Add(Me.CheckAtualiarItensNota)
        Me.gbSAT.Location = New System.Drawing.Point(10, 35)
        Me.gbSAT.Name = "gbSAT"
        Me.gbSAT.Size = New System.Drawing.Size(230, 210)
        Me.gbSAT.Text = "SAT"
        '
        'lblModuloSat
        '
        Me.lblModuloSat.AutoSize = True
        Me.lblModuloSat.Location = New System.Drawing.Point(8, 22)
        Me.lblModuloSat.Name = "lblModuloSat"
        Me.lblModuloSat.Text = "Módulo"
        '
        'cboxModuloSat
        '
        Me.cboxModuloSat.Location = New System.Drawing.Point(90, 19)
        Me.cboxModuloSat.Name = "cboxModuloSat"
        Me.cboxModuloSat.Size = New System.Drawing.Size(130, 21)
        '
        'lblVersaoXML
        '
        Me.lblVersaoXML.AutoSize = True
        Me.lblVersaoXML.Location = New System.Drawing.Point(8, 50)
        Me.lblVersaoXML.Name = "lblVersaoXML"
        Me.lblVersaoXML.Text = "Versão XML"
        '
        'txtVersãoXML
        '
        Me.txtVersãoXML.Location = New System.Drawing.Point(90, 47)
        Me.txtVersãoXML.Name = "txtVersãoXML"
        Me.txtVersãoXML.Size = New System.Drawing.Size(60, 20)
        '
        'chkVisualizaCupomSAT
        '
        Me.chkVisualizaCupomSAT.AutoSize = True
        Me.chkVisualizaCupomSAT.Location = New System.Drawing.Point(8, 80)
        Me.chkVisualizaCupomSAT.Name = "chkVisualizaCupomSAT"
        Me.chkVisualizaCupomSAT.Text = "Visualizar o cupom SAT"
        '
        'CheckPerguntarImprimir
        '
        Me.CheckPerguntarImprimir.AutoSize = True
        Me.CheckPerguntarImprimir.Location = New System.Drawing.Point(8, 105)
        Me.CheckPerguntarImprimir.Name = "CheckPerguntarImprimir"
        Me.CheckPerguntarImprimir.Text = "Perguntar se imprime"
        '
        'CheckVerificarErrosSAT
        '
        Me.CheckVerificarErrosSAT.AutoSize = True
        Me.CheckVerificarErrosSAT.Location = New System.Drawing.Point(8, 130)
        Me.CheckVerificarErrosSAT.Name = "CheckVerificarErrosSAT"
        Me.CheckVerificarErrosSAT.Text = "Verificar erros do SAT"
        '
        'CheckBloquearSatSemReceber
        '
        Me.CheckBloquearSatSemReceber.AutoSize = True
        Me.CheckBloquearSatSemReceber.Location = New System.Drawing.Point(8, 155)
        Me.CheckBloquearSatSemReceber.Name = "CheckBloquearSatSemReceber"
        Me.CheckBloquearSatSemReceber.Text = "Bloquear SAT sem receber"
        '
        'CheckAtualiarItensNota
        '
        Me.CheckAtualiarItensNota.AutoSize = True
        Me.CheckAtualiarItensNota.Location = New System.Drawing.Point(8, 180)
        Me.CheckAtualiarItensNota.Name = "CheckAtualiarItensNota"
        Me.CheckAtualiarItensNota.Text = "Atualizar itens da nota"
        '
        'lblEmailContabilidade
        '
        Me.lblEmailContabilidade.AutoSize = True
        Me.lblEmailContabilidade.Location = New System.Drawing.Point(250, 35)
        Me.lblEmailContabilidade.Name = "lblEmailContabilidade"
        Me.lblEmailContabilidade.Text = "E-mail da contabilidade"
        '
        'txtEmailContabilidade
        '
        Me.txtEmailContabilidade.Location = New System.Drawing.Point(250, 52)
        Me.txtEmailContabilidade.Name = "txtEmailContabilidade"
        Me.txtEmailContabilidade.Size = New System.Drawing.Size(235, 20)
        '
        'CheckRetirarDescontoBaseICMS
        '
        Me.CheckRetirarDescontoBaseICMS.AutoSize = True
        Me.CheckRetirarDescontoBaseICMS.Location = New System.Drawing.Point(250, 85)
        Me.CheckRetirarDescontoBaseICMS.Name = "CheckRetirarDescontoBaseICMS"
        Me.CheckRetirarDescontoBaseICMS.Text = "Retirar desconto da base do ICMS"
        '
        'CheckRetirarICMSPisCofins
        '
        Me.CheckRetirarICMSPisCofins.AutoSize = True
        Me.CheckRetirarICMSPisCofins.Location = New System.Drawing.Point(250, 110)
        Me.CheckRetirarICMSPisCofins.Name = "CheckRetirarICMSPisCofins"
        Me.CheckRetirarICMSPisCofins.Text = "Retirar ICMS da base PIS/COFINS"
        '
        'CheckCakcularIBS
        '
        Me.CheckCakcularIBS.AutoSize = True
        Me.CheckCakcularIBS.Location = New System.Drawing.Point(250, 135)
        Me.CheckCakcularIBS.Name = "CheckCakcularIBS"
        Me.CheckCakcularIBS.Text = "Calcular IBS/CBS"
        '
        'CheckPedirCpf
        '
        Me.CheckPedirCpf.AutoSize = True
        Me.CheckPedirCpf.Location = New System.Drawing.Point(250, 160)
        Me.CheckPedirCpf.Name = "CheckPedirCpf"
        Me.CheckPedirCpf.Text = "Pedir CPF"
        '
        'CheckEncerrarACBR
        '
        Me.CheckEncerrarACBR.AutoSize = True
        Me.CheckEncerrarACBR.Location = New System.Drawing.Point(250, 185)
        Me.CheckEncerrarACBR.Name = "CheckEncerrarACBR"
        Me.CheckEncerrarACBR.Text = "Encerrar o ACBr"
        '
        'checkVerificarACBR
        '
        Me.checkVerificarACBR.AutoSize = True
        Me.checkVerificarACBR.Location = New System.Drawing.Point(250, 210)
        Me.checkVerificarACBR.Name = "checkVerificarACBR"
        Me.checkVerificarACBR.Text = "Verificar o ACBr"
        '
        'CheckStatusAcbr
        '
        Me.CheckStatusAcbr.AutoSize = True
        Me.CheckStatusAcbr.Location = New System.Drawing.Point(250, 235)
        Me.CheckStatusAcbr.Name = "CheckStatusAcbr"
        Me.CheckStatusAcbr.Text = "Verificar status operacional"
        '
        'tabGeral
        '
        Me.tabGeral.Controls.Add(Me.CheckResumo40)
        Me.tabGeral.Controls.Add(Me.chkBaixaEstoque)
        Me.tabGeral.Controls.Add(Me.CheckReceberDataCombo)
        Me.tabGeral.Controls.Add(Me.CheckAtualizarLançamentoCaixa)
        Me.tabGeral.Controls.Add(Me.CheckAtualizarLancamentoMovimento)
        Me.tabGeral.Controls.Add(Me.CheckAtualizarLancamentoSAT)
        Me.tabGeral.Controls.Add(Me.CheckExibirRetiras)
        Me.tabGeral.Controls.Add(Me.CheckExibirNotas)
        Me.tabGeral.Controls.Add(Me.CheckLimparRegistros)
        Me.tabGeral.Controls.Add(Me.CheckAgruparPedidos)
        Me.tabGeral.Controls.Add(Me.lblTotalLinhasGrid)
        Me.tabGeral.Controls.Add(Me.txtTotalLinhasGrid)
        Me.tabGeral.Controls.Add(Me.lblAtualizaPedidos)
        Me.tabGeral.Controls.Add(Me.cboxAtualizaPedidos)
        Me.tabGeral.Controls.Add(Me.lblDiasBaixados)
        Me.tabGeral.Controls.Add(Me.cboxDiasBaixados)
        Me.tabGeral.Name = "tabGeral"
        Me.tabGeral.Text = "Geral"
        '
        'CheckResumo40
        '
        Me.CheckResumo40.AutoSize = True
        Me.CheckResumo40.Location = New System.Drawing.Point(10, 12)
        Me.CheckResumo40.Name = "CheckResumo40"
        Me.CheckResumo40.Text = "Fechamento em 40 colunas"
        '
        'chkBaixaEstoque
        '
        Me.chkBaixaEstoque.AutoSize = True
        Me.chkBaixaEstoque.Location = New System.Drawing.Point(10, 37)
        Me.chkBaixaEstoque.Name = "chkBaixaEstoque"
        Me.chkBaixaEstoque.Text = "Baixar estoque no caixa"
        '
        'CheckReceberDataCombo
        '
        Me.CheckReceberDataCombo.AutoSize = True
        Me.CheckReceberDataCombo.Location = New System.Drawing.Point(10, 62)
        Me.CheckReceberDataCombo.Name = "CheckReceberDataCombo"
        Me.CheckReceberDataCombo.Text = "Receber pela data do combo"
        '
        'CheckAtualizarLançamentoCaixa
        '
        Me.CheckAtualizarLançamentoCaixa.AutoSize = True
        Me.CheckAtualizarLançamentoCaixa.Location = New System.Drawing.Point(10, 87)
        Me.CheckAtualizarLançamentoCaixa.Name = "CheckAtualizarLançamentoCaixa"
        Me.CheckAtualizarLançamentoCaixa.Text = "Atualizar lançamentos do caixa"
        '
        'CheckAtualizarLancamentoMovimento
        '
        Me.CheckAtualizarLancamentoMovimento.AutoSize = True
        Me.CheckAtualizarLancamentoMovimento.Location = New System.Drawing.Point(10, 112)
        Me.CheckAtualizarLancamentoMovimento.Name = "CheckAtualizarLancamentoMovimento"
        Me.CheckAtualizarLancamentoMovimento.Text = "Atualizar lançamentos do movimento"
        '
        'CheckAtualizarLancamentoSAT
        '
        Me.CheckAtualizarLancamentoSAT.AutoSize = True
        Me.CheckAtualizarLancamentoSAT.Location = New System.Drawing.Point(10, 137)
        Me.CheckAtualizarLancamentoSAT.Name = "CheckAtualizarLancamentoSAT"
        Me.CheckAtualizarLancamentoSAT.Text = "Atualizar lançamentos do SAT"
        '
        'CheckExibirRetiras
        '
        Me.CheckExibirRetiras.AutoSize = True
        Me.CheckExibirRetiras.Location = New System.Drawing.Point(10, 162)
        Me.CheckExibirRetiras.Name = "CheckExibirRetiras"
        Me.CheckExibirRetiras.Text = "Exibir retiradas"
        '
        'CheckExibirNotas
        '
        Me.CheckExibirNotas.AutoSize = True
        Me.CheckExibirNotas.Location = New System.Drawing.Point(10, 187)
        Me.CheckExibirNotas.Name = "CheckExibirNotas"
        Me.CheckExibirNotas.Text = "Exibir notas"
        '
        'CheckLimparRegistros
        '
        Me.CheckLimparRegistros.AutoSize = True
        Me.CheckLimparRegistros.Location = New System.Drawing.Point(10, 212)
        Me.CheckLimparRegistros.Name = "CheckLimparRegistros"
        Me.CheckLimparRegistros.Text = "Limpar registros automaticamente"
        '
        'CheckAgruparPedidos
        '
        Me.CheckAgruparPedidos.AutoSize = True
        Me.CheckAgruparPedidos.Location = New System.Drawing.Point(10, 237)
        Me.CheckAgruparPedidos.Name = "CheckAgruparPedidos"
        Me.CheckAgruparPedidos.Text = "Permitir agrupar pedidos"
        '
        'lblTotalLinhasGrid
        '
        Me.lblTotalLinhasGrid.AutoSize = True
        Me.lblTotalLinhasGrid.Location = New System.Drawing.Point(260, 15)
        Me.lblTotalLinhasGrid.Name = "lblTotalLinhasGrid"
        Me.lblTotalLinhasGrid.Text = "Total de linhas do grid"
        '
        'txtTotalLinhasGrid
        '
        Me.txtTotalLinhasGrid.Location = New System.Drawing.Point(260, 32)
        Me.txtTotalLinhasGrid.Name = "txtTotalLinhasGrid"
        Me.txtTotalLinhasGrid.Size = New System.Drawing.Size(80, 20)
        '
        'lblAtualizaPedidos
        '
        Me.lblAtualizaPedidos.AutoSize = True
        Me.lblAtualizaPedidos.Location = New System.Drawing.Point(260, 65)
        Me.lblAtualizaPedidos.Name = "lblAtualizaPedidos"
        Me.lblAtualizaPedidos.Text = "Atualizar pedidos"
        '
        'cboxAtualizaPedidos
        '
        Me.cboxAtualizaPedidos.Location = New System.Drawing.Point(260, 82)
        Me.cboxAtualizaPedidos.Name = "cboxAtualizaPedidos"
        Me.cboxAtualizaPedidos.Size = New System.Drawing.Size(150, 21)
        '
        'lblDiasBaixados
        '
        Me.lblDiasBaixados.AutoSize = True
        Me.lblDiasBaixados.Location = New System.Drawing.Point(260, 115)
        Me.lblDiasBaixados.Name = "lblDiasBaixados"
        Me.lblDiasBaixados.Text = "Mostrar baixados"
        '
        'cboxDiasBaixados
        '
        Me.cboxDiasBaixados.Location = New System.Drawing.Point(260, 132)
        Me.cboxDiasBaixados.Name = "cboxDiasBaixados"
        Me.cboxDiasBaixados.Size = New System.Drawing.Size(150, 21)
        '
        'cmdGravar
        '
        Me.cmdGravar.Location = New System.Drawing.Point(418, 320)
        Me.cmdGravar.Name = "cmdGravar"
        Me.cmdGravar.Size = New System.Drawing.Size(94, 23)
        Me.cmdGravar.Text = "&Gravar"
        '
        'frmConfigCaixa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(524, 355)
        Me.Controls.Add(Me.cmdGravar)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigCaixa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configurações Caixa"
        Me.TabControl1.ResumeLayout(False)
        Me.gbSAT.ResumeLayout(False)
        Me.gbSAT.PerformLayout()
        Me.tabCFe.ResumeLayout(False)
        Me.tabCFe.PerformLayout()
        Me.tabCupomNaoFiscal.ResumeLayout(False)
        Me.tabCupomNaoFiscal.PerformLayout()
        Me.tabSAT.ResumeLayout(False)
        Me.tabSAT.PerformLayout()
        Me.tabGeral.ResumeLayout(False)
        Me.tabGeral.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabCFe As System.Windows.Forms.TabPage
    Friend WithEvents lblImpressoraECF As System.Windows.Forms.Label
    Friend WithEvents cboxImpressoraECF As System.Windows.Forms.ComboBox
    Friend WithEvents chkImpManual As System.Windows.Forms.CheckBox
    Friend WithEvents chkImpAutoSAT As System.Windows.Forms.CheckBox
    Friend WithEvents chkPerguntarImprimir As System.Windows.Forms.CheckBox
    Friend WithEvents CheckPerguntarSatApósReceber As System.Windows.Forms.CheckBox
    Friend WithEvents CheckVisualizarReimpressão As System.Windows.Forms.CheckBox
    Friend WithEvents chkCodBarras As System.Windows.Forms.CheckBox
    Friend WithEvents tabCupomNaoFiscal As System.Windows.Forms.TabPage
    Friend WithEvents chkSelecionaImpCupVen As System.Windows.Forms.CheckBox
    Friend WithEvents chkVisualizaPedImpresso As System.Windows.Forms.CheckBox
    Friend WithEvents chkPerguntaImpNaoFiscal As System.Windows.Forms.CheckBox
    Friend WithEvents chkImpDiretaNaoFical As System.Windows.Forms.CheckBox
    Friend WithEvents lblCabecalho As System.Windows.Forms.Label
    Friend WithEvents txtCab1 As System.Windows.Forms.TextBox
    Friend WithEvents txtCab2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCab3 As System.Windows.Forms.TextBox
    Friend WithEvents txtCab4 As System.Windows.Forms.TextBox
    Friend WithEvents txtCab5 As System.Windows.Forms.TextBox
    Friend WithEvents tabSAT As System.Windows.Forms.TabPage
    Friend WithEvents chkSATAtivo As System.Windows.Forms.CheckBox
    Friend WithEvents CheckNFCe As System.Windows.Forms.CheckBox
    Friend WithEvents gbSAT As System.Windows.Forms.GroupBox
    Friend WithEvents lblModuloSat As System.Windows.Forms.Label
    Friend WithEvents cboxModuloSat As System.Windows.Forms.ComboBox
    Friend WithEvents lblVersaoXML As System.Windows.Forms.Label
    Friend WithEvents txtVersãoXML As System.Windows.Forms.TextBox
    Friend WithEvents chkVisualizaCupomSAT As System.Windows.Forms.CheckBox
    Friend WithEvents CheckPerguntarImprimir As System.Windows.Forms.CheckBox
    Friend WithEvents CheckVerificarErrosSAT As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBloquearSatSemReceber As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAtualiarItensNota As System.Windows.Forms.CheckBox
    Friend WithEvents lblEmailContabilidade As System.Windows.Forms.Label
    Friend WithEvents txtEmailContabilidade As System.Windows.Forms.TextBox
    Friend WithEvents CheckRetirarDescontoBaseICMS As System.Windows.Forms.CheckBox
    Friend WithEvents CheckRetirarICMSPisCofins As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCakcularIBS As System.Windows.Forms.CheckBox
    Friend WithEvents CheckPedirCpf As System.Windows.Forms.CheckBox
    Friend WithEvents CheckEncerrarACBR As System.Windows.Forms.CheckBox
    Friend WithEvents checkVerificarACBR As System.Windows.Forms.CheckBox
    Friend WithEvents CheckStatusAcbr As System.Windows.Forms.CheckBox
    Friend WithEvents tabGeral As System.Windows.Forms.TabPage
    Friend WithEvents CheckResumo40 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaixaEstoque As System.Windows.Forms.CheckBox
    Friend WithEvents CheckReceberDataCombo As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAtualizarLançamentoCaixa As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAtualizarLancamentoMovimento As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAtualizarLancamentoSAT As System.Windows.Forms.CheckBox
    Friend WithEvents CheckExibirRetiras As System.Windows.Forms.CheckBox
    Friend WithEvents CheckExibirNotas As System.Windows.Forms.CheckBox
    Friend WithEvents CheckLimparRegistros As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAgruparPedidos As System.Windows.Forms.CheckBox
    Friend WithEvents lblTotalLinhasGrid As System.Windows.Forms.Label
    Friend WithEvents txtTotalLinhasGrid As System.Windows.Forms.TextBox
    Friend WithEvents lblAtualizaPedidos As System.Windows.Forms.Label
    Friend WithEvents cboxAtualizaPedidos As System.Windows.Forms.ComboBox
    Friend WithEvents lblDiasBaixados As System.Windows.Forms.Label
    Friend WithEvents cboxDiasBaixados As System.Windows.Forms.ComboBox
    Friend WithEvents cmdGravar As System.Windows.Forms.Button
End Class
