Public Class frmConfigCaixa

    ' Load runs only when the form is shown, so the default instance can be created earlier
    ' (Utils sets gbSAT at start) without reading the settings. The loaders fill mVariaveisConfig
    ' first; the PreenchendoDadosAbas_ methods then copy those values onto the tabs.
    Private Sub frmConfigCaixa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim CarregaDados As New cCarregaDados
        CarregaDados.CarregaVariaveisCupomFiscal()
        CarregaDados.CarregaVariaveisCupomNaoFiscal()
        CarregaDados.SAT()
        CarregaDados.Geral()

        CarregaDados.PreenchendoDadosAbas_CFe()
        CarregaDados.PreenchendoDadosAbas_CupomNaoFiscal()
        CarregaDados.PreenchendoDadosAbas_SAT()
        CarregaDados.PreenchendoDadosAbas_Geral()
    End Sub

    Private Sub cmdGravar_Click(sender As Object, e As EventArgs) Handles cmdGravar.Click
        Dim GravaDados As New cGravaDados
        GravaDados.GravaDadosAbas_CupomFiscal()
        GravaDados.GravandoDadosAbas_CupomSimples()
        GravaDados.GravandoDadosAbas_SAT()
        GravaDados.GravandoDadosAbas_Geral()
        Me.Close()
    End Sub

End Class
