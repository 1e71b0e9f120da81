Imports System.Data.OleDb
Public Class frmFormasPagtoDireto


    'Importar MDOULO nãoFechar para nãoFechar o Form.
    Private Declare Function GetSystemMenu Lib "user32" ( _
    ByVal hwnd As Int32, ByVal bRevert As Int32) As Int32

    Private Declare Function RemoveMenu Lib "user32" ( _
    ByVal hMenu As Int32, ByVal nPosition As Int32, _
    ByVal wFlags As Int32) As Int32


    ' remove o botão fechar do formulário
    Private Const SC_CLOSE As Long = &HF060&
    ''' <summary>
    ''' MF_BYCOMMAND makes RemoveMenu treat SC_CLOSE as a command ID, not a menu position.
    ''' </summary>
    Private Const MF_BYCOMMAND As Long = &H0&

    ' objetivo:
    ' remove o botão x da barra de titulo do formulário
    Function RemoveXButton(iHWND As Integer) As Integer
        ' With bRevert 0, GetSystemMenu returns the form's own window menu. Removing SC_CLOSE
        ' there disables the title-bar X, so the form is left through Enter or Escape.
        Return RemoveMenu(GetSystemMenu(iHWND, 0), SC_CLOSE, MF_BYCOMMAND)
    End Function


    ''' <summary>
    ''' Ao carregar o formulario
    ''' </summary>
    ''' <param name="sender">Objeto enviador</param>
    ''' <param name="e">Parametro do Objeto enviador</param>
    ''' <remarks></remarks>
    Private Sub frmFormasPagtoDireto_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' remove o botão fechar (x) do formulário
        RemoveXButton(Me.Handle)

        ' Carrega Forma de Pagamento
        CarregaGrid()

        ' Preenche o valor do Total
        lblTotal.Text = FormatNumber(Caixa.LabelValorTotal.Text, 2)
        lblTotal.ForeColor = Color.Green

    End Sub


    ''' <summary>
    ''' Ao fechar o formulario
    ''' </summary>
    ''' <param name="sender">Objeto enviador</param>
    ''' <param name="e">Parametro do Objeto enviador</param>
    ''' <remarks></remarks>
    Private Sub frmFormasPagtoDireto_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Devolve o Foco ao DataGrid do Caixa
        Caixa.DataGridView1.Focus()

    End Sub

    ''' <summary>
    ''' Carrega o DataGrid com as formas de pagamento a serem recebidas
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CarregaGrid()
        ' Clearing the columns also drops the rows, so a new call rebuilds the eight rows from
        ' scratch.
        dgvFormasPagto_Direto.Columns.Clear()

        With dgvFormasPagto_Direto.RowTemplate
            .Height = 30  ' Mono paints no Arial 16 text in a shorter row, whatever AutoSizeRowsMode says
            .MinimumHeight = 20
        End With

        ' Formatação do DataGrid
        dgvFormasPagto_Direto.GridColor = Color.Red
        dgvFormasPagto_Direto.CellBorderStyle = DataGridViewCellBorderStyle.None
        dgvFormasPagto_Direto.BackgroundColor = Color.LightGray
        dgvFormasPagto_Direto.DefaultCellStyle.SelectionBackColor = Color.Green
        dgvFormasPagto_Direto.DefaultCellStyle.SelectionForeColor = Color.Yellow
        dgvFormasPagto_Direto.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dgvFormasPagto_Direto.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvFormasPagto_Direto.AllowUserToResizeColumns = False
        dgvFormasPagto_Direto.RowsDefaultCellStyle.BackColor = Color.Bisque
        dgvFormasPagto_Direto.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        dgvFormasPagto_Direto.RowHeadersVisible = False
        dgvFormasPagto_Direto.ColumnHeadersVisible = False

        ' *** Cria a Coluna com a Forma de Pagamento ***
        dgvFormasPagto_Direto.Columns.Add("Forma Pagamento", "Forma Pagamento")

        dgvFormasPagto_Direto.Columns(0).Width = 130
        dgvFormasPagto_Direto.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgvFormasPagto_Direto.Columns(0).DefaultCellStyle.Font = New Font("Arial", 16, FontStyle.Bold)
        dgvFormasPagto_Direto.Columns(0).ReadOnly = True

        ' ** Inclui as linhas com as Formas de Pagamento ***
        dgvFormasPagto_Direto.Rows.Add("DINHEIRO")
        dgvFormasPagto_Direto.Rows.Add("CARTÃO DÉBITO")
        dgvFormasPagto_Direto.Rows.Add("CARTÃO CRÉDITO")
        dgvFormasPagto_Direto.Rows.Add("CHEQUE")
        dgvFormasPagto_Direto.Rows.Add("PIX")
        dgvFormasPagto_Direto.Rows.Add("DEPOSITO")
        dgvFormasPagto_Direto.Rows.Add("TRANSFERÊNCIA")
        dgvFormasPagto_Direto.Rows.Add("OUTROS")

        ' *** Cria a Coluna com os Valores das Formas de Pagamento ***
        dgvFormasPagto_Direto.Columns.Add("Valor", "Valor")

        dgvFormasPagto_Direto.Columns(1).Width = 130
        dgvFormasPagto_Direto.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFormasPagto_Direto.Columns(1).DefaultCellStyle.Font = New Font("Arial", 16, FontStyle.Bold)
        dgvFormasPagto_Direto.Columns(1).ReadOnly = False

        ' ** Inclui as linhas com as Formas de Pagamento ***
        dgvFormasPagto_Direto.Rows(0).Cells(1).Value = Caixa.LabelValorTotal.Text
        dgvFormasPagto_Direto.Rows(1).Cells(1).Value = "0,00"
        dgvFormasPagto_Direto.Rows(2).Cells(1).Value = "0,00"
        dgvFormasPagto_Direto.Rows(3).Cells(1).Value = "0,00"
        dgvFormasPagto_Direto.Rows(4).Cells(1).Value = "0,00"
        dgvFormasPagto_Direto.Rows(5).Cells(1).Value = "0,00"
        dgvFormasPagto_Direto.Rows(6).Cells(1).Value = "0,00"
        dgvFormasPagto_Direto.Rows(7).Cells(1).Value = "0,00"

    End Sub

    Private Sub dgvFormasPagto_Direto_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFormasPagto_Direto.CellClick
        Dim Valor As Decimal = 0
        Dim LinhaValorZerado As Integer = 0

        ' Busca o Valor da Linha ativa
        For Each Li As DataGridViewRow In dgvFormasPagto_Direto.Rows
            ' The loop keeps the last row whose value is not "0,00".
            If Li.Cells(1).Value <> "0,00" Then
                Valor = dgvFormasPagto_Direto.Rows(Li.Index).Cells(1).Value
                LinhaValorZerado = Li.Index
            End If
        Next


        ' The amount moves to the clicked row only when that row holds the whole total. For
        ' example, with a total of 25,50 all on DINHEIRO, clicking PIX puts 25,50 on PIX and 0,00
        ' on DINHEIRO. When the total is split across rows, nothing moves.
        If Caixa.LabelValorTotal.Text = Convert.ToDouble(Valor) Then
            dgvFormasPagto_Direto.Rows(LinhaValorZerado).Cells(1).Value = "0,00"
            dgvFormasPagto_Direto.CurrentRow.Cells(1).Value = Valor
        End If

        ' Totaliza o Recebimento
        TotalizaRecebimento()

    End Sub


    Private Sub dgvFormasPagto_Direto_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFormasPagto_Direto.CellDoubleClick

    End Sub


    Private Sub dgvFormasPagto_Direto_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFormasPagto_Direto.CellEndEdit
        Call TotalizaRecebimento()

    End Sub

    ''' <summary>
    ''' Verifica  se os valores informados nas Formas de Pagto conferem com o valor total
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TotalizaRecebimento()
        Dim soma As Decimal = 0

        For Each Li As DataGridViewRow In dgvFormasPagto_Direto.Rows
            ' Every cell in column 1 is added; one left empty or with text that is not a number
            ' goes back to "0,00".
            If Not IsNumeric(Li.Cells(1).Value) Then Li.Cells(1).Value = "0,00"
            soma += dgvFormasPagto_Direto.Rows(Li.Index).Cells(1).Value
        Next
        ' With a comma-decimal culture, 1234.5 shows as "1.234,50".
        lblTotal.Text = Format(soma, "###,##0.00")

        ' The texts are compared as they are, so both labels must use the same format. Green means
        ' equal, red means over the total, and black means under it.
        If lblTotal.Text = Caixa.LabelValorTotal.Text Then
            lblTotal.ForeColor = Color.Green
        ElseIf CDec(lblTotal.Text) > CDec(Caixa.LabelValorTotal.Text) Then
            lblTotal.ForeColor = Color.Red
        Else
            lblTotal.ForeColor = Color.Black
        End If

    End Sub

    Private Sub dgvFormasPagto_Direto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgvFormasPagto_Direto.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Enter records the order only when the summed text matches the total text exactly.
            If Caixa.LabelValorTotal.Text <> lblTotal.Text Then
                MsgBox("Verificar pagamento.", MsgBoxStyle.Information)
                Return
            End If

            ' When nothing or not all was recorded, the form stays open (Esc leaves it).
            If Not InserePedidosNoCaixa() Then Return

            ' Atualiza Pedido Auto
            If Fu_le_Meuini("caixa", "TempoAtualizaPedAuto", 10).Trim <> "" Then
                ' Inicia o Timer (Atualização automatica de pedidos)
                Caixa.Timer1.Start()
            End If

            ' FormClosed then returns focus to the cash register grid.
            Me.Close()

        End If


        ' Escape closes the form without writing anything to Caixa.
        If e.KeyCode = Keys.Escape Then
            ' Pausa o Timer (Atualizaçao Automática)
            EscCNPJ = True

            ' Atualiza Pedido Auto
            If Fu_le_Meuini("caixa", "TempoAtualizaPedAuto", 10).Trim <> "" Then
                ' Inicia o Timer (Atualização automatica de pedidos)
                Caixa.Timer1.Start()
            End If

            Me.Close()

        End If


        ' Seta pra cima
        If e.KeyCode = Keys.Up Then
            movimentaValorUP()

        End If

        ' Seta pra baixo
        If e.KeyCode = Keys.Down Then
            movimentaValorDown()

        End If


    End Sub

    ''' <summary>
    ''' Responsável por movimentar o valor (Tecla UP) de Recebimento no DataGridView.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub movimentaValorUP()
        Dim Valor As Decimal = 0
        Dim LinhaValorZerado As Integer = 0

        ' Busca o Valor da Linha ativa
        For Each Li As DataGridViewRow In dgvFormasPagto_Direto.Rows
            If Li.Cells(1).Value <> "0,00" Then
                ' Valor comes from the current row, so the move below happens only when the
                ' current row's value equals the total.
                Valor = dgvFormasPagto_Direto.CurrentRow.Cells(1).Value
                LinhaValorZerado = Li.Index
            End If
        Next

        If Caixa.LabelValorTotal.Text = Convert.ToDouble(Valor) Then
            ' Quando estiver na primeira linha e subir, deixa no primeiro registro
            If LinhaValorZerado = 0 Then
                dgvFormasPagto_Direto.Rows(LinhaValorZerado).Cells(1).Value = Valor
            Else
                dgvFormasPagto_Direto.Rows(LinhaValorZerado).Cells(1).Value = "0,00"
                dgvFormasPagto_Direto.Rows(LinhaValorZerado - 1).Cells(1).Value = Valor
            End If
        End If

        ' Totaliza o Recebimento
        TotalizaRecebimento()

    End Sub

    ''' <summary>
    ''' Responsável por movimentar o valor (Tecla DOWN) de Recebimento no DataGridView.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub movimentaValorDown()
        Dim Valor As Decimal = 0
        Dim LinhaValorZerado As Integer = 0

        ' Busca o Valor da Linha ativa
        For Each Li As DataGridViewRow In dgvFormasPagto_Direto.Rows
            If Li.Cells(1).Value <> "0,00" Then
                Valor = FormatNumber(dgvFormasPagto_Direto.CurrentRow.Cells(1).Value, 2)
                LinhaValorZerado = Li.Index
            End If
        Next

        If Caixa.LabelValorTotal.Text = Convert.ToDouble(Valor) Then
            ' Quando estiver na última linha (Outros) e descer, deixa na última linha
            If LinhaValorZerado = 7 Then
                dgvFormasPagto_Direto.Rows(LinhaValorZerado).Cells(1).Value = Valor
            Else
                dgvFormasPagto_Direto.Rows(LinhaValorZerado).Cells(1).Value = "0,00"
                dgvFormasPagto_Direto.Rows(LinhaValorZerado + 1).Cells(1).Value = Valor
            End If
        End If

        ' Totaliza o Recebimento
        TotalizaRecebimento()

    End Sub

    ''' <summary>
    ''' Insere os Pedidos lançado no Caixa
    ''' </summary>
    ''' <returns>False when a payment method was not found or an entry was not written</returns>
    ''' <remarks></remarks>
    Private Function InserePedidosNoCaixa() As Boolean
        Dim FormaPagamento As New List(Of String)
        Dim Valor As New List(Of Decimal)
        Dim obs As String = ""
        Dim Gravado As Boolean = True

        For Each Ln As DataGridViewRow In dgvFormasPagto_Direto.Rows
            ' Rows holding "0,00" or "0" are skipped, so only methods with an amount are written.
            If Ln.Cells(1).Value <> "0,00" AndAlso Ln.Cells(1).Value <> "0" Then
                If Ln.Cells(0).Value = "DINHEIRO" Then
                    FormaPagamento.Add("DIN")
                    Valor.Add(Ln.Cells(1).Value)
                    Dinheiro_SAT = Ln.Cells(1).Value
                    ' DINHEIRO is row 0, so it starts obs and the other methods append to it. For
                    ' example, 10,00 cash plus 5,00 PIX gives "Dinheiro R$ 10,00 - PIX R$ 5,00".
                    ' Every row inserted for this order gets the same obs.
                    obs = "Dinheiro R$ " & Ln.Cells(1).Value & " - "
                ElseIf Ln.Cells(0).Value = "CARTÃO DÉBITO" Then
                    FormaPagamento.Add("CTD")
                    Valor.Add(Ln.Cells(1).Value)
                    CartaoDebito_SAT = Ln.Cells(1).Value
                    obs = obs & "Cartão Débito R$ " & Ln.Cells(1).Value & " - "
                ElseIf Ln.Cells(0).Value = "CARTÃO CRÉDITO" Then
                    FormaPagamento.Add("CTC")
                    Valor.Add(Ln.Cells(1).Value)
                    CartaoCredito_SAT = Ln.Cells(1).Value
                    obs = obs & "Cartão Crédito R$ " & Ln.Cells(1).Value & " - "
                ElseIf Ln.Cells(0).Value = "CHEQUE" Then
                    FormaPagamento.Add("CHE")
                    Valor.Add(Ln.Cells(1).Value)
                    Cheque_SAT = Ln.Cells(1).Value
                    obs = obs & "Cheque R$ " & Ln.Cells(1).Value & ""
                ElseIf Ln.Cells(0).Value = "PIX" Then
                    FormaPagamento.Add("PIX")
                    Valor.Add(Ln.Cells(1).Value)
                    PIX_SAT = Ln.Cells(1).Value
                    obs = obs & "PIX R$ " & Ln.Cells(1).Value & ""
                ElseIf Ln.Cells(0).Value = "DEPOSITO" Or Ln.Cells(0).Value = "DEPÓSITO" Then
                    FormaPagamento.Add("DEP")
                    Valor.Add(Ln.Cells(1).Value)
                    Deposito_SAT = Ln.Cells(1).Value
                    obs = obs & "DEPOSITO R$ " & Ln.Cells(1).Value & ""
                ElseIf Ln.Cells(0).Value = "TRANSFERÊNCIA" Then
                    FormaPagamento.Add("TRF")
                    Valor.Add(Ln.Cells(1).Value)
                    Transferencia_SAT = Ln.Cells(1).Value
                    obs = obs & "TRANSFERÊNCIA R$ " & Ln.Cells(1).Value & ""
                ElseIf Ln.Cells(0).Value = "OUTROS" Then
                    FormaPagamento.Add("OUTROS")
                    Valor.Add(Ln.Cells(1).Value)
                    Outros_SAT = Ln.Cells(1).Value
                    obs = obs & "OUTROS R$ " & Ln.Cells(1).Value & ""
                End If
                ' These always take the first non-zero row in grid order. With DINHEIRO and PIX
                ' both filled, they hold DIN and its value.
                FormaPagtoSAT = FormaPagamento(0)
                ValorPagtoSat = Valor(0)
            End If
        Next

        Dim DescFormaPagto As New List(Of String)
        For Each ForPag As String In FormaPagamento
            Sql = "select DescriçãoPagto from formapagto where tipo = ?"
            Try
                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                cmd = New OleDbCommand(Sql, Conexao)
                cmd.Parameters.AddWithValue("@tipo", ForPag)
                ' With CloseConnection, closing MyDR also closes Conexao.
                MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                If MyDR.Read Then
                    DescFormaPagto.Add(MyDR.Item("DescriçãoPagto"))
                Else
                    MsgBox("Verificar cadastro da Forma de pagamento em 'FormaPagto'", MsgBoxStyle.Critical)
                End If
                MyDR.Close()

            Catch ex As Exception
                MsgBox("Erro Inserindo Pedidos no Caixa. " & ex.Message)
            End Try
        Next
        ' A code whose lookup found no row would shift the pairing below: nothing is recorded.
        If DescFormaPagto.Count < FormaPagamento.Count Then Return False

        ' Verifica se pedido já pago (já lançado no caixa)
        If VerificaSeJaExistePedidoCaixa(UltimoPedido) = True Then
            Return True
        End If

        ' Each code in FormaPagamento adds one entry to Valor and, when its lookup finds a row,
        ' one to DescFormaPagto. Valor(indice) is paired with DescFormaPagto(indice) by position,
        ' so the two lists must keep the same order.
        For indice As Integer = 0 To DescFormaPagto.Count - 1
            ' Busca último lançamento (dentro do for para sair sempre registro com 1 a mais)
            Try
                ' The maximum is read again on each pass so every row written gets the next
                ' number. An empty Caixa table gives NULL and starts at 1. For example, a max of
                ' 41 gives 42.
                MySql = " select max(Lançamento) as [CodigoMax] from Caixa "
                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                cmd = New OleDbCommand(MySql, Conexao)
                MyDrCódigo = cmd.ExecuteReader
                If MyDrCódigo.Read Then
                    If IsDBNull(MyDrCódigo("CodigoMax")) = True Then
                        Contador = 1
                    Else
                        Contador = MyDrCódigo("CodigoMax") + 1
                    End If
                End If

                'gera log
                log(Now & " - Verificando ultimo Lançamento do Caixa: " & Contador & "| Pedido: " & UltimoPedido, App_Path() & "logCaixa.txt")


                If Conexao.State = ConnectionState.Open Then Conexao.Close()
            Catch ex As Exception
                MsgBox("Erro Verificando Último Lançamento no Caixa. " & Err.Description)
            End Try

            Try
                Dim Parametros As New List(Of Object)
                ' On SQL, lançamento is sent only when AtualizarLancamento is "S". Otherwise it is
                ' left out of the column list and Contador is not added, which keeps the parameter
                ' count equal to the placeholders.
                If TipoBcoDados = "SQL" Then
                    ' AtualizarLancamento
                    If Fu_le_Meuini("Caixa", "AtualizarLancamento", 3).Trim.ToUpper = "S" Then
                        Sql = "INSERT INTO Caixa(lançamento, Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs)"
                        Sql += " values (?, ? ,'C', '0', '0', ?, ?, "
                        Sql += " '0', ?, ?, ?, ?)"
                        Parametros.Add(Contador)
                    Else
                        Sql = "INSERT INTO Caixa( Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs)"
                        Sql += " values (? ,'C', '0', '0', ?, ?, "
                        Sql += " '0', ?, ?, ?, ?)"
                    End If
                    ' Data and Vencto both get the cash date. Recebimento gets the method
                    ' description. Documento and Pedidos both get the order number.
                    Parametros.Add(ConverteDataSQL(Caixa.DataDoCaixa.Value))
                    Parametros.Add(ConverteDataSQL(Caixa.DataDoCaixa.Value))
                    Parametros.Add(DescFormaPagto(indice))
                    Parametros.Add(UltimoPedido)
                    Parametros.Add(UltimoPedido)
                    ' The Decimal is turned into text and its comma swapped for a dot. For
                    ' example, 12,50 is sent as "12.50".
                    Parametros.Add(Replace(Valor(indice), ",", "."))
                    Parametros.Add(obs)
                Else
                    Sql = "INSERT INTO Caixa(lançamento, Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs)"
                    Sql += " values (? , ? ,'C', '0', '0', ?, ?, "
                    Sql += " '0', ?, ?, ?, ?)"
                    Parametros.Add(Contador)
                    ' In this branch, Data is sent as short-date text and Vencto as the full date
                    ' text.
                    Parametros.Add(FormatDateTime(Caixa.DataDoCaixa.Value, DateFormat.ShortDate))
                    Parametros.Add(CStr(Caixa.DataDoCaixa.Value))
                    Parametros.Add(DescFormaPagto(indice))
                    Parametros.Add(UltimoPedido)
                    Parametros.Add(UltimoPedido)
                    Parametros.Add(CStr(Valor(indice)))
                    Parametros.Add(obs)
                End If

                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                cmd = New OleDbCommand(Sql, Conexao)
                ' OleDb binds "?" placeholders by position and ignores the names, so Parametros
                ' must be filled in the same order as the placeholders in Sql.
                For Each Parametro As Object In Parametros
                    cmd.Parameters.AddWithValue("?", Parametro)
                Next
                cmd.ExecuteNonQuery()

                'gera log 
                log(Now & " - Inserindo lançamento no Caixa, Pedido: " & NumPedido, App_Path() & "logCaixa.txt")

                If Conexao.State = ConnectionState.Open Then Conexao.Close()

            Catch ex As Exception
                MsgBox("Erro Ao Gravar Lançamento No Caixa: " & ex.Message, MsgBoxStyle.Critical, "Erro")
                Gravado = False

            End Try
        Next
        ' Contador is reset so the next order reads a new maximum.
        Contador = 0

        Return Gravado
    End Function

    ''' <summary>
    ''' Verifica se o pedido já foi incluído no Caixa para não duplicar lançamentos
    ''' </summary>
    ''' <param name="Pedido">Número do Pedido que será verificado se existe inclusão do Caixa</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerificaSeJaExistePedidoCaixa(ByVal Pedido As String) As Boolean
        Dim PedIncluidoNoCaixa As Boolean

        Try

            Sql = "select recebimento from caixa where documento = ?"

            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@documento", UltimoPedido)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                PedIncluidoNoCaixa = True
                ' On a match, Exit Try skips the Close below, so reader and connection close here.
                MyDR.Close()
                Conexao.Close()
                Exit Try
            End If
            If Conexao.State = ConnectionState.Open Then Conexao.Close()

        Catch ex As Exception
            MsgBox("Erro Verificando Pedido Já Existente. " & ex.Message)

        End Try

        Return PedIncluidoNoCaixa
    End Function

    Private Sub dgvFormasPagto_Direto_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFormasPagto_Direto.CellContentClick

    End Sub

End Class
