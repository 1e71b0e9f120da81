Partial Class Caixa
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmdSATCFe As Button
    Friend WithEvents BtnReceber As Button
    Friend WithEvents BtnAtualizar As Button
    Friend WithEvents btnLançamentos As Button
    Friend WithEvents btnSair As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents LabelValorTotal As Label
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents dgvProdutos As DataGridView
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Labelrecebimento As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents BtnTodos As Button
    Friend WithEvents BtnDoDia As Button
    Friend WithEvents BtnBaixados As Button
    Friend WithEvents cbxSelecionaEmpresa As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents cmdSegundaVia As Button
    Friend WithEvents cmdAbreCaixa As Button
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents cmdCFe As Button
    Friend WithEvents cmdConfigCaixa As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmdRelatorios As Button
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents totrows As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents DataDoCaixa As DateTimePicker
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents LabelStatus As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
End Class
