<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDailySchedule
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
        Me.Schedule = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.FirstGrid = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ScheduleID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.cboCashiers = New System.Windows.Forms.ComboBox()
        Me.lblCashierID = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDateToView = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker()
        Me.dtpEndTime = New System.Windows.Forms.DateTimePicker()
        CType(Me.Schedule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FirstGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Schedule
        '
        ChartArea1.Name = "Default"
        Me.Schedule.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Schedule.Legends.Add(Legend1)
        Me.Schedule.Location = New System.Drawing.Point(268, 13)
        Me.Schedule.Name = "Schedule"
        Series1.ChartArea = "Default"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.RangeBar
        Series1.IsXValueIndexed = True
        Series1.Legend = "Legend1"
        Series1.Name = "Employees"
        Series1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.String
        Series1.YValuesPerPoint = 2
        Series1.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Time
        Me.Schedule.Series.Add(Series1)
        Me.Schedule.Size = New System.Drawing.Size(732, 490)
        Me.Schedule.TabIndex = 0
        Me.Schedule.Text = "Chart1"
        '
        'FirstGrid
        '
        Me.FirstGrid.AllowUserToAddRows = False
        Me.FirstGrid.AllowUserToDeleteRows = False
        Me.FirstGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FirstGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.StartTime, Me.EndTime, Me.ScheduleID})
        Me.FirstGrid.Location = New System.Drawing.Point(12, 49)
        Me.FirstGrid.Name = "FirstGrid"
        Me.FirstGrid.ReadOnly = True
        Me.FirstGrid.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.FirstGrid.RowHeadersVisible = False
        Me.FirstGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FirstGrid.Size = New System.Drawing.Size(250, 250)
        Me.FirstGrid.TabIndex = 1
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Width = 35
        '
        'StartTime
        '
        Me.StartTime.HeaderText = "Start Time"
        Me.StartTime.Name = "StartTime"
        Me.StartTime.ReadOnly = True
        Me.StartTime.Width = 106
        '
        'EndTime
        '
        Me.EndTime.HeaderText = "End Time"
        Me.EndTime.Name = "EndTime"
        Me.EndTime.ReadOnly = True
        Me.EndTime.Width = 106
        '
        'ScheduleID
        '
        Me.ScheduleID.HeaderText = "ScheduleID"
        Me.ScheduleID.Name = "ScheduleID"
        Me.ScheduleID.ReadOnly = True
        Me.ScheduleID.Visible = False
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(12, 307)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(76, 45)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(99, 307)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(76, 45)
        Me.btnEdit.TabIndex = 3
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(186, 307)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(76, 43)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'cboCashiers
        '
        Me.cboCashiers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCashiers.FormattingEnabled = True
        Me.cboCashiers.Location = New System.Drawing.Point(12, 390)
        Me.cboCashiers.Name = "cboCashiers"
        Me.cboCashiers.Size = New System.Drawing.Size(159, 21)
        Me.cboCashiers.TabIndex = 5
        '
        'lblCashierID
        '
        Me.lblCashierID.AutoSize = True
        Me.lblCashierID.Location = New System.Drawing.Point(12, 374)
        Me.lblCashierID.Name = "lblCashierID"
        Me.lblCashierID.Size = New System.Drawing.Size(56, 13)
        Me.lblCashierID.TabIndex = 6
        Me.lblCashierID.Text = "Cashier ID"
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.Location = New System.Drawing.Point(12, 414)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(55, 13)
        Me.lblStartTime.TabIndex = 7
        Me.lblStartTime.Text = "Start Time"
        Me.lblStartTime.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 453)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "End Time"
        Me.Label1.Visible = False
        '
        'lblDateToView
        '
        Me.lblDateToView.AutoSize = True
        Me.lblDateToView.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateToView.Location = New System.Drawing.Point(9, 13)
        Me.lblDateToView.Name = "lblDateToView"
        Me.lblDateToView.Size = New System.Drawing.Size(72, 24)
        Me.lblDateToView.TabIndex = 11
        Me.lblDateToView.Text = "Label2"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(186, 460)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(76, 43)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'dtpStartTime
        '
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpStartTime.Location = New System.Drawing.Point(15, 430)
        Me.dtpStartTime.Name = "dtpStartTime"
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Size = New System.Drawing.Size(168, 20)
        Me.dtpStartTime.TabIndex = 13
        Me.dtpStartTime.Value = New Date(2014, 7, 15, 0, 0, 0, 0)
        '
        'dtpEndTime
        '
        Me.dtpEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpEndTime.Location = New System.Drawing.Point(15, 469)
        Me.dtpEndTime.Name = "dtpEndTime"
        Me.dtpEndTime.ShowUpDown = True
        Me.dtpEndTime.Size = New System.Drawing.Size(168, 20)
        Me.dtpEndTime.TabIndex = 14
        Me.dtpEndTime.Value = New Date(2014, 7, 15, 23, 59, 0, 0)
        '
        'frmDailySchedule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1012, 515)
        Me.Controls.Add(Me.dtpEndTime)
        Me.Controls.Add(Me.dtpStartTime)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblDateToView)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStartTime)
        Me.Controls.Add(Me.lblCashierID)
        Me.Controls.Add(Me.cboCashiers)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.FirstGrid)
        Me.Controls.Add(Me.Schedule)
        Me.Name = "frmDailySchedule"
        Me.Text = "Daily Schedule"
        CType(Me.Schedule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FirstGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Schedule As DataVisualization.Charting.Chart
    Friend WithEvents FirstGrid As DataGridView
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnEdit As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents cboCashiers As ComboBox
    Friend WithEvents lblCashierID As Label
    Friend WithEvents lblStartTime As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents StartTime As DataGridViewTextBoxColumn
    Friend WithEvents EndTime As DataGridViewTextBoxColumn
    Friend WithEvents ScheduleID As DataGridViewTextBoxColumn
    Friend WithEvents lblDateToView As Label
    Friend WithEvents btnClose As Button
    Friend WithEvents dtpStartTime As DateTimePicker
    Friend WithEvents dtpEndTime As DateTimePicker
End Class
