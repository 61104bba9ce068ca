<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportDisplay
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chtDisplay = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.cboDisplay = New System.Windows.Forms.ComboBox()
        Me.gbPeriod = New System.Windows.Forms.GroupBox()
        Me.rdoYear = New System.Windows.Forms.RadioButton()
        Me.rdoMonth = New System.Windows.Forms.RadioButton()
        Me.rdoWeek = New System.Windows.Forms.RadioButton()
        Me.rdoDay = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDisplay = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        CType(Me.chtDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPeriod.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.chtDisplay)
        Me.Panel1.Location = New System.Drawing.Point(191, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(784, 585)
        Me.Panel1.TabIndex = 0
        '
        'chtDisplay
        '
        ChartArea1.Name = "ChartArea1"
        Me.chtDisplay.ChartAreas.Add(ChartArea1)
        Me.chtDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.chtDisplay.Legends.Add(Legend1)
        Me.chtDisplay.Location = New System.Drawing.Point(0, 0)
        Me.chtDisplay.Name = "chtDisplay"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Series1.YValuesPerPoint = 2
        Me.chtDisplay.Series.Add(Series1)
        Me.chtDisplay.Size = New System.Drawing.Size(784, 585)
        Me.chtDisplay.TabIndex = 0
        Me.chtDisplay.Text = "Chart1"
        Me.chtDisplay.Visible = False
        '
        'cboDisplay
        '
        Me.cboDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDisplay.FormattingEnabled = True
        Me.cboDisplay.Items.AddRange(New Object() {"Sales", "Trades", "Customer Visits (Top 50)", "Gift Cards Issued"})
        Me.cboDisplay.Location = New System.Drawing.Point(3, 18)
        Me.cboDisplay.Name = "cboDisplay"
        Me.cboDisplay.Size = New System.Drawing.Size(182, 21)
        Me.cboDisplay.TabIndex = 1
        '
        'gbPeriod
        '
        Me.gbPeriod.Controls.Add(Me.rdoYear)
        Me.gbPeriod.Controls.Add(Me.rdoMonth)
        Me.gbPeriod.Controls.Add(Me.rdoWeek)
        Me.gbPeriod.Controls.Add(Me.rdoDay)
        Me.gbPeriod.Location = New System.Drawing.Point(3, 52)
        Me.gbPeriod.Name = "gbPeriod"
        Me.gbPeriod.Size = New System.Drawing.Size(181, 120)
        Me.gbPeriod.TabIndex = 2
        Me.gbPeriod.TabStop = False
        Me.gbPeriod.Text = "Period"
        '
        'rdoYear
        '
        Me.rdoYear.AutoSize = True
        Me.rdoYear.Location = New System.Drawing.Point(15, 91)
        Me.rdoYear.Name = "rdoYear"
        Me.rdoYear.Size = New System.Drawing.Size(47, 17)
        Me.rdoYear.TabIndex = 3
        Me.rdoYear.TabStop = True
        Me.rdoYear.Text = "Year"
        Me.rdoYear.UseVisualStyleBackColor = True
        '
        'rdoMonth
        '
        Me.rdoMonth.AutoSize = True
        Me.rdoMonth.Location = New System.Drawing.Point(15, 68)
        Me.rdoMonth.Name = "rdoMonth"
        Me.rdoMonth.Size = New System.Drawing.Size(55, 17)
        Me.rdoMonth.TabIndex = 2
        Me.rdoMonth.TabStop = True
        Me.rdoMonth.Text = "Month"
        Me.rdoMonth.UseVisualStyleBackColor = True
        '
        'rdoWeek
        '
        Me.rdoWeek.AutoSize = True
        Me.rdoWeek.Location = New System.Drawing.Point(15, 45)
        Me.rdoWeek.Name = "rdoWeek"
        Me.rdoWeek.Size = New System.Drawing.Size(54, 17)
        Me.rdoWeek.TabIndex = 1
        Me.rdoWeek.TabStop = True
        Me.rdoWeek.Text = "Week"
        Me.rdoWeek.UseVisualStyleBackColor = True
        '
        'rdoDay
        '
        Me.rdoDay.AutoSize = True
        Me.rdoDay.Checked = True
        Me.rdoDay.Location = New System.Drawing.Point(15, 22)
        Me.rdoDay.Name = "rdoDay"
        Me.rdoDay.Size = New System.Drawing.Size(44, 17)
        Me.rdoDay.TabIndex = 0
        Me.rdoDay.TabStop = True
        Me.rdoDay.Text = "Day"
        Me.rdoDay.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dtpEnd)
        Me.GroupBox1.Controls.Add(Me.dtpStart)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 174)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(180, 120)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Date Range"
        '
        'dtpEnd
        '
        Me.dtpEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.dtpEnd.Location = New System.Drawing.Point(12, 83)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(162, 18)
        Me.dtpEnd.TabIndex = 3
        '
        'dtpStart
        '
        Me.dtpStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.dtpStart.Location = New System.Drawing.Point(12, 43)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(162, 18)
        Me.dtpStart.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "To"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "From"
        '
        'btnDisplay
        '
        Me.btnDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDisplay.Location = New System.Drawing.Point(3, 545)
        Me.btnDisplay.Name = "btnDisplay"
        Me.btnDisplay.Size = New System.Drawing.Size(70, 44)
        Me.btnDisplay.TabIndex = 4
        Me.btnDisplay.Text = "Display"
        Me.btnDisplay.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(113, 545)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(70, 44)
        Me.btnExit.TabIndex = 5
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblFilter)
        Me.GroupBox2.Controls.Add(Me.txtFilter)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 301)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(179, 70)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Filter"
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(9, 24)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(39, 13)
        Me.lblFilter.TabIndex = 1
        Me.lblFilter.Text = "Label3"
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(10, 40)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(163, 20)
        Me.txtFilter.TabIndex = 0
        '
        'frmReportDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(976, 590)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnDisplay)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbPeriod)
        Me.Controls.Add(Me.cboDisplay)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmReportDisplay"
        Me.Text = "Data Viewer"
        Me.Panel1.ResumeLayout(False)
        CType(Me.chtDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPeriod.ResumeLayout(False)
        Me.gbPeriod.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chtDisplay As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents cboDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents gbPeriod As System.Windows.Forms.GroupBox
    Friend WithEvents rdoYear As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMonth As System.Windows.Forms.RadioButton
    Friend WithEvents rdoWeek As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDay As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnDisplay As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
End Class
