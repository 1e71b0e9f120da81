Imports System.Windows.Forms

' Issue 10 (till reports and the non-fiscal copy) and issue 11 (till settings), through Caixa's buttons.
Public Class RelatoriosTests
    Private ReadOnly Loja As String = Path.Combine(Pasta, "Loja.mdb")

    ' Till of a day with opening balance, sales of orders 1 (DINHEIRO) and 2 (CARTAO), a SANGRIA and an OUTROS.
    Private Function AbrirCaixa(ini As String, Optional empresa As String = "LOJA") As Global.Caixa.Caixa
        PrepararDados(ini.Replace("|", vbLf))
        Executar(Path.Combine(Pasta, "Empresa.mdb"), "update empresa set Empresa = '" & empresa & "'")
        Dim d = Format(Today, "yyyy-MM-dd")
        Executar(Loja, "insert into caixa (lançamento, Data, Recebimento, Documento, Valor) values " &
            $"(1,'{d}','Saldo Inicial',0,100),(2,'{d}','DINHEIRO',1,150),(3,'{d}','CARTAO',2,80),(4,'{d}','SANGRIA',0,30),(5,'{d}','OUTROS',0,20);" &
            $"insert into pedidos (número, data, valor, status) values (1,'{d}',150,'1'),(2,'{d}',80,'1');" &
            "insert into itenspedido values (1,1,'001','CANETA',2,50,0),(1,2,'002','CADERNO',1,50,0),(2,1,'003','LAPIS',4,20,0)")
        If Directory.Exists(Pasta & "impressoes") Then Directory.Delete(Pasta & "impressoes", True)
        Directory.CreateDirectory(Pasta & "impressoes")
        Return NovoCaixa()
    End Function

    Private Function Impresso(nome As String) As String
        Dim arquivos = Directory.GetFiles(Pasta & "impressoes", nome & "*.txt", SearchOption.AllDirectories)
        Return If(arquivos.Length = 1, File.ReadAllText(arquivos(0)), Nothing)
    End Function

    ' LOJAMODELO, answer No: the summary (after its print dialog); only the right to query (idfuncao 59) lets it.
    ' Answer Yes: the detailed closing, with the summary's totals (a negative entry is sangria, OUTROS negated).
    <Fact>
    Sub Relatorios_resumo_e_fechamento_de_LOJAMODELO_e_permissao()
        Dim caixa = AbrirCaixa("[Caixa]|Fechamento40Colunas=S", "LOJAMODELO CENTRO")
        Executar(Loja, $"insert into caixa (lançamento, Data, Recebimento, Documento, Valor) values (6,'{Format(Today, "yyyy-MM-dd")}','DEVOLUCAO',0,-10)")
        CodigoDoUsuario = "7"
        Quando(Of Form)(Sub(f) f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick(), "DialogForm")  ' the print dialog
        caixa.cmdRelatorios.PerformClick()
        Assert.Contains("Usuário Sem Permissão.", Mensagens)
        Assert.Null(Impresso(""))

        Executar(Loja, "insert into permissao values (7, 59, 0, 0, 1)")
        caixa.cmdRelatorios.PerformClick()
        Dim t = Impresso("Caixa-LOJA-" & Format(Today, "dd-MM-yyyy"))
        Assert.Matches("DINHEIRO +150,00\s+CARTAO +80,00\s+DEVOLUCAO +-10,00\s+vendas +: +230,00\s+Saldo Inicial +: +100,00\s+Saldo de caixa +: +330,00", t)
        Assert.DoesNotMatch("SANGRIA|OUTROS", t)

        Respostas("Imprimir Analítico") = DialogResult.Yes
        caixa.cmdRelatorios.PerformClick()
        Assert.Matches("5 OUTROS +20,00\s+6 DEVOLUCAO +-10,00\s+-+\s+CARTAO +80,00\s+DINHEIRO +150,00\s+Vendas +: +230,00\s+Outros +: +-20,00\s+" &
                       "Sangria +: +20,00\s+Saldo Inicial +: +100,00\s+Saldo de caixa : +330,00", Impresso("Analitico-LOJA-"))
    End Sub

    ' Other company, answer Yes: the analytic closing with every entry and the totals, on the printer of [pedido]
    ' impressorapadrao, the default printer put back after; a day without entries says so.
    <Fact>
    Sub Relatorios_fechamento_analitico()
        Dim caixa = AbrirCaixa("[Caixa]|Fechamento40Colunas=S|[pedido]|impressorapadrao=TERMICA")
        CodigoDoUsuario = "999"
        Dim padrao = GetDefaultPrinter()
        Respostas("Imprimir Analítico") = DialogResult.Yes
        caixa.cmdRelatorios.PerformClick()
        Assert.True(Directory.Exists(Pasta & "impressoes/TERMICA"))
        Assert.Equal(padrao, GetDefaultPrinter())
        Dim t = Impresso("Analitico-LOJA-" & Format(Today, "dd-MM-yyyy"))
        Assert.Matches("1 Saldo Inicial +100,00\s+2 DINHEIRO +150,00\s+3 CARTAO +80,00\s+4 SANGRIA +30,00\s+5 OUTROS +20,00\s+-+\s+" &
                       "CARTAO +80,00\s+DINHEIRO +150,00\s+Vendas +: +230,00\s+Outros +: +-20,00\s+Sangria +: +30,00\s+Saldo Inicial +: +100,00\s+Saldo de caixa : +330,00", t)

        Executar(Loja, "delete from caixa")
        caixa.cmdRelatorios.PerformClick()
        Assert.Equal("Não existem movimento para a data informada.", Mensagens.Last)
    End Sub

    ' Received orders, current row order 1: "Não Fiscal" prints its copy with the header, items and payments.
    <Fact>
    Sub NaoFiscal_imprime_segunda_via_do_pedido_corrente()
        Dim caixa = AbrirCaixa("[Pedido]|CabPed1=PAPELARIA MODELO")
        caixa.BtnBaixados.PerformClick()
        Dim linha = caixa.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "1")
        caixa.DataGridView1.CurrentCell = linha.Cells(0)
        caixa.cmdSegundaVia.PerformClick()
        Dim t = Impresso("SegundaVia-1")
        Assert.StartsWith("PAPELARIA MODELO", t)
        Assert.Matches("001 CANETA\s+2,00 x 50,00 +100,00\s+002 CADERNO\s+1,00 x 50,00 +50,00\s+-+\s+TOTAL R\$ +150,00\s+DINHEIRO +150,00\s*$", t)
        Assert.DoesNotMatch("LAPIS|CARTAO", t)
    End Sub

    ' Settings: a wrong password is refused and cleared; the right one shows estoque.ini, saves the changes to it,
    ' to mVariaveisConfig and the open till, and shows them again on reopening.
    <Fact>
    Sub ConfigCaixa_senha_carrega_grava_e_reabre()
        Dim caixa = AbrirCaixa("[Caixa]|NFCe=N|TempoAtualizaPedAuto=NaoAtualizar|[Pedido]|CabPed1=PAPELARIA MODELO")
        Dim vazia = "", lido = "", relido = ""
        Dim Mostra = Function(c As frmConfigCaixa) c.CheckNFCe.Checked & "|" & c.cboxAtualizaPedidos.Text & "|" & c.txtCab1.Text
        Dim Entrar = Sub(s As SenhaConfigCaixa, senha As String)
            s.txtSenha.Text = senha
            s.cmdOK.PerformClick()
        End Sub
        Quando(Of SenhaConfigCaixa)(Sub(f)
            Entrar(f, "errada")
            vazia = f.txtSenha.Text
            Entrar(f, "SenhaNova")
        End Sub)
        Quando(Of frmConfigCaixa)(Sub(c)
            lido = Mostra(c)
            c.CheckNFCe.Checked = True
            c.cboxAtualizaPedidos.SelectedIndex = 3
            c.txtCab1.Text = "LOJA NOVA"
            c.cmdGravar.PerformClick()
        End Sub)
        Assert.False(caixa.Timer1.Enabled)
        caixa.cmdConfigCaixa.PerformClick()
        Assert.Contains("Senha Inválida!", Mensagens)
        Assert.Equal("|False|Não Atualizar|PAPELARIA MODELO", vazia & "|" & lido)
        Assert.Equal("S|300000|LOJA NOVA", Fu_le_Meuini("Caixa", "NFCe", 3) & "|" & Fu_le_Meuini("Caixa", "TempoAtualizaPedAuto", 20) & "|" & Fu_le_Meuini("Pedido", "CabPed1", 100))
        Assert.Equal("S", mVariaveisConfig.NFCeAtivo)
        Assert.Equal("300000", TempoDeAtualizacaoDePedidos)
        Assert.True(caixa.Timer1.Enabled)

        Quando(Of SenhaConfigCaixa)(Sub(f) Entrar(f, "SenhaNova"))
        Quando(Of frmConfigCaixa)(Sub(f)
            relido = Mostra(f)
            f.Close()
        End Sub)
        caixa.cmdConfigCaixa.PerformClick()
        Assert.Equal("True|05 Minutos|LOJA NOVA", relido)
    End Sub
End Class
