''' <summary>
''' Loads cash-register settings from the INI file through Fu_le_Meuini into the shared
''' mVariaveisConfig, then copies them onto the controls of frmConfigCaixa. When a key reads back
''' empty, the loaders write a default to ArquivoIni with WritePrivateProfileString and store the
''' same default in memory. Each loader pairs with a tab filler: CarregaVariaveisCupomFiscal and SAT
''' feed the CFe tab, CarregaVariaveisCupomNaoFiscal feeds the non-fiscal tab, SAT feeds the SAT
''' tab, and Geral feeds the general tab. Loaders must run before fillers, because the fillers read
''' mVariaveisConfig rather than the file for those values. Many other flags skip mVariaveisConfig
''' and are read from the file while the tab is being filled.
''' </summary>
Public Class cCarregaDados
    ''' <summary>
    ''' Loads the five fiscal-receipt settings, each in the same read-then-default pattern. For
    ''' example, a blank ImpressoraFiscal entry becomes "Bematech" in both the file and memory, so
    ''' the CFe tab combo later shows Bematech.
    ''' </summary>
    Sub CarregaVariaveisCupomFiscal()

        mVariaveisConfig.ImpressoraFiscalUtl = Fu_le_Meuini("Sistema", "ImpressoraFiscal ", 10)
        ' An empty read counts as a missing key. The default is written so later loads find it,
        ' and it is also set in memory so this session does not need to read the file again.
        If mVariaveisConfig.ImpressoraFiscalUtl = "" Then
            WritePrivateProfileString("Sistema", "ImpressoraFiscal  ", "Bematech", ArquivoIni)
            mVariaveisConfig.ImpressoraFiscalUtl = "Bematech"
        End If

        mVariaveisConfig.ImpressaoManualCFe = Fu_le_Meuini("Caixa", "ImpressaoManualCFe", 3)
        If mVariaveisConfig.ImpressaoManualCFe = "" Then
            WritePrivateProfileString("Caixa", "ImpressaoManualCFe", "N", ArquivoIni)
            mVariaveisConfig.ImpressaoManualCFe = "N"
        End If

        ' This flag only ticks chkPerguntarImprimir on the CFe tab when ImpressaoAutoSAT is not
        ' "N", so the two values work together.
        mVariaveisConfig.PerguntarImprimirCFe = Fu_le_Meuini("Caixa", "PerguntarImprimir ", 3)
        If mVariaveisConfig.PerguntarImprimirCFe = "" Then
            WritePrivateProfileString("Caixa", "PerguntarImprimir ", "N", ArquivoIni)
            mVariaveisConfig.PerguntarImprimirCFe = "N"
        End If

        mVariaveisConfig.PerguntarSatAposReceber = Fu_le_Meuini("Caixa", "PerguntarSatAposReceber ", 3)
        If mVariaveisConfig.PerguntarSatAposReceber = "" Then
            WritePrivateProfileString("Caixa", "PerguntarSatAposReceber ", "N", ArquivoIni)
            mVariaveisConfig.PerguntarSatAposReceber = "N" ' Recebendo antes da criação do arquivo xml
        End If

        ' Unlike its neighbours, this flag lives in the Cupom section, not Caixa, and drives
        ' chkCodBarras.
        mVariaveisConfig.ImprimeCodBarras = Fu_le_Meuini("Cupom", "ImprimeBarras ", 3)
        If mVariaveisConfig.ImprimeCodBarras = "" Then
            WritePrivateProfileString("Cupom", "ImprimeBarras ", "N", ArquivoIni)
            mVariaveisConfig.ImprimeCodBarras = "N"
        End If

    End Sub
    ''' <summary>
    ''' Loads four non-fiscal printing flags, each defaulting to "N", and five order header lines.
    ''' PreenchendoDadosAbas_CupomNaoFiscal reads all of them from mVariaveisConfig, so this must
    ''' run before it.
    ''' </summary>
    Sub CarregaVariaveisCupomNaoFiscal() 'CUPOM NÂO FISCAL

        mVariaveisConfig.SelecionarImpressora = Fu_le_Meuini("Caixa", "SelecionarImpressora  ", 3)
        If mVariaveisConfig.SelecionarImpressora = "" Then
            WritePrivateProfileString("Caixa", "SelecionarImpressora ", "N", ArquivoIni)
            mVariaveisConfig.SelecionarImpressora = "N"
        End If


        mVariaveisConfig.VisualizaPedido = Fu_le_Meuini("Caixa", "VisualizarPedido  ", 3)
        If mVariaveisConfig.VisualizaPedido = "" Then
            WritePrivateProfileString("Caixa", "VisualizarPedido ", "N", ArquivoIni)
            mVariaveisConfig.VisualizaPedido = "N"
        End If

        mVariaveisConfig.PerguntarImprimirNaoFiscal = Fu_le_Meuini("Caixa", "PerguntarImprimirNaoFiscal", 3)
        If mVariaveisConfig.PerguntarImprimirNaoFiscal = "" Then
            WritePrivateProfileString("Caixa", "PerguntarImprimirNaoFiscal", "N", ArquivoIni)
            mVariaveisConfig.PerguntarImprimirNaoFiscal = "N"
        End If


        ' The key named "Imprime" holds the direct non-fiscal printing flag that ticks
        ' chkImpDiretaNaoFical.
        mVariaveisConfig.ImpressaoNaoFiscalDireta = Fu_le_Meuini("Caixa", "Imprime", 3)
        If mVariaveisConfig.ImpressaoNaoFiscalDireta = "" Then
            WritePrivateProfileString("Caixa", "Imprime", "N", ArquivoIni)
            mVariaveisConfig.ImpressaoNaoFiscalDireta = "N"
        End If

        ' All five header lines are read before any default is written. Each blank line is then
        ' handled on its own, so lines that already have text are never overwritten.
        mVariaveisConfig.Cab1 = Fu_le_Meuini("Pedido", "CabPed1 ", 100)
        mVariaveisConfig.Cab2 = Fu_le_Meuini("Pedido", "CabPed2 ", 100)
        mVariaveisConfig.Cab3 = Fu_le_Meuini("Pedido", "CabPed3 ", 100)
        mVariaveisConfig.Cab4 = Fu_le_Meuini("Pedido", "CabPed4 ", 100)
        mVariaveisConfig.Cab5 = Fu_le_Meuini("Pedido", "CabPed5 ", 100)
        ' A single space, not an empty string, is written and kept for this load, and the header
        ' text boxes show that space. Read back, it is trimmed to "" and written again.
        If mVariaveisConfig.Cab1 = "" Then
            WritePrivateProfileString("Pedido", "CabPed1", " ", ArquivoIni)
            mVariaveisConfig.Cab1 = " "
        End If

        If mVariaveisConfig.Cab2 = "" Then
            WritePrivateProfileString("Pedido", "CabPed2", " ", ArquivoIni)
            mVariaveisConfig.Cab2 = " "
        End If

        If mVariaveisConfig.Cab3 = "" Then
            WritePrivateProfileString("Pedido", "CabPed3", " ", ArquivoIni)
            mVariaveisConfig.Cab3 = " "
        End If

        If mVariaveisConfig.Cab4 = "" Then
            WritePrivateProfileString("Pedido", "CabPed4", " ", ArquivoIni)
            mVariaveisConfig.Cab4 = " "
        End If

        If mVariaveisConfig.Cab5 = "" Then
            WritePrivateProfileString("Pedido", "CabPed5", " ", ArquivoIni)
            mVariaveisConfig.Cab5 = " "
        End If


    End Sub
    ''' <summary>
    ''' Loads the SAT and NFC-e activation flags, the SAT module name and two SAT printing flags,
    ''' all feeding the SAT and CFe tabs. DefaultPrintReport runs last, after every value here has
    ''' been assigned.
    ''' </summary>
    Sub SAT()
        mVariaveisConfig.SATEcfAtivo = Fu_le_Meuini("SAT", "Ativo ", 3)
        ' The NFC-e flag lives in the CAIXA section although it is loaded with the SAT values.
        ' Both flags are read before either default is written.
        mVariaveisConfig.NFCeAtivo = Fu_le_Meuini("CAIXA", "NFCE ", 3)

        If mVariaveisConfig.SATEcfAtivo = "" Then
            WritePrivateProfileString("SAT", "Ativo", "N", ArquivoIni)
            mVariaveisConfig.SATEcfAtivo = "N"
        End If

        If mVariaveisConfig.NFCeAtivo = "" Then
            WritePrivateProfileString("CAIXA", "NFCE", "N", ArquivoIni)
            mVariaveisConfig.NFCeAtivo = "N"
        End If

        ' The default "Bematech" is one of the four names that PreenchendoDadosAbas_SAT puts in
        ' cboxModuloSat.
        mVariaveisConfig.ModuloSATutl = Fu_le_Meuini("SAT", "ModuloSAT", 10)
        If mVariaveisConfig.ModuloSATutl = "" Then
            WritePrivateProfileString("SAT", "ModuloSAT", "Bematech", ArquivoIni)
            mVariaveisConfig.ModuloSATutl = "Bematech"
        End If


        ' Besides ticking chkImpAutoSAT, this value gates chkPerguntarImprimir on the CFe tab. The
        ' "N" default here leaves that box unticked even when PerguntarImprimir is "S".
        mVariaveisConfig.ImpressaoAutoSAT = Fu_le_Meuini("SAT", "ImpAutomaticaSAT", 3)
        If mVariaveisConfig.ImpressaoAutoSAT = "" Then
            WritePrivateProfileString("SAT", "ImpAutomaticaSAT", "N", ArquivoIni)
            mVariaveisConfig.ImpressaoAutoSAT = "N"
        End If


        mVariaveisConfig.VisualizaCupomSAT = Fu_le_Meuini("SAT", "VisualizaCupomSAT", 3)
        If mVariaveisConfig.VisualizaCupomSAT = "" Then
            WritePrivateProfileString("SAT", "VisualizaCupomSAT", "N", ArquivoIni)
            mVariaveisConfig.VisualizaCupomSAT = "N"
        End If

        ' This stays the last step, so it runs only once every SAT setting is in mVariaveisConfig.
        mVariaveis_Relatorio_Caixa.PrintManagement.DefaultPrintReport()
    End Sub
    ''' <summary>
    ''' Loads general cash-register settings. Unlike the other loaders, it sets a form control
    ''' directly, and it leaves BaixarEstoque with no default.
    ''' </summary>
    Sub Geral()

        ' Trim and ToUpper make the check tolerant: a stored "s " becomes "S" and ticks
        ' CheckResumo40. No default is written for this key.
        If Fu_le_Meuini("Caixa", "Fechamento40Colunas", 3).Trim.ToUpper = "S" Then
            frmConfigCaixa.CheckResumo40.Checked = True
        Else
            frmConfigCaixa.CheckResumo40.Checked = False
        End If

        ' No default here: an empty value stays empty, nothing is written to the file, and
        ' chkBaixaEstoque ends up unticked.
        mVariaveisConfig.BaixaEstoqueCaixa = Fu_le_Meuini("Caixa", "BaixarEstoque ", 3)

        ' The grid limit is kept as a string; the "200" default is shown unchanged in
        ' txtTotalLinhasGrid.
        mVariaveisConfig.TotalLinhasGrid = Fu_le_Meuini("Caixa", "LimiteLinhasGrid ", 5)
        If mVariaveisConfig.TotalLinhasGrid = "" Then
            WritePrivateProfileString("Caixa", "LimiteLinhasGrid", "200", ArquivoIni)
            mVariaveisConfig.TotalLinhasGrid = "200"
        End If

        ' Stored values are either "NaoAtualizar" or one of the numeric strings matched in
        ' PreenchendoDadosAbas_Geral. The default selects "Não Atualizar".
        mVariaveisConfig.TempoAtualizaPedidos = Fu_le_Meuini("Caixa", "TempoAtualizaPedAuto", 20)
        If mVariaveisConfig.TempoAtualizaPedidos = "" Then
            WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "NaoAtualizar", ArquivoIni)
            mVariaveisConfig.TempoAtualizaPedidos = "NaoAtualizar"
        End If

        mVariaveisConfig.MostraBaixados = Fu_le_Meuini("Caixa", "MostrarMaximoBaixados", 20)
        If mVariaveisConfig.MostraBaixados = "" Then
            WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "1D", ArquivoIni)
            mVariaveisConfig.MostraBaixados = "1D"
        End If

    End Sub

    ''' <summary>
    ''' Fills the fiscal receipt tab from mVariaveisConfig, so CarregaVariaveisCupomFiscal and SAT
    ''' must run first. A flag ticks its box only when it is an uppercase "S"; "s" leaves the box
    ''' unchecked.
    ''' </summary>
    Sub PreenchendoDadosAbas_CFe()
        With frmConfigCaixa
            ' The item list is cleared and refilled on every call, so reopening the tab never
            ' duplicates printer names.
            .cboxImpressoraECF.Items.Clear()
            .cboxImpressoraECF.Items.Add("Bematech")
            .cboxImpressoraECF.Items.Add("Sweda")
            .cboxImpressoraECF.Items.Add("Daruma")
            .cboxImpressoraECF.Items.Add("Elgin")
            .cboxImpressoraECF.Items.Add("Dimep")
            ' Text is assigned only after the list is rebuilt, so the stored printer name is
            ' applied to the fresh item list.
            .cboxImpressoraECF.Text = mVariaveisConfig.ImpressoraFiscalUtl
            '-------------------------------------------------------
            If mVariaveisConfig.ImpressaoManualCFe = "S" Then
                .chkImpManual.Checked = True
            Else
                .chkImpManual.Checked = False
            End If
            '-------------------------------------------------------
            If mVariaveisConfig.ImpressaoAutoSAT = "S" Then
                .chkImpAutoSAT.Checked = True
            Else
                .chkImpAutoSAT.Checked = False
            End If

            If mVariaveisConfig.PerguntarSatAposReceber = "S" Then
                .CheckPerguntarSatApósReceber.Checked = True
            Else
                .CheckPerguntarSatApósReceber.Checked = False
            End If

            ' No loader in this class assigns VisualizarReimpressão, so this box reflects whatever
            ' value mVariaveisConfig already holds.
            If mVariaveisConfig.VisualizarReimpressão = "S" Then
                .CheckVisualizarReimpressão.Checked = True
            Else
                .CheckVisualizarReimpressão.Checked = False
            End If


            ' Both conditions must hold. For example, PerguntarImprimir "S" with ImpAutomaticaSAT
            ' "N" leaves the box unticked. If SAT() has not run, ImpressaoAutoSAT has not been
            ' defaulted to "N" yet.
            If mVariaveisConfig.PerguntarImprimirCFe = "S" Then
                If mVariaveisConfig.ImpressaoAutoSAT <> "N" Then
                    .chkPerguntarImprimir.Checked = True
                Else

                    .chkPerguntarImprimir.Checked = False
                End If
            Else
                .chkPerguntarImprimir.Checked = False
            End If

            '--------------------------------------------------------'
            If mVariaveisConfig.ImprimeCodBarras = "S" Then
                .chkCodBarras.Checked = True
            Else
                .chkCodBarras.Checked = False
            End If
            '--------------------------------------
        End With
    End Sub

    ''' <summary>
    ''' Fills the non-fiscal tab from values set by CarregaVariaveisCupomNaoFiscal, so that loader
    ''' must run first. Each flag ticks its box only when it equals "S".
    ''' </summary>
    Sub PreenchendoDadosAbas_CupomNaoFiscal()
        With frmConfigCaixa
            If mVariaveisConfig.SelecionarImpressora = "S" Then
                .chkSelecionaImpCupVen.Checked = True
            Else
                .chkSelecionaImpCupVen.Checked = False
            End If
            '-----------------------------------------------
            '--------------------------------------
            If mVariaveisConfig.VisualizaPedido = "S" Then
                .chkVisualizaPedImpresso.Checked = True
            Else
                .chkVisualizaPedImpresso.Checked = False
            End If

            '--------------------------------------------------

            If mVariaveisConfig.PerguntarImprimirNaoFiscal = "S" Then
                .chkPerguntaImpNaoFiscal.Checked = True
            Else
                .chkPerguntaImpNaoFiscal.Checked = False
            End If
            '--------------------------------------------------
            If mVariaveisConfig.ImpressaoNaoFiscalDireta = "S" Then
                .chkImpDiretaNaoFical.Checked = True
            Else
                .chkImpDiretaNaoFical.Checked = False
            End If
            '-----------------------------------
            .txtCab1.Text = mVariaveisConfig.Cab1
            .txtCab2.Text = mVariaveisConfig.Cab2
            .txtCab3.Text = mVariaveisConfig.Cab3
            .txtCab4.Text = mVariaveisConfig.Cab4
            .txtCab5.Text = mVariaveisConfig.Cab5
        End With
    End Sub
    ''' <summary>
    ''' Fills the SAT tab. Most flags here are read straight from the file instead of from
    ''' mVariaveisConfig, and they match "S" or "s".
    ''' </summary>
    Sub PreenchendoDadosAbas_SAT()
        With frmConfigCaixa
            ' The XML version and accounting e-mail are read straight from the file and trimmed.
            ' No default is written for either, so the boxes simply show what the file holds.
            .txtVersãoXML.Text = Fu_le_Meuini("sat", "versao", 10).Trim
            .txtEmailContabilidade.Text = Fu_le_Meuini("sat", "EmailContabilidade", 300).Trim

            ' These two flags and ModuloSATutl come from SAT(), which must have run before this
            ' method.
            If mVariaveisConfig.NFCeAtivo = "S" Then
                .CheckNFCe.Checked = True
            Else
                .CheckNFCe.Checked = False
            End If

            If mVariaveisConfig.SATEcfAtivo = "S" Then
                .chkSATAtivo.Checked = True
            Else
                .chkSATAtivo.Checked = False
            End If

            ' The flags from here on use ToUpper without Trim, unlike the general tab, so a value
            ' with padding around the "S" does not tick its box.
            If Fu_le_Meuini("Caixa", "DescontoBaseICMS", 3).ToUpper = "S" Then
                .CheckRetirarDescontoBaseICMS.Checked = True
            Else
                .CheckRetirarDescontoBaseICMS.Checked = False
            End If

            If Fu_le_Meuini("Caixa", "RetirarIcmsBasePisCofins", 3).ToUpper = "S" Then
                .CheckRetirarICMSPisCofins.Checked = True
            Else
                .CheckRetirarICMSPisCofins.Checked = False
            End If

            ' This flag is read from the Produtos section, although it is shown on the SAT tab.
            If Fu_le_Meuini("Produtos", "ReformaTributaria", 3).ToUpper = "S" Then
                .CheckCakcularIBS.Checked = True
            Else
                .CheckCakcularIBS.Checked = False
            End If

            If Fu_le_Meuini("SAT", "AtualizarLancamentoItensNota", 3).ToUpper = "S" Then
                .CheckAtualiarItensNota.Checked = True
            Else
                .CheckAtualiarItensNota.Checked = False
            End If

            If Fu_le_Meuini("caixa", "EncerrarACBR", 3).ToUpper = "S" Then
                .CheckEncerrarACBR.Checked = True
            Else
                .CheckEncerrarACBR.Checked = False
            End If

            If Fu_le_Meuini("caixa", "VerificarErrosSAT", 3).ToUpper = "S" Then
                .CheckVerificarErrosSAT.Checked = True
            Else
                .CheckVerificarErrosSAT.Checked = False
            End If

            If Fu_le_Meuini("caixa", "BloquearPedidosNaoRecebidos", 3).ToUpper = "S" Then
                .CheckBloquearSatSemReceber.Checked = True
            Else
                .CheckBloquearSatSemReceber.Checked = False
            End If


            If Fu_le_Meuini("caixa", "VerificarACBR", 3).ToUpper = "S" Then
                .checkVerificarACBR.Checked = True
            Else
                .checkVerificarACBR.Checked = False
            End If
            '------------------------------PEDIR CPF
            If Fu_le_Meuini("caixa", "pedircpf", 3).ToUpper = "S" Then
                .CheckPedirCpf.Checked = True
            Else
                .CheckPedirCpf.Checked = False
            End If
            '----------------------------------------

            '------------------------------PERGUNTAR IMPRIMIR SAT
            If Fu_le_Meuini("sat", "perguntarImprimir", 3).ToUpper = "S" Then
                .CheckPerguntarImprimir.Checked = True
            Else
                .CheckPerguntarImprimir.Checked = False
            End If
            '----------------------------------------
            If Fu_le_Meuini("caixa", "VerificarStatusOperacional", 3).ToUpper = "S" Then
                .CheckStatusAcbr.Checked = True
            Else
                .CheckStatusAcbr.Checked = False
            End If
            '-----------------------------------------
            .cboxModuloSat.Items.Clear()
            .cboxModuloSat.Items.Add("Bematech")
            .cboxModuloSat.Items.Add("Dimep")
            .cboxModuloSat.Items.Add("Sweda")
            .cboxModuloSat.Items.Add("Elgin")

            .cboxModuloSat.Text = mVariaveisConfig.ModuloSATutl
            '-------------------------------------------------------
            If mVariaveisConfig.VisualizaCupomSAT = "S" Then
                .chkVisualizaCupomSAT.Checked = True
            Else
                .chkVisualizaCupomSAT.Checked = False
            End If
        End With
    End Sub
    ''' <summary>
    ''' Fills the general tab. Only BaixaEstoqueCaixa, TotalLinhasGrid, TempoAtualizaPedidos and
    ''' MostraBaixados come from Geral() through mVariaveisConfig; every other flag is read from the
    ''' file here, trimmed and upper-cased.
    ''' </summary>
    Sub PreenchendoDadosAbas_Geral()
        With frmConfigCaixa


            If mVariaveisConfig.BaixaEstoqueCaixa = "S" Then
                .chkBaixaEstoque.Checked = True
            Else
                .chkBaixaEstoque.Checked = False
            End If

            ' Trim plus ToUpper means " s" ticks the box, the same rule Geral() uses for
            ' Fechamento40Colunas.
            If Fu_le_Meuini("caixa", "ReceberDataCombo", 3).Trim.ToUpper = "S" Then
                .CheckReceberDataCombo.Checked = True
            Else
                .CheckReceberDataCombo.Checked = False
            End If


            If Fu_le_Meuini("caixa", "AtualizarLancamento", 3).Trim.ToUpper = "S" Then
                .CheckAtualizarLançamentoCaixa.Checked = True
            Else
                .CheckAtualizarLançamentoCaixa.Checked = False
            End If

            ''-----------------------------
            If Fu_le_Meuini("caixa", "AtualizarLancamentoMovimento", 3).Trim.ToUpper = "S" Then
                .CheckAtualizarLancamentoMovimento.Checked = True
            Else
                .CheckAtualizarLancamentoMovimento.Checked = False
            End If
            ''-----------------------------------
            If Fu_le_Meuini("caixa", "AtualizarLancamentoSAT", 3).Trim.ToUpper = "S" Then
                .CheckAtualizarLancamentoSAT.Checked = True
            Else
                .CheckAtualizarLancamentoSAT.Checked = False
            End If


            'ExibirRetiras
            If Fu_le_Meuini("caixa", "ExibirRetiras", 3).Trim.ToUpper = "S" Then
                .CheckExibirRetiras.Checked = True
            Else
                .CheckExibirRetiras.Checked = False
            End If
            'ExibirNotas 
            If Fu_le_Meuini("caixa", "ExibirNotas", 3).Trim.ToUpper = "S" Then
                .CheckExibirNotas.Checked = True
            Else
                .CheckExibirNotas.Checked = False
            End If
            'LimparRegistrosAuto 
            If Fu_le_Meuini("caixa", "LimparRegistrosAuto", 3).Trim.ToUpper = "S" Then
                .CheckLimparRegistros.Checked = True
            Else
                .CheckLimparRegistros.Checked = False
            End If


            'permiteAgrupar Pedidos
            If Fu_le_Meuini("caixa", "permiteAgruparPedidos", 3).Trim.ToUpper = "S" Then
                .CheckAgruparPedidos.Checked = True
            Else
                .CheckAgruparPedidos.Checked = False
            End If
            '----------------------------------------------------
            .txtTotalLinhasGrid.Text = mVariaveisConfig.TotalLinhasGrid
            ' Clearing the items also clears the selection. A stored interval that matches none of
            ' the cases below therefore leaves the combo with nothing selected.
            .cboxAtualizaPedidos.Items.Clear()
            .cboxAtualizaPedidos.Items.Add("Não Atualizar")
            .cboxAtualizaPedidos.Items.Add("01 Minuto")
            .cboxAtualizaPedidos.Items.Add("03 Minutos")
            .cboxAtualizaPedidos.Items.Add("05 Minutos")
            .cboxAtualizaPedidos.Items.Add("10 Minutos")
            .cboxAtualizaPedidos.Items.Add("15 Minutos")
            .cboxAtualizaPedidos.Items.Add("30 Minutos")

            ' Each stored number is the label's minutes times 60000. For example, "180000" divided
            ' by 60000 gives 3, which selects "03 Minutos" at index 2. The item order above must
            ' stay aligned with these indexes.
            If mVariaveisConfig.TempoAtualizaPedidos = "NaoAtualizar" Then
                .cboxAtualizaPedidos.SelectedIndex = 0
            ElseIf mVariaveisConfig.TempoAtualizaPedidos = "60000" Then
                .cboxAtualizaPedidos.SelectedIndex = 1
            ElseIf mVariaveisConfig.TempoAtualizaPedidos = "180000" Then
                .cboxAtualizaPedidos.SelectedIndex = 2
            ElseIf mVariaveisConfig.TempoAtualizaPedidos = "300000" Then
                .cboxAtualizaPedidos.SelectedIndex = 3
            ElseIf mVariaveisConfig.TempoAtualizaPedidos = "600000" Then
                .cboxAtualizaPedidos.SelectedIndex = 4
            ElseIf mVariaveisConfig.TempoAtualizaPedidos = "900000" Then
                .cboxAtualizaPedidos.SelectedIndex = 5
            ElseIf mVariaveisConfig.TempoAtualizaPedidos = "1800000" Then
                .cboxAtualizaPedidos.SelectedIndex = 6

            End If


            '--------------------------------------------------------
            .cboxDiasBaixados.Items.Clear()
            .cboxDiasBaixados.Items.Add("1 dia atrás")
            .cboxDiasBaixados.Items.Add("2 dia atrás")
            .cboxDiasBaixados.Items.Add("3 dia atrás")
            .cboxDiasBaixados.Items.Add("1 semana atrás")
            .cboxDiasBaixados.Items.Add("2 semanas atrás")
            .cboxDiasBaixados.Items.Add("1 mês atrás")
            .cboxDiasBaixados.Items.Add("todos")

            '----------------------------------------------------------
            If mVariaveisConfig.MostraBaixados = "1D" Then
                .cboxDiasBaixados.SelectedIndex = 0
            ElseIf mVariaveisConfig.MostraBaixados = "2D" Then
                .cboxDiasBaixados.SelectedIndex = 1
            ElseIf mVariaveisConfig.MostraBaixados = "3D" Then
                .cboxDiasBaixados.SelectedIndex = 2
            ElseIf mVariaveisConfig.MostraBaixados = "1S" Then
                .cboxDiasBaixados.SelectedIndex = 3
            ElseIf mVariaveisConfig.MostraBaixados = "2S" Then
                .cboxDiasBaixados.SelectedIndex = 4
            ElseIf mVariaveisConfig.MostraBaixados = "1M" Then
                .cboxDiasBaixados.SelectedIndex = 5
            ElseIf mVariaveisConfig.MostraBaixados = "todos" Then
                .cboxDiasBaixados.SelectedIndex = 6

            End If
        End With
    End Sub


End Class
