Public Class frmCpfCnpj

    ' The callers read ImpCpfCnpj (digits only, "" for none) and leave when EscCNPJ is set.
    Private Sub frmCpfCnpj_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        EscCNPJ = False
        ImpCpfCnpj = ""
        txtCpfCnpj.Text = ""
        txtCpfCnpj.Select()
    End Sub

    ' Only digits and Backspace are typed in.
    Private Sub txtCpfCnpj_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCpfCnpj.KeyPress
        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back) Then e.Handled = True
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ImpCpfCnpj = txtCpfCnpj.Text.Replace(".", "").Replace(",", "").Replace("-", "").Replace("/", "").Trim
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        EscCNPJ = True
        Me.Close()
    End Sub

End Class
