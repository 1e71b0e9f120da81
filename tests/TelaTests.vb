Imports System.Windows.Forms
Imports Tela = Caixa.Caixa

' Issue 6: the main screen's lists, the current order's items and total, F3/Comanda, company and user.
Public Class TelaTests
    ''' <summary>
    ''' Full path of the store database that every fixture and test in this class writes to.
    ''' </summary>
    Private Shared ReadOnly Loja As String = Pasta & "Loja.mdb"

    ''' <summary>
    ''' Returns a quoted SQL date literal at 10:00, offset from today by the given days, ready to be
    ''' concatenated into the insert statements.
    ''' </summary>
    Private Shared Function Dia(dias As Integer) As String
        Return "'" & Today.AddDays(dias).ToString("yyyy-MM-dd") & " 10:00:00'"
    End Function

    ' Today: 101, 102 (comanda 7), 103 (RETIRADA); 30 days ago: 90; received: 80 (status 1 + till entry), 60 (till entry).
    Private Shared Function Abrir(Optional ini As String = "") As Tela
        ' Closes any till screen left open by an earlier test, so only the new one is open. ToList
        ' copies the collection first, because closing a form changes Application.OpenForms while
        ' it is being enumerated.
        For Each f In Application.OpenForms.OfType(Of Tela).ToList
            f.Close()
        Next
        PrepararDados(ini)
        Executar(Loja, "insert into clientes (codigocliente, razaosocial) values (1,'JOAO'),(2,'MARIA');" &
            "insert into pedidos (número,data,cliente,valor,operação,status,cupom,comanda) values (101," & Dia(0) & ",1,10.5,1,'0',0,null)," &
            "(102," & Dia(0) & ",2,20.25,1,'0',1,'7'),(103," & Dia(0) & ",1,3,2,'0',0,null),(90," & Dia(-30) & ",2,5,1,'0',0,null)," &
            "(80," & Dia(-1) & ",1,8,1,'1',1,null),(60," & Dia(-2) & ",2,6,1,'0',0,null);" &
            "insert into itenspedido values (101,1,'P1','CANETA',2,3,0),(101,2,'P2','LAPIS',1,4.5,0),(102,1,'P3','CADERNO',1,20.25,0);" &
            "insert into caixa (Data,Recebimento,Documento,Valor) values (" & Dia(0) & ",'Dinheiro',80,8),(" & Dia(0) & ",'Dinheiro',60,6)")
        ' Starts every test with the flag off. Only the timer test turns it on, to steer the tick
        ' towards the received-orders list.
        baixaNoPedido = False
        Dim c = NovoCaixa()
        ' Pins the till date to today, so the DoDia list holds exactly the orders stamped with
        ' Dia(0).
        c.DataDoCaixa.Value = Today
        Return c
    End Function

    ''' <summary>
    ''' A bare order for client 1 with value 1 and no status. It counts as received only if a till
    ''' entry with its number is also inserted.
    ''' </summary>
    Private Shared Function Pedido(n As Integer, dias As Integer) As String
        Return "insert into pedidos (número,data,cliente,valor) values (" & n & "," & Dia(dias) & ",1,1)"
    End Function

    Private Shared Function Lista(g As DataGridView, coluna As String) As String
        ' Joins one column of every grid row in display order. For example, rows 102 and 101 give
        ' "102,101".
        Return String.Join(",", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(coluna).Value.ToString))
    End Function

    ' Answers the dialog holding the box (LocalizarPedidos, Comanda): types, clicks OK, then Cancel if still open.
    Private Shared Sub Responder(Of T As Form)(caixaDeTexto As String, texto As String)
        ' If the dialog is still visible after Button1, as it may be for a number that is not
        ' found, Button2 closes it so the modal call that raised it can return.
        Quando(Of T)(Sub(f)
                         f.Controls(caixaDeTexto).Text = texto
                         CType(f.Controls("Button1"), Button).PerformClick()
                         If f.Visible Then CType(f.Controls("Button2"), Button).PerformClick()
                     End Sub)
    End Sub

    <Fact>
    Sub DoDia_lista_pedidos_da_data_do_caixa_sem_retiradas()
        ' 103 is left out as a RETIRADA and 90 is outside the date. Row 0 is 102, the higher
        ' number, with client MARIA (code 2), not received, and cupom 1 shown as True.
        Dim c = Abrir()
        c.BtnDoDia.PerformClick()
        Assert.Equal("DODIA", c.UltimoBotão)
        Assert.Equal("102,101", Lista(c.DataGridView1, "número"))
        Dim r = c.DataGridView1.Rows(0).Cells
        Assert.Equal({"102", "MARIA", "2", "0", "True"}, {r(0).Value, r(1).Value, r("codcli").Value, r("recebido").Value, r("cupom").Value}.Select(Function(v) v.ToString))
        Assert.Equal("2 Linhas", c.totrows.Text)
    End Sub

    <Fact>
    Sub Todos_lista_90_dias_e_marca_recebidos()
        Dim c = Abrir()
        ' Order 70, 91 days old, falls outside the 90-day window, while 90, 30 days old, stays in.
        Executar(Loja, Pedido(70, -91))
        c.BtnTodos.PerformClick()
        Assert.Equal("90DIAS", c.UltimoBotão)
        Assert.Equal("102,101,90,80,60", Lista(c.DataGridView1, "número"))
        ' 80 counts as received through its status '1' and 60 only through its till entry, so both
        ' show 1.
        Assert.Equal("0,0,0,1,1", Lista(c.DataGridView1, "recebido"))
        Assert.Equal("5 Linhas", c.totrows.Text)
    End Sub

    <Fact>
    Sub Baixados_por_status_ou_por_lancamento_e_recusa_sem_direito()
        ' With PedidosBaixados=N, the list depends on BaixaEstoqueCaixa. With "S" only status '1'
        ' orders (80) appear; with "N" orders with a till entry (80 and 60) appear.
        Dim c = Abrir("[Caixa]" & vbCrLf & "PedidosBaixados=N")
        NomeDoUsuário = "ADM"
        mVariaveisConfig.BaixaEstoqueCaixa = "S"
        c.BtnBaixados.PerformClick()
        Assert.Equal("BAIXADOS", c.UltimoBotão)
        Assert.Equal("80", Lista(c.DataGridView1, "número"))
        Assert.False(c.BtnReceber.Enabled)
        mVariaveisConfig.BaixaEstoqueCaixa = "N"
        c.BtnBaixados.PerformClick()
        Assert.Equal("80,60", Lista(c.DataGridView1, "número"))
        ' A user other than ADM or MASTER is refused. DoDia is clicked first to show that the
        ' refused click leaves UltimoBotão as it was.
        NomeDoUsuário = "JOSE"
        c.BtnDoDia.PerformClick()
        c.BtnBaixados.PerformClick()
        Assert.Contains("Operação não permitida.", Mensagens)
        Assert.Equal("DODIA", c.UltimoBotão)
    End Sub

    ' MostrarMaximoBaixados=todos, read back as "todo": Baixados lists an order received 200 days ago, and F2 the same.
    <Fact>
    Sub Baixados_todos_e_F2_pela_data_do_recebimento()
        Dim c = Abrir("[Caixa]" & vbCrLf & "MostrarMaximoBaixados=todos")
        ' Order 50 gets its till entry 200 days ago, far past any fixed day limit, so it is listed
        ' only because the setting is read as unlimited.
        Executar(Loja, Pedido(50, -200) & ";insert into caixa (Data,Recebimento,Documento,Valor) values (" & Dia(-200) & ",'Dinheiro',50,1)")
        c.BtnBaixados.PerformClick()
        Assert.Equal("80,60,50", Lista(c.DataGridView1, "número"))
        Chamar(c, "OnKeyDown", New KeyEventArgs(Keys.F2))
        Assert.Equal("80,60,50", Lista(c.DataGridView1, "número"))
    End Sub

    <Fact>
    Sub F2_BtnAtualizar_Timer_e_data_recarregam_a_lista()
        Dim c = Abrir()
        c.BtnDoDia.PerformClick()
        Executar(Loja, Pedido(104, 0))
        ' F2 reloads the list of the last button, so the newly inserted 104 appears without
        ' clicking DoDia again.
        Chamar(c, "OnKeyDown", New KeyEventArgs(Keys.F2))
        Assert.Equal("104,102,101", Lista(c.DataGridView1, "número"))
        c.BtnTodos.PerformClick()
        c.BtnAtualizar.PerformClick()
        Assert.Equal("104,102,101,90,80,60", Lista(c.DataGridView1, "número"))
        ' Changing the till date alone switches to the DoDia list for that date, and only order 90
        ' is dated 30 days ago.
        c.DataDoCaixa.Value = Today.AddDays(-30)
        Assert.Equal("DODIA", c.UltimoBotão)
        Assert.Equal("90", Lista(c.DataGridView1, "número"))
        baixaNoPedido = True
        ' With the flag on, one timer tick switches the screen to the received-orders list.
        Chamar(c.Timer1, "OnTick", EventArgs.Empty)
        baixaNoPedido = False
        Assert.Equal("BAIXADOS", c.UltimoBotão)
    End Sub

    <Fact>
    Sub Itens_e_total_seguem_o_pedido_atual_por_setas_e_mouse()
        Dim c = Abrir()
        Dim g = c.DataGridView1
        c.BtnDoDia.PerformClick()
        ' The first row, 102, is current after loading, so its single item and its value 20.25 are
        ' shown.
        Assert.Equal("CADERNO", Lista(c.dgvProdutos, "descrição"))
        Assert.Equal("20,25", c.LabelValorTotal.Text)
        g.Focus()
        ' Both key events are raised, as a real key press would. Afterwards row 101 is current,
        ' with items CANETA and LAPIS and total 2 × 3 + 4.5 = 10.50.
        Chamar(g, "OnKeyDown", New KeyEventArgs(Keys.Down))
        Chamar(g, "OnKeyUp", New KeyEventArgs(Keys.Down))
        Assert.Equal("101", g.CurrentRow.Cells(0).Value.ToString)
        Assert.Equal("CANETA,LAPIS", Lista(c.dgvProdutos, "descrição"))
        Assert.Equal("10,50", c.LabelValorTotal.Text)
        ' Offsets the point 3 pixels into cell (0,0), so the mouse-down lands inside the first row
        ' rather than on its border.
        Dim p = g.GetCellDisplayRectangle(0, 0, False).Location + New System.Drawing.Size(3, 3)
        Chamar(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        Chamar(g, "OnCellClick", New DataGridViewCellEventArgs(0, 0))
        Assert.Equal("102", g.CurrentRow.Cells(0).Value.ToString)
        Assert.Equal("CADERNO", Lista(c.dgvProdutos, "descrição"))
        Assert.Equal("20,25", c.LabelValorTotal.Text)
        g.SelectAll()
        ' With all rows selected, F1 totals the selection: 20.25 + 10.50 = 30.75.
        Chamar(g, "OnKeyUp", New KeyEventArgs(Keys.F1))
        Assert.Equal("30,75", c.LabelValorTotal.Text)
    End Sub

    <Fact>
    Sub F3_e_Comanda_tornam_atual_o_pedido_e_avisam_numero_desconhecido()
        Dim c = Abrir()
        c.BtnDoDia.PerformClick()
        Responder(Of LocalizarPedidos)("txtPedido", "101")
        ' F3 opens LocalizarPedidos, answered with 101, which becomes current and shows its 10.50
        ' total. The unknown 999 gives a message instead.
        Chamar(c, "OnKeyDown", New KeyEventArgs(Keys.F3))
        Assert.Equal("10,50", c.LabelValorTotal.Text)
        Responder(Of LocalizarPedidos)("txtPedido", "999")
        Chamar(c, "OnKeyDown", New KeyEventArgs(Keys.F3))
        Assert.Contains("Pedido 999 não localizado.", Mensagens)
        Responder(Of Comanda)("txtComanda", "7")
        ' Comanda 7 belongs to order 102, so its 20.25 total is shown. Comanda 55 matches no
        ' order.
        Chamar(c, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal("20,25", c.LabelValorTotal.Text)
        Responder(Of Comanda)("txtComanda", "55")
        Chamar(c, "OnKeyDown", New KeyEventArgs(Keys.Escape))
        Assert.Contains("Comanda 55 não localizada.", Mensagens)
    End Sub

    <Fact>
    Sub Escolher_empresa_troca_banco_verifica_abertura_e_recarrega()
        Dim c = Abrir()
        Dim loja2 = Pasta & "Loja2.mdb"
        File.Delete(loja2)
        ' Builds a second store database from the schema script, holding only order 500.
        Executar(loja2, File.ReadAllText(Pasta & "Schema/Loja.sql") & ";" & Pedido(500, 0))
        ' The company row stores the database path with backslashes.
        Executar(Pasta & "Empresa.mdb", "insert into empresa (código,Empresa,Fantasia,BancoDeDados) values (2,'FILIAL','FILIAL','" & loja2.Replace("/", "\") & "')")
        ' A Saldo Inicial for today exists only in the first database. Switching back to LOJA
        ' therefore gives no message, while FILIAL warns that its till is not open.
        Executar(Loja, "insert into caixa (Data,Recebimento,Valor) values ('" & Today.ToString("yyyy-MM-dd") & "','Saldo Inicial',100)")
        ' Permissões fills the company box from Empresa.mdb, here FILIAL and LOJA.
        c.Permissões()
        Assert.Equal({"FILIAL", "LOJA"}, c.cbxSelecionaEmpresa.Items.Cast(Of String))
        Assert.True(c.cbxSelecionaEmpresa.Visible)
        ' Clears the messages so the asserts below see only those raised by the switch.
        Mensagens.Clear()
        c.cbxSelecionaEmpresa.SelectedItem = "FILIAL"
        Assert.Equal("2", CódigoDaEmpresa)
        Assert.Equal("500", Lista(c.DataGridView1, "número"))
        Assert.Contains("Atenção! Caixa não aberto para data de " & Today & ".", Mensagens)
        Mensagens.Clear()
        c.cbxSelecionaEmpresa.SelectedItem = "LOJA"
        Assert.Equal("102,101", Lista(c.DataGridView1, "número"))
        Assert.Empty(Mensagens)
    End Sub

    ' The user's name, which the Baixados right reads (ADM, MASTER), comes from the user code.
    <Fact>
    Sub Permissoes_le_o_nome_do_usuario()
        Dim c = Abrir()
        ' Each call reads the name again from the user code. The unknown code 5 leaves it empty
        ' instead of keeping ADM.
        CodigoDoUsuario = "1" : c.Permissões()
        Assert.Equal("ADM", NomeDoUsuário)
        CodigoDoUsuario = "5" : c.Permissões()
        Assert.Equal("", NomeDoUsuário)
    End Sub

    ' CF-e of an order that another station deleted after the list was read (NFC-e on): told so, nothing more.
    <Fact>
    Sub CFe_de_pedido_apagado_avisa_e_para()
        Dim c = Abrir()
        Executar(Loja, Pedido(104, 0))
        c.BtnDoDia.PerformClick()
        ' The order is deleted after the list was read, so the grid still offers 104.
        Executar(Loja, "delete from pedidos where número = 104")
        ' Turns NF-C-e on straight in the ini file used by the till, while it is open.
        WritePrivateProfileString("Caixa", "NFCe", "S", ArquivoIni)
        ' The confirmation for order 104 is answered Yes, so the flow goes on to read the now
        ' missing order.
        Respostas("Pedido 104") = DialogResult.Yes
        c.cmdCFe.PerformClick()
        Assert.Contains("erro na leitura do pedido: 104", Mensagens)
    End Sub
End Class
