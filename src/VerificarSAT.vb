Public Class VerificarSAT

    ' Caixa_Load shows this window and then checks the SAT on the same thread, with no message
    ' loop running, so the window is painted as soon as it becomes visible.
    Private Sub VerificarSAT_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then Me.Refresh()
    End Sub

End Class
