<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEcommerceMenu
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
        Me.btnFulfillOrders = New System.Windows.Forms.Button()
        Me.btnOrderReports = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnFulfillAmazon = New System.Windows.Forms.Button()
        Me.btnAmazonReports = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnFulfillOrders
        '
        Me.btnFulfillOrders.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFulfillOrders.Location = New System.Drawing.Point(28, 44)
        Me.btnFulfillOrders.Name = "btnFulfillOrders"
        Me.btnFulfillOrders.Size = New System.Drawing.Size(129, 44)
        Me.btnFulfillOrders.TabIndex = 27
        Me.btnFulfillOrders.Text = "Fulfill Orders"
        Me.btnFulfillOrders.UseVisualStyleBackColor = True
        '
        'btnOrderReports
        '
        Me.btnOrderReports.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOrderReports.Location = New System.Drawing.Point(28, 94)
        Me.btnOrderReports.Name = "btnOrderReports"
        Me.btnOrderReports.Size = New System.Drawing.Size(129, 44)
        Me.btnOrderReports.TabIndex = 26
        Me.btnOrderReports.Text = "Order Reports"
        Me.btnOrderReports.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnFulfillOrders)
        Me.Panel1.Controls.Add(Me.btnOrderReports)
        Me.Panel1.Location = New System.Drawing.Point(229, 47)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(185, 147)
        Me.Panel1.TabIndex = 28
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(30, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 20)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Big Commerce"
        '
        'Panel2
        '
        Me.Panel2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.btnFulfillAmazon)
        Me.Panel2.Controls.Add(Me.btnAmazonReports)
        Me.Panel2.Location = New System.Drawing.Point(29, 47)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(185, 147)
        Me.Panel2.TabIndex = 29
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(55, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 20)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Amazon"
        '
        'btnFulfillAmazon
        '
        Me.btnFulfillAmazon.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFulfillAmazon.Location = New System.Drawing.Point(28, 44)
        Me.btnFulfillAmazon.Name = "btnFulfillAmazon"
        Me.btnFulfillAmazon.Size = New System.Drawing.Size(129, 44)
        Me.btnFulfillAmazon.TabIndex = 27
        Me.btnFulfillAmazon.Text = "Fulfill Orders"
        Me.btnFulfillAmazon.UseVisualStyleBackColor = True
        '
        'btnAmazonReports
        '
        Me.btnAmazonReports.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAmazonReports.Location = New System.Drawing.Point(28, 94)
        Me.btnAmazonReports.Name = "btnAmazonReports"
        Me.btnAmazonReports.Size = New System.Drawing.Size(129, 44)
        Me.btnAmazonReports.TabIndex = 26
        Me.btnAmazonReports.Text = "Order Reports"
        Me.btnAmazonReports.UseVisualStyleBackColor = True
        '
        'frmEcommerceMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(442, 236)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmEcommerceMenu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ecommerce Menu"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnFulfillOrders As Button
    Friend WithEvents btnOrderReports As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents btnFulfillAmazon As Button
    Friend WithEvents btnAmazonReports As Button
End Class
