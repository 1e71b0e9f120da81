' Runs the cashier form's main buttons: listing settled or pending orders, receiving payment,
' reprinting, opening the day's cash register and issuing the fiscal receipt. Most steps share
' form-level state, chiefly UltimoBotão, which records the last listing shown so later refreshes
' repeat it. Receiving and receipt issuing follow one path: selected rows become
' ListaDePedidosSelecionados, several rows are merged into one order number, and that order is
' loaded into ListaDePedidos. Every database step reuses the shared Conexao, cmd and MySql
' members, so one step can leave the connection in whatever state it set.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class Caixa
    Inherits System.Windows.Forms.Form


#Region "botões principais"



    ''' <summary>
    ''' Only the user ADM skips every check; any other user is refused only when the PedidosBaixados
    ''' setting in section Caixa is "N" and the user is not MASTER.
    ''' </summary>
    Private Sub BtnBaixados_Click(sender As Object, e As EventArgs) Handles BtnBaixados.Click
        If NomeDoUsuário.ToUpper <> "ADM" Then
            If Fu_le_Meuini("Caixa", "PedidosBaixados", 3).ToUpper = "N" Then

                If NomeDoUsuário.ToUpper <> "MASTER" Then
                    MsgBox("Operação não permitida.", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            End If
        End If

        ' Stored so Atualizar and the end of cmdCFe_Click re-run this listing rather than the
        ' default one.
        Me.UltimoBotão = "BAIXADOS"
        ' With BaixaEstoqueCaixa "S", settled orders come from Baixados; otherwise they are built
        ' from cash entries by BaixadosPorLancamento.
        If BaixaEstoqueCaixa = "S" Then
            Baixados()

        Else
            BaixadosPorLancamento()
        End If

        ' Receiving is switched off only when stock is deducted at the cashier; reprint and
        ' receipt buttons stay on in both cases.
        If BaixaEstoqueCaixa = "S" Then
            cmdSegundaVia.Enabled = True
            BtnReceber.Enabled = False
            cmdCFe.Enabled = True
        Else
            cmdSegundaVia.Enabled = True
            BtnReceber.Enabled = True
            cmdCFe.Enabled = True
        End If
    End Sub
    Private Sub BtnAtualizar_Click(sender As Object, e As EventArgs) Handles BtnAtualizar.Click
        ' Same choice as the end of the non-NFCe receipt path: baixaNoPedido picks Baixados
        ' directly instead of the listing remembered in UltimoBotão.
        If Not baixaNoPedido Then
            Call Atualizar()
        Else
            Call Baixados()
        End If

        DataGridView1.Focus()

    End Sub
    ''' <summary>
    ''' Clears the received-amount label and the product grid, then reloads the order grid for the
    ''' last listing; "DODIA", an empty value or any unknown value all fall back to GridInicial.
    ''' </summary>
    Sub Atualizar()

        Labelrecebimento.Text = "0, 0"

        Me.dgvProdutos.DataSource = Nothing
        Labelrecebimento.ForeColor = Color.Blue
        Select Case Me.UltimoBotão
            Case "90DIAS"

                TodosGrid()
            Case "BAIXADOS"
                Call Baixados()
            Case "DODIA"
                Call GridInicial()

            Case Else
                Call GridInicial()

        End Select

    End Sub


    ''' <summary>
    ''' Any existing cash entry for the current row's order counts as already received, and the
    ''' first entry's Recebimento is quoted in the refusal.
    ''' </summary>
    Public Sub BtnReceber_Click(sender As Object, e As EventArgs) Handles BtnReceber.Click
        If DataGridView1.SelectedRows.Count = 0 Then
            MsgBox("Selecionar Pedido Para Impressão.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Caixax = oCaixa.ConsultarcaixaPorDocumento(DataGridView1.CurrentRow.Cells("número").Value)
        If Caixax IsNot Nothing Then
            MsgBox("Atenção! Pedido " & DataGridView1.CurrentRow.Cells("número").Value & " já foi recebido em: " & Caixax(0).Recebimento, MsgBoxStyle.Critical)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        metodo_receber()

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Resolves the selection to one order number in UltimoPedido, checks it can be received, then
    ''' opens the payment screen.
    ''' </summary>
    Public Sub metodo_receber()
        ' No WHERE clause, so every payment-method amount is reset to zero before a new receipt; a
        ' failure is only reported and the method goes on.
        MySql = "update formapagto set valor ='0' "

        Try
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()

            cmd = New OleDbCommand(MySql, Conexao)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("Erro zerando valores em Formas de pagamento. " & Err.Description)
        End Try

        If DataGridView1.SelectedRows.Count > 1 Then
            ListaDePedidosSelecionados.Clear()

            If DataGridView1.SelectedRows.Count > 1 Then
                ' Column 1 of the current row is taken as the customer, and each selected row must
                ' match it or the list is cleared and nothing is received.
                Dim ws_cliente As String = DataGridView1.CurrentRow.Cells(1).Value

                For Each dgvLinha As DataGridViewRow In DataGridView1.SelectedRows
                    If ws_cliente <> dgvLinha.Cells(1).Value Then
                        MsgBox("Não é possível imprimir pedidos de clientes diferentes!", MsgBoxStyle.Exclamation, "ATENÇÃO!")
                        ListaDePedidosSelecionados.Clear()
                        Exit Sub

                    End If
                    If dgvLinha.Cells("recebido").Value = "1" Then
                        ' With OK-only style MsgBox returns a non-zero result, so this If is
                        ' always true and any already-received row in the selection stops the
                        ' whole operation.
                        If MsgBox("Pedido " & dgvLinha.Cells(0).Value & " já recebido ", MsgBoxStyle.Information, "Atenção!") Then Exit Sub
                    End If
                    ListaDePedidosSelecionados.Add(dgvLinha.Cells(0).Value)
                Next

                ' The grouping setting is read only after every row passed validation, so a "N"
                ' refusal comes after those checks.
                If Fu_le_Meuini("caixa", "permiteAgruparPedidos", 3).Trim.ToUpper = "N" Then
                    MsgBox("Agrupamento de pedidos não permitido.", MsgBoxStyle.Exclamation, "ATENÇÃO!")
                    Exit Sub
                End If

                Dim processamento As New cProcessaPedidosSelecionados
                ' AgrupaPedido turns the selected order numbers into a single order number, which
                ' then stands for the whole group in the lookup below.
                UltimoPedido = processamento.AgrupaPedido(ListaDePedidosSelecionados)

            Else
                ListaDePedidosSelecionados.Add(DataGridView1.CurrentRow.Cells(0).Value)
                UltimoPedido = ListaDePedidosSelecionados(0)

            End If
        Else
            ' For a single row, column 0 of the current row is the order number used from here on.
            ListaDePedidosSelecionados.Add(DataGridView1.CurrentRow.Cells(0).Value)
            UltimoPedido = DataGridView1.CurrentRow.Cells(0).Value


        End If


        ' A Nothing result means the order was not found; only the first item's fields are read in
        ' the checks that follow.
        Me.ListaDePedidos = Me.OPedidos.ConsultarPedido(UltimoPedido)
        If Me.ListaDePedidos Is Nothing Then
            MsgBox("pedido não localizado.", MsgBoxStyle.Critical)
            Exit Sub
        End If


        ' A CodRetirada of zero or less turns this check off; otherwise orders whose Operação
        ' equals it must use the pickup grouping.
        If CodRetirada > 0 Then
            If Me.ListaDePedidos(0).Operação = CodRetirada Then
                MsgBox("Pedido retira não pode ser recebido em caixa, utilizar agrupamento de retira.", MsgBoxStyle.Information)
                Exit Sub
            End If
        End If

        ' Both conditions must hold: status "1" and stock deducted at the cashier (BaixarEstoque
        ' "S"); with any other setting a status "1" order can still reach the payment screen.
        If Me.ListaDePedidos(0).status = "1" And Fu_le_Meuini("caixa", "BaixarEstoque", 3).Trim.ToUpper = "S" Then
            MsgBox("Pedido já foi recebido, utilizar botão CFE/Cupom para reimpressão.", MsgBoxStyle.Information)
            Exit Sub
        End If
        If LabelValorTotal.Text = "0,00" And DataGridView1.SelectedRows.Count = 0 Then
            MsgBox("Favor Selecionar Pedido Para Recebimento!", MsgBoxStyle.Information, "Obrigado!")
            Exit Sub
        End If

        ' ShowDialog blocks, so the focus call below runs only after the payment screen closes.
        TelaRecebimento.ShowDialog()
        TelaRecebimento.DataGridViewTelaRecebimento.Focus()

    End Sub


    ''' <summary>
    ''' Marks the given order as status '1' with a parameterised update and, unlike metodo_receber,
    ''' closes the shared connection afterwards whether or not the update failed.
    ''' </summary>
    Private Function CorrigirStatusEmCaixa(Pedido As Double)
        MySql = "update pedidos set status ='1' where número = ?"
        Try
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()

            cmd = New OleDbCommand(MySql, Conexao)
            cmd.Parameters.AddWithValue("@número", Pedido)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("Erro atualizando status em pedido. " & Err.Description)
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If

        End Try
    End Function

    Private Sub cmdSegundaVia_Click(sender As Object, e As EventArgs) Handles cmdSegundaVia.Click
        ' An empty grid returns silently; a multi-row selection is refused because only one order
        ' is reprinted.
        If Not DataGridView1.RowCount > 0 Then Return

        If DataGridView1.SelectedRows.Count > 1 Then
            MsgBox("Selecionar apenas um pedido para impressão.", MsgBoxStyle.Information)
            Exit Sub

        End If
        Dim docmt As New cImpressao_Cupom_Nao_Fiscal
        docmt.ImprimirSegundaVia()
    End Sub


    Private Sub cmdAbreCaixa_Click(sender As Object, e As EventArgs) Handles cmdAbreCaixa.Click
        ' The date literal depends on the database type: SQL builds a quoted string through
        ' ConverteDataSQL, the other branch an Access #…# literal with the month first, so the
        ' fifth of March is written as 03-05 followed by the year.
        If TipoBcoDados = "SQL" Then
            MySql = "Select Data,Recebimento,valor from Caixa where data = '" & ConverteDataSQL(Today) & "' and Recebimento = 'Saldo Inicial' "
        Else
            MySql = "Select Data,Recebimento,valor from Caixa where data = #" & Format(Today, "MM-dd-yyyy") & "# and Recebimento = 'Saldo Inicial' "
        End If

        Try
            ' A new connection replaces the shared Conexao, and CommandBehavior.CloseConnection
            ' makes each reader Close below also close that connection.
            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()

            cmd = New OleDbCommand(MySql, Conexao)
            MyDrVerificar = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' A 'Saldo Inicial' row for today means the register is already open; its amount is
            ' shown and the opening form is not offered.
            If MyDrVerificar.HasRows Then
                MyDrVerificar.Read()
                MsgBox("Caixa já aberto para data de " & Today & " valor R$ " & MyDrVerificar("valor"), MsgBoxStyle.Information)
                MyDrVerificar.Close()
                Exit Sub

            End If

            MyDrVerificar.Close()
            ' The opening form is shown modelessly, so this handler returns at once without
            ' waiting for it.
            frmAberturaCaixa.Show()
            Exit Sub

        Catch ex As Exception
            MsgBox("erro: " & Err.Description)
        End Try

    End Sub


#End Region

    Private Sub btnSair_Click(sender As Object, e As EventArgs) Handles btnSair.Click
        Me.Finalizar()

    End Sub

    Private Sub btnLançamentos_Click(sender As Object, e As EventArgs) Handles btnLançamentos.Click
        Lançamentos.ShowDialog()
    End Sub

    Private Sub cmdSATCFe_Click(sender As Object, e As EventArgs) Handles cmdSATCFe.Click
        frmSATExplore.ShowDialog()
        Exit Sub

    End Sub

    Private Sub cmdCFe_Click(sender As Object, e As EventArgs) Handles cmdCFe.Click
        ' Timer1 is stopped only when a TempoAtualizaPedAuto value is set; it is not restarted
        ' anywhere in this method.
        If Fu_le_Meuini("caixa", "TempoAtualizaPedAuto", 10).Trim <> "" Then
            Timer1.Stop()
        End If

        If DataGridView1.SelectedRows.Count = 0 Then
            MsgBox("Selecionar Pedido Para Impressão.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The log file gets this line at once, while LInhaLog keeps building and is written to the
        ' file only on the non-NFCe path below.
        log(TimeOfDay & " - clicou no botão SAT", Me.ArquivoLog)
        LInhaLog = LInhaLog & Now & " - clicou no botão SAT" & vbCrLf


        If DataGridView1.SelectedRows.Count > 1 Then
            ListaDePedidosSelecionados.Clear()

            If DataGridView1.SelectedRows.Count > 1 Then
                Dim ws_cliente As String = DataGridView1.CurrentRow.Cells(1).Value

                For Each dgvLinha As DataGridViewRow In DataGridView1.SelectedRows
                    If ws_cliente <> dgvLinha.Cells(1).Value Then
                        MsgBox("Não é possível imprimir pedidos de clientes diferentes!", MsgBoxStyle.Exclamation, "ATENÇÃO!")
                        ListaDePedidosSelecionados.Clear()
                        Exit Sub

                    End If

                    ' An unreceived row either stops the operation, when
                    ' BloquearPedidosNaoRecebidos is "S" (the OK-only message always yields a true
                    ' result), or needs a Yes to continue, which is also noted in LInhaLog.
                    If dgvLinha.Cells("recebido").Value = "0" Then
                        If Fu_le_Meuini("Caixa", "BloquearPedidosNaoRecebidos", 3).ToUpper = "S" Then
                            If MsgBox("Pedido " & dgvLinha.Cells(0).Value & " não foi Recebido.", MsgBoxStyle.Critical, " Impressao_Manual_Cupom_Fiscal") Then Exit Sub
                        Else
                            If MsgBox("Pedido " & dgvLinha.Cells(0).Value & "  não foi Recebido, Confirma Impressão ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção!") = MsgBoxResult.No Then Exit Sub
                            LInhaLog = LInhaLog & Now & " - emitindo sat de pedido não recebido: " & dgvLinha.Cells(0).Value & vbCrLf
                        End If
                    End If

                    ListaDePedidosSelecionados.Add(dgvLinha.Cells(0).Value)
                Next

                If Fu_le_Meuini("caixa", "permiteAgruparPedidos", 3).Trim.ToUpper = "N" Then
                    MsgBox("Agrupamento de pedidos não permitido.", MsgBoxStyle.Exclamation, "ATENÇÃO!")
                    Exit Sub
                End If

                Dim processamento As New cProcessaPedidosSelecionados

                UltimoPedido = processamento.AgrupaPedido(ListaDePedidosSelecionados)

            Else
                ListaDePedidosSelecionados.Add(DataGridView1.CurrentRow.Cells(0).Value)
                UltimoPedido = ListaDePedidosSelecionados(0)

            End If
        Else

            ' Same unreceived-order rule as for several rows, applied to the current row.
            If DataGridView1.CurrentRow.Cells("recebido").Value = "0" Then
                If Fu_le_Meuini("Caixa", "BloquearPedidosNaoRecebidos", 3).ToUpper = "S" Then
                    If MsgBox("Pedido " & DataGridView1.CurrentRow.Cells("número").Value & " não foi Recebido.", MsgBoxStyle.Critical, " Impressao_Manual_Cupom_Fiscal") Then Exit Sub
                Else
                    If MsgBox("Pedido " & DataGridView1.CurrentRow.Cells("número").Value & "  não foi Recebido, Confirma Impressão ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção!") = MsgBoxResult.No Then Exit Sub
                    LInhaLog = LInhaLog & Now & " - emitindo sat de pedido não recebido: " & DataGridView1.CurrentRow.Cells("número").Value & vbCrLf
                End If

            End If


            ' Only the single-row path checks the cupom flag and asks before issuing another
            ' receipt for the same order.
            If DataGridView1.CurrentRow.Cells("cupom").Value = True Then
                If MsgBox("Atenção!! já foi emitido Sat Fiscal para o pedido " & DataGridView1.CurrentRow.Cells("número").Value & ", Deseja emitir um novo Cupom ? ", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Atenção!") = MsgBoxResult.No Then Exit Sub
            End If

            ListaDePedidosSelecionados.Add(DataGridView1.CurrentRow.Cells(0).Value)
            UltimoPedido = DataGridView1.CurrentRow.Cells(0).Value
        End If


        Me.ListaDePedidos = Me.OPedidos.ConsultarPedido(UltimoPedido)
        If Me.ListaDePedidos Is Nothing Then
            MsgBox("erro na leitura do pedido: " & UltimoPedido, MsgBoxStyle.Information)
            Exit Sub
        End If

        Me.ListaDeErros = ""
        ' Checks every product row before issuing: column 6 is the NCM and needs at least 8
        ' characters, so "1234567" is flagged; column 5 must hold a CSOSN.
        For Linha As Integer = 0 To Me.dgvProdutos.Rows.Count - 1

            If Len(Me.dgvProdutos.Rows(Linha).Cells(6).Value.ToString.Trim) < 8 Then
                LInhaLog = LInhaLog & Now & " - Produto não possui NCM  " & Me.dgvProdutos.Rows(Linha).Cells(0).Value.ToString & vbCrLf
                ListaDeErros = ListaDeErros & "Produto:" & Me.dgvProdutos.Rows(Linha).Cells(0).Value.ToString & " NCM Inválido. " & vbCrLf
            End If

            If Me.dgvProdutos.Rows(Linha).Cells(5).Value.ToString.Trim = "" Then
                LInhaLog = LInhaLog & Now & " - Produto não possui CSOSN  " & Me.dgvProdutos.Rows(Linha).Cells(0).Value.ToString & vbCrLf
                ListaDeErros = ListaDeErros & "Produto:" & Me.dgvProdutos.Rows(Linha).Cells(0).Value.ToString & " Não Possui CSOSN cadastrado. " & vbCrLf
            End If

            ' InStr returns a position, so any description containing DESCONTO counts as a
            ' discount line and is spared the tax-rule lookup.
            If InStr(Me.dgvProdutos.Rows(Linha).Cells(1).Value.ToString.Trim.ToUpper, "DESCONTO") Then
                descontos = descontos + 1
            Else

                ' Other lines need a rule for nature "SAT", type "F" and their CST, or they are
                ' added to the error list.
                Me.Regras = Me.oRegras.ConsultarRegrasPorNatureza("SAT", "F", Me.dgvProdutos.Rows(Linha).Cells("CST").Value.ToString)
                If Me.Regras Is Nothing Then
                    ListaDeErros = ListaDeErros & "Produto:" & Me.dgvProdutos.Rows(Linha).Cells(0).Value.ToString & ",CST: " & Me.dgvProdutos.Rows(Linha).Cells("CST").Value.ToString & ", não possui regra cadastrada." & vbCrLf
                End If
            End If

        Next


        ' Any collected error blocks issuing altogether; the user only sees the list.
        If Me.ListaDeErros.Trim <> "" Then
            LInhaLog = LInhaLog & Now & " - Pedido com alertas: " & Me.ListaDeErros & vbCrLf
            Call MsgBox("Atenção! verificar cadastro dos produtos: " & vbCrLf & Me.ListaDeErros, MsgBoxStyle.Critical)

        Else
            ' In NFCe mode, cash entries already recorded for the order are compared with its
            ' value before the receipt is issued.
            If Fu_le_Meuini("Caixa", "NFCe", 3).ToUpper = "S" Then

                Me.Caixax = Me.oCaixa.ConsultarcaixaPorDocumento(Me.ListaDePedidos.Item(0).número)

                ' With no cash entries the payment form is always shown.
                If Me.Caixax Is Nothing Then
                    frmFormasPagtoDireto.ShowDialog()
                    frmFormasPagtoDireto.Close()
                Else
                    Me.ws_valor = 0

                    If Me.Caixax.Count >= 1 Then

                        ' Sums every entry for the order. For an order of 100, entries of 60 and
                        ' 50 give 110, which is too much, so they are deleted and payment is
                        ' re-entered; 60 and 30 give 90, which shows the form; exactly 100 shows
                        ' no form and goes straight to the CPF step.
                        For w As Integer = 0 To Me.Caixax.Count - 1
                            Me.ws_valor = Me.ws_valor + Me.Caixax(w).valor
                        Next w

                        If Me.ws_valor > Me.ListaDePedidos(0).valor Then

                            Try
                                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                                ' A delete error is shown and stops here, before the payment form.
                                If TipoBcoDados = "SQL" Then
                                    cmd = New OleDbCommand("delete from caixa where documento = ?", Conexao)
                                Else
                                    cmd = New OleDbCommand("delete * from caixa where documento = ?", Conexao)
                                End If
                                cmd.Parameters.AddWithValue("@documento", UltimoPedido)
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                MsgBox("erro ao excluir lançamento caixa. " + Err.Description, MsgBoxStyle.Critical)
                                Exit Sub
                            End Try

                            frmFormasPagtoDireto.ShowDialog()
                            frmFormasPagtoDireto.Close()
                        ElseIf Me.ws_valor < Me.ListaDePedidos(0).valor Then
                            frmFormasPagtoDireto.ShowDialog()
                            frmFormasPagtoDireto.Close()
                        End If

                    End If

                End If

                ' Both are cleared before FrmCPF so values from an earlier receipt cannot carry
                ' over into this one.
                ws_cpf = ""
                ws_erro = 0
                FrmCPF.TxtCPF.Text = ""
                FrmCPF.ShowDialog()


                If EmitirSat Then
                    ' The receipt is issued only when EmitirSat is set and the CPF step did not
                    ' set ws_erro to 1.
                    If Not ws_erro = 1 Then
                        ' The NFCe manager reads the order to issue from NúmeroDoPedido, so it
                        ' must be set before the dialog opens.
                        NúmeroDoPedido = UltimoPedido
                        NFCe_Gerenciador.ShowDialog()

                        ' Re-clicks the button of the last listing to refresh the grid; an empty
                        ' or "90DIAS"/"BAIXADOS"/"DODIA"-free value leaves the grid as it is.
                        If Me.UltimoBotão = "90DIAS" Then
                            BtnTodos.PerformClick()
                        ElseIf Me.UltimoBotão = "BAIXADOS" Then
                            BtnBaixados.PerformClick()
                        ElseIf Me.UltimoBotão = "DODIA" Then
                            BtnDoDia.PerformClick()
                        End If


                    End If
                End If

            Else
                Cursor = Cursors.WaitCursor
                ' Without NFCe, the receipt is printed by Impressao_Manual_Cupom_Fiscal, the grid
                ' is refreshed as BtnAtualizar would, and the accumulated LInhaLog is written to
                ' the log file.
                Call Impressao_Manual_Cupom_Fiscal()

                If Not baixaNoPedido Then
                    Call Atualizar()
                    DataGridView1.Focus()
                Else
                    Call Baixados()
                    DataGridView1.Focus()
                End If
                log(Me.LInhaLog, Me.ArquivoLog)
                Cursor = Cursors.Default
            End If

        End If
    End Sub


End Class
