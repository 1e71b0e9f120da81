' Records a sale's payments in the Caixa table. VerificarRecebimento shows the direct
' payment-forms dialog modally, then, unless the company identifiers include "CALVIVEL", walks its
' grid and inserts one credit ('C') row per non-zero amount, tagged 'NFC-e' and linked to
' UltimoPedido. The SQL text depends on TipoBcoDados and the AtualizarLancamento setting, while
' column 0 always fills the one OleDb parameter.
Imports System.Data.OleDb
Imports Caixa.Model

Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    Public Sub VerificarRecebimento()
        ' ShowDialog blocks until the dialog is hidden, so the grid read below holds the user's
        ' entries.
        frmFormasPagtoDireto.ShowDialog()
        If Not Empresas.Identificadores.Contains("CALVIVEL") Then
            ' Contador counts inserted rows from 1 and goes into lançamento when that setting is
            ' on.
            Contador = 0

            For Each DRows As DataGridViewRow In frmFormasPagtoDireto.dgvFormasPagto_Direto.Rows
                ' Amounts reading "0,00" or "0" are skipped and do not advance Contador.
                If DRows.Cells(1).Value <> "0,00" Then
                    If DRows.Cells(1).Value <> "0" Then
                        Contador = Contador + 1
                        Try
                            ' This path formats dates with ConverteDataSQL and quotes
                            ' UltimoPedido; the other uses short dates and leaves it unquoted.
                            If TipoBcoDados = "SQL" Then 'Correções para SQL
                                If Fu_le_Meuini("Caixa", "AtualizarLancamento", 3).Trim.ToUpper = "S" Then
                                    Sql = "INSERT INTO Caixa(lançamento, Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs)"
                                    Sql = Sql & " values (" & Contador & ",'" & ConverteDataSQL(DataDoCaixa.Value) & "' ,'C', '0', '0', '" & ConverteDataSQL(DataDoCaixa.Value) & "', ?, "
                                    ' With '.' grouping and ',' decimals, 1234.5 becomes
                                    ' "1.234,50", then "1234.50"; other branches keep
                                    ' FormatNumber's text.
                                    Sql = Sql & " '0', '" & UltimoPedido & "','" & UltimoPedido & "', '" & FormatNumber(DRows.Cells(1).Value, 2).Replace(".", "").Replace(",", ".") & "', 'NFC-e')"
                                Else
                                    Sql = "INSERT INTO Caixa( Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs)"
                                    Sql = Sql & " values ('" & ConverteDataSQL(DataDoCaixa.Value) & "' ,'C', '0', '0', '" & ConverteDataSQL(DataDoCaixa.Value) & "', ?, "
                                    Sql = Sql & " '0', '" & UltimoPedido & "','" & UltimoPedido & "', '" & FormatNumber(DRows.Cells(1).Value, 2) & "', 'NFC-e')"
                                End If
                            Else
                                If Fu_le_Meuini("Caixa", "AtualizarLancamento", 3).Trim.ToUpper = "S" Then
                                    Sql = "INSERT INTO Caixa(lançamento, Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs)"
                                    Sql = Sql & " values (" & Contador & " ,'" & FormatDateTime(DataDoCaixa.Value, DateFormat.ShortDate) & "' ,'C', '0', '0', '" & FormatDateTime(DataDoCaixa.Value, DateFormat.ShortDate) & "', ?, "
                                    Sql = Sql & " '0', " & UltimoPedido & ", " & UltimoPedido & ", '" & FormatNumber(DRows.Cells(1).Value, 2) & "', 'NFC-e')"
                                Else
                                    Sql = "INSERT INTO Caixa(Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs)"
                                    Sql = Sql & " values ('" & FormatDateTime(DataDoCaixa.Value, DateFormat.ShortDate) & "' ,'C', '0', '0', '" & FormatDateTime(DataDoCaixa.Value, DateFormat.ShortDate) & "', ?, "
                                    Sql = Sql & " '0', " & UltimoPedido & ", " & UltimoPedido & ", '" & FormatNumber(DRows.Cells(1).Value, 2) & "', 'NFC-e')"
                                End If
                            End If

                            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                            cmd = New OleDb.OleDbCommand(Sql, Conexao)
                            ' OleDb binds by position, so this fills the single ?; prefixing ""
                            ' turns Nothing into an empty string.
                            cmd.Parameters.AddWithValue("@Recebimento", "" & DRows.Cells(0).Value)
                            cmd.ExecuteNonQuery()
                            log(Now & " - Inserindo lançamento no Caixa, Pedido: " & NumPedido, App_Path() & "logCaixa.txt")

                        Catch ex As Exception
                            ' A failed row is reported and the loop moves on, with Contador
                            ' already advanced.
                            MsgBox("Erro Ao Gravar Lançamento No Caixa: " & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Erro")
                        End Try
                    End If
                End If
            Next

            ' The dialog is closed only here; with "CALVIVEL" it stays as ShowDialog left it.
            frmFormasPagtoDireto.Close()
        End If
    End Sub
End Class
