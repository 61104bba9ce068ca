<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportItem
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtItemNum = New System.Windows.Forms.TextBox()
        Me.txtItemName = New System.Windows.Forms.TextBox()
        Me.txtNewCost = New System.Windows.Forms.TextBox()
        Me.txtUsedCost = New System.Windows.Forms.TextBox()
        Me.txtNewInStock = New System.Windows.Forms.TextBox()
        Me.txtUsedInStock = New System.Windows.Forms.TextBox()
        Me.cboDeptID = New System.Windows.Forms.ComboBox()
        Me.txtCatID = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkTax1 = New System.Windows.Forms.CheckBox()
        Me.chkTax2 = New System.Windows.Forms.CheckBox()
        Me.chkTax3 = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Item Number"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Item Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Department ID"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 126)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Category ID"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 165)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "New Cost"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 204)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Used Cost"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 243)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "New In Stock"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 282)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(75, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Used In Stock"
        '
        'txtItemNum
        '
        Me.txtItemNum.Location = New System.Drawing.Point(165, 9)
        Me.txtItemNum.Name = "txtItemNum"
        Me.txtItemNum.Size = New System.Drawing.Size(235, 20)
        Me.txtItemNum.TabIndex = 8
        '
        'txtItemName
        '
        Me.txtItemName.Location = New System.Drawing.Point(165, 47)
        Me.txtItemName.Name = "txtItemName"
        Me.txtItemName.Size = New System.Drawing.Size(235, 20)
        Me.txtItemName.TabIndex = 9
        '
        'txtNewCost
        '
        Me.txtNewCost.Location = New System.Drawing.Point(165, 162)
        Me.txtNewCost.Name = "txtNewCost"
        Me.txtNewCost.Size = New System.Drawing.Size(235, 20)
        Me.txtNewCost.TabIndex = 10
        '
        'txtUsedCost
        '
        Me.txtUsedCost.Location = New System.Drawing.Point(165, 200)
        Me.txtUsedCost.Name = "txtUsedCost"
        Me.txtUsedCost.Size = New System.Drawing.Size(235, 20)
        Me.txtUsedCost.TabIndex = 11
        '
        'txtNewInStock
        '
        Me.txtNewInStock.Location = New System.Drawing.Point(165, 238)
        Me.txtNewInStock.Name = "txtNewInStock"
        Me.txtNewInStock.Size = New System.Drawing.Size(235, 20)
        Me.txtNewInStock.TabIndex = 12
        '
        'txtUsedInStock
        '
        Me.txtUsedInStock.Location = New System.Drawing.Point(165, 276)
        Me.txtUsedInStock.Name = "txtUsedInStock"
        Me.txtUsedInStock.Size = New System.Drawing.Size(235, 20)
        Me.txtUsedInStock.TabIndex = 13
        '
        'cboDeptID
        '
        Me.cboDeptID.FormattingEnabled = True
        Me.cboDeptID.Location = New System.Drawing.Point(165, 85)
        Me.cboDeptID.Name = "cboDeptID"
        Me.cboDeptID.Size = New System.Drawing.Size(235, 21)
        Me.cboDeptID.TabIndex = 14
        '
        'txtCatID
        '
        Me.txtCatID.Location = New System.Drawing.Point(165, 124)
        Me.txtCatID.Name = "txtCatID"
        Me.txtCatID.Size = New System.Drawing.Size(235, 20)
        Me.txtCatID.TabIndex = 15
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(15, 431)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(117, 45)
        Me.btnSave.TabIndex = 16
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(283, 431)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(117, 45)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkTax1
        '
        Me.chkTax1.AutoSize = True
        Me.chkTax1.Location = New System.Drawing.Point(15, 316)
        Me.chkTax1.Name = "chkTax1"
        Me.chkTax1.Size = New System.Drawing.Size(53, 17)
        Me.chkTax1.TabIndex = 18
        Me.chkTax1.Text = "Tax 1"
        Me.chkTax1.UseVisualStyleBackColor = True
        '
        'chkTax2
        '
        Me.chkTax2.AutoSize = True
        Me.chkTax2.Location = New System.Drawing.Point(15, 350)
        Me.chkTax2.Name = "chkTax2"
        Me.chkTax2.Size = New System.Drawing.Size(53, 17)
        Me.chkTax2.TabIndex = 19
        Me.chkTax2.Text = "Tax 2"
        Me.chkTax2.UseVisualStyleBackColor = True
        '
        'chkTax3
        '
        Me.chkTax3.AutoSize = True
        Me.chkTax3.Location = New System.Drawing.Point(15, 383)
        Me.chkTax3.Name = "chkTax3"
        Me.chkTax3.Size = New System.Drawing.Size(53, 17)
        Me.chkTax3.TabIndex = 20
        Me.chkTax3.Text = "Tax 3"
        Me.chkTax3.UseVisualStyleBackColor = True
        '
        'frmImportItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 488)
        Me.Controls.Add(Me.chkTax3)
        Me.Controls.Add(Me.chkTax2)
        Me.Controls.Add(Me.chkTax1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.txtCatID)
        Me.Controls.Add(Me.cboDeptID)
        Me.Controls.Add(Me.txtUsedInStock)
        Me.Controls.Add(Me.txtNewInStock)
        Me.Controls.Add(Me.txtUsedCost)
        Me.Controls.Add(Me.txtNewCost)
        Me.Controls.Add(Me.txtItemName)
        Me.Controls.Add(Me.txtItemNum)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmImportItem"
        Me.Text = "Importing Item"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtItemNum As System.Windows.Forms.TextBox
    Friend WithEvents txtItemName As System.Windows.Forms.TextBox
    Friend WithEvents txtNewCost As System.Windows.Forms.TextBox
    Friend WithEvents txtUsedCost As System.Windows.Forms.TextBox
    Friend WithEvents txtNewInStock As System.Windows.Forms.TextBox
    Friend WithEvents txtUsedInStock As System.Windows.Forms.TextBox
    Friend WithEvents cboDeptID As System.Windows.Forms.ComboBox
    Friend WithEvents txtCatID As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkTax1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTax2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTax3 As System.Windows.Forms.CheckBox
End Class
