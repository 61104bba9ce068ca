<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLookup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboTitle = New System.Windows.Forms.ComboBox()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.lblMan = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboDescription = New System.Windows.Forms.ComboBox()
        Me.cboManufacturer = New System.Windows.Forms.ComboBox()
        Me.cboBarcode = New System.Windows.Forms.ComboBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtManufacturer = New System.Windows.Forms.TextBox()
        Me.txtBarcode = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboDept = New System.Windows.Forms.ComboBox()
        Me.cboCat = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkActive = New System.Windows.Forms.CheckBox()
        Me.chkInStock = New System.Windows.Forms.CheckBox()
        Me.pnlInStock = New System.Windows.Forms.Panel()
        Me.rdoNew = New System.Windows.Forms.RadioButton()
        Me.rdoUsed = New System.Windows.Forms.RadioButton()
        Me.rdoEither = New System.Windows.Forms.RadioButton()
        Me.pnlInStock.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(79, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Title"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboTitle
        '
        Me.cboTitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTitle.Items.AddRange(New Object() {"Contains", "Starts With", "Equals"})
        Me.cboTitle.Location = New System.Drawing.Point(175, 53)
        Me.cboTitle.Name = "cboTitle"
        Me.cboTitle.Size = New System.Drawing.Size(136, 21)
        Me.cboTitle.TabIndex = 1
        '
        'lblDesc
        '
        Me.lblDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.Location = New System.Drawing.Point(34, 109)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(117, 24)
        Me.lblDesc.TabIndex = 3
        Me.lblDesc.Text = "Artist/Author"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMan
        '
        Me.lblMan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMan.Location = New System.Drawing.Point(52, 173)
        Me.lblMan.Name = "lblMan"
        Me.lblMan.Size = New System.Drawing.Size(99, 24)
        Me.lblMan.TabIndex = 6
        Me.lblMan.Text = "Label/Pub"
        Me.lblMan.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(31, 229)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 24)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Barcode"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboDescription
        '
        Me.cboDescription.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDescription.Items.AddRange(New Object() {"Contains", "Starts With", "Equals"})
        Me.cboDescription.Location = New System.Drawing.Point(175, 109)
        Me.cboDescription.Name = "cboDescription"
        Me.cboDescription.Size = New System.Drawing.Size(136, 21)
        Me.cboDescription.TabIndex = 4
        '
        'cboManufacturer
        '
        Me.cboManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboManufacturer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboManufacturer.Items.AddRange(New Object() {"Contains", "Starts With", "Equals"})
        Me.cboManufacturer.Location = New System.Drawing.Point(175, 165)
        Me.cboManufacturer.Name = "cboManufacturer"
        Me.cboManufacturer.Size = New System.Drawing.Size(136, 21)
        Me.cboManufacturer.TabIndex = 7
        '
        'cboBarcode
        '
        Me.cboBarcode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBarcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboBarcode.Items.AddRange(New Object() {"Contains", "Starts With", "Equals"})
        Me.cboBarcode.Location = New System.Drawing.Point(175, 221)
        Me.cboBarcode.Name = "cboBarcode"
        Me.cboBarcode.Size = New System.Drawing.Size(136, 21)
        Me.cboBarcode.TabIndex = 10
        '
        'txtTitle
        '
        Me.txtTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitle.Location = New System.Drawing.Point(335, 53)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(288, 20)
        Me.txtTitle.TabIndex = 2
        '
        'txtDescription
        '
        Me.txtDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.Location = New System.Drawing.Point(335, 109)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(288, 20)
        Me.txtDescription.TabIndex = 5
        '
        'txtManufacturer
        '
        Me.txtManufacturer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtManufacturer.Location = New System.Drawing.Point(335, 165)
        Me.txtManufacturer.Name = "txtManufacturer"
        Me.txtManufacturer.Size = New System.Drawing.Size(288, 20)
        Me.txtManufacturer.TabIndex = 8
        '
        'txtBarcode
        '
        Me.txtBarcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBarcode.Location = New System.Drawing.Point(335, 221)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(288, 20)
        Me.txtBarcode.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 286)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 24)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Department"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(23, 333)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 32)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Category"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboDept
        '
        Me.cboDept.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDept.Location = New System.Drawing.Point(335, 277)
        Me.cboDept.Name = "cboDept"
        Me.cboDept.Size = New System.Drawing.Size(288, 21)
        Me.cboDept.TabIndex = 13
        '
        'cboCat
        '
        Me.cboCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCat.Location = New System.Drawing.Point(335, 333)
        Me.cboCat.Name = "cboCat"
        Me.cboCat.Size = New System.Drawing.Size(288, 21)
        Me.cboCat.TabIndex = 15
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.White
        Me.btnOK.Location = New System.Drawing.Point(55, 522)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(112, 40)
        Me.btnOK.TabIndex = 18
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(511, 522)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 40)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'chkActive
        '
        Me.chkActive.AutoSize = True
        Me.chkActive.Location = New System.Drawing.Point(271, 399)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(108, 17)
        Me.chkActive.TabIndex = 21
        Me.chkActive.Text = "Only Active Items"
        Me.chkActive.UseVisualStyleBackColor = True
        '
        'chkInStock
        '
        Me.chkInStock.AutoSize = True
        Me.chkInStock.Location = New System.Drawing.Point(100, 399)
        Me.chkInStock.Name = "chkInStock"
        Me.chkInStock.Size = New System.Drawing.Size(118, 17)
        Me.chkInStock.TabIndex = 22
        Me.chkInStock.Text = "Only In-Stock Items"
        Me.chkInStock.UseVisualStyleBackColor = True
        '
        'pnlInStock
        '
        Me.pnlInStock.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlInStock.Controls.Add(Me.rdoEither)
        Me.pnlInStock.Controls.Add(Me.rdoUsed)
        Me.pnlInStock.Controls.Add(Me.rdoNew)
        Me.pnlInStock.Enabled = False
        Me.pnlInStock.Location = New System.Drawing.Point(127, 422)
        Me.pnlInStock.Name = "pnlInStock"
        Me.pnlInStock.Size = New System.Drawing.Size(91, 73)
        Me.pnlInStock.TabIndex = 23
        '
        'rdoNew
        '
        Me.rdoNew.AutoSize = True
        Me.rdoNew.Location = New System.Drawing.Point(15, 3)
        Me.rdoNew.Name = "rdoNew"
        Me.rdoNew.Size = New System.Drawing.Size(47, 17)
        Me.rdoNew.TabIndex = 0
        Me.rdoNew.Text = "New"
        Me.rdoNew.UseVisualStyleBackColor = True
        '
        'rdoUsed
        '
        Me.rdoUsed.AutoSize = True
        Me.rdoUsed.Location = New System.Drawing.Point(15, 26)
        Me.rdoUsed.Name = "rdoUsed"
        Me.rdoUsed.Size = New System.Drawing.Size(50, 17)
        Me.rdoUsed.TabIndex = 1
        Me.rdoUsed.Text = "Used"
        Me.rdoUsed.UseVisualStyleBackColor = True
        '
        'rdoEither
        '
        Me.rdoEither.AutoSize = True
        Me.rdoEither.Checked = True
        Me.rdoEither.Location = New System.Drawing.Point(15, 49)
        Me.rdoEither.Name = "rdoEither"
        Me.rdoEither.Size = New System.Drawing.Size(52, 17)
        Me.rdoEither.TabIndex = 2
        Me.rdoEither.TabStop = True
        Me.rdoEither.Text = "Either"
        Me.rdoEither.UseVisualStyleBackColor = True
        '
        'frmLookup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(682, 591)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlInStock)
        Me.Controls.Add(Me.chkInStock)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cboCat)
        Me.Controls.Add(Me.cboDept)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtBarcode)
        Me.Controls.Add(Me.txtManufacturer)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.cboBarcode)
        Me.Controls.Add(Me.cboManufacturer)
        Me.Controls.Add(Me.cboDescription)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblMan)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.cboTitle)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmLookup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lookup Items"
        Me.pnlInStock.ResumeLayout(False)
        Me.pnlInStock.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboTitle As System.Windows.Forms.ComboBox
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents lblMan As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboDescription As System.Windows.Forms.ComboBox
    Friend WithEvents cboManufacturer As System.Windows.Forms.ComboBox
    Friend WithEvents cboBarcode As System.Windows.Forms.ComboBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtManufacturer As System.Windows.Forms.TextBox
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboDept As System.Windows.Forms.ComboBox
    Friend WithEvents cboCat As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkInStock As System.Windows.Forms.CheckBox
    Friend WithEvents pnlInStock As System.Windows.Forms.Panel
    Friend WithEvents rdoEither As System.Windows.Forms.RadioButton
    Friend WithEvents rdoUsed As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNew As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
