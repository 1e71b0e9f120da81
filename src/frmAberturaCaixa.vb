Public Class frmAberturaCaixa

    ' Books today's 'Saldo Inicial', the row that cmdAbreCaixa_Click and VerificarAberturaCaixa
    ' look for. cmdAbreCaixa_Click has already refused a second opening for the day.
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If Not IsNumeric(txtValor.Text) Then
            MsgBox("Valor inválido.", MsgBoxStyle.Critical)
            txtValor.Select()
            Exit Sub
        End If

        If Lançamentos.LancarCaixa(Today, "Saldo Inicial", "0", CDec(txtValor.Text), "Abertura de caixa") Then
            MsgBox("Caixa aberto para data de " & Today & " valor R$ " & FormatNumber(txtValor.Text, 2), MsgBoxStyle.Information)
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmAberturaCaixa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtValor.Text = "0,00"
        txtValor.SelectAll()
    End Sub

End Class
