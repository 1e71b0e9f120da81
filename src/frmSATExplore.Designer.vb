<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSATExplore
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
        Me.dgvEmitidos = New System.Windows.Forms.DataGridView()
        Me.cmdConfigSAT = New System.Windows.Forms.Button()
        Me.cmdFechar = New System.Windows.Forms.Button()
        CType(Me.dgvEmitidos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEmitidos
        '
        Me.dgvEmitidos.AllowUserToAddRows = False
        Me.dgvEmitidos.AllowUserToDeleteRows = False
        Me.dgvEmitidos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvEmitidos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvEmitidos.Location = New System.Drawing.Point(12, 12)
        Me.dgvEmitidos.Name = "dgvEmitidos"
        Me.dgvEmitidos.ReadOnly = True
        Me.dgvEmitidos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEmitidos.Size = New System.Drawing.Size(560, 340)
        Me.dgvEmitidos.TabIndex = 0
        '
        'cmdConfigSAT
        '
        Me.cmdConfigSAT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdConfigSAT.Location = New System.Drawing.Point(12, 362)
        Me.cmdConfigSAT.Name = "cmdConfigSAT"
        Me.cmdConfigSAT.Size = New System.Drawing.Size(130, 30)
        Me.cmdConfigSAT.TabIndex = 1
        Me.cmdConfigSAT.Text = "&Configurar SAT"
        '
        'cmdFechar
        '
        Me.cmdFechar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFechar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdFechar.Location = New System.Drawing.Point(472, 362)
        Me.cmdFechar.Name = "cmdFechar"
        Me.cmdFechar.Size = New System.Drawing.Size(100, 30)
        Me.cmdFechar.TabIndex = 2
        Me.cmdFechar.Text = "&Fechar"
        '
        'frmSATExplore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdFechar
        Me.ClientSize = New System.Drawing.Size(584, 404)
        Me.Controls.Add(Me.dgvEmitidos)
        Me.Controls.Add(Me.cmdConfigSAT)
        Me.Controls.Add(Me.cmdFechar)
        Me.Name = "frmSATExplore"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Emitidos"
        CType(Me.dgvEmitidos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvEmitidos As System.Windows.Forms.DataGridView
    Friend WithEvents cmdConfigSAT As System.Windows.Forms.Button
    Friend WithEvents cmdFechar As System.Windows.Forms.Button
End Class
