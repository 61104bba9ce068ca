Imports System.Data.SqlClient
Imports DBClasses

Public Class frmLaborScheduler

    '
    '   The labor scheduler: pick a day to plan its shifts (frmDailySchedule, shown over that day's
    '   opening hours), or set the week start and opening hours (frmSchedulerOptions). Both read
    '   their settings from setup_expanded.
    '

    Dim myConn As SqlConnection
    Dim Server As String
    Dim Database As String
    Dim IntegratedSecurity As Boolean
    Dim UserName As String
    Dim Password As String
    Dim Options As DataSet

    ''' <summary>
    ''' Must be called before the form is shown. Returns False when the options cannot be read.
    ''' </summary>
    Public Function Initialize(ByVal mServer As String, ByVal mDatabase As String, ByVal mIntegratedSecurity As Boolean, ByVal mUserName As String, ByVal mPassword As String) As Boolean
        Try
            Server = mServer
            Database = mDatabase
            IntegratedSecurity = mIntegratedSecurity
            UserName = mUserName
            Password = mPassword
            Dim ConnString As String
            ConnString = "Persist Security Info=False;Integrated Security=" & IntegratedSecurity.ToString & ";Server=" & Server & ";Database=" & Database
            If Not IntegratedSecurity Then ConnString += ";user id=" & UserName & ";Password=" & Password
            myConn = New SqlConnection(ConnString)
            LoadOptions()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Reads the options (opening hours) from setup_expanded.
    Private Sub LoadOptions()
        Options = DBUtility.GetDataset("select * from setup_expanded", "setup_expanded", myConn, 60000)
    End Sub

    ' The value of a setup_expanded parameter, or the default when it has no row.
    Private Function GetOption(Parameter As String, DefaultValue As String) As String
        For Each myRow As DataRow In Options.Tables(0).Rows
            If myRow("Parameter").ToString = Parameter Then Return myRow("Value").ToString
        Next
        Return DefaultValue
    End Function

    Private Sub btnViewDay_Click(sender As Object, e As EventArgs) Handles btnViewDay.Click
        ' The day's opening hours bound the chart: HoursStartMon / HoursCloseMon for a Monday, with
        ' the scheduler options' defaults when they were never saved.
        Dim DayToView As Date = dtpDay.Value.Date
        Dim DayName As String = DayToView.DayOfWeek.ToString.Substring(0, 3)
        Dim frmDay As New frmDailySchedule(DayToView, Server, Database, IntegratedSecurity, UserName, Password, GetOption("HoursStart" & DayName, "12:00 AM"), GetOption("HoursClose" & DayName, "11:59 PM"))
        frmDay.ShowDialog(Me)
    End Sub

    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click
        Dim frmOptions As New frmSchedulerOptions(Server, Database, IntegratedSecurity, UserName, Password)
        frmOptions.ShowDialog(Me)
        LoadOptions()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
