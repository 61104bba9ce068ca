' Shows one day's type 'L' schedule rows as a horizontal range-bar chart and a grid, and lets the
' user add, edit and delete those shifts. The constructor builds a SqlConnection from its
' arguments, stores the day and the visible time window, puts the form in browse mode and loads
' the data. LoadChart re-queries the schedule and employee tables and rebuilds the chart points,
' grid rows and cashier list, and it runs again after every save or delete. The Add/Save and
' Edit/Cancel buttons hold the current mode in their text, while the Editing flag tells Save
' whether to update the selected row or insert a new one.
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports DBClasses

Public Class frmDailySchedule
    Dim Scheduled As DataSet
    Dim Employee As DataSet
    Dim myConn As SqlConnection
    Dim DateToView As Date
    ''' <summary>
    ''' Set True by Edit and False by Add; Save reads it to choose between an update keyed on the
    ''' selected row's ScheduleID and an insert.
    ''' </summary>
    Dim Editing As Boolean
    ''' <summary>
    ''' These time strings are parsed with CDate both for the chart's axis bounds and for the
    ''' default picker times of a new shift.
    ''' </summary>
    Dim ViewStartTime As String
    Dim ViewEndTime As String
    Sub New(mDateToView As DateTime, Server As String, Database As String, IntegratedSecurity As Boolean, UserName As String, Password As String, mStartTime As String, mEndTime As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ConnString As String
        ' Boolean.ToString gives "True" or "False" for Integrated Security; a user id and password
        ' are appended only when it is False.
        ConnString = "Persist Security Info=False;Integrated Security=" & IntegratedSecurity.ToString & ";Server=" & Server & ";Database=" & Database
        If Not IntegratedSecurity Then ConnString += ";user id=" & UserName & ";Password=" & Password
        myConn = New SqlConnection(ConnString)
        DateToView = mDateToView
        ViewStartTime = mStartTime
        ViewEndTime = mEndTime
        ModeSwitch(False)
        LoadChart()
    End Sub
    Private Sub LoadChart()
        ' Selects the whole of DateToView from 00:00:00 to 23:59:59, ordered by cashier so each
        ' cashier's shifts sit together on the chart.
        Scheduled = DBUtility.GetDataset("select * from schedule where Type = 'L' and startdatetime >= '" & DateToView.Date.ToString("MM-dd-yyyy") & " 00:00:00' and startdatetime <= '" & DateToView.Date.ToString("MM-dd-yyyy") & " 23:59:59' order by cashier_id asc", "schedule", myConn, 0)
        Employee = DBUtility.GetDataset("select * from employee", "employee", myConn, 0)
        ' Chart points, grid rows and combo items are cleared first so repeated reloads after a
        ' save or delete do not duplicate entries.
        FirstGrid.ClearSelection()
        Schedule.Series("Employees").Points.Clear()
        FirstGrid.Rows.Clear()

        cboCashiers.Items.Clear()
        For Each row As DataRow In Employee.Tables(0).Rows
            cboCashiers.Items.Add(row("Cashier_ID").ToString)
        Next
        For Each row As DataRow In Scheduled.Tables(0).Rows
            ' Each point's X is the cashier and its two Y values are start and end; grid values
            ' are added by position, so the grid's columns must run cashier, start, end,
            ' ScheduleID.
            Schedule.Series("Employees").Points.AddXY(row("Cashier_ID"), New Object() {row("StartDateTime"), row("EndDateTime")})
            FirstGrid.Rows.Add(New Object() {row("Cashier_ID"), row("StartDateTime"), row("EndDateTime"), row("ScheduleID")})
        Next
        Schedule.Series("Employees").ChartType = DataVisualization.Charting.SeriesChartType.RangeBar
        Schedule.Series("Employees")("PointWidth") = "0.7"
        Schedule.Legends.Clear()
        ' Axis bounds are OLE Automation date numbers, which count days, so only the time-of-day
        ' part of these values decides the visible window.
        Schedule.ChartAreas("Default").AxisY.Minimum = CDate(ViewStartTime).ToOADate()
        Schedule.ChartAreas("Default").AxisY.Maximum = CDate(ViewEndTime).ToOADate()
        Schedule.ChartAreas("Default").AxisY.LabelStyle.Format = "hh:mm tt"
        ' One twenty-fourth of a day is 60 minutes, giving one label per hour.
        Schedule.ChartAreas("Default").AxisY.Interval = 1 / 24.0
        Schedule.ChartAreas("Default").Area3DStyle.Enable3D = False
    End Sub


    Private Sub frmDailySchedule_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Save builds its datetime literals from this label's text, so changing this format
        ' changes the dates written to the database.
        lblDateToView.Text = DateToView.ToString("MM/dd/yyyy")

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' "Add" means the form is browsing; any other text means it is in entry mode and the click
        ' is a Save.
        If btnAdd.Text = "Add" Then
            Editing = False
            ModeSwitch(True)
        Else 'SAVE changes

            ' Only times of day are compared, so an equal start and end passes and yields a
            ' zero-minute shift.
            If dtpStartTime.Value.TimeOfDay > dtpEndTime.Value.TimeOfDay Then
                MsgBox("Start time must be before end time", MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            End If

            'Overlapping check 
            If Editing Then
                ' Two shifts overlap when the existing one starts before the new end and ends
                ' after the new start; 09:00–12:00 against 12:00–14:00 fails the second test, so
                ' back-to-back shifts are allowed. The row being edited is excluded by its
                ' ScheduleID.
                If DBUtility.ExecuteCount("select count(*) from schedule where type = 'L' and cashier_id = '" & cboCashiers.Text.Replace("'", "''") & "' and startdatetime < '" & lblDateToView.Text & " " & dtpEndTime.Value.ToString("HH:mm:ss") & "' and enddatetime > '" & lblDateToView.Text & " " & dtpStartTime.Value.ToString("HH:mm:ss") & "' and scheduleid <> " & FirstGrid.SelectedRows(0).Cells("ScheduleID").Value.ToString, myConn) > 0 Then
                    MsgBox("This shift would overlap with another shift for the same cashier.", MsgBoxStyle.Exclamation, "Error")
                    Exit Sub
                End If
            ElseIf DBUtility.ExecuteCount("select count(*) from schedule where type = 'L' and cashier_id = '" & cboCashiers.Text.Replace("'", "''") & "' and startdatetime < '" & lblDateToView.Text & " " & dtpEndTime.Value.ToString("HH:mm:ss") & "' and enddatetime > '" & lblDateToView.Text & " " & dtpStartTime.Value.ToString("HH:mm:ss") & "'", myConn) > 0 Then
                MsgBox("This shift would overlap with another shift for the same cashier.", MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            End If
            'Valid shift, either add or edit
            If Editing Then
                ' numMinutes comes from DateDiff in minutes between the pickers, e.g. 09:00 to
                ' 17:30 gives 510.
                DBUtility.ExecuteNonQuery("update schedule set cashier_id = '" & cboCashiers.Text.Replace("'", "''") & "', startdatetime = '" & lblDateToView.Text & " " & dtpStartTime.Value.ToString("HH:mm:ss") & "', enddatetime = '" & lblDateToView.Text & " " & dtpEndTime.Value.ToString("HH:mm:ss") & "',  numMinutes = " & DateDiff(DateInterval.Minute, dtpStartTime.Value, dtpEndTime.Value) & " where scheduleid = " & FirstGrid.SelectedRows(0).Cells("ScheduleID").Value.ToString, myConn, 15000)
            Else
                ' The insert lists values without column names, so it depends on the schedule
                ' table's column order.
                DBUtility.ExecuteNonQuery("insert into schedule values ('" & cboCashiers.Text.Replace("'", "''") & "', '1001', null, null, '" & lblDateToView.Text & " " & dtpStartTime.Value.ToString("HH:mm:ss") & "', '" & lblDateToView.Text & " " & dtpEndTime.Value.ToString("HH:mm:ss") & "', 'L', null, " & DateDiff(DateInterval.Minute, dtpStartTime.Value, dtpEndTime.Value) & ", null, null, 1)", myConn, 15000)
            End If
            ModeSwitch(False)
            LoadChart()

        End If
    End Sub


    ''' <summary>
    ''' Entering mode shows the editors and disables the grid, which keeps SelectedRows(0) fixed
    ''' until Save reads it; Edit fills the editors from that row.
    ''' </summary>
    Private Sub ModeSwitch(Enabling As Boolean, Optional Edit As Boolean = False)
        If Enabling Then
            btnAdd.Text = "Save"
            btnEdit.Text = "Cancel"
            btnDelete.Visible = False
            Label1.Visible = True
            dtpStartTime.Visible = True
            dtpEndTime.Visible = True
            lblCashierID.Visible = True
            lblStartTime.Visible = True
            cboCashiers.Visible = True
            FirstGrid.Enabled = False
            If Edit Then
                dtpStartTime.Value = FirstGrid.SelectedRows(0).Cells("StartTime").Value
                dtpEndTime.Value = FirstGrid.SelectedRows(0).Cells("EndTime").Value
                cboCashiers.SelectedItem = FirstGrid.SelectedRows(0).Cells("ID").Value.ToString
            Else
                ' Dates are built from DateToView and the view start and end times of day.
                dtpStartTime.Value = DateToView.Date.Add(CDate(ViewStartTime).TimeOfDay)
                dtpEndTime.Value = DateToView.Date.Add(CDate(ViewEndTime).TimeOfDay)
                cboCashiers.SelectedItem = "01"
            End If
        Else
            btnAdd.Text = "Add"
            btnEdit.Text = "Edit"
            FirstGrid.Enabled = True
            btnDelete.Visible = True
            Label1.Visible = False
            dtpStartTime.Visible = False
            dtpEndTime.Visible = False
            lblCashierID.Visible = False
            lblStartTime.Visible = False
            cboCashiers.Visible = False
        End If
    End Sub


    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If FirstGrid.SelectedRows.Count = 0 Then Exit Sub
        ' Deletes the selected row with no confirmation, then reloads the chart and grid.
        DBUtility.ExecuteNonQuery("Delete from schedule where scheduleid = " & FirstGrid.SelectedRows(0).Cells("ScheduleID").Value, myConn)
        LoadChart()
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        If btnEdit.Text = "Edit" Then
            ' A selected row is required because ModeSwitch and Save both read SelectedRows(0).
            If FirstGrid.SelectedRows.Count = 0 Then Exit Sub
            Editing = True
            ModeSwitch(True, True)

        Else
            ' Cancel only returns to browse mode; nothing was written, so no reload is needed.
            ModeSwitch(False)

        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
