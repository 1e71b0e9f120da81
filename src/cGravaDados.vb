''' <summary>
''' Copies the settings on the tabs of frmConfigCaixa into the INI file named by ArquivoIni through
''' the Windows WritePrivateProfileString API, with one public method per tab and no state kept in
''' the class itself. Each check box becomes "S" or "N" under a section and key, and text boxes and
''' combos are written as text. Some settings are also copied into mVariaveisConfig, into
''' module-level values such as FuncaoSAT and TempoDeAtualizacaoDePedidos, or into the Enabled state
''' of controls on the Caixa form, so the running program follows the change at once. The methods do
''' not depend on each other and can run in any order. The same key is written by two methods only
''' where both read the same check box, so the later call writes the same value again.
''' </summary>
Public Class cGravaDados
    ''' <summary>
    ''' Saves the fiscal coupon tab. The printer name is saved first, then the flags. Manual CF-e
    ''' printing and automatic SAT printing also switch buttons on the Caixa form. Three other flags
    ''' are also mirrored into mVariaveisConfig.
    ''' </summary>
    Public Sub GravaDadosAbas_CupomFiscal()
        With frmConfigCaixa
            ' The combo text is stored exactly as shown, so with no selection the stored value is
            ' empty.
            WritePrivateProfileString("Sistema", "ImpressoraFiscal  ", .cboxImpressoraECF.Text, ArquivoIni)
            If .chkImpManual.Checked Then
                WritePrivateProfileString("Caixa", "ImpressaoManualCFe", "S", ArquivoIni)
                ' My.Forms.Caixa is the default instance of that form, and reading it creates the
                ' form if it does not exist yet, so this line works whether or not the cashier
                ' screen is open.
                My.Forms.Caixa.cmdCFe.Enabled = True
            Else
                WritePrivateProfileString("Caixa", "ImpressaoManualCFe", "N", ArquivoIni)
                My.Forms.Caixa.cmdCFe.Enabled = False
            End If

            ' This flag also controls BtnReceber: checking it enables the receive button on Caixa
            ' and unchecking it disables it, and the in-memory copy in mVariaveisConfig is updated
            ' together with the INI.
            If .chkImpAutoSAT.Checked Then
                WritePrivateProfileString("SAT", "ImpAutomaticaSAT", "S", ArquivoIni)
                mVariaveisConfig.ImpressaoAutoSAT = "S"
                My.Forms.Caixa.BtnReceber.Enabled = True
            Else
                WritePrivateProfileString("SAT", "ImpAutomaticaSAT", "N", ArquivoIni)
                mVariaveisConfig.ImpressaoAutoSAT = "N"
                My.Forms.Caixa.BtnReceber.Enabled = False
            End If

            ' Writes the same Caixa key and reads the same check box as
            ' GravandoDadosAbas_CupomSimples, but only this method also updates
            ' mVariaveisConfig.PerguntarImprimirCFe.
            If .chkPerguntarImprimir.Checked Then
                WritePrivateProfileString("Caixa", "PerguntarImprimir", "S", ArquivoIni)
                mVariaveisConfig.PerguntarImprimirCFe = "S"
            Else
                WritePrivateProfileString("Caixa", "PerguntarImprimir", "N", ArquivoIni)
                mVariaveisConfig.PerguntarImprimirCFe = "N"
            End If


            ' Code that reads mVariaveisConfig sees the new value at once, without reading the INI
            ' again.
            If .CheckPerguntarSatApósReceber.Checked Then
                WritePrivateProfileString("Caixa", "PerguntarSatAposReceber", "S", ArquivoIni)
                mVariaveisConfig.PerguntarSatAposReceber = "S"
            Else
                WritePrivateProfileString("Caixa", "PerguntarSatAposReceber ", "N", ArquivoIni)
                mVariaveisConfig.PerguntarSatAposReceber = "N"
            End If


            If .CheckVisualizarReimpressão.Checked Then
                WritePrivateProfileString("Caixa", "VisualizarReimpressao", "S", ArquivoIni)
                mVariaveisConfig.VisualizarReimpressão = "S"
            Else
                WritePrivateProfileString("Caixa", "VisualizarReimpressao ", "N", ArquivoIni)
                mVariaveisConfig.VisualizarReimpressão = "N"
            End If


            '[Cupom]
            'ImprimeBarras

            If .chkCodBarras.Checked Then
                ' The [Cupom] section has only this barcode flag; it changes nothing in memory.
                WritePrivateProfileString("Cupom", "ImprimeBarras ", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Cupom", "ImprimeBarras ", "N", ArquivoIni)
            End If

        End With
    End Sub
    ''' <summary>
    ''' Saves the non-fiscal order printing tab. Everything goes only to the INI: no
    ''' mVariaveisConfig field and no control on Caixa changes here.
    ''' </summary>
    Public Sub GravandoDadosAbas_CupomSimples()
        With frmConfigCaixa
            If .chkSelecionaImpCupVen.Checked Then
                WritePrivateProfileString("Caixa", "SelecionarImpressora ", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "SelecionarImpressora ", "N", ArquivoIni)
            End If
            If .chkVisualizaPedImpresso.Checked Then
                WritePrivateProfileString("Caixa", "VisualizarPedido ", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "VisualizarPedido ", "N", ArquivoIni)
            End If

            ' This is the same check box and key as in GravaDadosAbas_CupomFiscal, so whichever
            ' method runs later simply writes the same "S" or "N" again.
            If .chkPerguntarImprimir.Checked Then
                WritePrivateProfileString("Caixa", "PerguntarImprimir", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "PerguntarImprimir", "N", ArquivoIni)
            End If

            If .chkPerguntaImpNaoFiscal.Checked Then
                WritePrivateProfileString("Caixa", "PerguntarImprimirNaoFiscal", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "PerguntarImprimirNaoFiscal", "N", ArquivoIni)
            End If

            If .chkImpDiretaNaoFical.Checked Then
                WritePrivateProfileString("Caixa", "Imprime", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "Imprime", "N", ArquivoIni)
            End If


            ' The five order header lines are written as typed, with no trimming. A blank text box
            ' stores an empty value for its CabPed key rather than removing the key.
            WritePrivateProfileString("Pedido", "CabPed1", .txtCab1.Text, ArquivoIni)
            WritePrivateProfileString("Pedido", "CabPed2", .txtCab2.Text, ArquivoIni)
            WritePrivateProfileString("Pedido", "CabPed3", .txtCab3.Text, ArquivoIni)
            WritePrivateProfileString("Pedido", "CabPed4", .txtCab4.Text, ArquivoIni)
            WritePrivateProfileString("Pedido", "CabPed5", .txtCab5.Text, ArquivoIni)

        End With
    End Sub
    ''' <summary>
    ''' Saves the SAT tab: the XML version, the accounting email, then a series of flags spread over
    ''' the SAT, Caixa, Produtos and sat sections. It then sets SAT and NFC-e activation in both the
    ''' INI and mVariaveisConfig, and chooses the FuncaoSAT implementation from the selected module.
    ''' </summary>
    Public Sub GravandoDadosAbas_SAT()
        With frmConfigCaixa
            ' A decimal comma becomes a period before saving, so typing "1,5" stores "1.5"
            ' whatever separator the user typed.
            WritePrivateProfileString("sat", "versao", .txtVersãoXML.Text.Replace(",", "."), ArquivoIni)
            ' Leading and trailing blanks are trimmed from the email; an empty field stores an
            ' empty value.
            WritePrivateProfileString("sat", "EmailContabilidade", .txtEmailContabilidade.Text.Trim, ArquivoIni)

            If .CheckRetirarICMSPisCofins.Checked Then
                WritePrivateProfileString("Caixa", "RetirarIcmsBasePisCofins", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "RetirarIcmsBasePisCofins", "N", ArquivoIni)
            End If

            If .CheckRetirarDescontoBaseICMS.Checked Then
                WritePrivateProfileString("Caixa", "DescontoBaseICMS", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "DescontoBaseICMS", "N", ArquivoIni)
            End If

            ' This flag is the only one on this tab saved under the Produtos section.
            If .CheckCakcularIBS.Checked Then
                WritePrivateProfileString("Produtos", "ReformaTributaria", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Produtos", "ReformaTributaria", "N", ArquivoIni)
            End If

            If .CheckAtualiarItensNota.Checked Then
                WritePrivateProfileString("SAT", "AtualizarLancamentoItensNota", "S", ArquivoIni)
            Else
                WritePrivateProfileString("SAT", "AtualizarLancamentoItensNota", "N", ArquivoIni)
            End If

            If .CheckVerificarErrosSAT.Checked Then
                WritePrivateProfileString("Caixa", "VerificarErrosSAT", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "VerificarErrosSAT", "N", ArquivoIni)
            End If

            If .CheckEncerrarACBR.Checked Then
                WritePrivateProfileString("Caixa", "EncerrarACBR", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "EncerrarACBR", "N", ArquivoIni)
            End If

            ' GravandoDadosAbas_Geral writes the same Caixa/BaixarEstoque key from the same
            ' chkBaixaEstoque box, so saving either tab gives the same result.
            If .chkBaixaEstoque.Checked Then
                WritePrivateProfileString("Caixa", "BaixarEstoque", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "BaixarEstoque", "N", ArquivoIni)
            End If


            If .CheckBloquearSatSemReceber.Checked Then
                WritePrivateProfileString("Caixa", "BloquearPedidosNaoRecebidos", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "BloquearPedidosNaoRecebidos", "N", ArquivoIni)
            End If

            If .checkVerificarACBR.Checked Then
                WritePrivateProfileString("Caixa", "VerificarACBR", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "VerificarACBR", "N", ArquivoIni)
            End If

            If .CheckPedirCpf.Checked Then
                WritePrivateProfileString("Caixa", "pedircpf", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "pedircpf", "N", ArquivoIni)
            End If

            ' This is a different check box (CheckPerguntarImprimir) and a different key from
            ' chkPerguntarImprimir, which writes Caixa/PerguntarImprimir. This one writes under
            ' the sat section.
            If .CheckPerguntarImprimir.Checked Then
                WritePrivateProfileString("sat", "perguntarImprimir", "S", ArquivoIni)
            Else
                WritePrivateProfileString("sat", "perguntarImprimir", "N", ArquivoIni)
            End If


            If .CheckStatusAcbr.Checked Then
                WritePrivateProfileString("Caixa", "VerificarStatusOperacional", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "VerificarStatusOperacional", "N", ArquivoIni)
            End If


            ' Section and key names in the Windows INI API ignore case, so "CAIXA" here, "Caixa"
            ' elsewhere, and "sat" versus "SAT" all reach the same sections.
            If .CheckNFCe.Checked Then
                WritePrivateProfileString("CAIXA", "NFCe", "S", ArquivoIni)
                mVariaveisConfig.NFCeAtivo = "S"
            Else
                WritePrivateProfileString("CAIXA", "NFCe", "N", ArquivoIni)
                mVariaveisConfig.NFCeAtivo = "N"
            End If

            ' Turning SAT on also enables cmdSATCFe on Caixa and the gbSAT group on this
            ' configuration form; turning it off disables both, and mVariaveisConfig.SATEcfAtivo
            ' follows.
            If .chkSATAtivo.Checked Then
                WritePrivateProfileString("SAT", "Ativo", "S", ArquivoIni)
                mVariaveisConfig.SATEcfAtivo = "S"
                My.Forms.Caixa.cmdSATCFe.Enabled = True

                .gbSAT.Enabled = True

            Else
                WritePrivateProfileString("SAT", "Ativo", "N", ArquivoIni)
                mVariaveisConfig.SATEcfAtivo = "N"
                My.Forms.Caixa.cmdSATCFe.Enabled = False

                .gbSAT.Enabled = False
            End If


            ' The module text is saved unless it is exactly one space. Bematech, Sweda, Elgin and
            ' Dimep each replace FuncaoSAT with a new instance of their own class on every save.
            ' Any other text is still saved, but FuncaoSAT keeps the object it already had.
            If Not .cboxModuloSat.Text = " " Then
                WritePrivateProfileString("SAT", "ModuloSAT", .cboxModuloSat.Text, ArquivoIni)
                If .cboxModuloSat.Text = "Bematech" Then
                    FuncaoSAT = New classFuncoesSAT_BemaSAT
                ElseIf .cboxModuloSat.Text = "Sweda" Then
                    FuncaoSAT = New classFuncoesSAT_Sweda
                ElseIf .cboxModuloSat.Text = "Elgin" Then
                    FuncaoSAT = New classFuncoesSAT_Elgin

                ElseIf .cboxModuloSat.Text = "Dimep" Then
                    FuncaoSAT = New ClassFuncoesSAT_Dimep

                End If
            End If


            ' Same pattern as the other mirrored flags: the INI value and
            ' mVariaveisConfig.VisualizaCupomSAT always get the same "S" or "N".
            If .chkVisualizaCupomSAT.Checked Then
                WritePrivateProfileString("SAT", "VisualizaCupomSAT", "S", ArquivoIni)
                mVariaveisConfig.VisualizaCupomSAT = "S"
            Else
                WritePrivateProfileString("SAT", "VisualizaCupomSAT", "N", ArquivoIni)
                mVariaveisConfig.VisualizaCupomSAT = "N"
            End If


        End With
    End Sub


    ''' <summary>
    ''' Saves the general tab: the posting and display flags, the cleanup date, the grid row limit,
    ''' the order refresh period with the Caixa timer, and how far back settled orders are shown.
    ''' </summary>
    Public Sub GravandoDadosAbas_Geral()
        With frmConfigCaixa
            If .CheckReceberDataCombo.Checked Then
                WritePrivateProfileString("Caixa", "ReceberDataCombo", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "ReceberDataCombo", "N", ArquivoIni)
            End If


            If .CheckAtualizarLançamentoCaixa.Checked Then
                WritePrivateProfileString("Caixa", "AtualizarLancamento", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "AtualizarLancamento", "N", ArquivoIni)
            End If

            If .CheckAtualizarLancamentoMovimento.Checked Then
                WritePrivateProfileString("Caixa", "AtualizarLancamentoMovimento", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "AtualizarLancamentoMovimento", "N", ArquivoIni)
            End If


            If .CheckAtualizarLancamentoSAT.Checked Then
                WritePrivateProfileString("Caixa", "AtualizarLancamentoSAT", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "AtualizarLancamentoSAT", "N", ArquivoIni)
            End If


            ' frmConfigCaixa is written out here, but it is the same object as the With target, so
            ' this reads the same form as the lines above.
            If frmConfigCaixa.CheckResumo40.Checked Then
                WritePrivateProfileString("Caixa", "Fechamento40colunas", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "Fechamento40colunas", "N", ArquivoIni)
            End If


            If frmConfigCaixa.CheckLimparRegistros.Checked Then
                WritePrivateProfileString("Caixa", "LimparRegistrosAuto", "S", ArquivoIni)
                ' The stored date is today minus 90 days, turned to text by CStr, so its format
                ' follows the current regional settings. Unchecking the box stores an empty date.
                WritePrivateProfileString("Caixa", "DataLimpezaRegistros", CStr(Today.AddDays(-90)), ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "LimparRegistrosAuto", "N", ArquivoIni)
                WritePrivateProfileString("Caixa", "DataLimpezaRegistros", "", ArquivoIni)
            End If


            If .chkBaixaEstoque.Checked Then
                WritePrivateProfileString("Caixa", "BaixarEstoque", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "BaixarEstoque", "N", ArquivoIni)
            End If


            If .CheckExibirRetiras.Checked Then
                WritePrivateProfileString("Caixa", "ExibirRetiras", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "ExibirRetiras", "N", ArquivoIni)
            End If

            If .CheckExibirNotas.Checked Then
                WritePrivateProfileString("Caixa", "ExibirNotas", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "ExibirNotas", "N", ArquivoIni)
            End If


            If .CheckAgruparPedidos.Checked Then
                WritePrivateProfileString("Caixa", "PermiteAgruparPedidos", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "PermiteAgruparPedidos", "N", ArquivoIni)
            End If

            ' Any non-empty text is stored without checking that it is a number. An empty box
            ' shows a warning and leaves the old INI value alone, and the rest of the method still
            ' runs.
            If .txtTotalLinhasGrid.Text <> "" Then
                WritePrivateProfileString("Caixa", "LimiteLinhasGrid", .txtTotalLinhasGrid.Text, ArquivoIni)
            Else
                MsgBox("Não é Possivel Gravar Um Valor Nulo no Campo Total de Linhas Grid! NÃO Será Alterado! ", MsgBoxStyle.Critical, "Atenção")
            End If

            ' Each label maps to a period in milliseconds, for example "03 Minutos" gives 3 × 60 ×
            ' 1000 = 180000. That value goes to the INI and to TempoDeAtualizacaoDePedidos, and
            ' Timer1 on Caixa is enabled; its Interval is not set here. "Não Atualizar" stores
            ' NaoAtualizar and stops the timer. Text that matches no label leaves all three
            ' unchanged.
            If .cboxAtualizaPedidos.Text = "Não Atualizar" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "NaoAtualizar", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "NaoAtualizar"
                My.Forms.Caixa.Timer1.Enabled = False
            ElseIf .cboxAtualizaPedidos.Text = "01 Minuto" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "60000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "60000"
                My.Forms.Caixa.Timer1.Enabled = True
            ElseIf .cboxAtualizaPedidos.Text = "03 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "180000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "180000"
                My.Forms.Caixa.Timer1.Enabled = True
            ElseIf .cboxAtualizaPedidos.Text = "05 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "300000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "300000"
                My.Forms.Caixa.Timer1.Enabled = True
            ElseIf .cboxAtualizaPedidos.Text = "10 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "600000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "600000"
                My.Forms.Caixa.Timer1.Enabled = True
            ElseIf .cboxAtualizaPedidos.Text = "15 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "900000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "900000"
                My.Forms.Caixa.Timer1.Enabled = True
            ElseIf .cboxAtualizaPedidos.Text = "30 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "1800000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "1800000"
                My.Forms.Caixa.Timer1.Enabled = True
            End If


            If .cboxDiasBaixados.Text = "1 dia atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "1D", ArquivoIni)
                mVariaveisConfig.MostraBaixados = "1D"
            ElseIf .cboxDiasBaixados.Text = "2 dia atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "2D", ArquivoIni)
                mVariaveisConfig.MostraBaixados = "2D"
            ElseIf .cboxDiasBaixados.Text = "3 dia atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "3D", ArquivoIni)
                mVariaveisConfig.MostraBaixados = "3D"
            ElseIf .cboxDiasBaixados.Text = "1 semana atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "1S", ArquivoIni)
                mVariaveisConfig.MostraBaixados = "1S"
            ElseIf .cboxDiasBaixados.Text = "2 semanas atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "2S", ArquivoIni)
                mVariaveisConfig.MostraBaixados = "2S"
            ElseIf .cboxDiasBaixados.Text = "1 mês atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "1M", ArquivoIni)
                mVariaveisConfig.MostraBaixados = "1M"
            ElseIf .cboxDiasBaixados.Text = "todos" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "todos", ArquivoIni)
                mVariaveisConfig.MostraBaixados = "todos"
            End If




        End With
    End Sub
End Class
