<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TelaRecebimento
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGridViewTelaRecebimento = New System.Windows.Forms.DataGridView()
        Me.colForma = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colValor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.DataGridViewTelaRecebimento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewTelaRecebimento
        '
        Me.DataGridViewTelaRecebimento.AllowUserToAddRows = False
        Me.DataGridViewTelaRecebimento.AllowUserToDeleteRows = False
        Me.DataGridViewTelaRecebimento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewTelaRecebimento.BackgroundColor = System.Drawing.Color.LightGray
        Me.DataGridViewTelaRecebimento.ColumnHeadersVisible = False
        Me.DataGridViewTelaRecebimento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colForma, Me.colValor})
        Me.DataGridViewTelaRecebimento.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.DataGridViewTelaRecebimento.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewTelaRecebimento.Name = "DataGridViewTelaRecebimento"
        Me.DataGridViewTelaRecebimento.RowHeadersVisible = False
        Me.DataGridViewTelaRecebimento.RowTemplate.Height = 30
        Me.DataGridViewTelaRecebimento.Size = New System.Drawing.Size(364, 250)
        Me.DataGridViewTelaRecebimento.TabIndex = 0
        '
        'colForma
        '
        Me.colForma.HeaderText = "Forma Pagamento"
        Me.colForma.Name = "colForma"
        Me.colForma.ReadOnly = True
        '
        'colValor
        '
        Me.colValor.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colValor.HeaderText = "Valor"
        Me.colValor.Name = "colValor"
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotal.Location = New System.Drawing.Point(201, 252)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(74, 36)
        Me.lblTotal.TabIndex = 1
        Me.lblTotal.Text = "0,00"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(91, 258)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "TOTAL:"
        '
        'TelaRecebimento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(364, 292)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.DataGridViewTelaRecebimento)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TelaRecebimento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RECEBIMENTO"
        CType(Me.DataGridViewTelaRecebimento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataGridViewTelaRecebimento As System.Windows.Forms.DataGridView
    Friend WithEvents colForma As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colValor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
