Imports System.Data.OleDb

Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

#Region "lista de pedidos"

    ' Números (célula 0) dos pedidos selecionados para receber ou emitir juntos.
    Public ListaDePedidosSelecionados As New List(Of String)

    Private Sub BtnDoDia_Click(sender As Object, e As EventArgs) Handles BtnDoDia.Click
        UltimoBotão = "DODIA"
        GridInicial()
    End Sub

    Private Sub BtnTodos_Click(sender As Object, e As EventArgs) Handles BtnTodos.Click
        UltimoBotão = "90DIAS"
        TodosGrid()
    End Sub

    ' Pedidos da data do caixa.
    Sub GridInicial()
        ' The range is half-open on the chosen day. For a date of 10/03 it keeps rows from 10/03
        ' 00:00 up to, but not including, 11/03 00:00, so an order at any time that day matches.
        CarregarPedidos("p.data >= ? and p.data < ?", DataDoCaixa.Value.Date, DataDoCaixa.Value.Date.AddDays(1))
    End Sub

    Sub TodosGrid()
        ' The 90 days count back from Today, not from DataDoCaixa, and there is no upper bound, so
        ' orders dated after today also appear.
        CarregarPedidos("p.data >= ?", Today.AddDays(-90))
    End Sub

    ' Pedidos com estoque baixado no caixa (status 1); sem BaixarEstoque, os do botão Baixados (BaixadosPorLancamento), para que
    ' F2, Atualizar e o timer mostrem o que o botão mostrou.
    Sub Baixados()
        If BaixaEstoqueCaixa <> "S" Then BaixadosPorLancamento() : Exit Sub
        ' The status is compared as the text '1'.
        CarregarPedidos("p.status = '1' and p.data >= ?", DataBaixados())
    End Sub

    ' Pedidos com lançamento no caixa.
    Sub BaixadosPorLancamento()
        CarregarPedidos("p.número in (select documento from caixa where data >= ?)", DataBaixados())
    End Sub

    ' MostrarMaximoBaixados: 1D, 2D, 3D, 1S, 2S, 1M ou todos (lido com tamanho 5, volta como "todo").
    Private Function DataBaixados() As Date
        Select Case mVariaveisConfig.MostraBaixados
            Case "2D" : Return Today.AddDays(-2)
            Case "3D" : Return Today.AddDays(-3)
            Case "1S" : Return Today.AddDays(-7)
            Case "2S" : Return Today.AddDays(-14)
            Case "1M" : Return Today.AddMonths(-1)
            Case "todos", "todo" : Return #1/1/1900#
        End Select
        ' Any value not listed, including 1D or an empty setting, falls back to yesterday.
        Return Today.AddDays(-1)
    End Function

    ''' <summary>
    ''' OleDb binds the "?" marks by position. Each exclusion appended below therefore adds its
    ''' value to Lista right after the caller's values, keeping the marks and the values in the same
    ''' order.
    ''' </summary>
    Private Sub CarregarPedidos(filtro As String, ParamArray parametros() As Object)
        Dim Lista As New List(Of Object)(parametros)
        ' Because And does not short-circuit, the INI key is read even when CodRetirada is 0. The
        ' "is null or" part keeps orders with no operação, which a bare <> test would drop.
        If Val(CodRetirada) > 0 And Fu_le_Meuini("caixa", "ExibirRetiras", 3).Trim.ToUpper <> "S" Then
            filtro &= " and (p.operação is null or p.operação <> ?)"
            Lista.Add(Val(CodRetirada))
        End If
        If Val(CodNota) > 0 And Fu_le_Meuini("caixa", "ExibirNotas", 3).Trim.ToUpper <> "S" Then
            filtro &= " and (p.operação is null or p.operação <> ?)"
            Lista.Add(Val(CodNota))
        End If

        ' Columns without a type hold text. The table is built before the query, so a failed read
        ' still binds an empty grid.
        Dim Tabela As New DataTable
        Tabela.Columns.Add("número")
        Tabela.Columns.Add("nome")
        Tabela.Columns.Add("data", GetType(Date))
        Tabela.Columns.Add("valor", GetType(Decimal))
        Tabela.Columns.Add("comanda")
        Tabela.Columns.Add("recebido")
        Tabela.Columns.Add("cupom", GetType(Boolean))
        Tabela.Columns.Add("codcli")

        ' recebido is '1' when the order number appears as a documento in caixa on any date, not
        ' only in the filtered period.
        MySql = "select p.número, c.razaosocial as nome, p.data, p.valor, p.comanda, iif(p.número in (select documento from caixa), '1', '0') as recebido, p.cupom, p.cliente as codcli" &
                " from pedidos p left join clientes c on p.cliente = c.codigocliente where " & filtro & " order by p.número desc"
        Try
            Conexao = New OleDbConnection(ConnectionString)
            cmd = New OleDbCommand(MySql, Conexao)
            For Each parametro As Object In Lista
                cmd.Parameters.AddWithValue("?", parametro)
            Next
            Conexao.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            While MyDR.Read
                ' AndAlso stops a null cupom from being converted, so it becomes False.
                Tabela.Rows.Add(MyDR("número"), MyDR("nome"), MyDR("data"), MyDR("valor"), MyDR("comanda"), MyDR("recebido"), Not IsDBNull(MyDR("cupom")) AndAlso MyDR("cupom"), MyDR("codcli"))
            End While
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro na leitura dos pedidos. " & ex.Message, MsgBoxStyle.Critical)
        End Try

        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' Binding a new table resets the current row. The first row is made current before the
        ' totals and the item grid are rebuilt, and both depend on it.
        DataGridView1.DataSource = Tabela
        totrows.Text = Tabela.Rows.Count & " Linhas"
        If DataGridView1.RowCount > 0 Then DataGridView1.CurrentCell = DataGridView1.Rows(0).Cells(0)
        Soma_Pedidos_Selecionados()
        Preenche_dgvProdutos()
    End Sub

    ' Itens do pedido atual.
    Sub Preenche_dgvProdutos()
        Dim Tabela As New DataTable
        For Each coluna As String In {"produto", "descrição", "qte", "valor", "desconto", "CSOSN", "NCM", "CST"}
            Tabela.Columns.Add(coluna)
        Next
        If DataGridView1.CurrentRow IsNot Nothing Then
            ' Entry 0 of the list is skipped, so only entries from index 1 become item rows. A
            ' list with one entry shows an empty grid.
            ListaPedido = OPedido.ConsultarPedido(DataGridView1.CurrentRow.Cells(0).Value.ToString)
            If ListaPedido IsNot Nothing Then
                For i As Integer = 1 To ListaPedido.Count - 1
                    Dim Item As Model.Pedidos = ListaPedido(i)
                    Dim Prod As Model.Produtos = oProduto.ConsultarProdutoPorCódigo(Item.produto.Trim)
                    ' A code with no product record still gets a row, with empty NCM and tax
                    ' situation.
                    If Prod Is Nothing Then Prod = New Model.Produtos With {.NCM = "", .SitTributária = ""}
                    ' SitTributária fills both the CSOSN and the CST columns. Value and discount
                    ' become two-decimal text.
                    Tabela.Rows.Add(Item.produto, Item.Descrição, Item.qte, Format(Item.valor, "0.00"), Format(Item.desconto, "0.00"), Prod.SitTributária, Prod.NCM, Prod.SitTributária)
                Next
            End If
        End If
        dgvProdutos.DataSource = Tabela
    End Sub

    Sub Soma_Pedidos_Selecionados()
        Dim Total As Decimal = 0
        ' Only the selected rows are summed, not just the current one. Two selected rows of 10.50
        ' and 4.25 show "14.75", and null values are skipped.
        For Each Linha As DataGridViewRow In DataGridView1.SelectedRows
            If Not IsDBNull(Linha.Cells("valor").Value) Then Total += Linha.Cells("valor").Value
        Next
        LabelValorTotal.Text = Format(Total, "0.00")
    End Sub

    ' Um clique no pedido o torna o atual, como as setas em DataGridView1_KeyUp.
    Private Sub DataGridView1_CellClick(sender As Object, e As EventArgs) Handles DataGridView1.CellClick, DataGridView1.CellDoubleClick, DataGridView1.Click
        If DataGridView1.RowCount > 0 Then
            Soma_Pedidos_Selecionados()
            Preenche_dgvProdutos()
        End If
    End Sub

    ' Torna atual a primeira linha cuja coluna tem o valor; False se não houver.
    Function SelecionarPedido(coluna As String, valor As String) As Boolean
        ' A blank value returns False without scanning. Both sides are trimmed, the match is exact
        ' and case-sensitive, and the first matching row wins.
        If valor.Trim = "" Then Return False
        For Each Linha As DataGridViewRow In DataGridView1.Rows
            If Linha.Cells(coluna).Value.ToString.Trim = valor.Trim Then
                DataGridView1.CurrentCell = Linha.Cells(0)
                Soma_Pedidos_Selecionados()
                Preenche_dgvProdutos()
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region "empresa, usuário e saída"

    ' Abertura do caixa de hoje: o lançamento 'Saldo Inicial'. Antes troca para a empresa escolhida em cbxSelecionaEmpresa.
    Sub VerificarAberturaCaixa()
        ' The company is found by its fantasia text. When none is found, or it is already the
        ' current one, nothing is switched.
        Dim Escolhida As Model.Empresa = New DAO.Empresa().ConsultarEmpresaPorFantasia(cbxSelecionaEmpresa.Text)
        If Escolhida IsNot Nothing AndAlso Escolhida.Código <> CódigoDaEmpresa Then
            CódigoDaEmpresa = Escolhida.Código
            CarregarEmpresas()
            AbreBancoDados(CódigoDaEmpresa)
        End If

        Try
            Conexao = New OleDbConnection(ConnectionString)
            ' The check uses Today, not DataDoCaixa. Only whether a row exists matters, and its
            ' value is never read.
            cmd = New OleDbCommand("select valor from caixa where data = ? and recebimento = 'Saldo Inicial'", Conexao)
            cmd.Parameters.AddWithValue("?", Today)
            Conexao.Open()
            MyDrVerificar = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If Not MyDrVerificar.HasRows Then MsgBox("Atenção! Caixa não aberto para data de " & Today & ".", MsgBoxStyle.Information)
            MyDrVerificar.Close()
        Catch ex As Exception
            MsgBox("erro: " & ex.Message)
        End Try
    End Sub

    ' Usuário e empresas do Empresa.mdb (a escolha aparece quando há mais de uma).
    Sub Permissões()
        Try
            ' A failed lookup is treated like a missing user, which leaves NomeDoUsuário empty.
            Usuarios = oUsuarios.ConsultarUsuarioPorCódigo(Val(CodigoDoUsuario))
        Catch ex As Exception
            Usuarios = Nothing
        End Try
        NomeDoUsuário = If(Usuarios Is Nothing, "", Usuarios.Nome)

        Try
            ConexaoEmpresa = New OleDbConnection(ConnectionStringEmpresa)
            cmd = New OleDbCommand("select fantasia from empresa order by fantasia", ConexaoEmpresa)
            ConexaoEmpresa.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' The list is cleared only after the connection opens, so a failure there leaves the
            ' earlier items in place.
            cbxSelecionaEmpresa.Items.Clear()
            While MyDR.Read
                cbxSelecionaEmpresa.Items.Add(MyDR("fantasia").ToString)
            End While
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela Empresa. " & ex.Message)
        End Try
        ' The company chooser appears only when more than one company exists.
        Label3.Visible = cbxSelecionaEmpresa.Items.Count > 1
        cbxSelecionaEmpresa.Visible = Label3.Visible
    End Sub

    ' Direitos do usuário (Permissao, função 59), sem aviso; o usuário 999 tem todos.
    Sub Permissão()
        ' All three flags start from the "999" test, so every other user begins with False. With
        ' no matching row, they keep False.
        PermissãoParaAlterar = CodigoDoUsuario = "999"
        PermissãoParaExcluir = PermissãoParaAlterar
        PermissãoParaConsultar = PermissãoParaAlterar
        If PermissãoParaAlterar Then Exit Sub
        Try
            Conexao = New OleDbConnection(ConnectionString)
            cmd = New OleDbCommand("select * from permissao where idusuario = ? and idfuncao = 59", Conexao)
            ' Val turns the code text into a number, for example "12" becomes 12.
            cmd.Parameters.AddWithValue("?", Val(CodigoDoUsuario))
            Conexao.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then
                ' If a read here throws, the message is shown and any flags already assigned keep
                ' their new values.
                PermissãoParaAlterar = MyDR("alteracao")
                PermissãoParaExcluir = MyDR("Exclusao")
                PermissãoParaConsultar = MyDR("Consulta")
            End If
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro Durante Leitura de Permissões de Usuário: " + ex.Message)
        End Try
    End Sub

    Sub Finalizar()
        ' Only when EncerrarACBR is "S" is the close command written to PathEntNfe, the ENT.txt
        ' path Verificar_ACBR builds. The application exits either way.
        If Fu_le_Meuini("caixa", "EncerrarACBR", 3).Trim.ToUpper = "S" Then MeuLog.log("NFE.EncerrarMonitor", PathEntNfe)
        Application.Exit()
    End Sub

#End Region

End Class
