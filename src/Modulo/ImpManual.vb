Module mImpManual
    Public Classe_ImpManual As New ImpManual
End Module

Public Class ImpManual
    ' Emissão do CF-e sem a verificação do ACBr: com SAT ativo segue a mesma emissão do Caixa.
    ' comPedido: called from the SAT button's own flow, with the order loaded and checked.
    Sub Verifica_Metodo_Impressao_CFe(Optional comPedido As Boolean = False)
        ' From F11 the current row's order is not loaded yet: the SAT button loads, checks and issues it.
        If Not comPedido Then
            My.Forms.Caixa.cmdCFe.PerformClick()
            Exit Sub
        End If
        If Trim(mVariaveisConfig.SATEcfAtivo).ToUpper <> "S" Then
            MsgBox("Nenhum método de emissão de CF-e ativo. Verifique a configuração do SAT.", MsgBoxStyle.Information)
            Exit Sub
        End If
        If mVariaveisConfig.SATEcfAtivo2 Then
            My.Forms.Caixa.ImprimirSATACBR_2(UltimoPedido, ImpCpfCnpj)
        Else
            My.Forms.Caixa.ImprimirSATACBR(UltimoPedido, ImpCpfCnpj)
        End If
    End Sub
End Class
