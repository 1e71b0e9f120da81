Public Class FrmSenha_ConfigSAT

    ' The password is the [SAT] SenhaConfig key of estoque.ini, written with the first password at
    ' start (Carrega_Dados_do_EstoqueIni) while missing. With the key empty no password is accepted.
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim SenhaConfig As String = Fu_le_Meuini("SAT", "SenhaConfig", 50).Trim

        If SenhaConfig <> "" And txtdSenhaSAT.Text = SenhaConfig Then

            ' The settings dialog is modal, so this form closes only after that dialog returns.
            My.Forms.frmConfigSAT.ShowDialog()

            Me.Close()

            Exit Sub
        End If

        MsgBox("Senha Inválida!", MsgBoxStyle.Critical, "Erro")
        ' A wrong entry clears the box and returns focus for another try.
        txtdSenhaSAT.Text = ""
        txtdSenhaSAT.Select()
        Exit Sub

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmSenha_ConfigSAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtdSenhaSAT.Text = ""
        txtdSenhaSAT.Select()
    End Sub

End Class
