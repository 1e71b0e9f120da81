<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigSAT
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvConfig = New System.Windows.Forms.DataGridView()
        Me.colSeção = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colChave = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colValor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdSalvar = New System.Windows.Forms.Button()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        CType(Me.dgvConfig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvConfig
        '
        Me.dgvConfig.AllowUserToAddRows = False
        Me.dgvConfig.AllowUserToDeleteRows = False
        Me.dgvConfig.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvConfig.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSeção, Me.colChave, Me.colValor})
        Me.dgvConfig.Location = New System.Drawing.Point(12, 12)
        Me.dgvConfig.Name = "dgvConfig"
        Me.dgvConfig.RowHeadersVisible = False
        Me.dgvConfig.Size = New System.Drawing.Size(560, 400)
        Me.dgvConfig.TabIndex = 0
        '
        'colSeção
        '
        Me.colSeção.HeaderText = "Seção"
        Me.colSeção.Name = "colSeção"
        Me.colSeção.ReadOnly = True
        Me.colSeção.Width = 60
        '
        'colChave
        '
        Me.colChave.HeaderText = "Chave"
        Me.colChave.Name = "colChave"
        Me.colChave.ReadOnly = True
        Me.colChave.Width = 170
        '
        'colValor
        '
        Me.colValor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colValor.HeaderText = "Valor"
        Me.colValor.Name = "colValor"
        '
        'cmdSalvar
        '
        Me.cmdSalvar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSalvar.Location = New System.Drawing.Point(12, 422)
        Me.cmdSalvar.Name = "cmdSalvar"
        Me.cmdSalvar.Size = New System.Drawing.Size(100, 30)
        Me.cmdSalvar.TabIndex = 1
        Me.cmdSalvar.Text = "&Salvar"
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelar.Location = New System.Drawing.Point(472, 422)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(100, 30)
        Me.cmdCancelar.TabIndex = 2
        Me.cmdCancelar.Text = "&Cancelar"
        '
        'frmConfigSAT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancelar
        Me.ClientSize = New System.Drawing.Size(584, 464)
        Me.Controls.Add(Me.dgvConfig)
        Me.Controls.Add(Me.cmdSalvar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Name = "frmConfigSAT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração SAT"
        CType(Me.dgvConfig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvConfig As System.Windows.Forms.DataGridView
    Friend WithEvents colSeção As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colChave As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colValor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdSalvar As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
End Class
