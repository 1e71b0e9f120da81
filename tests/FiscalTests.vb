Imports System.Windows.Forms

' Issues 8 (SAT CF-e) and 9 (NFC-e): emission through the fiscal monitor stand-in, refusals.
Public Class FiscalTests
    Private ReadOnly Hoje As String = Today.ToString("yyyy-MM-dd")
    Private ReadOnly Mon As String = Pasta & "mon"

    ' Fresh data, the stand-in running in its own folder, and the main form started as the program does.
    Private Function Iniciar(ini As String, sat As String, sql As String) As Global.Caixa.Caixa
        ' Removes the monitor folder and the SAT and NFC-e output folders left by an earlier test,
        ' so the file checks later in each test can only pass on files written in this run.
        ' File.Copy below would also throw if the copies were still there.
        For Each d In {Mon, Pasta & "SAT", Pasta & "NFC-e"}
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
        Directory.CreateDirectory(Mon)
        ' Pasta is joined by plain concatenation here and for Mon, so it is expected to end with a
        ' path separator. The monitor's program and its ini are copied into Mon so each test runs
        ' its own fresh copy.
        For Each f In {"ACBrMonitor.exe", "ACBrMonitor.ini"}
            File.Copy(Pasta & f, Path.Combine(Mon, f))
        Next
        ' A relative PathCFe is resolved against the monitor's working directory. The CF-e XML
        ' therefore lands under Mon\CFe, which is where the F11 SAT test looks for it.
        WritePrivateProfileString("SAT", "PathCFe", "CFe", Path.Combine(Mon, "ACBrMonitor.ini"))  ' a monitor run elsewhere made it absolute
        ' Started directly under mono with Mon as the working directory, which makes the relative
        ' paths in its ini resolve inside Mon. The test waits for the started process to end
        ' before it prepares the data.
        Process.Start(New ProcessStartInfo("mono", """" & Mon & "/ACBrMonitor.exe""") With {.UseShellExecute = False, .WorkingDirectory = Mon}).WaitForExit()
        ' The caller's ini text follows the [caixa] lines, so it falls in [caixa] unless it opens
        ' its own section, as NFCe does with [NotaFiscal]. The sat text follows [SAT] after
        ' DataEnvioXML, which is set to today's date.
        PrepararDados("[caixa]" & vbLf & "PathAcBrNfeMonitor=" & Mon & vbLf & "VerificarACBR=S" & vbLf & ini & vbLf & "[SAT]" & vbLf & "DataEnvioXML=" & Today.ToString("dd/MM/yyyy") & vbLf & sat)
        ' Client 5 has a CPF. P1 has an NCM and P2 has none, which the missing-NCM test relies on.
        ' Order 10 is dated today with value 30 and status '1'. The caller's sql runs last, so its
        ' updates and inserts act on these rows.
        Executar(Path.Combine(Pasta, "Loja.mdb"), "insert into clientes (codigocliente, razaosocial, CgcCpf) values (5, 'JOAO', '123.456.789-09');" &
                 "insert into produtos (estoque_codigo, estoque_descrição, estoque_unidade, estoque_CodBarras, NCM, cest, SitTributária, tributo) values ('P1', 'CANETA', 'UN', '', '96081000', '', '0102', 0), ('P2', 'LAPIS', 'UN', '', '', '', '0102', 0);" &
                 $"insert into pedidos (número, data, cliente, valor, desconto, obs, status) values (10, '{Hoje}', 5, 30, 0, '', '1');" & sql)
        ' A tax rule for natureza SAT, pessoa F and situation 0102, the code both seeded products
        ' carry. A product with 0103 finds no rule here.
        Executar(Path.Combine(Pasta, "NFe01.mdb"), "insert into sittributaria (natureza, pessoa, sittributaria, cfop, compoeTotal, estado, operacaoPropria, permiteIcms, sitTributariaNfe, tipoPis, tipoCofins) values ('SAT', 'F', '0102', '5102', 1, 'SP', 1, 1, '0102', '07', '07')")
        Return NovoCaixa()
    End Function

    Private Sub Parar()
        ' Without this delete, an answer left from an earlier command would end the wait at once.
        File.Delete(Path.Combine(Mon, "SAI.txt"))  ' an earlier answer is not the one awaited
        ' Commands reach the monitor by being written to ENT.txt, and its replies are read back
        ' from SAI.txt.
        File.WriteAllText(Path.Combine(Mon, "ENT.txt"), "NFE.EncerrarMonitor")
        ' Polls 50 times at 100 ms, about 5 seconds, for a reply containing "encerrado". On
        ' timeout it returns without failing, so calling it with the monitor already stopped is
        ' harmless.
        For i = 1 To 50
            If File.Exists(Path.Combine(Mon, "SAI.txt")) AndAlso File.ReadAllText(Path.Combine(Mon, "SAI.txt")).Contains("encerrado") Then Exit For
            Threading.Thread.Sleep(100)
        Next
    End Sub

    Private Const SAT = "Ativo=S" & vbLf & "SerialSAT=900004019"

    <Fact>
    Sub SAT_F11_emite_CFe_registra_copia_imprime_e_lista_em_Emitidos()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            ' The order holds one item, 2 × 15 = 30, and one cash entry of 30, so the payment
            ' covers the CF-e total.
            caixa = Iniciar("VerificarStatusOperacional=S", SAT,
                            "insert into itenspedido (número, item, produto, descrição, qte, valor, desconto) values (10, 1, 'P1', 'CANETA', 2, 15, 0);" &
                            $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 30)")
            Assert.All(Mensagens, Sub(m) Assert.StartsWith("Empresa", m))  ' only: no company on the host's command line
            ' Clearing here means the F11 issue and the repeated-issue prompt are the only
            ' messages checked at the end.
            Mensagens.Clear()
            Tecla(caixa, Keys.F11)
            ' Registered before the button press, so the till's prompt about the already-issued
            ' order is answered No and no second CF-e is made.
            Respostas("Atenção!! já foi emitido Sat Fiscal para o pedido 10") = DialogResult.No
            Clicar(caixa, "cmdCFe")  ' the order now marked: asks, and No issues nothing
        Finally
            Parar()
        End Try
        ' Only the prompt was recorded, which shows that the F11 issue itself raised no message.
        Assert.Equal({"Atenção!! já foi emitido Sat Fiscal para o pedido 10, Deseja emitir um novo Cupom ? "}, Mensagens)
        ' Single fails if more than one XML exists, which would mean the declined second issue
        ' went out anyway. Mid(name, 3) drops the two-letter "AD" prefix and leaves the access
        ' key; for example, "AD35..." becomes "35...".
        Dim xml = Directory.GetFiles(Path.Combine(Mon, "CFe", "vendas", Today.ToString("yyyyMM")), "AD*.xml").Single()
        Assert.Equal("1 " & Mid(Path.GetFileNameWithoutExtension(xml), 3), Sel("Loja", "select cupom||' '||chave from pedidos where número = 10"))
        ' One PedidosSAT row for order 10, with flag 1, CF-e number 1 and value 30.
        Assert.Equal("10 1 1 30", Sel("SAT", "select pedido||' '||flag||' '||nCFe||' '||Valor from PedidosSAT"))
        ' The till's own copy sits under SAT\Autorizadas in a month folder written MM-yyyy, not
        ' the monitor's yyyyMM.
        Assert.True(File.Exists(Path.Combine(Pasta, "SAT", "Autorizadas", Today.ToString("MM-yyyy"), Path.GetFileName(xml))))
        Assert.Contains("CANETA", File.ReadAllText(Path.ChangeExtension(xml, ".txt")))
        Dim emitidos = ""
        ' Set up before the SAT button is clicked so that it handles the frmSATExplore the click
        ' opens. It reads the order of the first row in the issued list and closes the form so the
        ' test can go on.
        Quando(Of frmSATExplore)(Sub(f)
                                     emitidos = f.dgvEmitidos.Rows(0).Cells("pedido").Value.ToString
                                     f.Close()
                                 End Sub)
        caixa.cmdSATCFe.PerformClick()
        Assert.Equal("10", emitidos)
        caixa.Close()
    End Sub

    ' Without the start-up status check and the monitor check, the SAT button issues in one pass.
    <Fact>
    Sub SAT_sem_verificacoes_botao_SAT_emite_com_uma_pergunta_de_CPF()
        ' cpf is declared outside the handler so that the handler can restart its own timer.
        Dim caixa As Global.Caixa.Caixa = Nothing, cpf As Timer = Nothing, perguntas = 0
        Try
            ' Blanking every client's CPF makes the till ask for one. The cash entry of 30 matches
            ' the Item line of 2 × 15.
            caixa = Iniciar("VerificarStatusOperacional=N", SAT, Item & $"update clientes set CgcCpf = ''; insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 30)")
            ' Written to the ini after the form has started, so only what the till reads when
            ' issuing sees VerificarACBR=N.
            WritePrivateProfileString("caixa", "VerificarACBR", "N", ArquivoIni)
            Mensagens.Clear()
            cpf = Quando(Of frmCpfCnpj)(Sub(f)
                                           perguntas += 1
                                           f.txtCpfCnpj.Text = "12345678909"
                                           f.cmdOK.PerformClick()
                                           cpf.Start()  ' a second question is answered and counted too
                                       End Sub)
            Clicar(caixa, "cmdCFe")
        Finally
            ' The null check covers Iniciar throwing before the timer exists. Stopping it keeps
            ' the restarted handler from answering a CPF dialog in a later test.
            cpf?.Stop()
            Parar()
        End Try
        Assert.Empty(Mensagens)
        ' Exactly one CPF question; a second one would have been answered and counted by the
        ' restarted timer.
        Assert.Equal(1, perguntas)
        Assert.Equal("1", Sel("SAT", "select count(*) from PedidosSAT"))
        caixa.Close()
    End Sub

    <Fact>
    Sub SAT_produto_sem_NCM_lista_e_recusa_do_monitor_mostra_motivo()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            ' The two items total 30 (15 + 15), but the cash entry is only 20. This gap is what
            ' the monitor refuses once the NCM check passes.
            caixa = Iniciar("VerificarStatusOperacional=S", SAT, "insert into itenspedido (número, item, produto, descrição, qte, valor, desconto) values (10, 1, 'P1', 'CANETA', 1, 15, 0), (10, 2, 'P2', 'LAPIS', 1, 15, 0);" &
                            $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 20)")
            Mensagens.Clear()
            Tecla(caixa, Keys.F11)
            ' Only P2 is listed, because P1 was seeded with an NCM.
            Assert.Equal({"Atenção! verificar cadastro dos produtos: " & vbCrLf & "Produto:P2 NCM Inválido. " & vbCrLf}, Mensagens)
            Mensagens.Clear()
            Executar(Path.Combine(Pasta, "Loja.mdb"), "update produtos set NCM = '96091000' where estoque_codigo = 'P2'")
            Tecla(caixa, Keys.F2)  ' reloads the list
            Tecla(caixa, Keys.F11)
        Finally
            Parar()
        End Try
        ' The refusal text carries both amounts, 20.00 paid against 30.00 due.
        Assert.Equal({"Pagamentos (20.00) não cobrem o total do CF-e (30.00)"}, Mensagens)
        Assert.Equal("0", Sel("SAT", "select count(*) from PedidosSAT"))
        ' Directory.GetFiles throws when the folder is missing, so this also requires the till to
        ' have created the month folder while issuing nothing into it.
        Assert.Empty(Directory.GetFiles(Path.Combine(Pasta, "SAT", "Autorizadas", Today.ToString("MM-yyyy"))))
        caixa.Close()
    End Sub

    ''' <summary>
    ''' The value ends at "PathAcBrNfeMonitor=" so callers append Mon. NFCe=S stays in [caixa], and
    ''' the path goes under [NotaFiscal].
    ''' </summary>
    Private Const NFCe = "NFCe=S" & vbLf & "[NotaFiscal]" & vbLf & "PathAcBrNfeMonitor="
    ''' <summary>
    ''' Order 10 gets one line of 2 × 15 = 30, matching the 30 paid in the tests that use it.
    ''' </summary>
    Private Const Item = "insert into itenspedido (número, item, produto, descrição, qte, valor, desconto) values (10, 1, 'P1', 'CANETA', 2, 15, 0);"

    <Fact>
    Sub NFCe_F11_emite_grava_chave_copia_XML_e_DANFE()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            ' An empty sat string leaves [SAT] with only DataEnvioXML, so this start runs the
            ' NFC-e path alone.
            caixa = Iniciar(NFCe & Mon, "", Item & $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 30)")
            ' The filter drops the company lines from the start, leaving the certificate validity
            ' line as the only other message.
            Assert.Equal({"*** Validade do Certificado: 31/12/2030 ***"}, Mensagens.Where(Function(m) Not m.StartsWith("Empresa")))  ' CNPJ agrees
            Mensagens.Clear()
            Quando(Of FrmCPF)(Sub(f)
                                  f.TxtCPF.Text = "12345678909"
                                  f.cmdOK.PerformClick()
                              End Sub)
            Tecla(caixa, Keys.F11)
        Finally
            Parar()
        End Try
        Assert.Empty(Mensagens)
        ' NF-e access keys are 44 digits long.
        Dim chave = Sel("Loja", "select chave from fatura")
        Assert.Equal(44, chave.Length)
        ' trim is applied to the order's chave so that padding in that column does not break the
        ' comparison with the fatura key. cupom 1 and the CPF typed into FrmCPF are stored on the
        ' order.
        Assert.Equal(chave & "|Autorizado o uso da NF-e|12345678909|1", Sel("Loja", "select trim(chave)||'|'||Motivo||'|'||CPF||'|'||cupom from pedidos where número = 10"))
        Assert.Equal("100 Autorizado o uso da NF-e", Sel("Loja", "select Status||' '||Motivo from fatura"))
        ' The authorization protocol is checked as 15 digits beginning with 1.
        Assert.Matches("^1\d{14}$", Sel("Loja", "select Protocolo from fatura"))
        ' The XML is filed by month as MM-yyyy, while the DANFE PDF goes into one flat folder;
        ' both are named after the key.
        Assert.True(File.Exists(Path.Combine(Pasta, "NFC-e", "Xml", Today.ToString("MM-yyyy"), chave & "-nfe.xml")))
        Assert.True(File.Exists(Path.Combine(Pasta, "NFC-e", "PDF", chave & "-nfe.pdf")))
        caixa.Close()
    End Sub

    <Fact>
    Sub NFCe_Esc_no_CPF_nao_emite_e_recusa_mostra_motivo_sem_chave()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            ' The order and the payment become 20 while the item still totals 30, so the monitor
            ' refuses the note once it is sent.
            caixa = Iniciar(NFCe & Mon, "", Item & $"update pedidos set valor = 20; insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 20)")
            Mensagens.Clear()
            ' The cancel button closes FrmCPF, and the first F11 must then create no fatura row.
            Quando(Of FrmCPF)(Sub(f) f.CancelButton.PerformClick())
            Tecla(caixa, Keys.F11)
            Assert.Equal("0", Sel("Loja", "select count(*) from fatura"))
            Quando(Of FrmCPF)(Sub(f) f.cmdOK.PerformClick())
            Tecla(caixa, Keys.F11)
        Finally
            Parar()
        End Try
        Assert.Equal({"Pagamentos (20.00) não cobrem o total da NFC-e (30.00)"}, Mensagens)
        ' chave stays null, read as '' through ifnull. Motivo keeps only the first 50 characters
        ' of the refusal, so the text stops at "(30".
        Assert.Equal("|Pagamentos (20.00) não cobrem o total da NFC-e (30", Sel("Loja", "select ifnull(chave, '')||'|'||Motivo from pedidos where número = 10"))
        caixa.Close()
    End Sub
    ' The note's file for the monitor: finNFe 1 (normal note), and a total of 1000 or more written like the other totals.
    <Fact>
    Sub NFCe_arquivo_da_nota_tem_finalidade_normal_e_total_sem_milhar()
        Dim caixa As Global.Caixa.Caixa = Nothing
        ' The note's file is written to NFE\00000001.txt, and the delete before F11 ensures the
        ' file read afterwards comes from this run.
        Dim arquivo = Path.Combine(Pasta, "NFE", "00000001.txt")
        Try
            ' One line of 2 × 617.25 gives 1234.5, the same as the order and the payment, so the
            ' note is authorized and its total crosses 1000.
            caixa = Iniciar(NFCe & Mon, "", "update pedidos set valor = 1234.5; insert into itenspedido (número, item, produto, descrição, qte, valor, desconto) values (10, 1, 'P1', 'CANETA', 2, 617.25, 0);" &
                            $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 1234.5)")
            File.Delete(arquivo)
            Quando(Of FrmCPF)(Sub(f) f.cmdOK.PerformClick())
            Tecla(caixa, Keys.F11)
        Finally
            Parar()
        End Try
        Dim linhas = File.ReadAllLines(arquivo)
        Assert.Contains("finNFe=1", linhas)
        ' Two decimals with a point and no thousands separator, for example 1234.5 written as
        ' 1234.50.
        Assert.Contains("vNF=1234.50", linhas)
        caixa.Close()
    End Sub

    ' A note whose state (the company's, for a buyer with no address) is blank: the state is asked for and nothing is sent.
    <Fact>
    Sub NFCe_sem_estado_pede_o_estado_e_nao_gera_arquivo()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Dim arquivo = Path.Combine(Pasta, "NFE", "00000001.txt")
        Try
            caixa = Iniciar(NFCe & Mon, "", Item & $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 30)")
            ' Client 5 was inserted with no address, so this empty company state is the only state
            ' the note can use.
            Executar(Path.Combine(Pasta, "Empresa.mdb"), "update empresa set Estado = ''")
            File.Delete(arquivo)
            Mensagens.Clear()
            Quando(Of FrmCPF)(Sub(f) f.cmdOK.PerformClick())
            Tecla(caixa, Keys.F11)
        Finally
            Parar()
        End Try
        Assert.Equal({"Verificar Estado do cliente no endereço."}, Mensagens)
        Assert.False(File.Exists(arquivo))
        ' ifnull with || '' turns a null cupom into an empty string, so "not issued" reads as "".
        Assert.Equal("", Sel("Loja", "select ifnull(cupom, '')||'' from pedidos where número = 10"))
        caixa.Close()
    End Sub

    ' The monitor stopped before the note: the wait for its answer gives up (about 100 s) and says why.
    <Fact>
    Sub NFCe_monitor_parado_desiste_e_grava_o_motivo()
        Dim caixa = Iniciar(NFCe & Mon, "", Item & $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 30)")
        ' The monitor is stopped before F11, so the note's command gets no answer; no Finally is
        ' needed because nothing is left running.
        Parar()
        Mensagens.Clear()
        Quando(Of FrmCPF)(Sub(f) f.cmdOK.PerformClick())
        Tecla(caixa, Keys.F11)
        ' The missing answer file is reported first, then the inactive monitor, and the latter is
        ' also stored as the order's Motivo.
        Assert.Equal({"Arquivo não existe", "Monitor ACBR Não esta Ativo"}, Mensagens)
        Assert.Equal("Monitor ACBR Não esta Ativo", Sel("Loja", "select Motivo from pedidos where número = 10"))
        caixa.Close()
    End Sub

    ' The monitor stops once the note is authorized (at the print question): the DANFE wait gives up (about 100 s).
    <Fact>
    Sub NFCe_DANFE_sem_resposta_do_monitor_desiste()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            ' ImprimirDanfe=N goes under [caixa] and PerguntarImprimir=S under [SAT]. The till
            ' therefore asks before printing instead of printing on its own.
            caixa = Iniciar("ImprimirDanfe=N" & vbLf & NFCe & Mon, "PerguntarImprimir=S", Item & $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 30)")
            Mensagens.Clear()
            Respostas("Deseja imprimir NFC-e ?") = DialogResult.None  ' kept open for the stop below
            Quando(Of FrmCPF)(Sub(f) f.cmdOK.PerformClick())
            ' The message box form is found by name. Stopping the monitor there, after
            ' authorization, and only then answering Yes means the print request gets no reply.
            Quando(Of Form)(Sub(f)
                                Parar()
                                f.DialogResult = DialogResult.Yes
                            End Sub, "MessageBoxForm")
            Tecla(caixa, Keys.F11)
        Finally
            Parar()
        End Try
        Assert.Equal("Arquivo não existe", Mensagens.Last())
        Dim chave = Sel("Loja", "select chave from fatura")
        ' cupom is already 1, so the authorization is stored before the print step fails.
        Assert.Equal("1", Sel("Loja", "select cupom||'' from pedidos where número = 10"))
        Assert.True(File.Exists(Path.Combine(Pasta, "NFC-e", "Xml", Today.ToString("MM-yyyy"), chave & "-nfe.xml")))  ' archived without printing
        caixa.Close()
    End Sub

    ' F12: the monitor is told to close and is started again through Shell.
    <Fact>
    Sub F12_reinicia_o_monitor()
        Dim caixa = Iniciar("NFCe=S", "Ativo=N", "")  ' NFC-e on: the start sets the monitor's files
        ' The process ids present before F12 are recorded, so a restarted monitor can be told
        ' apart from the one Iniciar started.
        Dim antes = Process.GetProcessesByName("ACBrMonitor").Select(Function(p) p.Id).ToList()
        Tecla(caixa, Keys.F12)
        ' Gives the restart two seconds before checking.
        Threading.Thread.Sleep(2000)
        Try
            Assert.Equal("Monitor reiniciado.", Mensagens.Last())
            Assert.Contains(Process.GetProcessesByName("ACBrMonitor"), Function(p) Not antes.Contains(p.Id))
        Finally
            Parar()
            caixa.Close()
        End Try
    End Sub

    ' Issue 22: the SAT CF-e, the monitor and the fiscal coupon.
    Private Const ComSAT2 = SAT & vbLf & "[SAT2]" & vbLf & "Ativo=S"

    ' The start's SAT choice: SAT2 issues through ImprimirSATACBR_2.
    Private Sub EscolherSAT(sat2 As Boolean)
        ' It must be registered before Iniciar, because the choice is asked during the start. With
        ' sat2 False nothing is registered and the default SAT is used.
        If sat2 Then Quando(Of SelecionarSAT)(Sub(f)
                                                 f.ComboSelecionarSAT.SelectedItem = "SAT2"
                                                 f.Button1.PerformClick()
                                             End Sub)
    End Sub

    <Fact>
    Sub SAT_senha_da_configuracao_vem_do_estoque_ini()
        Dim caixa As Global.Caixa.Caixa = Nothing, aberta = False
        Try
            ' SenhaConfig=1234 is written under [SAT]. The password typed below must match it for
            ' the config form to open.
            caixa = Iniciar("VerificarStatusOperacional=N", SAT & vbLf & "SenhaConfig=1234", "")
            ' The handlers are chained in the order the dialogs appear: the SAT list's config
            ' button, then the password form, then the config form. aberta becomes true only if
            ' the password was accepted.
            Quando(Of frmConfigSAT)(Sub(f)
                                        aberta = True
                                        f.Close()
                                    End Sub)
            Quando(Of FrmSenha_ConfigSAT)(Sub(f)
                                              f.txtdSenhaSAT.Text = "1234"
                                              f.cmdOK.PerformClick()
                                              f.Close()
                                          End Sub)
            Quando(Of frmSATExplore)(Sub(f)
                                         f.cmdConfigSAT.PerformClick()
                                         f.Close()
                                     End Sub)
            caixa.cmdSATCFe.PerformClick()
        Finally
            Parar()
        End Try
        Assert.True(aberta)
        caixa.Close()
    End Sub

    ' A line whose description holds DESCONTO is a discount (first loop) and no product.
    <Fact>
    Sub SAT_linha_de_DESCONTO_com_valor_positivo_so_desconta()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            ' 2 × 15 = 30 less the 5 of the DESCONTO ESPECIAL line gives 25, matching the order
            ' and the cash entry. Its positive value is still taken off, not added.
            caixa = Iniciar("VerificarStatusOperacional=N", SAT, Item & "insert into itenspedido (número, item, produto, descrição, qte, valor, desconto) values (10, 2, 'P1', 'DESCONTO ESPECIAL', 1, 5, 0);" &
                            $"update pedidos set valor = 25; insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 25)")
            Mensagens.Clear()
            Clicar(caixa, "cmdCFe")
        Finally
            Parar()
        End Try
        Assert.Empty(Mensagens)
        Assert.Equal("10 1 25", Sel("SAT", "select pedido||' '||flag||' '||Valor from PedidosSAT"))
        caixa.Close()
    End Sub

    ' Two orders issued together: the other order's product has no SAT rule; with a PIS setting it still goes out.
    <Theory, InlineData(False), InlineData(True)>
    Sub SAT_produto_sem_regra_com_PIS_configurado_sai_com_os_codigos_do_produto(sat2 As Boolean)
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            EscolherSAT(sat2)
            ' P3 carries situation 0103, which has no rule in NFe01. Order 10 becomes P3 at 10 and
            ' order 11 is P1 at 2 × 15 = 30, each paid in full.
            caixa = Iniciar("VerificarStatusOperacional=N" & vbLf & "[Produtos]" & vbLf & "PIS=1", If(sat2, ComSAT2, SAT),
                            "insert into produtos (estoque_codigo, estoque_descrição, estoque_unidade, estoque_CodBarras, NCM, cest, SitTributária, tributo) values ('P3', 'BORRACHA', 'UN', '', '40169200', '', '0103', 0);" &
                            "insert into itenspedido (número, item, produto, descrição, qte, valor, desconto) values (10, 1, 'P3', 'BORRACHA', 1, 10, 0), (11, 1, 'P1', 'CANETA', 2, 15, 0);" &
                            $"update pedidos set valor = 10; insert into pedidos (número, data, cliente, valor, desconto, obs, status) values (11, '{Hoje}', 5, 30, 0, '', '1');" &
                            $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 10), (2, '{Hoje}', 'DINHEIRO', 11, 11, 30)")
            Mensagens.Clear()
            ' Row 1 is selected along with the current row, so both orders are issued on one CF-e.
            caixa.DataGridView1.Rows(1).Selected = True
            Clicar(caixa, "cmdCFe")
        Finally
            ' SATEcfAtivo2 is shared state that the SAT2 choice sets, so it is reset here to keep
            ' it from carrying over to later tests.
            mVariaveisConfig.SATEcfAtivo2 = False
            Parar()
        End Try
        Assert.Equal({"Regra : 0103 não encontrada para o produto:  P3"}, Mensagens)
        ' A single row under order 10 carries 10 + 30 = 40, which shows P3 went out despite its
        ' missing rule.
        Assert.Equal("10 1 40", Sel("SAT", "select pedido||' '||flag||' '||Valor from PedidosSAT"))
        caixa.Close()
    End Sub

    ' FORMOSA with a sale-wide discount: COFINS on the same discounted base as PIS.
    <Fact>
    Sub SAT2_FORMOSA_COFINS_sobre_a_base_com_desconto()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            EscolherSAT(True)
            ' Items of 30 with a discount line of −10 leave a sale of 20.
            caixa = Iniciar("VerificarStatusOperacional=N" & vbLf & "[Produto]" & vbLf & "PIS=1" & vbLf & "COFINS=3", ComSAT2,
                            Item & "insert into itenspedido (número, item, produto, descrição, qte, valor, desconto) values (10, 2, 'P1', 'DESCONTO', 1, -10, 0);" &
                            $"update pedidos set valor = 20; insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 20)")
            ' The company name is changed after the start, so it takes effect only if read when
            ' the CF-e is issued.
            Executar(Path.Combine(Pasta, "Empresa.mdb"), "update empresa set empresa = 'LOJA FORMOSA'")
            Clicar(caixa, "cmdCFe")
        Finally
            mVariaveisConfig.SATEcfAtivo2 = False
            Parar()
        End Try
        Dim ini = File.ReadAllText(Path.Combine(Pasta, "SAT", "sat.ini"))
        ' sat.ini is written with comma decimals and CRLF line ends. 0,20 and 0,60 keep the same 1
        ' : 3 ratio on the discounted base of 20.
        Assert.Contains("vPIS =0,20" & vbCrLf, ini)
        Assert.Contains("vCOFINS =0,60" & vbCrLf, ini)
        caixa.Close()
    End Sub

    ' sat.ini that can't be written (held open by another program): the earlier sale's file is not sent.
    <Theory, InlineData(False), InlineData(True)>
    Sub SAT_sat_ini_que_nao_se_grava_nao_emite_o_cupom_anterior(sat2 As Boolean)
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            EscolherSAT(sat2)
            caixa = Iniciar("VerificarStatusOperacional=N", If(sat2, ComSAT2, SAT), Item & $"insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (1, '{Hoje}', 'DINHEIRO', 10, 10, 30)")
            ' The first issue, for order 10, leaves a sat.ini behind.
            Clicar(caixa, "cmdCFe")
            Executar(Path.Combine(Pasta, "Loja.mdb"), $"insert into pedidos (número, data, cliente, valor, desconto, obs, status) values (11, '{Hoje}', 5, 15, 0, '', '1');" &
                     $"insert into itenspedido (número, item, produto, descrição, qte, valor, desconto) values (11, 1, 'P1', 'CANETA', 1, 15, 0); insert into caixa (lançamento, data, recebimento, documento, pedidos, valor) values (2, '{Hoje}', 'DINHEIRO', 11, 11, 15)")
            ' F2 reloads the list so that order 11 can be issued.
            Tecla(caixa, Keys.F2)
            Mensagens.Clear()
            ' Opening sat.ini for reading with FileShare.Read makes any attempt to write it fail
            ' while this block runs.
            Using aberto As New FileStream(Path.Combine(Pasta, "SAT", "sat.ini"), FileMode.Open, FileAccess.Read, FileShare.Read)
                Clicar(caixa, "cmdCFe")
            End Using
        Finally
            mVariaveisConfig.SATEcfAtivo2 = False
            Parar()
        End Try
        ' Only order 10 is in PedidosSAT, so the file left from order 10 was not sent again for
        ' order 11.
        Assert.Equal("10", Sel("SAT", "select group_concat(pedido) from PedidosSAT"))
        Assert.StartsWith("Erro Gerando Arquivo Txt.", Mensagens.Single())
        caixa.Close()
    End Sub

    ' A monitor that takes the command and never answers: the thread takes it from ENT.txt before the stand-in
    ' reads it. If the start has not ended 30 seconds later, it answers resposta itself, and Respondido says so.
    Private Respondido, Pronto As Boolean
    Private Sub NaoResponder(comando As String, resposta As String)
        Dim ent = Path.Combine(Mon, "ENT.txt")
        ' The thread polls every 20 ms until ENT.txt starts with the command, then deletes it
        ' before the monitor can act. An IOException while the file is being written or held is
        ' ignored, and the poll tries again.
        Dim t As New Threading.Thread(Sub()
                                          Do
                                              Try
                                                  If File.Exists(ent) AndAlso File.ReadAllText(ent).StartsWith(comando) Then File.Delete(ent) : Exit Do
                                              Catch ex As IOException
                                              End Try
                                              Threading.Thread.Sleep(20)
                                          Loop
                                          ' 1500 × 20 ms = 30 seconds. Pronto, set by the test
                                          ' once Iniciar returns, ends the wait. xUnit builds a
                                          ' new instance for each test, so both flags start False.
                                          For i = 1 To 1500
                                              If Pronto Then Return
                                              Threading.Thread.Sleep(20)
                                          Next
                                          Respondido = True
                                          ' If the start was still waiting after 30 seconds, the
                                          ' expected answer is written to SAI.txt so the start can
                                          ' finish, and Respondido records that it was needed.
                                          File.WriteAllText(Path.Combine(Mon, "SAI.txt"), resposta)
                                      End Sub) With {.IsBackground = True}
        ' As a background thread it does not keep the test process alive.
        t.Start()
    End Sub

    <Fact>
    Sub SAT_inicializacao_sem_resposta_nao_prende_o_caixa()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            ' Started before Iniciar, because the start itself sends the SAT initialisation
            ' command.
            NaoResponder("SAT.Inicializar", "OK: SAT inicializado")
            caixa = Iniciar("VerificarStatusOperacional=S", SAT, "")
            Pronto = True
        Finally
            Parar()
        End Try
        ' Respondido False means the start returned within the 30 seconds without any answer.
        Assert.False(Respondido)
        Assert.Contains("*** ACBrSAT não foi inicializado corretamente ***", Mensagens)
        caixa.Close()
    End Sub

    <Fact>
    Sub NFCe_CNPJ_do_certificado_sem_resposta_nao_prende_o_caixa()
        Dim caixa As Global.Caixa.Caixa = Nothing
        Try
            ' The same check, for the certificate CNPJ request the NFC-e start sends.
            NaoResponder("NFe.CNPJCertificado", "OK: 11222333000181")
            caixa = Iniciar(NFCe & Mon, "", "")
            Pronto = True
        Finally
            Parar()
        End Try
        Assert.False(Respondido)
        caixa.Close()
    End Sub
End Class
