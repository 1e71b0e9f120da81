''' <summary>
''' Dialog that makes the typed order current through Caixa.SelecionarPedido, closing when found and
''' staying open with a message otherwise.
''' </summary>
Public Class LocalizarPedidos

    ''' <summary>
    ''' Activated fires on every return to this form, so the box is cleared each time.
    ''' </summary>
    Private Sub LocalizarPedidos_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        txtPedido.Text = ""
        txtPedido.Focus()
    End Sub

    ' Torna o pedido digitado o atual da lista do caixa.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Caixa.SelecionarPedido("número", txtPedido.Text) Then
            Me.Close()
        Else
            MsgBox("Pedido " & txtPedido.Text & " não localizado.", MsgBoxStyle.Information)
        End If
    End Sub
End Class
