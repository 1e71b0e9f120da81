Imports System.Data.OleDb
Public Class Lançamentos

    ''' <summary>
    ''' Books one Caixa row in the shape of frmFormasPagtoDireto.InserePedidosNoCaixa: Data and
    ''' Vencto the date, Documento and Pedidos the document. Lançamento is the highest plus 1 when
    ''' CriarLançamentosCaixa; otherwise it is left out. False when the insert failed.
    ''' </summary>
    Friend Shared Function LancarCaixa(Data As Date, Recebimento As String, Documento As String, Valor As Decimal, Obs As String) As Boolean
        Dim Campos As String = "Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs"
        Dim Valores As String = "?, 'C', '0', '0', ?, ?, '0', ?, ?, ?, ?"
        Dim Parametros As New List(Of Object)
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            If CriarLançamentosCaixa Then
                MySql = " select max(Lançamento) as [CodigoMax] from Caixa "
                cmd = New OleDbCommand(MySql, Conexao)
                MyDrCódigo = cmd.ExecuteReader
                Contador = 1
                If MyDrCódigo.Read Then
                    If Not IsDBNull(MyDrCódigo("CodigoMax")) Then Contador = MyDrCódigo("CodigoMax") + 1
                End If
                Campos = "lançamento, " & Campos
                Valores = "?, " & Valores
                Parametros.Add(Contador)
            End If
            Parametros.AddRange({Data, Data, Recebimento, Documento, Documento, Valor, Obs})

            Sql = "INSERT INTO Caixa(" & Campos & ") values (" & Valores & ")"
            cmd = New OleDbCommand(Sql, Conexao)
            For Each Parametro As Object In Parametros
                cmd.Parameters.AddWithValue("?", Parametro)
            Next
            cmd.ExecuteNonQuery()
            log(Now & " - Inserindo lançamento no Caixa: " & Recebimento & " " & Documento, App_Path() & "logCaixa.txt")
            Return True
        Catch ex As Exception
            MsgBox("Erro Ao Gravar Lançamento No Caixa: " & ex.Message, MsgBoxStyle.Critical, "Erro")
            Return False
        Finally
            Contador = 0
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try
    End Function

    ' The entries of the day chosen in the cash register's DataDoCaixa.
    Private Sub CarregaGrid()
        Me.Text = "LANÇAMENTOS - " & Format(Caixa.DataDoCaixa.Value, "dd/MM/yyyy")
        dgvLancamentos.DataSource = Caixa.oCaixa.ConsultarCaixaPorRecebimento(Format(Caixa.DataDoCaixa.Value, "yyyy/MM/dd"))
    End Sub

    Private Sub Lançamentos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CarregaGrid()
        txtValor.Text = "0,00"
    End Sub

    ' SANGRIA and OUTROS are the names the closing reports sum apart from sales.
    Private Sub btnIncluir_Click(sender As Object, e As EventArgs) Handles btnIncluir.Click
        If cboRecebimento.Text.Trim = "" Or Not IsNumeric(txtValor.Text) Then
            MsgBox("Informar Recebimento e Valor.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If LancarCaixa(Caixa.DataDoCaixa.Value.Date, cboRecebimento.Text.Trim.ToUpper, "0", CDec(txtValor.Text), "") Then
            txtValor.Text = "0,00"
            CarregaGrid()
        End If
    End Sub

End Class
