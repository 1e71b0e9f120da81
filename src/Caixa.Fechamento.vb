Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fechamento detalhado do dia de DataDoCaixa em 40 colunas (empresas LOJAMODELO): cada
    ''' lançamento, o total por forma de recebimento, depois vendas, outros, sangria, saldo inicial
    ''' e saldo de caixa (saldo inicial mais vendas, como no resumo).
    ''' </summary>
    Private Sub Caixa_Fechamento_40_Colunas()
        Caixa_Fechamento(True)
    End Sub

    ''' <summary>
    ''' O mesmo fechamento; com Analitico (posto por cmdRelatorios) lista antes cada lançamento.
    ''' </summary>
    Private Sub Caixa_Fechamento_40_Colunas_Analitico()
        Caixa_Fechamento(Analitico)
    End Sub

    Private Sub Caixa_Fechamento(Detalhes As Boolean)
        Caixax = oCaixa.ConsultarCaixaPorRecebimento(Mid(DataDoCaixa.Value, 7, 4) & "/" & Mid(DataDoCaixa.Value, 4, 2) & "/" & Mid(DataDoCaixa.Value, 1, 2))
        If Caixax Is Nothing Then
            MsgBox("Não existem movimento para a data informada.", vbCritical)
            ws_erro = 1
            Exit Sub
        End If
        Try
            If Fu_le_Meuini("pedido", "impressorapadrao", 200).Trim <> "" Then
                ImpressoraPadrão = GetDefaultPrinter()
                SetDefaultPrinter(Fu_le_Meuini("pedido", "impressorapadrao", 200).Trim)
            End If

            Dim Printer As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
            Printer.DocumentName = If(Detalhes, "Analitico-", "Fechamento-") & Empresas.Fantasia & "-" & Format(DataDoCaixa.Value, "dd-MM-yyyy") & "-" & TimeOfDay.ToShortTimeString.Replace(":", "")
            Printer.FontName = "Courier New"
            Printer.FontBold = True

            Printer.Print(Empresas.Fantasia)
            Printer.Print("Fechamento de Caixa: " & Format(DataDoCaixa.Value, "dd/MM/yyyy"))
            Printer.Print("----------------------------------------")
            If Detalhes Then
                For Each l In Caixax
                    Printer.Print(TAB(0), l.lancamento & " " & l.Recebimento, TAB(33), Format(l.valor, "Standard"))
                Next
                Printer.Print("----------------------------------------")
            End If

            ' Mesmos baldes do resumo: SALDO INICIAL e SANGRIA em qualquer parte do texto; dos demais,
            ' um valor negativo conta como sangria, OUTROS (o texto todo) entra negado, como
            ' suprimento, e o resto positivo são vendas, somadas por forma de recebimento.
            Dim SaldoInicial, Sangria, Outros, Vendas As Decimal
            Dim Formas As New SortedDictionary(Of String, Decimal)
            For Each l In Caixax
                If l.Recebimento.ToUpper.Contains("SALDO INICIAL") Then
                    SaldoInicial += l.valor
                ElseIf l.Recebimento.ToUpper.Contains("SANGRIA") Then
                    Sangria += l.valor
                Else
                    If l.valor < 0 Then Sangria += l.valor
                    If l.Recebimento.ToUpper = "OUTROS" Then
                        Outros -= l.valor
                    ElseIf l.valor > 0 Then
                        Formas(l.Recebimento) = If(Formas.ContainsKey(l.Recebimento), Formas(l.Recebimento), 0) + l.valor
                        Vendas += l.valor
                    End If
                End If
            Next
            For Each f In Formas
                Printer.Print(TAB(0), f.Key, TAB(33), Format(f.Value, "Standard"))
            Next
            Printer.Print()
            Printer.Print(TAB(0), "Vendas         : ", TAB(33), FormatNumber(Vendas, 2))
            Printer.Print(TAB(0), "Outros         : ", TAB(33), FormatNumber(Outros, 2))
            Printer.Print(TAB(0), "Sangria        : ", TAB(33), FormatNumber(Sangria, 2))
            Printer.Print(TAB(0), "Saldo Inicial  : ", TAB(33), FormatNumber(SaldoInicial, 2))
            Printer.Print(TAB(0), "Saldo de caixa : ", TAB(33), FormatNumber(SaldoInicial + Vendas, 2))
            Printer.EndDoc()
            If Fu_le_Meuini("pedido", "impressorapadrao", 200).Trim <> "" Then
                SetDefaultPrinter(ImpressoraPadrão)
            End If
        Catch ex As Exception
            MsgBox("Erro na impressão, verificar impressora padrão: " + Err.Description)
        End Try
    End Sub
End Class
