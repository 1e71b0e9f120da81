Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6

''' <summary>
''' Segunda via do cupom não fiscal do pedido da linha corrente da tela do Caixa: cabeçalho
''' Cab1..Cab5 do estoque.ini, itens, total e os recebimentos lançados no caixa para o pedido.
''' </summary>
Public Class cImpressao_Cupom_Nao_Fiscal

    Sub ImprimirSegundaVia()
        Dim Pedido As String = Caixa.DataGridView1.CurrentRow.Cells(0).Value
        Dim Itens = New BLL.Pedidos().ConsultarPedido(Pedido)
        If Itens Is Nothing Then
            MsgBox("pedido não localizado.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim Pagtos = New BLL.Caixa().ConsultarcaixaPorDocumento(Pedido)
        Call New cCarregaDados().CarregaVariaveisCupomNaoFiscal()
        Try
            Dim Printer As New Printer
            Printer.DocumentName = "SegundaVia-" & Pedido
            Printer.FontName = "Courier New"
            For Each Cab In {Cab1, Cab2, Cab3, Cab4, Cab5}
                Printer.Print(Cab)
            Next
            Printer.Print("----------------------------------------")
            Printer.Print("SEGUNDA VIA - SEM VALOR FISCAL")
            Printer.Print("Pedido: " & Pedido)
            Printer.Print("----------------------------------------")
            ' Elemento 0 é o pedido; os itens vêm depois, com valor unitário.
            For x = 1 To Itens.Count - 1
                Printer.Print(Itens(x).produto & " " & Itens(x).Descrição)
                Printer.Print(TAB(3), FormatNumber(Itens(x).qte, 2) & " x " & FormatNumber(Itens(x).valor, 2), TAB(33), FormatNumber(Itens(x).qte * Itens(x).valor, 2))
            Next
            Printer.Print("----------------------------------------")
            Printer.Print(TAB(0), "TOTAL R$", TAB(33), FormatNumber(Itens(0).valor, 2))
            If Pagtos IsNot Nothing Then
                For Each p In Pagtos
                    Printer.Print(TAB(0), p.Recebimento, TAB(33), FormatNumber(p.valor, 2))
                Next
            End If
            Printer.EndDoc()
        Catch ex As Exception
            MsgBox("Erro na impressão, verificar impressora padrão: " + Err.Description)
        End Try
    End Sub

End Class
