Public Class FrmCPF

    ' cmdCFe_Click clears TxtCPF, ws_cpf and ws_erro before showing this dialog, then issues the
    ' NFC-e only when EmitirSat is set and ws_erro is not 1.
    Private Sub FrmCPF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        EmitirSat = False
        TxtCPF.Select()
    End Sub

    ' Only digits and Backspace are typed in.
    Private Sub TxtCPF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtCPF.KeyPress
        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back) Then e.Handled = True
    End Sub

    ' A blank CPF issues the NFC-e without identifying the buyer.
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ws_cpf = TxtCPF.Text.Trim
        EmitirSat = True
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        ws_erro = 1
        EmitirSat = False
        Me.Close()
    End Sub

End Class
