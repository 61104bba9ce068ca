<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenerate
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
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.grdItems = New System.Windows.Forms.DataGridView()
        Me.btnAddItems = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.grdItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.lblFrom.Location = New System.Drawing.Point(12, 15)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(250, 20)
        Me.lblFrom.Text = "From store:"
        Me.lblTo.Location = New System.Drawing.Point(280, 15)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(70, 20)
        Me.lblTo.Text = "To store:"
        Me.txtTo.Location = New System.Drawing.Point(355, 12)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(120, 20)
        Me.txtTo.TabIndex = 0
        Me.grdItems.AllowUserToAddRows = False
        Me.grdItems.AllowUserToDeleteRows = False
        Me.grdItems.ReadOnly = True
        Me.grdItems.ColumnCount = 5
        Me.grdItems.Columns(0).Name = "ItemID"
        Me.grdItems.Columns(1).Name = "New Qty"
        Me.grdItems.Columns(2).Name = "Used Qty"
        Me.grdItems.Columns(3).Name = "New Cost"
        Me.grdItems.Columns(4).Name = "Used Cost"
        Me.grdItems.Location = New System.Drawing.Point(12, 45)
        Me.grdItems.Name = "grdItems"
        Me.grdItems.Size = New System.Drawing.Size(560, 260)
        Me.grdItems.TabIndex = 1
        Me.btnAddItems.Location = New System.Drawing.Point(12, 315)
        Me.btnAddItems.Name = "btnAddItems"
        Me.btnAddItems.Size = New System.Drawing.Size(129, 35)
        Me.btnAddItems.TabIndex = 2
        Me.btnAddItems.Text = "Add Items"
        Me.btnAddItems.UseVisualStyleBackColor = True
        Me.btnSend.Location = New System.Drawing.Point(308, 315)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(129, 35)
        Me.btnSend.TabIndex = 3
        Me.btnSend.Text = "Send Transfer"
        Me.btnSend.UseVisualStyleBackColor = True
        Me.btnCancel.Location = New System.Drawing.Point(443, 315)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(129, 35)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 362)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.grdItems)
        Me.Controls.Add(Me.btnAddItems)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmGenerate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Send Store Transfer"
        CType(Me.grdItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFrom As Label
    Friend WithEvents lblTo As Label
    Friend WithEvents txtTo As TextBox
    Friend WithEvents grdItems As DataGridView
    Friend WithEvents btnAddItems As Button
    Friend WithEvents btnSend As Button
    Friend WithEvents btnCancel As Button
End Class
