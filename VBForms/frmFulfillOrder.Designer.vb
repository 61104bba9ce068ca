<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFulfillOrder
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblOrder = New System.Windows.Forms.Label()
        Me.cboOrders = New System.Windows.Forms.ComboBox()
        Me.lstShipments = New System.Windows.Forms.ListBox()
        Me.lblItemNum = New System.Windows.Forms.Label()
        Me.txtItemNum = New System.Windows.Forms.TextBox()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblOrder.Location = New System.Drawing.Point(12, 15)
        Me.lblOrder.Name = "lblOrder"
        Me.lblOrder.Size = New System.Drawing.Size(90, 20)
        Me.lblOrder.Text = "Order:"
        Me.cboOrders.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrders.Location = New System.Drawing.Point(105, 12)
        Me.cboOrders.Name = "cboOrders"
        Me.cboOrders.Size = New System.Drawing.Size(330, 21)
        Me.cboOrders.TabIndex = 0
        Me.lstShipments.Location = New System.Drawing.Point(12, 45)
        Me.lstShipments.Name = "lstShipments"
        Me.lstShipments.Size = New System.Drawing.Size(423, 120)
        Me.lstShipments.TabIndex = 1
        Me.lblItemNum.Location = New System.Drawing.Point(12, 183)
        Me.lblItemNum.Name = "lblItemNum"
        Me.lblItemNum.Size = New System.Drawing.Size(90, 20)
        Me.lblItemNum.Text = "Item number:"
        Me.txtItemNum.Location = New System.Drawing.Point(105, 180)
        Me.txtItemNum.Name = "txtItemNum"
        Me.txtItemNum.Size = New System.Drawing.Size(180, 20)
        Me.txtItemNum.TabIndex = 2
        Me.btnImport.Location = New System.Drawing.Point(295, 175)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(140, 30)
        Me.btnImport.TabIndex = 3
        Me.btnImport.Text = "Import Item"
        Me.btnImport.UseVisualStyleBackColor = True
        Me.btnExit.Location = New System.Drawing.Point(295, 220)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(140, 30)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(447, 262)
        Me.Controls.Add(Me.lblOrder)
        Me.Controls.Add(Me.cboOrders)
        Me.Controls.Add(Me.lstShipments)
        Me.Controls.Add(Me.lblItemNum)
        Me.Controls.Add(Me.txtItemNum)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmFulfillOrder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fulfill Orders"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblOrder As Label
    Friend WithEvents cboOrders As ComboBox
    Friend WithEvents lstShipments As ListBox
    Friend WithEvents lblItemNum As Label
    Friend WithEvents txtItemNum As TextBox
    Friend WithEvents btnImport As Button
    Friend WithEvents btnExit As Button
End Class
