Namespace My
    Partial Friend Class MyApplication
        ' FrmAbertura is the start-up banner that Caixa_Load writes to and closes.
        Protected Overrides Sub OnCreateMainForm()
            Global.Caixa.FrmAbertura.Show()
            Me.MainForm = Global.Caixa.Caixa
        End Sub
    End Class
End Namespace
