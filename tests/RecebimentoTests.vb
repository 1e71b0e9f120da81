Imports System.Windows.Forms

' Issue 7: receiving (TelaRecebimento, frmFormasPagtoDireto), grouping, opening the till, entries and reversal.
Public Class RecebimentoTests
    Private ReadOnly Hoje As String = Today.ToString("yyyy-MM-dd")
    ''' <summary>
    ''' TR names the receiving grid's KeyDown handler, which Tecla runs. Saidas joins every
    ''' product's saídas in code order, for example "2,4" for P1 then P2.
    ''' </summary>
    Private Const TR = "DataGridViewTelaRecebimento_KeyDown", Saidas = "select group_concat(saídas) from (select saídas from produtos order by estoque_codigo)"

    ' Fresh data and a fresh main form started as the program does.
    Private Function Iniciar(ini As String, sql As String) As Global.Caixa.Caixa
        PrepararDados(ini)
        ' An empty sql skips Executar, so a test can start with the seeded data only.
        If sql <> "" Then Executar(Path.Combine(Pasta, "Loja.mdb"), sql)
        Return NovoCaixa()
    End Function

    ''' <summary>
    ''' The handler types the password and presses OK. If the form is still visible, the password
    ''' was refused, so Cancel closes it.
    ''' </summary>
    Private Function Senha(texto As String) As Timer
        Return Quando(Of FrmSenhaMaster)(Sub(f)
            f.txtSenha.Text = texto
            f.cmdOK.PerformClick()
            If f.Visible Then f.cmdCancel.PerformClick()
        End Sub)
    End Function

    ''' <summary>
    ''' The order is dated today with desconto 1 and status '0', meaning not yet received. valor is
    ''' put into the SQL unquoted, so a fractional value must be passed with a point, such as
    ''' "12.5".
    ''' </summary>
    Private Function Pedido(numero As Integer, cliente As Integer, valor As String) As String
        Return $"insert into pedidos (número, data, cliente, valor, desconto, status) values ({numero}, '{Hoje}', {cliente}, {valor}, 1, '0');"
    End Function

    <Fact>
    Sub F10_reparte_entre_formas_lanca_caixa_marca_recebido_e_recusa_segunda_vez()
        ' The existing entry numbered 7, on an earlier date, makes the new entries continue at 8
        ' and 9.
        Dim caixa = Iniciar("[caixa]" & vbLf & "AtualizarLancamento=S", Pedido(10, 1, 30) &
            "insert into caixa (lançamento, data, recebimento, documento, valor) values (7, '2020-01-01', 'SANGRIA', 0, 5)")
        Quando(Of TelaRecebimento)(Sub(f)
            f.DataGridViewTelaRecebimento.Rows(0).Cells(1).Value = "10,00"
            f.DataGridViewTelaRecebimento.Rows(4).Cells(1).Value = "20,00"
            Tecla(f, Keys.Enter, TR)
        End Sub)
        Tecla(caixa, Keys.F10)
        Assert.Equal("8 DINHEIRO 10 10 10|9 PIX 20 10 10", Sel("Loja", $"select group_concat(l, '|') from (select lançamento||' '||recebimento||' '||valor||' '||documento||' '||pedidos as l from caixa where data = '{Hoje}' order by lançamento)"))
        Assert.Equal("1", Sel("Loja", "select status from pedidos where número = 10"))
        Assert.Equal("1", caixa.DataGridView1.Rows(0).Cells("recebido").Value)
        caixa.BtnReceber.PerformClick()
        Assert.Contains(Mensagens, Function(m) m.Contains("Pedido 10 já foi recebido"))
        ' Three entries: the earlier 7 plus 8 and 9. The refused second receive added none.
        Assert.Equal("3", Sel("Loja", "select count(*) from caixa"))
        caixa.Close()
    End Sub

    <Fact>
    Sub Total_que_nao_confere_e_recusado_e_Esc_sai_sem_lancar()
        Dim caixa = Iniciar("", Pedido(10, 1, 30))
        Quando(Of TelaRecebimento)(Sub(f)
            ' 29 against a total of 30 is refused with "Verificar pagamento.", and Escape then
            ' leaves with nothing written.
            f.DataGridViewTelaRecebimento.Rows(0).Cells(1).Value = "29,00"
            Tecla(f, Keys.Enter, TR)
            Tecla(f, Keys.Escape, TR)
        End Sub)
        caixa.BtnReceber.PerformClick()
        Assert.Contains("Verificar pagamento.", Mensagens)
        Assert.Equal("0", Sel("Loja", "select count(*) from caixa"))
        Assert.Equal("0", Sel("Loja", "select status from pedidos where número = 10"))
        ' Enter with no edits accepts the grid as shown, which holds the full total in cash.
        Quando(Of TelaRecebimento)(Sub(f) Tecla(f, Keys.Enter, TR))
        caixa.BtnReceber.PerformClick()  ' shown again, it starts over from the total
        Assert.Equal("DINHEIRO 30", Sel("Loja", "select group_concat(recebimento||' '||valor) from caixa"))
        caixa.Close()
    End Sub

    <Fact>
    Sub Dois_pedidos_do_mesmo_cliente_sao_recebidos_como_um()
        Dim caixa = Iniciar("", "insert into clientes (codigocliente, razaosocial) values (5, 'JOAO');" & Pedido(21, 5, 10) & Pedido(22, 5, 15) &
            "insert into itenspedido (número, item, produto, qte) values (21, 1, 'A', 1), (21, 2, 'B', 1), (22, 1, 'C', 1)")
        ' Row 1 is selected together with the current row 0, so both of client 5's orders are
        ' taken. F1 through the KeyUp handler totals them.
        caixa.DataGridView1.Rows(1).Selected = True
        Tecla(caixa, Keys.F1, "DataGridView1_KeyUp")  ' totals the selection
        Quando(Of TelaRecebimento)(Sub(f) Tecla(f, Keys.Enter, TR))
        caixa.BtnReceber.PerformClick()
        Dim n = Sel("Loja", "select número from pedidos")
        Assert.Equal("1", Sel("Loja", "select count(*) from pedidos"))
        ' The merged order has 10 + 15 = 25 as its value, with desconto 1 + 1 = 2, and is marked
        ' received. Its three items are renumbered 1 to 3.
        Assert.Equal("25 2 1", Sel("Loja", "select valor||' '||desconto||' '||status from pedidos"))
        Assert.Equal("1,2,3", Sel("Loja", $"select group_concat(item) from (select item from itenspedido where número = {n} order by item)"))
        Assert.Equal("DINHEIRO 25", Sel("Loja", $"select recebimento||' '||valor from caixa where documento = {n} and pedidos = {n}"))
        caixa.Close()
    End Sub

    <Fact>
    Sub Agrupar_recusa_clientes_diferentes_e_permiteAgruparPedidos_N()
        Dim caixa = Iniciar("[caixa]" & vbLf & "permiteAgruparPedidos=N", "insert into clientes (codigocliente, razaosocial) values (5, 'JOAO'), (6, 'MARIA');" &
            Pedido(21, 5, 10) & Pedido(22, 5, 15) & Pedido(23, 6, 7))
        Dim guarda = Quando(Of TelaRecebimento)(Sub(f) f.Close())  ' still waiting at the end: never shown
        caixa.DataGridView1.Rows(1).Selected = True  ' 23 and 22
        caixa.BtnReceber.PerformClick()
        Assert.Contains(Mensagens, Function(m) m.Contains("clientes diferentes"))
        ' Moving the current cell to row 2 and selecting row 1 picks orders 22 and 21, which share
        ' a client. Grouping is refused only because permiteAgruparPedidos=N.
        caixa.DataGridView1.CurrentCell = caixa.DataGridView1.Rows(2).Cells(0)
        caixa.DataGridView1.Rows(0).Selected = False
        caixa.DataGridView1.Rows(1).Selected = True  ' 22 and 21
        caixa.BtnReceber.PerformClick()
        ' The guard timer is still running, so the receiving screen never opened in either
        ' attempt.
        Assert.True(guarda.Enabled)
        guarda.Stop()
        Assert.Contains("Agrupamento de pedidos não permitido.", Mensagens)
        Assert.Equal("3 0", Sel("Loja", "select count(*)||' '||(select count(*) from caixa) from pedidos"))
        caixa.Close()
    End Sub

    <Fact>
    Sub FormasPagtoDireto_abre_pelo_CFe_e_lanca_no_caixa()
        ' P1 gets an NCM and situation 102, matched by the SAT rule inserted into NFe01. This lets
        ' the CF-e button get past its checks to the payment dialog.
        Dim caixa = Iniciar("", Pedido(30, 1, "12.5") & "insert into itenspedido (número, item, produto, qte, valor) values (30, 1, 'P1', 1, 12.5);" &
            "insert into produtos (estoque_codigo, NCM, SitTributária) values ('P1', '12345678', '102')")
        Executar(Path.Combine(Pasta, "NFe01.mdb"), "insert into sittributaria (natureza, pessoa, sittributaria, cfop, compoeTotal, estado, operacaoPropria, permiteIcms) values ('SAT', 'F', '102', '5102', 1, 'SP', 1, 1)")
        WritePrivateProfileString("Caixa", "NFCe", "S", ArquivoIni)
        Quando(Of frmFormasPagtoDireto)(Sub(f) Tecla(f, Keys.Enter, "dgvFormasPagto_Direto_KeyDown"))
        ' The CPF question is cancelled after the payment dialog, yet the cash entry is already
        ' written.
        Quando(Of FrmCPF)(Sub(f) f.cmdCancelar.PerformClick())
        caixa.cmdCFe.PerformClick()
        Assert.Equal($"DINHEIRO 12.5 30 {Hoje}", Sel("Loja", "select recebimento||' '||valor||' '||documento||' '||data from caixa"))
        caixa.Close()
    End Sub

    <Fact>
    Sub Abre_caixa_uma_vez_e_recusa_a_segunda()
        Dim caixa = Iniciar("", "")
        caixa.cmdAbreCaixa.PerformClick()
        Dim abertura = Global.Caixa.My.MyProject.Forms.frmAberturaCaixa
        ' Text that is not a number is refused and the dialog stays open for another value.
        abertura.txtValor.Text = "abc"
        abertura.cmdOK.PerformClick()
        Assert.Contains("Valor inválido.", Mensagens)
        abertura.txtValor.Text = "100,00"
        abertura.cmdOK.PerformClick()
        Assert.Equal("1 100", Sel("Loja", $"select count(*)||' '||sum(valor) from caixa where recebimento = 'Saldo Inicial' and data = '{Hoje}'"))
        caixa.cmdAbreCaixa.PerformClick()
        ' The refusal quotes the day and the opening value, and no new opening dialog is left
        ' open.
        Assert.Contains(Mensagens, Function(m) m.StartsWith("Caixa já aberto para data de " & Today & " valor R$ 100"))
        Assert.Equal("1", Sel("Loja", "select count(*) from caixa"))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Name = "frmAberturaCaixa")
        caixa.Close()
    End Sub

    <Fact>
    Sub Lancamentos_lista_o_dia_do_caixa_e_inclui_entrada()
        Dim dia = Today.AddDays(-3)
        Dim caixa = Iniciar("", $"insert into caixa (data, recebimento, documento, valor) values ('{dia:yyyy-MM-dd}', 'Saldo Inicial', 0, 50), ('{Hoje}', 'PIX', 9, 9)")
        ' The till's date is set 3 days back. The list then shows only that day's opening entry,
        ' not today's PIX.
        caixa.DataDoCaixa.Value = dia
        Dim linhas As New List(Of Integer)
        Quando(Of Lançamentos)(Sub(f)
            ' The first include has a value but no recebimento, so it is refused. After SANGRIA is
            ' chosen the include adds a row, taking the count from 1 to 2.
            linhas.Add(f.dgvLancamentos.Rows.Count)
            f.txtValor.Text = "20,00"
            f.btnIncluir.PerformClick()
            f.cboRecebimento.Text = "SANGRIA"
            f.btnIncluir.PerformClick()
            linhas.Add(f.dgvLancamentos.Rows.Count)
            f.Close()
        End Sub)
        caixa.btnLançamentos.PerformClick()
        Assert.Equal("1 2", String.Join(" ", linhas))
        Assert.Contains("Informar Recebimento e Valor.", Mensagens)
        ' The new entry takes the till's date, not today's, with documento 0.
        Assert.Equal("SANGRIA 20 0", Sel("Loja", $"select recebimento||' '||valor||' '||documento from caixa where data = '{dia:yyyy-MM-dd}' and recebimento <> 'Saldo Inicial'"))
        caixa.Close()
    End Sub

    <Fact>
    Sub Delete_estorna_com_a_senha_master_e_recusa_senha_errada()
        Dim caixa = Iniciar("[Caixa]" & vbLf & "SenhaMaster=1234", Pedido(40, 1, 8) &
            $"update pedidos set status = '1'; insert into caixa (data, recebimento, documento, pedidos, valor) values ('{Hoje}', 'PIX', 40, 40, 8)")
        Senha("9999")
        Tecla(caixa, Keys.Delete, "DataGridView1_KeyDown")
        ' The last two messages are the refusal of the wrong password and the refusal of the
        ' deletion.
        Assert.Equal("Senha Inválida!|Opção Não Permitida.", String.Join("|", Mensagens.Skip(Mensagens.Count - 2)))
        Assert.Equal("1 1", Sel("Loja", "select count(*)||' '||(select status from pedidos) from caixa"))
        Senha("1234")
        Tecla(caixa, Keys.Delete, "DataGridView1_KeyDown")
        Assert.Contains("recebimento Excluído.", Mensagens)
        ' The right password removes the entry and sets the order's status back to 0.
        Assert.Equal("0 0", Sel("Loja", "select count(*)||' '||(select status from pedidos) from caixa"))
        caixa.Close()
    End Sub

    <Fact>
    Sub Com_BaixarEstoque_S_receber_baixa_o_estoque_lanca_movimento_e_o_estorno_devolve()
        ' saídas start at P1 0 and P2 1. Receiving adds the quantities, giving 2 and 4, and writes
        ' movement rows 5 and 6 after the existing row 4.
        Dim caixa = Iniciar("[Caixa]" & vbLf & "BaixarEstoque=S" & vbLf & "AtualizarLancamentoMovimento=S" & vbLf & "SenhaMaster=1", Pedido(50, 1, 5) &
            "insert into itenspedido (número, item, produto, qte) values (50, 1, 'P1', 2), (50, 2, 'P2', 3);" &
            "insert into produtos (estoque_codigo, saídas) values ('P1', 0), ('P2', 1); insert into movimento (lançamento, numdoc) values (4, 9)")
        Quando(Of TelaRecebimento)(Sub(f) Tecla(f, Keys.Enter, TR))
        caixa.BtnReceber.PerformClick()
        Assert.Equal("2,4", Sel("Loja", Saidas))
        Assert.Equal($"5 {Hoje} P1 2|6 {Hoje} P2 3", Sel("Loja", "select group_concat(l, '|') from (select lançamento||' '||data||' '||produto||' '||qte as l from movimento where numdoc = 50 order by lançamento)"))
        Senha("1")
        Tecla(caixa, Keys.Delete, "DataGridView1_KeyDown")
        Assert.Equal("0,1", Sel("Loja", Saidas))
        ' The reversal removes the entry and this order's movement rows, and returns the order to
        ' status 0. Row 4, which belongs to another document, remains.
        Assert.Equal("0 0 1", Sel("Loja", "select count(*)||' '||(select status from pedidos)||' '||(select count(*) from movimento) from caixa"))
        caixa.Close()
    End Sub

    ' Order 30 of 12,50 taken by the CF-e button to the payment dialog, where acao acts; the CPF is skipped.
    Private Function PagarDireto(sql As String, acao As Action(Of frmFormasPagtoDireto)) As Global.Caixa.Caixa
        ' The order of 12,50 has a product with an NCM and a matching SAT rule, which lets the
        ' CF-e button open the payment dialog. The caller's sql runs last and can alter the data.
        Dim caixa = Iniciar("", Pedido(30, 1, "12.5") & "insert into itenspedido (número, item, produto, qte, valor) values (30, 1, 'P1', 1, 12.5);" &
            "insert into produtos (estoque_codigo, NCM, SitTributária) values ('P1', '12345678', '102');" & sql)
        Executar(Path.Combine(Pasta, "NFe01.mdb"), "insert into sittributaria (natureza, pessoa, sittributaria, cfop, compoeTotal, estado, operacaoPropria, permiteIcms) values ('SAT', 'F', '102', '5102', 1, 'SP', 1, 1)")
        WritePrivateProfileString("Caixa", "NFCe", "S", ArquivoIni)
        Quando(Of frmFormasPagtoDireto)(acao)
        Quando(Of FrmCPF)(Sub(f) f.cmdCancelar.PerformClick())
        caixa.cmdCFe.PerformClick()
        Return caixa
    End Function

    ''' <summary>
    ''' Lancado lists every cash entry as "recebimento valor", joined by '|'.
    ''' </summary>
    Private Const FP = "dgvFormasPagto_Direto_KeyDown", Lancado = "select group_concat(recebimento||' '||valor, '|') from caixa"

    <Fact>
    Sub FormasPagtoDireto_forma_sem_cadastro_nao_lanca_outra_no_lugar()
        ' With the cash form deleted, the split of cash 10 and row 4 at 2,50 is refused with a
        ' message. Escape then closes the dialog with nothing written.
        Dim caixa = PagarDireto("delete from formapagto where tipo = 'DIN'", Sub(f)
            f.dgvFormasPagto_Direto.Rows(0).Cells(1).Value = "10,00"
            f.dgvFormasPagto_Direto.Rows(4).Cells(1).Value = "2,50"
            Tecla(f, Keys.Enter, FP)
            Tecla(f, Keys.Escape, FP)
        End Sub)
        Assert.Contains("Verificar cadastro da Forma de pagamento em 'FormaPagto'", Mensagens)
        Assert.Equal("", Sel("Loja", Lancado))  ' not PIX 10
        caixa.Close()
    End Sub

    <Fact>
    Sub FormasPagtoDireto_falha_ao_gravar_fica_aberto_e_Enter_grava_de_novo()
        Dim aberto As Boolean
        ' The trigger makes every insert into caixa fail. The first Enter therefore fails, the
        ' dialog stays visible, and after the trigger is dropped a second Enter writes the one
        ' entry.
        Dim caixa = PagarDireto("create trigger cheio before insert on caixa begin select raise(abort, 'disco cheio'); end", Sub(f)
            Tecla(f, Keys.Enter, FP)
            aberto = f.Visible
            Executar(Path.Combine(Pasta, "Loja.mdb"), "drop trigger cheio")
            Tecla(f, Keys.Enter, FP)
        End Sub)
        Assert.Contains(Mensagens, Function(m) m.StartsWith("Erro Ao Gravar Lançamento No Caixa"))
        Assert.True(aberto)
        Assert.Equal("DINHEIRO 12.5", Sel("Loja", Lancado))
        caixa.Close()
    End Sub

    <Fact>
    Sub FormasPagtoDireto_valor_que_nao_e_numero_volta_a_zero()
        Dim caixa = PagarDireto("", Sub(f)
            Dim g = f.dgvFormasPagto_Direto
            ' "abc" is typed through the cell editor into row 4 and the edit is committed. The
            ' value becomes zero, so only the cash total is recorded.
            g.CurrentCell = g.Rows(4).Cells(1)
            g.BeginEdit(True)
            g.EditingControl.Text = "abc"
            g.EndEdit()
            Tecla(f, Keys.Enter, FP)
        End Sub)
        Assert.Equal("DINHEIRO 12.5", Sel("Loja", Lancado))
        caixa.Close()
    End Sub

    <Fact>
    Sub FormasPagtoDireto_deposito_nao_toma_o_valor_do_cheque()
        Dim caixa = PagarDireto("", Sub(f)
            ' Cash is set to zero, row 3 (cheque) to 10 and row 5 (deposit) to 2,50, together
            ' 12,50. Cheque_SAT must hold only the cheque's 10.
            f.dgvFormasPagto_Direto.Rows(0).Cells(1).Value = "0,00"
            f.dgvFormasPagto_Direto.Rows(3).Cells(1).Value = "10,00"
            f.dgvFormasPagto_Direto.Rows(5).Cells(1).Value = "2,50"
            Tecla(f, Keys.Enter, FP)
        End Sub)
        Assert.Equal("CHEQUE 10|DEPOSITO 2.5", Sel("Loja", Lancado))
        Assert.Equal(10D, Cheque_SAT)
        caixa.Close()
    End Sub
End Class
