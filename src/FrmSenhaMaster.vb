Public Class FrmSenhaMaster

    ' The master password is the [Caixa] SenhaMaster key of estoque.ini. With the key empty no
    ' entry is accepted. senhadesconto tells the caller the result.
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim SenhaMaster As String = Fu_le_Meuini("Caixa", "SenhaMaster", 50).Trim

        If SenhaMaster <> "" And txtSenha.Text = SenhaMaster Then
            senhadesconto = True
            Me.Close()
            Exit Sub
        End If

        MsgBox("Senha Inválida!", MsgBoxStyle.Critical, "Erro")
        txtSenha.Text = ""
        txtSenha.Select()
        Exit Sub

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmSenhaMaster_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        senhadesconto = False
        txtSenha.Text = ""
        txtSenha.Select()
    End Sub

End Class
