<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAddChange
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents rdoUsed As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNew As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCost As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtQuan As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.rdoUsed = New System.Windows.Forms.RadioButton()
        Me.rdoNew = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCost = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtQuan = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(179, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 40)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(41, 80)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 40)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        '
        'rdoUsed
        '
        Me.rdoUsed.AutoSize = True
        Me.rdoUsed.Location = New System.Drawing.Point(51, 40)
        Me.rdoUsed.Name = "rdoUsed"
        Me.rdoUsed.Size = New System.Drawing.Size(50, 17)
        Me.rdoUsed.TabIndex = 1
        Me.rdoUsed.Text = "Used"
        Me.rdoUsed.UseVisualStyleBackColor = True
        '
        'rdoNew
        '
        Me.rdoNew.AutoSize = True
        Me.rdoNew.Checked = True
        Me.rdoNew.Location = New System.Drawing.Point(51, 17)
        Me.rdoNew.Name = "rdoNew"
        Me.rdoNew.Size = New System.Drawing.Size(47, 17)
        Me.rdoNew.TabIndex = 0
        Me.rdoNew.TabStop = True
        Me.rdoNew.Text = "New"
        Me.rdoNew.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(139, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Quantity"
        '
        'txtCost
        '
        Me.txtCost.Enabled = False
        Me.txtCost.Location = New System.Drawing.Point(193, 39)
        Me.txtCost.Name = "txtCost"
        Me.txtCost.Size = New System.Drawing.Size(69, 20)
        Me.txtCost.TabIndex = 5
        Me.txtCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(139, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Cost"
        '
        'txtQuan
        '
        Me.txtQuan.Location = New System.Drawing.Point(193, 16)
        Me.txtQuan.Name = "txtQuan"
        Me.txtQuan.Size = New System.Drawing.Size(69, 20)
        Me.txtQuan.TabIndex = 4
        Me.txtQuan.Text = "1"
        Me.txtQuan.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmAddChange
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(310, 131)
        Me.ControlBox = False
        Me.Controls.Add(Me.rdoUsed)
        Me.Controls.Add(Me.rdoNew)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCost)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtQuan)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddChange"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add to Transfer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
