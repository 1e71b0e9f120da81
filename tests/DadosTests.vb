Imports System.Windows.Forms

' Issues 3-5: DAO/BLL reads, till SQL of Caixa_Load and cmdAbreCaixa, estoque.ini, module helpers.
Public Class DadosTests
    ''' <summary>
    ''' The program's default Caixa instance, read when the test class is built; these tests call
    ''' its methods directly and never show it.
    ''' </summary>
    Private ReadOnly Frm As Global.Caixa.Caixa = Global.Caixa.My.MyProject.Forms.Caixa

    ' Databases from the schema, connection strings as AbreBancoDados makes them.
    Private Sub Abrir(Optional ini As String = "")
        ' PrepararDados must run first: it rebuilds the databases and estoque.ini and points the
        ' empresa row at Loja.mdb, which AbreBancoDados then opens for code 1.
        PrepararDados(ini)
        TipoBcoDados = "ACCESS" : CódigoDaEmpresa = "1"
        Frm.AbreBancoDados("1")
        ' The connection type is looked up by name in the program's own assembly (the one holding
        ' Lançamentos), not in System.Data, and is built over the ConnectionString left by
        ' AbreBancoDados.
        Conexao = Activator.CreateInstance(GetType(Lançamentos).Assembly.GetType("System.Data.OleDb.OleDbConnection"), ConnectionString)
    End Sub

    ''' <summary>
    ''' Dates are written to the SQLite tables, and come back from group_concat, as yyyy-MM-dd text,
    ''' so the asserts compare against this form.
    ''' </summary>
    Private Shared Function Iso(d As Date) As String
        Return d.ToString("yyyy-MM-dd")
    End Function

    <Fact>
    Sub DAOs_e_BLL_leem_as_linhas_do_banco()
        Abrir()
        Executar(Pasta & "Loja.mdb", "insert into usuario values (2,'CAIXA1'); insert into vendedores values (5,'ANA')")
        Executar(Pasta & "NFe01.mdb", "insert into sittributaria (natureza,pessoa,sittributaria,cfop,compoeTotal,estado,operacaoPropria,permiteIcms,sitTributariaNfe)" &
                 " values ('SAT','F','00','5102',1,'SP',1,1,'000'),('SAT','F','60','5405',1,'SP',1,0,'060')")
        Dim emp = New BLL.Empresa().ConsultarEmpresaPorCódigo("1")
        Assert.Equal("LOJA", emp.Fantasia)
        Assert.EndsWith("Loja.mdb", emp.BancoDeDados)
        Assert.Equal(1, CInt(CType(New DAO.Empresa().ConsultarEmpresaPorFantasia("LOJA"), Model.Empresa).Código))
        ' An unknown company code yields Nothing rather than an exception.
        Assert.Null(New BLL.Empresa().ConsultarEmpresaPorCódigo("9"))
        Assert.Equal("CAIXA1", New BLL.usuario().ConsultarUsuarioPorCódigo(2).Nome)
        Assert.Equal("ANA", CType(New DAO.Vendedores().consultarVendedorPorCódigo("5"), Model.Vendedores).Nome)
        Assert.Null(New BLL.Status().ConsultarStatus())
        Executar(Pasta & "Loja.mdb", "insert into status values (41)")
        Assert.Equal(41, New BLL.Status().ConsultarStatus().NFCe)
        ' Only the SAT row with sittributaria 00 matches, so Single finds cfop 5102 and the 60 row
        ' (5405) is left out.
        Assert.Equal("5102", New BLL.Regras().ConsultarRegrasPorNatureza("SAT", "F", "00").Single().cfop)
        Assert.Empty(Mensagens)
    End Sub

    <Fact>
    Sub BLL_le_pedido_com_itens_e_produto()
        Abrir()
        Executar(Pasta & "Loja.mdb", "insert into pedidos (número,data,cliente,valor,desconto,operação,status,cupom) values (7,'" & Iso(Today) & "',3,30.5,0,1,'0',1);" &
                 "insert into itenspedido values (7,2,'P2','CANETA',1,10.5,0),(7,1,'P1','LÁPIS',2,10,0),(8,1,'P9','X',1,1,0);" &
                 "insert into produtos (estoque_codigo,estoque_descrição,SitTributária,tributo) values ('P1','LÁPIS','00',1.5)")
        Dim p = New BLL.Pedidos().ConsultarPedido("7")
        ' The three entries are the order header followed by its two items; the row of order 8 is
        ' not picked up.
        Assert.Equal(3, p.Count)
        Assert.Equal(30.5D, p(0).valor)
        Assert.True(p(0).cupom)
        ' P1 comes back before P2 though it was inserted after it, so the items follow the second
        ' column (1 before 2), not insert order.
        Assert.Equal({"P1", "P2"}, p.Skip(1).Select(Function(i) i.produto))
        Assert.Null(New BLL.Pedidos().ConsultarPedido("99"))
        Dim prod = New BLL.Produtos().ConsultarProdutoPorCódigo(p(1).produto)
        Assert.Equal("00", prod.SitTributária)
        Assert.Equal(1.5D, prod.tributo)
    End Sub

    <Fact>
    Sub Limpeza_de_90_dias_apaga_ate_a_data_de_corte()
        Dim corte = Today.AddDays(-90)
        Abrir("[Caixa]" & vbCrLf & "LimparRegistrosAuto=S" & vbCrLf & "DataLimpezaRegistros=01/01/2020" & vbCrLf &
              "[SAT]" & vbCrLf & "DataEnvioXML=" & Today.ToShortDateString & vbCrLf)
        ' With corte as today minus 90 days, the rows at corte-1 and corte must be deleted and
        ' only corte+1 kept, in both caixa and pedidos.
        For Each d In {corte.AddDays(-1), corte, corte.AddDays(1)}
            Executar(Pasta & "Loja.mdb", "insert into caixa (Data,Recebimento,Valor) values ('" & Iso(d) & "','DINHEIRO',1);" &
                     "insert into pedidos (data,valor) values ('" & Iso(d) & "',1)")
        Next
        ' Without this key the watcher in Ambiente would just close the confirmation box instead
        ' of answering Yes.
        Respostas("Atenção! o sistema irá processar uma limpeza") = DialogResult.Yes  ' the confirmation box
        Frm.Caixa_Load(Frm, EventArgs.Empty)
        Assert.Equal(Iso(corte.AddDays(1)), Consultar("Loja", "select group_concat(data) from caixa"))
        Assert.Equal(Iso(corte.AddDays(1)), Consultar("Loja", "select group_concat(data) from pedidos"))
        ' The last-cleanup date must now be today, read back through the program's own ini reader.
        Assert.Equal(Today, CDate(Fu_le_Meuini("Caixa", "DataLimpezaRegistros", 12)))
        Assert.Contains("operação concluída.", Mensagens)
    End Sub

    <Fact>
    Sub EstoqueIni_grava_os_padroes_e_os_le_na_segunda_carga()
        PrepararDados()
        Dim u As New Utils
        ' The first load runs against an empty estoque.ini, so the values checked next are
        ' defaults that it writes into the file.
        u.Carrega_Dados_do_EstoqueIni()
        Assert.Equal("bema1234", SenhaSAT)
        Assert.Equal("N", Fu_le_Meuini("SAT", "Ativo", 3))
        Assert.Equal("N", Fu_le_Meuini("Caixa", "BaixarEstoque", 3))
        File.WriteAllText(ArquivoIni, File.ReadAllText(ArquivoIni).Replace("bema1234", "outra").Replace("BaixarEstoque=N", "BaixarEstoque=S"))
        u.Carrega_Dados_do_EstoqueIni()
        Assert.Equal("outra", SenhaSAT)
        Assert.Equal("S", mVariaveisConfig.BaixaEstoqueCaixa)
        ' Exactly one SenhaSAT line: the second load reads the edited values without appending the
        ' key again.
        Assert.Single(File.ReadAllLines(ArquivoIni), Function(l) l.StartsWith("SenhaSAT="))
    End Sub

    <Fact>
    Sub InserirRegistroSAT_grava_o_CFe_emitido()
        Abrir()
        ' The counter goes into the new row as it stands (5) and is then stepped to 6.
        CriarLançamentosSAT = True : contadorSAT = 5
        ws_chave = "CFe35261211111111000191590000123450001231234567"
        InserirRegistroSAT(12.5D, 7)
        Assert.Equal("5|7|1|123|12.5", Consultar("SAT", "select contador||'|'||pedido||'|'||flag||'|'||nCFe||'|'||Valor from PedidosSAT"))
        Assert.Equal(6, contadorSAT)
        ' Standard EAN-13 check: weights 1 and 3 over the first twelve digits give
        ' 7+24+9+3+0+0+0+9+1+15+5+0 = 73, so the check digit is 10-3 = 7 and the same code ending
        ' in 8 must fail.
        Assert.True(Ean13("7891000315507"))
        Assert.False(Ean13("7891000315508"))
    End Sub
    ' Caixa.VerificarRecebimento: the payment dialog's values are written into caixa with the date as a short date text.
    <Fact>
    Sub VerificarRecebimento_grava_data_em_texto_que_o_dia_acha()
        PrepararDados()
        Dim caixa = NovoCaixa()
        ' The total has a comma as decimal mark and must be stored as 12.5.
        caixa.LabelValorTotal.Text = "12,50"
        UltimoPedido = "30"
        ' The payment dialog is closed as soon as it shows, and the row written is then expected
        ' to be DINHEIRO for the whole total.
        Quando(Of frmFormasPagtoDireto)(Sub(f) f.Close())
        caixa.VerificarRecebimento()
        Assert.Equal(Iso(Today) & " DINHEIRO 12.5 30", Consultar("Loja", "select data||' '||recebimento||' '||valor||' '||documento from caixa"))
        ' The lookup is given the day with slashes yet must find the row whose date was written
        ' with dashes, and Single also requires exactly one match.
        Assert.Equal(12.5D, New BLL.Caixa().ConsultarCaixaPorRecebimento(Today.ToString("yyyy/MM/dd")).Single().valor)
        caixa.Close()
    End Sub
End Class
