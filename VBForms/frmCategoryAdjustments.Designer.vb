<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCategoryAdjustments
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
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.dgvExclusions = New System.Windows.Forms.DataGridView()
        Me.CatID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Update = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PricePercent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TradePercent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvExclusions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(382, 530)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(123, 45)
        Me.btnExit.TabIndex = 8
        Me.btnExit.Text = "Exit Without Saving"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 530)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(123, 45)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'dgvExclusions
        '
        Me.dgvExclusions.AllowUserToAddRows = False
        Me.dgvExclusions.AllowUserToDeleteRows = False
        Me.dgvExclusions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvExclusions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CatID, Me.Update, Me.PricePercent, Me.TradePercent})
        Me.dgvExclusions.Location = New System.Drawing.Point(11, 12)
        Me.dgvExclusions.Name = "dgvExclusions"
        Me.dgvExclusions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvExclusions.Size = New System.Drawing.Size(495, 503)
        Me.dgvExclusions.TabIndex = 10
        '
        'CatID
        '
        Me.CatID.HeaderText = "Category ID"
        Me.CatID.Name = "CatID"
        Me.CatID.ReadOnly = True
        Me.CatID.Width = 125
        '
        'Update
        '
        Me.Update.HeaderText = "Update"
        Me.Update.Name = "Update"
        Me.Update.Width = 75
        '
        'PricePercent
        '
        Me.PricePercent.HeaderText = "Price Percentage"
        Me.PricePercent.Name = "PricePercent"
        Me.PricePercent.Width = 125
        '
        'TradePercent
        '
        Me.TradePercent.HeaderText = "Trade Percentage"
        Me.TradePercent.Name = "TradePercent"
        Me.TradePercent.Width = 125
        '
        'frmCategoryAdjustments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(517, 587)
        Me.ControlBox = False
        Me.Controls.Add(Me.dgvExclusions)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmCategoryAdjustments"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Category Settings"
        CType(Me.dgvExclusions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents CatAdjustmentBindingSource As BindingSource
    Friend WithEvents dgvExclusions As DataGridView
    Friend WithEvents CatID As DataGridViewTextBoxColumn
    Friend WithEvents Update As DataGridViewCheckBoxColumn
    Friend WithEvents PricePercent As DataGridViewTextBoxColumn
    Friend WithEvents TradePercent As DataGridViewTextBoxColumn
End Class
