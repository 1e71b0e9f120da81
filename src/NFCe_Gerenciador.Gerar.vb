Imports System.IO

Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

    ' Issues the NFC-e of an order: the note (fatura row, modelo 65, natureza NFC-e) and its items
    ' (itensnota rows) are made from the order under the next number of status.NFCe, then
    ' ExportaSimplesINI writes NFE\<número>.txt and ProcessarNotaACBR sends it through the monitor.
    Public Sub Gerar_NFCe(pedido As String, cpf As String)
        ' Refresh repaints the form so the message shows before the slow lookups below block the
        ' UI thread.
        txtMensagens.Text = txtMensagens.Text & " - Gerando NFC-e do pedido " & pedido & "..." & vbCrLf
        Me.Refresh()

        ' Row 0 of the returned list is read as the order header (its cliente is used), and the
        ' loop below takes rows from 1 on as the lines to invoice.
        ListadePedidos = opedido.ConsultarPedido(pedido)
        If ListadePedidos Is Nothing Then
            MsgBox("Pedido não encontrado: " & pedido, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' NumPedido is what ProcessarNotaACBR writes to its log, and Modelo and Tipo are the
        ' shared fields later stored in the fatura and itensnota rows.
        ModuloSAT.NumPedido = pedido
        Modelo = "65"
        Tipo = "1"
        Empresa = OEmpresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)

        ' A sale to no registered customer goes with blank buyer data.
        Cliente = Nothing
        Endereço = Nothing
        ' A cliente code of zero or less means no registered customer, so no lookup is done.
        If ListadePedidos(0).cliente > 0 Then
            Cliente = Ocliente.ConsultarClientePorCódigo(ListadePedidos(0).cliente)
            Endereço = Oendereço.ConsultarEndereçoPorCódigo(ListadePedidos(0).cliente, 1)
        End If
        If Cliente Is Nothing Then Cliente = New Model.Clientes With {.CgcCpf = "", .RazaoSocial = "", .Email = "", .Pessoa = "F", .Rg_inscr = ""}
        If Endereço Is Nothing Then Endereço = New Model.Endereços With {.Rua = "", .Numero = "", .Complemento = "", .Bairro = "", .Cidade = "", .Estado = "", .CEP = "", .CodMunicípio = ""}

        ' Item lines become note items; DESCONTO lines (or negative ones) are summed, as in the SAT
        ' receipt, and that discount goes on the last item.
        ListaItensNota = New List(Of Model.ItensNota)
        Dim DescontoPedido As Decimal = 0
        For x As Integer = 1 To ListadePedidos.Count - 1
            Dim Linha As Model.Pedidos = ListadePedidos(x)
            If Linha.Descrição.ToUpper.Contains("DESCONTO") Or Linha.valor < 0 Then
                ' Negative lines add their absolute value; DESCONTO lines add their desconto if
                ' positive, else their valor. A line of valor -5 adds 5, and a DESCONTO line of
                ' valor 3 and desconto 0 adds 3.
                DescontoPedido += If(Linha.valor < 0, -Linha.valor, If(Linha.desconto > 0, Linha.desconto, Linha.valor))
                Continue For
            End If
            Produto = Oprodutos.ConsultarProdutoPorCódigo(Linha.produto.Trim)
            If Produto Is Nothing Then
                MsgBox("Produto não encontrado: " & Linha.produto, MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' With no rule for the product's situation, the item falls back to CFOP 5102 and the
            ' product's own situation; otherwise the first rule found is used.
            Regras = ORegras.ConsultarRegrasPorNatureza("SAT", "F", Produto.SitTributária.Trim)
            ' Total is rounded to cents, so 3 × 1.333 gives 4.00.
            ListaItensNota.Add(New Model.ItensNota With {.Código = Linha.produto.Trim,
                .Descrição = If(Linha.Descrição.Trim = "", Produto.estoque_descrição, Linha.Descrição), .Qtde = Linha.qte, .Unitário = Linha.valor,
                .Total = Math.Round(Linha.qte * Linha.valor, 2), .desconto = Linha.desconto, .CEST = Produto.cest,
                .Cfop = If(Regras Is Nothing, "5102", Regras(0).cfop), .Sittributária = If(Regras Is Nothing, Produto.SitTributária, Regras(0).sitTributariaNfe),
                .CSTPis = Produto.CSTPis, .CSTCofins = Produto.CSTCofins})
        Next
        ' Adding to the last item's desconto makes the order discount part of the Desconto sum
        ' below.
        If DescontoPedido > 0 Then ListaItensNota(ListaItensNota.Count - 1).desconto += DescontoPedido

        ' The reads above open and close Conexao themselves, so the number and rows are written
        ' after them.
        TbStatus = OStatus.ConsultarStatus()
        MySql = "update status set NFCe = ?"
        If TbStatus Is Nothing Then
            TbStatus = New Model.Status
            ' With no status row, a new Status starts the count from its default value, and the
            ' row is inserted rather than updated.
            MySql = "insert into status (NFCe) values (?)"
        End If
        TbStatus.NFCe += 1
        NumeroDaNOta = TbStatus.NFCe
        ' The number is padded to eight digits, so 42 becomes 00000042; this text is the número of
        ' both tables and the file name.
        Dim Nota As String = Format(NumeroDaNOta, "00000000")
        Dim TotalProdutos As Decimal = ListaItensNota.Sum(Function(i) i.Total)
        ' Totalnota is stored as products minus discount, for example 100 - 5 = 95.
        Dim Desconto As Decimal = ListaItensNota.Sum(Function(i) i.desconto)

        Try
            Conexao = New OleDb.OleDbConnection(ConnectionString)
            Conexao.Open()
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            ' OleDb parameters are positional, so the order of the AddWithValue calls, not the "?"
            ' name, binds each value.
            cmd.Parameters.AddWithValue("?", TbStatus.NFCe)
            cmd.ExecuteNonQuery()

            cmd = New OleDb.OleDbCommand("insert into fatura (número,modelo,natureza,tipo,emissão,saída,cliente,pedido,estado,cpf,flag,motivo,totalprodutos,desconto,totalnota)" &
                " values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", Conexao)
            ' The array order must match the column list; the buyer's state falls back to the
            ' company's when the address has none.
            For Each Valor As Object In New Object() {Nota, Modelo, "NFC-e", "S", Today, Today, ListadePedidos(0).cliente, pedido,
                    If(Endereço.Estado.Trim = "", Empresa.Estado, Endereço.Estado), cpf, "N", "", TotalProdutos, Desconto, TotalProdutos - Desconto}
                cmd.Parameters.AddWithValue("?", Valor)
            Next
            cmd.ExecuteNonQuery()

            For item As Integer = 0 To ListaItensNota.Count - 1
                With ListaItensNota(item)
                    cmd = New OleDb.OleDbCommand("insert into itensnota (número,tipo,item,Código,Descrição,Cfop,CEST,Sittributária,CSTPis,CSTCofins,Qtde,Unitário,Total,desconto)" &
                        " values (?,?,?,?,?,?,?,?,?,?,?,?,?,?)", Conexao)
                    ' Items are numbered from 1 within the note.
                    For Each Valor As Object In New Object() {Nota, Tipo, item + 1, .Código, .Descrição, .Cfop, .CEST, .Sittributária, .CSTPis, .CSTCofins, .Qtde, .Unitário, .Total, .desconto}
                        cmd.Parameters.AddWithValue("?", Valor)
                    Next
                    cmd.ExecuteNonQuery()
                End With
            Next
        Catch ex As Exception
            txtMensagens.Text = txtMensagens.Text & " - Erro gravando a NFC-e " & Nota & ": " & ex.Message & vbCrLf
            MsgBox("Erro gravando a NFC-e: " & ex.Message, MsgBoxStyle.Critical)
            ' Leaving here skips the file and the send, and Finally still closes the connection.
            Exit Sub
        Finally
            Conexao.Close()
        End Try

        txtMensagens.Text = txtMensagens.Text & " - NFC-e " & Nota & ": gerando arquivo..." & vbCrLf
        Me.Refresh()
        ExportaSimplesINI(Nota)
        ' ExportaSimplesINI has already said why when it wrote no file.
        If Not File.Exists(App_Path() & "\NFE\" & Nota & ".txt") Then Exit Sub

        ' ProcessarNotaACBR relies on ListadePedidos and ModuloSAT.NumPedido as set above.
        ProcessarNotaACBR(Nota)
    End Sub

End Class
