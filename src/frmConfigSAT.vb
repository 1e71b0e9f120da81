''' <summary>
''' Lists every key named in Chaves as a row (section, key, trimmed value from Fu_le_Meuini) and
''' writes all rows back to ArquivoIni with WritePrivateProfileString on Save. Chaves is split on
''' ";" into sections, then on ":" and "," into keys, so showing another key only means adding it to
''' that string. EndEdit commits a cell still being edited before the rows are written, and an empty
''' cell is written as "". Cancel closes without writing.
''' </summary>
Public Class frmConfigSAT

    ' The [SAT] and [SAT2] keys of estoque.ini that the program reads.
    Private Const Chaves As String = "SAT:Ativo,ModuloSAT,ModoSAT,Versao,CNPJ,InscricaoEstadual,InscricaoMunicipal,signAC,SerialSAT,SenhaSAT," &
        "ImpAutomaticaSAT,PerguntarImprimir,VisualizaCupomSAT,ImprimirNumeroDoPedido,MensagemFixa,Msg1,Msg2,Msg3,Msg4,Msg5," &
        "LogoMarcaCFe,Pathcfe,EmailContabilidade,AtualizarLancamentoItensNota,DataEnvioXML;" &
        "SAT2:Ativo,ModoSat,Versao,CNPJ,InscricaoEstadual,InscricaoMunicipal,signAC,SerialSAT,ImprimirNumeroDoPedido,MensagemFixa"

    Private Sub frmConfigSAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dgvConfig.Rows.Clear()
        For Each Seção As String In Chaves.Split(";"c)
            For Each Chave As String In Seção.Split(":"c)(1).Split(","c)
                dgvConfig.Rows.Add(Seção.Split(":"c)(0), Chave, Fu_le_Meuini(Seção.Split(":"c)(0), Chave, 500).Trim)
            Next
        Next
    End Sub

    Private Sub cmdSalvar_Click(sender As Object, e As EventArgs) Handles cmdSalvar.Click
        dgvConfig.EndEdit()
        For Each Linha As DataGridViewRow In dgvConfig.Rows
            WritePrivateProfileString(Linha.Cells(0).Value, Linha.Cells(1).Value, "" & Linha.Cells(2).Value, ArquivoIni)
        Next
        MsgBox("Configuração SAT gravada.", MsgBoxStyle.Information)
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

End Class
