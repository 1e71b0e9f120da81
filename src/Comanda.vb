''' <summary>
''' When the form is activated, the comanda box is cleared and focused. The button sends the typed
''' comanda to Caixa.SelecionarPedido, then closes the form or reports the comanda not found.
''' </summary>
Public Class Comanda

    Private Sub Comanda_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        txtComanda.Text = ""
        txtComanda.Focus()
    End Sub

    ' Torna atual o pedido da comanda digitada.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Caixa.SelecionarPedido("comanda", txtComanda.Text) Then
            Me.Close()
        Else
            MsgBox("Comanda " & txtComanda.Text & " não localizada.", MsgBoxStyle.Information)
        End If
    End Sub
End Class
