''' <summary>
''' Guards the cash register settings: the typed password is compared with a fixed text, and only a
''' match opens frmConfigCaixa.
''' </summary>
Public Class SenhaConfigCaixa

    ' The fixed password SenhaNova (the first value of [SAT] SenhaConfig, which
    ' FrmSenha_ConfigSAT reads).
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If txtSenha.Text = "SenhaNova" Then

            ' ShowDialog blocks until the settings window closes, so this dialog closes only after
            ' it.
            My.Forms.frmConfigCaixa.ShowDialog()

            Me.Close()

            Exit Sub
        End If

        ' A wrong entry clears the box for another try.
        MsgBox("Senha Inválida!", MsgBoxStyle.Critical, "Erro")
        txtSenha.Text = ""
        txtSenha.Select()
        Exit Sub

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub SenhaConfigCaixa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtSenha.Text = ""
        txtSenha.Select()
    End Sub

End Class
