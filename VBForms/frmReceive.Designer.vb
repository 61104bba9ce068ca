<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReceive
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
        Me.lblTransfer = New System.Windows.Forms.Label()
        Me.cboTransfers = New System.Windows.Forms.ComboBox()
        Me.grdItems = New System.Windows.Forms.DataGridView()
        Me.btnReceive = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        CType(Me.grdItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.lblTransfer.Location = New System.Drawing.Point(12, 15)
        Me.lblTransfer.Name = "lblTransfer"
        Me.lblTransfer.Size = New System.Drawing.Size(60, 20)
        Me.lblTransfer.Text = "Transfer:"
        Me.cboTransfers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTransfers.Location = New System.Drawing.Point(75, 12)
        Me.cboTransfers.Name = "cboTransfers"
        Me.cboTransfers.Size = New System.Drawing.Size(497, 21)
        Me.cboTransfers.TabIndex = 0
        Me.grdItems.AllowUserToAddRows = False
        Me.grdItems.AllowUserToDeleteRows = False
        Me.grdItems.ReadOnly = True
        Me.grdItems.Location = New System.Drawing.Point(12, 45)
        Me.grdItems.Name = "grdItems"
        Me.grdItems.Size = New System.Drawing.Size(560, 260)
        Me.grdItems.TabIndex = 1
        Me.btnReceive.Location = New System.Drawing.Point(308, 315)
        Me.btnReceive.Name = "btnReceive"
        Me.btnReceive.Size = New System.Drawing.Size(129, 35)
        Me.btnReceive.TabIndex = 2
        Me.btnReceive.Text = "Receive Transfer"
        Me.btnReceive.UseVisualStyleBackColor = True
        Me.btnExit.Location = New System.Drawing.Point(443, 315)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(129, 35)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 362)
        Me.Controls.Add(Me.lblTransfer)
        Me.Controls.Add(Me.cboTransfers)
        Me.Controls.Add(Me.grdItems)
        Me.Controls.Add(Me.btnReceive)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmReceive"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Receive Store Transfer"
        CType(Me.grdItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTransfer As Label
    Friend WithEvents cboTransfers As ComboBox
    Friend WithEvents grdItems As DataGridView
    Friend WithEvents btnReceive As Button
    Friend WithEvents btnExit As Button
End Class
