' Prints the day's cash summary for the Caixa form, checks the current user's rights, handles grid
' and timer events, and reverses a received order. Caixa_Resumo_40_Colunas loads the cash entries
' for the date in DataDoCaixa, sorts them into opening balance, withdrawals, sales and "OUTROS"
' buckets, and prints a narrow column report through the VB6-compatible Printer.
' VerificarPermissao sets the three permission flags and ws_erro, which callers read afterwards.
' Pressing Delete on a grid row asks for confirmation and then the master password, stores the
' order number in NúmeroDoPedido and calls EstornarEstoque. EstornarEstoque shares Conexao, cmd,
' Sql and LInhaLog with the rest of the form and finishes by writing the log and calling
' Atualizar.
Imports System.Data.OleDb
Imports System.Linq
Imports System.Data
Imports Caixa.CaixaModulo
Imports System
Imports System.Drawing.Printing
Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prints opening balance, sales and cash balance for the selected date. It sets ws_erro to 1
    ''' only when the date has no entries and never clears it, so the caller must reset it first. It
    ''' also exits early when the company lookup fails.
    ''' </summary>
    Private Sub Caixa_Resumo_40_Colunas()
        Dim Numero As String = 0
        Dim part As String
        ' These accumulators run across all entries. TOTVENDA sums positive entries other than
        ' OUTROS, TOTSANGR sums negative ones, and TOTSUPRI sums OUTROS entries with their sign
        ' flipped.
        Dim TOTVENDA = CDec(0)
        Dim TOTSANGR = CDec(0)
        Dim TOTSUPRI = CDec(0)
        Empresa = oempresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
        If Empresa Is Nothing Then
            MsgBox("empresa não localizada.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Both branches build the same key. The key assumes the date's text reads dd/MM/yyyy, so
        ' day, month and year are cut out by position and rejoined as yyyy/MM/dd.
        If TipoBcoDados = "SQL" Then
            Caixax = oCaixa.ConsultarCaixaPorRecebimento(Mid(DataDoCaixa.Value, 7, 4) & "/" & Mid(DataDoCaixa.Value, 4, 2) & "/" & Mid(DataDoCaixa.Value, 1, 2))
        Else
            Caixax = oCaixa.ConsultarCaixaPorRecebimento(Mid(DataDoCaixa.Value, 7, 4) & "/" & Mid(DataDoCaixa.Value, 4, 2) & "/" & Mid(DataDoCaixa.Value, 1, 2))
        End If

        ' ws_erro 1 tells the caller nothing was printed for this date.
        If Caixax Is Nothing Then
            MsgBox("Não existem movimento para a data informada.", vbCritical)
            ws_erro = 1
            Exit Sub
        End If
        Try
            ' The configured printer becomes the Windows default only while printing. It is set
            ' back to ImpressoraPadrão when printing ends or fails, only when the same key is non-empty.
            If Fu_le_Meuini("pedido", "impressorapadrao", 200).Trim <> "" Then
                ' Saves the current default printer so that Finally can put it back.
                ImpressoraPadrão = GetDefaultPrinter()
                SetDefaultPrinter(Fu_le_Meuini("pedido", "impressorapadrao", 200).Trim)
            End If

            Dim Printer As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
            ' The job name joins the company trade name, the date with dashes, and the short time
            ' with colons removed, so it has no slash or colon characters.
            Printer.DocumentName = "Caixa-" & Empresa.Fantasia & "-" & Format(DataDoCaixa.Value, "dd/MM/yyyy").Replace("/", "-") & "-" & TimeOfDay.ToShortTimeString.Replace(":", "")

            If PrintDialog1.ShowDialog() <> DialogResult.OK Then Exit Try  ' Cancel prints nothing

            ' A monospaced font keeps the TAB(33) value column aligned across lines.
            Printer.FontName = "Courier New"
            Printer.FontBold = True

            Printer.Print(Empresa.Fantasia) ' Imprime uma string
            Printer.Print("Data: " & DataDoCaixa.Value)
            Printer.Print("Documento/Recebimento          Valor  R$ ")
            Printer.Print("------------------------------------------")
            Printer.Print()
            Dim Totalsi As Decimal
            Dim Totalsa As Decimal
            Totalsi = 0
            Totalsa = 0

            ' Entries are sorted into buckets. SALDO INICIAL and SANGRIA match anywhere in the
            ' upper-cased text, while OUTROS must match exactly. For example, entries SALDO
            ' INICIAL 100, DINHEIRO 50, OUTROS -20 and SANGRIA X -30 give Totalsi 100, TOTVENDA
            ' 50, TOTSUPRI 20 and Totalsa -30, and only DINHEIRO is printed.
            For x = 0 To Caixax.Count - 1

                If Caixax.Item(x).Recebimento.ToUpper.Contains("SALDO INICIAL") Then
                    Totalsi += Caixax.Item(x).valor
                Else
                    If Caixax.Item(x).Recebimento.ToUpper.Contains("SANGRIA") Then
                        Totalsa = Totalsa + Caixax.Item(x).valor
                    Else
                        ' A zero-value entry that is not OUTROS adds to no total, but it is still
                        ' printed below.
                        If Caixax.Item(x).valor < 0 Then
                            TOTSANGR = TOTSANGR + Caixax.Item(x).valor
                        End If
                        If Caixax.Item(x).valor > 0 Then
                            If Caixax.Item(x).Recebimento.ToUpper <> "OUTROS" Then
                                TOTVENDA = TOTVENDA + (Caixax.Item(x).valor)
                            End If
                        End If
                        If Caixax.Item(x).Recebimento.ToUpper = "OUTROS" Then
                            TOTSUPRI = TOTSUPRI + (Caixax.Item(x).valor * -1)
                        Else
                            ' The "Standard" format prints two decimals with group separators,
                            ' starting at column 33.
                            Printer.Print(TAB(0), Caixax.Item(x).Recebimento, TAB(33), Format(Caixax.Item(x).valor, "Standard"))
                        End If
                    End If
                End If
            Next
            Printer.Print()
            Printer.Print(TAB(0), "vendas         : ", TAB(33), FormatNumber(TOTVENDA, 2))
            Printer.Print()
            Printer.Print(TAB(0), "Saldo Inicial  : ", TAB(33), FormatNumber(Totalsi, 2))
            Printer.Print()
            ' The cash balance is opening balance plus sales only. With the example above it
            ' prints 150.
            Printer.Print(TAB(0), "Saldo de caixa  : ", TAB(33), FormatNumber(Totalsi + TOTVENDA, 2))
            Printer.EndDoc()
        Catch ex As Exception
            MsgBox("Erro na impressão, verificar impressora padrão: " + Err.Description)
        Finally
            ' Finally also runs after the Exit Try on cancel and after a print error. The default
            ' printer is restored whenever the key is set.
            If Fu_le_Meuini("pedido", "impressorapadrao", 200).Trim <> "" Then
                SetDefaultPrinter(ImpressoraPadrão)
            End If
        End Try
        ' The two early Exit Sub paths return before this line, so in those cases the cursor is
        ' left unchanged.
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' User code "999" gets every right without a database read. Anyone else starts with no rights
    ''' and gains only what the Permissao row for function 59 grants.
    ''' </summary>
    Private Sub VerificarPermissao()
        ws_erro = 0
        If CodigoDoUsuario = "999" Then
            PermissãoParaAlterar = True
            PermissãoParaExcluir = True
            PermissãoParaConsultar = True
            Exit Sub
        Else
            PermissãoParaAlterar = False
            PermissãoParaExcluir = False
            PermissãoParaConsultar = False
            MySql = " SELECT * FROM Permissao  WHERE idusuario = ? and idfuncao=59"
            Try
                Conexao = New OleDbConnection(ConnectionString)
                cmd = New OleDbCommand(MySql, Conexao)
                ' OleDb binds ? placeholders by position, so the name "@idusuario" does not
                ' matter. A Nothing user code is sent as an empty string.
                cmd.Parameters.AddWithValue("@idusuario", If(CodigoDoUsuario, ""))
                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                ' CloseConnection makes MyDR.Close also close Conexao.
                MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                ' If no row is found, all three flags stay False and the check below fails.
                If MyDR.Read Then
                    ' Each column is converted to Boolean implicitly. A DBNull value throws, which
                    ' lands in the Catch and keeps the flags as set so far.
                    If MyDR("alteracao") Then
                        PermissãoParaAlterar = True
                    End If
                    If MyDR("Exclusao") Then
                        PermissãoParaExcluir = True
                    End If
                    If MyDR("Consulta") Then
                        PermissãoParaConsultar = True
                    End If
                End If
                MyDR.Close()

            Catch ex As Exception
                MsgBox("Erro Durante Leitura de Permissões de Usuário: " + Err.Description)
            End Try
        End If
        ' Only the query right gates this screen. ws_erro 1 tells the caller to stop.
        If PermissãoParaConsultar = False Then
            MsgBox("Usuário Sem Permissão.", MsgBoxStyle.Critical)
            ws_erro = 1
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' On each tick the timer either re-runs the BtnBaixados click when baixaNoPedido is set, or
    ''' reloads the grid through Atualizar.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If baixaNoPedido = True Then
            BtnBaixados.PerformClick()
        Else
            Atualizar()
        End If

    End Sub

    Private Sub DataGridView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyUp
        ' Arrow keys and F1 change or refresh the current row. After that, the selected totals and
        ' the product grid are recomputed, but only when the grid has rows.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.F1 Then
            If DataGridView1.RowCount > 0 Then
                Soma_Pedidos_Selecionados()
                Preenche_dgvProdutos()
            End If
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown

        If e.KeyCode = Keys.Add Then

        End If
        ' Deletion goes through two gates: a Yes/No confirmation, then FrmSenhaMaster, which must
        ' leave senhadesconto True.
        If e.KeyCode = Keys.Delete Then
            If MsgBox("Atenção!! Este Pedido Já Foi Recebido, Confirma Exclusão?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            FrmSenhaMaster.ShowDialog()
            If senhadesconto = False Then
                MsgBox("Opção Não Permitida.", MsgBoxStyle.Critical)
                FrmSenhaMaster.Close()
                Exit Sub
            End If
            ' Reversal runs only with exactly one selected row. The order number is taken from the
            ' first cell of the current row.
            If Me.DataGridView1.SelectedRows.Count = 1 Then

                NúmeroDoPedido = Me.DataGridView1.CurrentRow.Cells(0).Value
                EstornarEstoque()

            End If

        End If
    End Sub
    ''' <summary>
    ''' When BaixaEstoqueCaixa is "S", stock is returned, then the cash entries, order status and
    ''' movement rows are changed in one Try. Otherwise only the cash entries are deleted and the
    ''' status is reset, each in its own Try, with no stock or movement change.
    ''' </summary>
    Private Sub EstornarEstoque()
        Dim w As Integer = 1
        If mVariaveisConfig.BaixaEstoqueCaixa = "S" Then
            ' estorno estoque
            ListaDePedidos = OPedidos.ConsultarPedido(NúmeroDoPedido)
            ' If the order lookup fails, only the log text grows. Nothing is deleted and the log
            ' is not written here.
            If ListaDePedidos Is Nothing Then
                MsgBox("Erro: Pedido não encontrado, estoque não atualizado.", MsgBoxStyle.Critical)
                LInhaLog = LInhaLog & Now & " Caixa, erro na leitura do pedido,estoque não estornado: " & NúmeroDoPedido & vbNewLine
                Exit Sub
            End If
            ' The fiscal-receipt flag is read from entry 0. The stock loop starts at index 1, so
            ' entry 0 gets no stock back.
            If ListaDePedidos.Item(0).cupom = True Then

                If MsgBox("Atenção!! Cupom Fiscal já emitido para este pedido, Confirma Exclusão?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
                LInhaLog = LInhaLog & Now & " Caixa, excluido pedido no caixa, para cupom já emitido:" & NúmeroDoPedido & vbNewLine
            End If

            Conexao = New OleDbConnection(ConnectionString)

            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            For w = 1 To Me.ListaDePedidos.Count - 1
                If TipoBcoDados = "SQL" Then
                    ' The quantity is placed in the SQL text as a quoted literal, and the product
                    ' code is bound as a parameter. For SQL the decimal comma becomes a dot, so
                    ' 2,5 is sent as '2.5'.
                    Sql = "update produtos set saídas = saídas - '" & ListaDePedidos.Item(w).qte.ToString.Replace(",", ".") & "' where estoque_codigo = ?"
                Else
                    Sql = "update produtos set saídas = saídas - '" & ListaDePedidos.Item(w).qte & "' where estoque_codigo = ?"
                End If
                ' A failure on one product is logged and shown, and the loop continues with the
                ' next item.
                Try
                    cmd.CommandText = Sql
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.Parameters.AddWithValue("@produto", If(ListaDePedidos.Item(w).produto, ""))
                    cmd.ExecuteNonQuery()
                    LInhaLog = LInhaLog & Now & " estoque do atualizado (estorno): " & ListaDePedidos.Item(w).produto & " pedido " & NúmeroDoPedido & vbNewLine
                Catch ex As Exception
                    LInhaLog = LInhaLog & Now & " erro ao atualizar estoque(estorno): " & ListaDePedidos.Item(w).produto & " pedido " & NúmeroDoPedido & vbNewLine
                    MsgBox("Erro Baixa de Estoque no produto: " + ListaDePedidos.Item(w).produto + " " + ex.Message)
                End Try

            Next
            ' A fresh connection is opened for the deletes. Access needs "delete *", while SQL
            ' takes a plain delete.
            Try

                Conexao.Close()
                Conexao = New OleDbConnection(ConnectionString)
                Conexao.Open()
                If TipoBcoDados = "SQL" Then
                    ' If any of the three commands fails, the later ones are skipped, and neither
                    ' the log nor Atualizar runs.
                    Sql = " delete  from caixa where documento = ?"
                Else
                    Sql = " delete * from caixa where documento = ?"
                End If

                cmd = New OleDbCommand(Sql, Conexao)
                cmd.CommandText = Sql
                cmd.Parameters.AddWithValue("@documento", If(NúmeroDoPedido, ""))
                cmd.ExecuteNonQuery()
                LInhaLog = LInhaLog & Now & " registro do pedido, excluido do caixa: " & NúmeroDoPedido & vbNewLine

                ' Status 0 puts the order back to its unreceived state, so it shows again as
                ' pending.
                Sql = "update pedidos set status =0  where número = ?"
                cmd = New OleDbCommand(Sql, Conexao)
                cmd.CommandText = Sql
                cmd.Parameters.AddWithValue("@numero", If(NúmeroDoPedido, ""))
                cmd.ExecuteNonQuery()
                LInhaLog = LInhaLog & Now & " status do pedido atualizado " & NúmeroDoPedido & vbNewLine

                If TipoBcoDados = "SQL" Then
                    Sql = "delete  from movimento where numdoc = ?"
                Else
                    Sql = "delete * from movimento where numdoc = ?"
                End If
                cmd = New OleDbCommand(Sql, Conexao)
                cmd.CommandText = Sql
                cmd.Parameters.AddWithValue("@numdoc", If(NúmeroDoPedido, ""))
                cmd.ExecuteNonQuery()
                LInhaLog = LInhaLog & Now & " movimento excluido " & NúmeroDoPedido & vbNewLine
                Conexao.Close()
                MsgBox("recebimento Excluído.", MsgBoxStyle.Information)


                ' The accumulated LInhaLog text is written through log only after all three
                ' commands succeed.
                log(LInhaLog, ArquivoLog)
                Atualizar()
            Catch ex As Exception
                MsgBox("Erro Durante Exclusão do Pedido: " + Err.Description)

            End Try
        Else
            ' The two Try blocks are separate, so the status reset is attempted even if the cash
            ' delete failed. The success message and the log still follow.
            Try

                Conexao.Close()
                Conexao = New OleDbConnection(ConnectionString)
                Conexao.Open()
                If TipoBcoDados = "SQL" Then
                    Sql = " delete  from caixa where documento = ?"
                Else
                    Sql = " delete * from caixa where documento = ?"
                End If

                cmd = New OleDbCommand(Sql, Conexao)
                cmd.CommandText = Sql
                cmd.Parameters.AddWithValue("@documento", If(NúmeroDoPedido, ""))
                cmd.ExecuteNonQuery()

                LInhaLog = LInhaLog & Now & " registro excluido do caixa " & NúmeroDoPedido & vbNewLine
            Catch ex As Exception
                MsgBox("erro ao excluir lançamento caixa. " + Err.Description, MsgBoxStyle.Critical)
            End Try
            Try
                Sql = "update pedidos set status =0  where número = ?"
                cmd = New OleDbCommand(Sql, Conexao)
                cmd.CommandText = Sql
                cmd.Parameters.AddWithValue("@numero", If(NúmeroDoPedido, ""))
                cmd.ExecuteNonQuery()

                LInhaLog = LInhaLog & Now & " status do pedido atualizado " & NúmeroDoPedido & vbNewLine
            Catch ex As Exception
                MsgBox("erro ao atualizar status no pedido. " + Err.Description, MsgBoxStyle.Critical)
            End Try
            Conexao.Close()

            MsgBox("recebimento Excluído.", MsgBoxStyle.Information)


            log(LInhaLog, ArquivoLog)
            Atualizar()
        End If
    End Sub

    Private Sub Label11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label11.Click
        ' Opens the order search dialog modally.
        LocalizarPedidos.ShowDialog()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        ' Opens the Comanda dialog modally.
        Comanda.ShowDialog()
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        Atualizar()
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        ' Clicking the label does the same as the receive button.
        Me.BtnReceber.PerformClick()
    End Sub

    Private Sub DataDoCaixa_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataDoCaixa.ValueChanged
        ' Every date change re-runs the BtnDoDia click, which reloads that day's data.
        Me.BtnDoDia.PerformClick()
    End Sub

    Private Sub DataDoCaixa_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataDoCaixa.MouseMove
    End Sub

    Private Sub DataDoCaixa_MouseCaptureChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DataDoCaixa.MouseCaptureChanged
    End Sub


    Private Sub DataDoCaixa_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataDoCaixa.MouseUp
    End Sub

    Private Sub DataDoCaixa_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataDoCaixa.Validated
    End Sub

    Private Sub LabelValorTotal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelValorTotal.Click

    End Sub

    Private Sub DataGridView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGridView1.KeyPress

    End Sub

    Private Sub Label14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label14.Click

    End Sub


    Private Sub Label15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label15.Click
        ' Opens the state tax portal's monitoring page in the default browser through the shell.
        System.Diagnostics.Process.Start("https://nfce.sefaz.se.gov.br/portal/painelMonitor.jsp")
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose runs even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
