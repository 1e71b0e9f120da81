Imports System.Data.OleDb
''' <summary>
''' Receives payment for the order UltimoPedido, which Caixa has already totalled in
''' LabelValorTotal. Load fills the grid, TotalizaRecebimento keeps lblTotal in step after each
''' edit, and the Enter key books the payment.
''' </summary>
Public Class TelaRecebimento

    ''' <summary>
    ''' Lists the methods of formapagto with the value metodo_receber left there, and puts the
    ''' order total (Caixa.LabelValorTotal) on the first one.
    ''' </summary>
    Private Sub TelaRecebimento_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DataGridViewTelaRecebimento.Rows.Clear()
        MySql = "select DescriçãoPagto, valor from formapagto"
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            cmd = New OleDbCommand(MySql, Conexao)
            ' CommandBehavior.CloseConnection ties Conexao to MyDR, so MyDR.Close below also
            ' closes the connection.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            While MyDR.Read
                ' A null valor shows as 0,00. Column 1 holds formatted text, which
                ' TotalizaRecebimento and the Enter handler turn back into numbers with CDec.
                DataGridViewTelaRecebimento.Rows.Add(MyDR("DescriçãoPagto"), FormatNumber(If(IsDBNull(MyDR("valor")), 0, MyDR("valor")), 2))
            End While
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Verificar cadastro da Forma de pagamento em 'FormaPagto'. " & ex.Message, MsgBoxStyle.Critical)
        End Try

        ' The whole order total goes on the first method, as text, for the operator to split. For
        ' example, a total of 57,30 puts 57,30 on row 0, and the other rows keep their stored
        ' values. The check skips this when the query gave no rows or failed.
        If DataGridViewTelaRecebimento.Rows.Count > 0 Then
            DataGridViewTelaRecebimento.Rows(0).Cells(1).Value = Caixa.LabelValorTotal.Text
        End If
        TotalizaRecebimento()
    End Sub

    ''' <summary>
    ''' A cell that is not numeric is reset to "0,00" first, so CDec cannot fail on blank or typed
    ''' text. For example, with a total of 100,00, cells of 60,00 and 30,00 give 90,00 in black;
    ''' changing 30,00 to 50,00 gives 110,00 in red.
    ''' </summary>
    Private Sub TotalizaRecebimento()
        Dim soma As Decimal = 0
        For Each Li As DataGridViewRow In DataGridViewTelaRecebimento.Rows
            If Not IsNumeric(Li.Cells(1).Value) Then Li.Cells(1).Value = "0,00"
            soma += CDec(Li.Cells(1).Value)
        Next
        ' The Enter handler compares this text, so the format must convert back through CDec in
        ' the current culture.
        lblTotal.Text = Format(soma, "###,##0.00")
        If soma = CDec(Caixa.LabelValorTotal.Text) Then
            lblTotal.ForeColor = Color.Green
        ElseIf soma > CDec(Caixa.LabelValorTotal.Text) Then
            lblTotal.ForeColor = Color.Red
        Else
            lblTotal.ForeColor = Color.Black
        End If
    End Sub

    Private Sub DataGridViewTelaRecebimento_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewTelaRecebimento.CellEndEdit
        TotalizaRecebimento()
    End Sub

    ''' <summary>
    ''' Enter books one Caixa row per method with a value when the split matches the total, then
    ''' marks the order received and refreshes the list. Escape leaves without booking.
    ''' </summary>
    Private Sub DataGridViewTelaRecebimento_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewTelaRecebimento.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Exit Sub
        End If
        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' Marking the key handled keeps the grid from moving to the next row on Enter.
        e.Handled = True

        ' The total is recomputed from the current cells, and any difference from the order total,
        ' over or under, blocks booking.
        TotalizaRecebimento()
        If CDec(lblTotal.Text) <> CDec(Caixa.LabelValorTotal.Text) Then
            MsgBox("Verificar pagamento.", MsgBoxStyle.Information)
            Return
        End If

        Dim obs As String = ""
        ' obs is built from every non-zero row before anything is booked, so each Caixa entry
        ' carries the full split, such as "A R$ 50,00 - B R$ 50,00 - ".
        For Each Ln As DataGridViewRow In DataGridViewTelaRecebimento.Rows
            If CDec(Ln.Cells(1).Value) <> 0 Then obs = obs & Ln.Cells(0).Value & " R$ " & FormatNumber(Ln.Cells(1).Value, 2) & " - "
        Next
        For Each Ln As DataGridViewRow In DataGridViewTelaRecebimento.Rows
            If CDec(Ln.Cells(1).Value) <> 0 Then
                ' The loop stops at the first failed LancarCaixa. Rows already booked stay, and
                ' the stock and status steps are not run.
                If Not Lançamentos.LancarCaixa(Caixa.DataDoCaixa.Value.Date, Ln.Cells(0).Value, UltimoPedido, CDec(Ln.Cells(1).Value), obs) Then Exit Sub
            End If
        Next

        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            ' With stock lowered at the register, the items leave stock here; EstornarEstoque
            ' returns them.
            If BaixaEstoqueCaixa = "S" Then
                ' Index 0 is skipped; only the elements from 1 on are written as stock movements.
                For w As Integer = 1 To Caixa.ListaDePedidos.Count - 1
                    cmd = New OleDbCommand("update produtos set saídas = saídas + ? where estoque_codigo = ?", Conexao)
                    ' OleDb binds "?" by position, so the AddWithValue order must match the
                    ' placeholders; the names are ignored.
                    cmd.Parameters.AddWithValue("@qte", Caixa.ListaDePedidos(w).qte)
                    cmd.Parameters.AddWithValue("@produto", If(Caixa.ListaDePedidos(w).produto, ""))
                    cmd.ExecuteNonQuery()
                    ' One movimento row per item (EstornarEstoque deletes them by numdoc).
                    cmd = New OleDbCommand("insert into movimento (lançamento, data, numdoc, produto, qte) values (?, ?, ?, ?, ?)", Conexao)
                    ' lançamento gets ContadorMovimento only when CriarLançamentosMovimento is
                    ' set, otherwise DBNull. The counter advances only after the insert has run.
                    cmd.Parameters.AddWithValue("@lançamento", If(CriarLançamentosMovimento, CObj(ContadorMovimento), DBNull.Value))
                    cmd.Parameters.AddWithValue("@data", Caixa.DataDoCaixa.Value.Date)
                    cmd.Parameters.AddWithValue("@numdoc", UltimoPedido)
                    cmd.Parameters.AddWithValue("@produto", If(Caixa.ListaDePedidos(w).produto, ""))
                    cmd.Parameters.AddWithValue("@qte", Caixa.ListaDePedidos(w).qte)
                    cmd.ExecuteNonQuery()
                    If CriarLançamentosMovimento Then ContadorMovimento += 1
                Next
            End If
            ' Status '1' marks the order as received.
            MySql = "update pedidos set status ='1' where número = ?"
            cmd = New OleDbCommand(MySql, Conexao)
            cmd.Parameters.AddWithValue("@número", UltimoPedido)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro atualizando status em pedido. " & ex.Message)
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try

        ' The form closes and Caixa refreshes even when the database step showed an error.
        Me.Close()
        Caixa.Atualizar()
    End Sub

End Class
