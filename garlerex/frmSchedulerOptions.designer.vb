<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSchedulerOptions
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
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cboDayOfWeek = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSunStart = New System.Windows.Forms.TextBox()
        Me.txtSunClose = New System.Windows.Forms.TextBox()
        Me.txtMonStart = New System.Windows.Forms.TextBox()
        Me.txtMonClose = New System.Windows.Forms.TextBox()
        Me.txtTueStart = New System.Windows.Forms.TextBox()
        Me.txtWedStart = New System.Windows.Forms.TextBox()
        Me.txtThuStart = New System.Windows.Forms.TextBox()
        Me.txtFriStart = New System.Windows.Forms.TextBox()
        Me.txtSatStart = New System.Windows.Forms.TextBox()
        Me.txtTueClose = New System.Windows.Forms.TextBox()
        Me.txtWedClose = New System.Windows.Forms.TextBox()
        Me.txtThuClose = New System.Windows.Forms.TextBox()
        Me.txtFriClose = New System.Windows.Forms.TextBox()
        Me.txtSatClose = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(9, 284)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(111, 41)
        Me.btnSave.TabIndex = 15
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.Location = New System.Drawing.Point(225, 284)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(111, 41)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cboDayOfWeek
        '
        Me.cboDayOfWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDayOfWeek.FormattingEnabled = True
        Me.cboDayOfWeek.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"})
        Me.cboDayOfWeek.Location = New System.Drawing.Point(12, 35)
        Me.cboDayOfWeek.Name = "cboDayOfWeek"
        Me.cboDayOfWeek.Size = New System.Drawing.Size(141, 21)
        Me.cboDayOfWeek.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Week Starts On:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Hours of Operation:"
        '
        'txtSunStart
        '
        Me.txtSunStart.Location = New System.Drawing.Point(99, 101)
        Me.txtSunStart.Name = "txtSunStart"
        Me.txtSunStart.Size = New System.Drawing.Size(91, 20)
        Me.txtSunStart.TabIndex = 1
        Me.txtSunStart.Text = "12:00 AM"
        '
        'txtSunClose
        '
        Me.txtSunClose.Location = New System.Drawing.Point(224, 101)
        Me.txtSunClose.Name = "txtSunClose"
        Me.txtSunClose.Size = New System.Drawing.Size(91, 20)
        Me.txtSunClose.TabIndex = 2
        Me.txtSunClose.Text = "11:59 PM"
        '
        'txtMonStart
        '
        Me.txtMonStart.Location = New System.Drawing.Point(99, 127)
        Me.txtMonStart.Name = "txtMonStart"
        Me.txtMonStart.Size = New System.Drawing.Size(91, 20)
        Me.txtMonStart.TabIndex = 3
        Me.txtMonStart.Text = "12:00 AM"
        '
        'txtMonClose
        '
        Me.txtMonClose.Location = New System.Drawing.Point(225, 127)
        Me.txtMonClose.Name = "txtMonClose"
        Me.txtMonClose.Size = New System.Drawing.Size(91, 20)
        Me.txtMonClose.TabIndex = 4
        Me.txtMonClose.Text = "11:59 PM"
        '
        'txtTueStart
        '
        Me.txtTueStart.Location = New System.Drawing.Point(99, 153)
        Me.txtTueStart.Name = "txtTueStart"
        Me.txtTueStart.Size = New System.Drawing.Size(91, 20)
        Me.txtTueStart.TabIndex = 5
        Me.txtTueStart.Text = "12:00 AM"
        '
        'txtWedStart
        '
        Me.txtWedStart.Location = New System.Drawing.Point(99, 179)
        Me.txtWedStart.Name = "txtWedStart"
        Me.txtWedStart.Size = New System.Drawing.Size(91, 20)
        Me.txtWedStart.TabIndex = 7
        Me.txtWedStart.Text = "12:00 AM"
        '
        'txtThuStart
        '
        Me.txtThuStart.Location = New System.Drawing.Point(99, 205)
        Me.txtThuStart.Name = "txtThuStart"
        Me.txtThuStart.Size = New System.Drawing.Size(91, 20)
        Me.txtThuStart.TabIndex = 9
        Me.txtThuStart.Text = "12:00 AM"
        '
        'txtFriStart
        '
        Me.txtFriStart.Location = New System.Drawing.Point(99, 231)
        Me.txtFriStart.Name = "txtFriStart"
        Me.txtFriStart.Size = New System.Drawing.Size(91, 20)
        Me.txtFriStart.TabIndex = 11
        Me.txtFriStart.Text = "12:00 AM"
        '
        'txtSatStart
        '
        Me.txtSatStart.Location = New System.Drawing.Point(99, 257)
        Me.txtSatStart.Name = "txtSatStart"
        Me.txtSatStart.Size = New System.Drawing.Size(91, 20)
        Me.txtSatStart.TabIndex = 13
        Me.txtSatStart.Text = "12:00 AM"
        '
        'txtTueClose
        '
        Me.txtTueClose.Location = New System.Drawing.Point(225, 153)
        Me.txtTueClose.Name = "txtTueClose"
        Me.txtTueClose.Size = New System.Drawing.Size(91, 20)
        Me.txtTueClose.TabIndex = 6
        Me.txtTueClose.Text = "11:59 PM"
        '
        'txtWedClose
        '
        Me.txtWedClose.Location = New System.Drawing.Point(225, 179)
        Me.txtWedClose.Name = "txtWedClose"
        Me.txtWedClose.Size = New System.Drawing.Size(91, 20)
        Me.txtWedClose.TabIndex = 8
        Me.txtWedClose.Text = "11:59 PM"
        '
        'txtThuClose
        '
        Me.txtThuClose.Location = New System.Drawing.Point(225, 205)
        Me.txtThuClose.Name = "txtThuClose"
        Me.txtThuClose.Size = New System.Drawing.Size(91, 20)
        Me.txtThuClose.TabIndex = 10
        Me.txtThuClose.Text = "11:59 PM"
        '
        'txtFriClose
        '
        Me.txtFriClose.Location = New System.Drawing.Point(225, 231)
        Me.txtFriClose.Name = "txtFriClose"
        Me.txtFriClose.Size = New System.Drawing.Size(91, 20)
        Me.txtFriClose.TabIndex = 12
        Me.txtFriClose.Text = "11:59 PM"
        '
        'txtSatClose
        '
        Me.txtSatClose.Location = New System.Drawing.Point(224, 257)
        Me.txtSatClose.Name = "txtSatClose"
        Me.txtSatClose.Size = New System.Drawing.Size(91, 20)
        Me.txtSatClose.TabIndex = 14
        Me.txtSatClose.Text = "11:59 PM"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 101)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Sunday"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 257)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Saturday"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 231)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Friday"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 205)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Thursday"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 179)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Wednesday"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 153)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 13)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Tuesday"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 127)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Monday"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(202, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(10, 13)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "-"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(202, 130)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(10, 13)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "-"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(202, 160)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(10, 13)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "-"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(202, 182)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(10, 13)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "-"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(202, 208)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(10, 13)
        Me.Label14.TabIndex = 30
        Me.Label14.Text = "-"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(202, 234)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(10, 13)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "-"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(202, 260)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(10, 13)
        Me.Label16.TabIndex = 32
        Me.Label16.Text = "-"
        '
        'frmSchedulerOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(348, 333)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtSatClose)
        Me.Controls.Add(Me.txtFriClose)
        Me.Controls.Add(Me.txtThuClose)
        Me.Controls.Add(Me.txtWedClose)
        Me.Controls.Add(Me.txtTueClose)
        Me.Controls.Add(Me.txtSatStart)
        Me.Controls.Add(Me.txtFriStart)
        Me.Controls.Add(Me.txtThuStart)
        Me.Controls.Add(Me.txtWedStart)
        Me.Controls.Add(Me.txtTueStart)
        Me.Controls.Add(Me.txtMonClose)
        Me.Controls.Add(Me.txtMonStart)
        Me.Controls.Add(Me.txtSunClose)
        Me.Controls.Add(Me.txtSunStart)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboDayOfWeek)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(364, 371)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(364, 371)
        Me.Name = "frmSchedulerOptions"
        Me.Text = "Scheduler Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub

    Friend WithEvents btnSave As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents cboDayOfWeek As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtSunStart As TextBox
    Friend WithEvents txtSunClose As TextBox
    Friend WithEvents txtMonStart As TextBox
    Friend WithEvents txtMonClose As TextBox
    Friend WithEvents txtTueStart As TextBox
    Friend WithEvents txtWedStart As TextBox
    Friend WithEvents txtThuStart As TextBox
    Friend WithEvents txtFriStart As TextBox
    Friend WithEvents txtSatStart As TextBox
    Friend WithEvents txtTueClose As TextBox
    Friend WithEvents txtWedClose As TextBox
    Friend WithEvents txtThuClose As TextBox
    Friend WithEvents txtFriClose As TextBox
    Friend WithEvents txtSatClose As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
End Class
