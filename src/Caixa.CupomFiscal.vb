' Prints a fiscal receipt on demand for the current order and checks SAT cancellation for selected
' orders. Printing first reconciles the payment rows stored for UltimoPedido, then optionally
' checks each product's NCM and CSOSN in the product grid, then resolves the buyer's CPF/CNPJ into
' ImpCpfCnpj, and finally emits through an ACBr SAT routine or falls back to a print-method check.
' Shared state such as Conexao, cmd, Sql, LInhaLog, ws_erro and EscCNPJ is read and overwritten
' across these steps, so their order matters. Two click handlers open the register configuration
' dialog and the cash reports chosen by an INI setting.
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb

Partial Public Class Caixa
    Inherits System.Windows.Forms.Form

    Sub Impressao_Manual_Cupom_Fiscal()
        Dim TotalPagamentos As Decimal
        Dim UltimoLanc As Integer

        'prevencao
        Caixax = oCaixax.ConsultarcaixaPorDocumento(UltimoPedido)
        ' With no payment rows for the order, the direct payment form opens to record them. With
        ' exactly one row, nothing is reconciled.
        If Caixax Is Nothing Then
            frmFormasPagtoDireto.ShowDialog()
            'verificar se existem pgtos da transacao duplicados (ANTES de fechar a venda)
        ElseIf Caixax.Count > 1 Then
            TotalPagamentos = 0
            UltimoLanc = 0
            ' UltimoLanc ends up holding the lancamento of the last entry in the list, so only
            ' that entry is removed. Entries 50 and 50 on an order of 50 total 100, so the last
            ' one is deleted.
            For i As Integer = 0 To Caixax.Count - 1
                TotalPagamentos = TotalPagamentos + Caixax(i).valor
                UltimoLanc = Caixax(i).lancamento
            Next
            ' Duplication is judged only against the first order's value, so one entry too many is
            ' removed per call.
            If TotalPagamentos > ListaDePedidos(0).valor Then
                ' Access (Jet) syntax needs "delete *", while the SQL branch uses the standard
                ' form.
                If TipoBcoDados = "SQL" Then
                    Sql = "delete from caixa where documento = ? and lançamento = ?"
                Else
                    Sql = "delete * from caixa where documento = ? and lançamento = ?"
                End If
                LInhaLog += Now & " - excluindo registros duplicados em caixa " & UltimoPedido & vbCrLf


                Try
                    If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                    cmd.CommandText = Sql
                    ' OleDb binds "?" placeholders by position, not name, so documento must be
                    ' added before lancamento.
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.Parameters.AddWithValue("@documento", UltimoPedido)
                    cmd.Parameters.AddWithValue("@lancamento", UltimoLanc)
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    LInhaLog += Now & " - erro excluindo pedidos duplicados em caixa: " & UltimoPedido & vbCrLf
                    MsgBox("Erro excluindo lançamento em duplicidade em caixa." & Err().Description)
                End Try
            End If
            ' Runs after both outcomes of the total check, so the connection is closed even when
            ' nothing was deleted.
            Conexao.Close()
        End If
        ' Resets per-call state, so alerts and discount counts from an earlier receipt don't carry
        ' over.
        ListaDeErros = ""
        descontos = 0
        ws_erro = 0
        If Fu_le_Meuini("caixa", "VerificarNCMCST", 3).Trim.ToUpper = "S" Then
            For i As Integer = 0 To dgvProdutos.Rows.Count - 1

                ' NCM codes have 8 digits, so a shorter value is reported as invalid.
                If Len(dgvProdutos.Rows(i).Cells(6).Value.ToString.Trim) < 8 Then
                    LInhaLog = LInhaLog & Now & " - alerta emitindo sat, produto não possui NCM  " & dgvProdutos.Rows(i).Cells(0).Value.ToString & vbCrLf
                    ListaDeErros &= "Produto:" & dgvProdutos.Rows(i).Cells(0).Value.ToString & " NCM Inválido, não será Impresso. " & vbCrLf
                End If
                If dgvProdutos.Rows(i).Cells(5).Value.ToString.Trim = "" Then
                    LInhaLog = LInhaLog & Now & " - alerta emitindo sat, produto não possui CSOSN  " & dgvProdutos.Rows(i).Cells(0).Value.ToString & vbCrLf
                    ListaDeErros &= "Produto:" & dgvProdutos.Rows(i).Cells(0).Value.ToString & " Não Possui CSOSN cadastrado, não será Impresso. " & vbCrLf
                End If

                ' InStr returns the match position, and any nonzero position counts as True, so
                ' descriptions containing DESCONTO are counted.
                If InStr(dgvProdutos.Rows(i).Cells(1).Value.ToString.Trim.ToUpper, "DESCONTO") Then
                    descontos += 1
                End If

                'verificar se existe alterador de quantidade com valor
                If TipoBcoDados = "SQL" Then
                Else
                    If CDbl(dgvProdutos.Rows(i).Cells("qte").Value.ToString) < 0 Or CDbl(dgvProdutos.Rows(i).Cells("valor").Value.ToString) < 0 Then
                        If InStr(dgvProdutos.Rows(i).Cells(1).Value.ToString.Trim.ToUpper, "DESCONTO") Then


                        End If
                    End If
                End If
            Next


            ' Alerts don't block by themselves. The user is shown the list and can answer No to
            ' stop printing.
            If ListaDeErros.Trim <> "" Then
                LInhaLog = LInhaLog & Now & " - Pedido com alertas: " & ListaDeErros & vbCrLf
                If ws_erro = 1 Then
                    MsgBox(ListaDeErros, vbCritical)
                    Exit Sub
                Else
                    If MsgBox(ListaDeErros & vbCrLf & " Pedido Contem Alertas, Deseja Continuar?", vbYesNo + vbCritical) = vbNo Then
                        Exit Sub
                    End If
                End If
            End If
        End If



        ' For the walk-in "Consumidor" customer, the CPF/CNPJ is asked for in a dialog. A True
        ' EscCNPJ afterwards means the dialog was cancelled. It is reset so the next call starts
        ' clear, and printing stops.
        If Trim(DataGridView1.CurrentRow.Cells(1).Value.ToString.ToUpper) = "Consumidor".ToUpper Then
            frmCpfCnpj.ShowDialog()
            If EscCNPJ Then
                EscCNPJ = False
                Exit Sub
            End If
        Else
            ' Registered customers are looked up by the order's client code. If none is found,
            ' only a message is shown and printing continues.
            Cliente = OCliente.ConsultarClientePorCódigo(ListaDePedidos(0).cliente)
            If Cliente Is Nothing Then
                MsgBox("Cliente " & DataGridView1.CurrentRow.Cells("codcli").Value.ToString & " não localizado.", vbInformation)
            Else
                If Cliente.CgcCpf.Trim = "" Then
                    frmCpfCnpj.ShowDialog()
                    If EscCNPJ Then
                        EscCNPJ = False
                        Exit Sub
                    End If
                Else
                    ' Strips punctuation so only digits remain. For example, "123.456.789-09"
                    ' becomes "12345678909".
                    ImpCpfCnpj = Replace(Cliente.CgcCpf, ".", "").Replace(",", "").Replace("-", "").Replace("/", "")
                End If
            End If

            Endereço = OEndereço.ConsultarEndereçoPorCódigo(ListaDePedidos(0).cliente, 1)
            If Endereço IsNot Nothing Then

                If Endereço.Bairro.Trim = "" Or Endereço.CEP.Trim = "" Or Endereço.Estado.Trim = "" Or Endereço.Cidade.Trim = "" Then
                End If
            End If

            If EscCNPJ Then
                EscCNPJ = False
                Exit Sub

            End If

        End If
        LInhaLog = LInhaLog & Now & " - emitindo SAT ACBR : " & UltimoPedido & vbCrLf
        ' When this INI key is S, the SAT path handles the receipt and the method returns.
        ' SATEcfAtivo2 picks which of the two ACBr routines is used.
        If Fu_le_Meuini("Caixa", "VerificarACBR", 3).ToUpper = "S" Then
            Me.Cursor = Cursors.WaitCursor
            If SATEcfAtivo2 = True Then
                ImprimirSATACBR_2(UltimoPedido, ImpCpfCnpj)
            Else
                ImprimirSATACBR(UltimoPedido, ImpCpfCnpj)
            End If

            Me.Cursor = Cursors.Default
            Exit Sub

        End If
        'se nao for sat verifica mp05
        Classe_ImpManual.Verifica_Metodo_Impressao_CFe(True)


    End Sub

    ''' <summary>
    ''' Returns True at the first selected order whose pedidossat row has flag '2', after warning
    ''' the user. Orders with no such row are skipped. If none match, the function ends with the
    ''' default False.
    ''' </summary>
    Function Verifica_Cancelado() As Boolean
        Dim Pedido As Decimal

        For Each row As DataGridViewRow In DataGridView1.SelectedRows
            Pedido = row.Cells(0).Value
            Try

                ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
                If ConexaoSAT.State = ConnectionState.Closed Then ConexaoSAT.Open()
                ' The query only returns rows with flag '2', so any row read means the order is
                ' already cancelled.
                Sql = "select flag from pedidossat where pedido = " & Pedido & " and flag = '2'"
                cmd = New OleDbCommand(Sql, ConexaoSAT)
                MyDR = cmd.ExecuteReader
                If MyDR.Read Then
                    If IsDBNull(MyDR.Item("flag")) Then
                        Return False
                    Else
                        If MyDR.Item("flag") <> "2" Then
                            Return False
                        Else
                            If MyDR.Item("flag") = "2" Then
                                MsgBox("Cupom " & row.Cells(0).Value & " Já Cancelado!", MsgBoxStyle.Critical, "Atenção!")
                                Return True
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox("Erro Verifica Cancelado. " & ex.Message)
            Finally
                If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
                MyDR.Close()
            End Try

        Next
    End Function

    Private Sub cmdConfigCaixa_Click(sender As Object, e As EventArgs) Handles cmdConfigCaixa.Click
        SenhaConfigCaixa.ShowDialog()
    End Sub

    Private Sub cmdRelatorios_Click(sender As Object, e As EventArgs) Handles cmdRelatorios.Click
        ' Reset on each click, so a previous analytic choice doesn't leak into this report.
        Analitico = False
        VerificarPermissao()
        ' VerificarPermissao leaves ws_erro at 1 when the user may not see reports.
        If ws_erro = 1 Then Exit Sub
        ' With 40-column closing enabled, companies whose name contains LOJAMODELO get the full or
        ' summary 40-column report. All other companies get the analytic report whichever answer
        ' they give.
        If Fu_le_Meuini("Caixa", "Fechamento40Colunas", 3).Trim.ToUpper = "S" Then
            If MsgBox("Imprimir Analítico/Detalhes ?", vbQuestion + vbYesNo) = vbYes Then
                Analitico = True
                If Empresas.NomeEmpresa.ToUpper.Contains("LOJAMODELO") Then
                    Caixa_Fechamento_40_Colunas()
                Else
                    Caixa_Fechamento_40_Colunas_Analitico()
                End If

            Else
                If Empresas.NomeEmpresa.ToUpper.Contains("LOJAMODELO") Then
                    Caixa_Resumo_40_Colunas()
                Else
                    Caixa_Fechamento_40_Colunas_Analitico()
                End If

            End If
        Else

            Try
                ' The executable is started by relative name. If it can't be started, a message is
                ' shown instead of an error being raised.
                System.Diagnostics.Process.Start("Relatorios_Caixa.exe")
            Catch ex As Exception
                MsgBox("Gerenciador de relatórios do Caixa: 'Relatorios_Caixa', não encontrado na pasta local.", MsgBoxStyle.Critical, "Atenção!")
            End Try
            Exit Sub


        End If
    End Sub


End Class
