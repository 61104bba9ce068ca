<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderReports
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
        Me.cboOrderToDisplay = New System.Windows.Forms.ComboBox()
        Me.btnShowItemsOnReport = New System.Windows.Forms.Button()
        Me.btnPackingSlip = New System.Windows.Forms.Button()
        Me.cboPackingSlip = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(225, 206)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(100, 41)
        Me.btnExit.TabIndex = 0
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'cboOrderToDisplay
        '
        Me.cboOrderToDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrderToDisplay.FormattingEnabled = True
        Me.cboOrderToDisplay.Location = New System.Drawing.Point(12, 40)
        Me.cboOrderToDisplay.Name = "cboOrderToDisplay"
        Me.cboOrderToDisplay.Size = New System.Drawing.Size(529, 21)
        Me.cboOrderToDisplay.TabIndex = 1
        '
        'btnShowItemsOnReport
        '
        Me.btnShowItemsOnReport.Location = New System.Drawing.Point(13, 149)
        Me.btnShowItemsOnReport.Name = "btnShowItemsOnReport"
        Me.btnShowItemsOnReport.Size = New System.Drawing.Size(100, 41)
        Me.btnShowItemsOnReport.TabIndex = 2
        Me.btnShowItemsOnReport.Text = "Show Items On Order"
        Me.btnShowItemsOnReport.UseVisualStyleBackColor = True
        '
        'btnPackingSlip
        '
        Me.btnPackingSlip.Location = New System.Drawing.Point(442, 149)
        Me.btnPackingSlip.Name = "btnPackingSlip"
        Me.btnPackingSlip.Size = New System.Drawing.Size(100, 41)
        Me.btnPackingSlip.TabIndex = 4
        Me.btnPackingSlip.Text = "Packing Slip"
        Me.btnPackingSlip.UseVisualStyleBackColor = True
        '
        'cboPackingSlip
        '
        Me.cboPackingSlip.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPackingSlip.FormattingEnabled = True
        Me.cboPackingSlip.Location = New System.Drawing.Point(12, 98)
        Me.cboPackingSlip.Name = "cboPackingSlip"
        Me.cboPackingSlip.Size = New System.Drawing.Size(529, 21)
        Me.cboPackingSlip.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Order:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Shipment:"
        '
        'frmOrderReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 254)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnPackingSlip)
        Me.Controls.Add(Me.cboPackingSlip)
        Me.Controls.Add(Me.btnShowItemsOnReport)
        Me.Controls.Add(Me.cboOrderToDisplay)
        Me.Controls.Add(Me.btnExit)
        Me.Name = "frmOrderReports"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Order Reports"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnExit As Button
    Friend WithEvents cboOrderToDisplay As ComboBox
    Friend WithEvents btnShowItemsOnReport As Button
    Friend WithEvents btnPackingSlip As Button
    Friend WithEvents cboPackingSlip As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
End Class
