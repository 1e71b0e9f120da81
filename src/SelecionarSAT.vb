''' <summary>
''' Offers a choice of SAT unit, defaulting to SAT1 on load; confirming SAT2 sets the shared
''' SATEcfAtivo2 flag and marks the Caixa form's title.
''' </summary>
Public Class SelecionarSAT

#Region "Form"


#End Region


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Any other text leaves SATEcfAtivo2 unchanged, since nothing here sets it back to False.
        If ComboSelecionarSAT.Text = "SAT2" Then
            mVariaveisConfig.SATEcfAtivo2 = True
            My.Forms.Caixa.Text = My.Forms.Caixa.Text + "  ** SAT2 ** "
        End If

        Me.Close()

    End Sub

    Private Sub SelecionarSAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboSelecionarSAT.Text = "SAT1"
    End Sub
End Class
