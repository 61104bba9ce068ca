' Edits a weekly schedule stored as Parameter/Value rows in the setup_expanded table: the day the
' week starts on, plus an opening and a closing time for each day. The constructor builds the SQL
' connection. Load reads the table and fills the matching controls. Save checks each day's times
' and then writes fifteen parameters back, one call per parameter. Each hour box must hold
' readable time text before focus can leave it.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class frmSchedulerOptions

    ''' <summary>
    ''' One handler serves all fourteen hour boxes. IsDate accepts any text VB can read as a date or
    ''' time, such as "8:00 AM" or "17:30". Otherwise Cancel keeps the focus in the box. Sender is
    ''' typed Object, so Text and Select are late-bound.
    ''' </summary>
    Private Sub DateValidator(sender As Object, e As CancelEventArgs) Handles txtSunStart.Validating, txtMonStart.Validating, txtTueStart.Validating, txtWedStart.Validating,
                                                                              txtThuStart.Validating, txtFriStart.Validating, txtSatStart.Validating, txtSunClose.Validating,
                                                                              txtMonClose.Validating, txtTueClose.Validating, txtWedClose.Validating, txtThuClose.Validating,
                                                                              txtFriClose.Validating, txtSatClose.Validating
        If IsDate(sender.Text) = False Then
            MsgBox("Please enter a valid time", , "Invalid Time")
            e.Cancel = True
            sender.Select()
        End If
    End Sub


    ''' <summary>
    ''' Holds the setup_expanded rows read at load. Only Load uses it; Save queries the table again
    ''' for each parameter.
    ''' </summary>
    Dim Options As DataSet
    ''' <summary>
    ''' Shared by the load query and every save lookup and write.
    ''' </summary>
    Dim myConn As SqlConnection
    Public Sub New(Server As String, Database As String, IntegratedSecurity As Boolean, UserName As String, Password As String)
        InitializeComponent()
        Dim ConnText As String
        ' IntegratedSecurity.ToString yields "True" or "False". For example, server S1, database
        ' D1 and True give "Persist Security Info=False;Integrated
        ' Security=True;Server=S1;Database=D1". A user id and password are appended only when it
        ' is False.
        ConnText = "Persist Security Info=False;Integrated Security=" & IntegratedSecurity.ToString & ";Server=" & Server & ";Database=" & Database
        If IntegratedSecurity = False Then ConnText = ConnText & ";user id=" & UserName & ";Password=" & Password
        myConn = New SqlConnection(ConnText)
    End Sub
    Private Sub frmSchedulerOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Options = DBClasses.DBUtility.GetDataset("select * from setup_expanded", "setup_expanded", myConn, 60000)
        ' Gives a default selection for when no WeekStartsOn row exists.
        cboDayOfWeek.SelectedIndex = 0


        For Each myRow As DataRow In Options.Tables(0).Rows

            ' Rows with other parameter names are ignored. A box with no matching row keeps its
            ' designer text. If a parameter appears twice, the later row wins.
            Select Case myRow("Parameter").ToString
                Case "WeekStartsOn" : cboDayOfWeek.SelectedItem = myRow("Value").ToString
                Case "HoursStartSun" : txtSunStart.Text = myRow("Value").ToString
                Case "HoursCloseSun" : txtSunClose.Text = myRow("Value").ToString
                Case "HoursStartSat" : txtSatStart.Text = myRow("Value").ToString
                Case "HoursCloseSat" : txtSatClose.Text = myRow("Value").ToString
                Case "HoursStartFri" : txtFriStart.Text = myRow("Value").ToString
                Case "HoursCloseFri" : txtFriClose.Text = myRow("Value").ToString
                Case "HoursStartThu" : txtThuStart.Text = myRow("Value").ToString
                Case "HoursCloseThu" : txtThuClose.Text = myRow("Value").ToString
                Case "HoursStartWed" : txtWedStart.Text = myRow("Value").ToString
                Case "HoursCloseWed" : txtWedClose.Text = myRow("Value").ToString
                Case "HoursStartTue" : txtTueStart.Text = myRow("Value").ToString
                Case "HoursCloseTue" : txtTueClose.Text = myRow("Value").ToString
                Case "HoursStartMon" : txtMonStart.Text = myRow("Value").ToString
                Case "HoursCloseMon" : txtMonClose.Text = myRow("Value").ToString

            End Select
        Next
    End Sub

    Private Sub frmSchedulerOptions_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' An hour box that fails validation keeps the focus, but Cancel and the close box still
        ' close the form without saving.
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Closing here never saves. The FormClosing handler keeps a failed hour box from blocking it.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Inserts or updates a single parameter. Doubling single quotes keeps a value like O'Neil
    ''' intact inside the SQL literal, as O''Neil. The insert lists three values by position, so it
    ''' depends on the table's column order.
    ''' </summary>
    Private Sub Save_Expanded_Property(strParameter As String, varValue As Object)
        Dim safeParameter As String = Replace(strParameter, "'", "''")
        Dim safeValue As String = Replace(varValue.ToString, "'", "''")
        ' A row count of zero means the parameter has never been stored, so an insert is needed.
        ' Otherwise the existing Value is overwritten.
        Dim myds As DataSet = DBClasses.DBUtility.GetDataset("Select * From Setup_Expanded Where Parameter = '" & safeParameter & "'", "Setup_Expanded", myConn, 15000)
        If myds.Tables(0).Rows.Count = 0 Then
            DBClasses.DBUtility.ExecuteNonQuery("Insert into setup_expanded values ('1001','" & safeParameter & "', '" & safeValue & "')", myConn)
        Else
            DBClasses.DBUtility.ExecuteNonQuery("update setup_expanded set Value = '" & safeValue & "' where Parameter = '" & safeParameter & "'", myConn)
        End If
    End Sub


    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' Days are checked Sunday through Saturday, and the first bad day stops the save before
        ' anything is written. For example, Sunday 9:00 start and 8:00 close shows the message and
        ' focuses Sunday's start box. Equal times pass.
        If CDate(txtSunClose.Text) < CDate(txtSunStart.Text) Then MsgBox("Please make certain all open times are before close times") : txtSunStart.Select() : Exit Sub
        If CDate(txtMonClose.Text) < CDate(txtMonStart.Text) Then MsgBox("Please make certain all open times are before close times") : txtMonStart.Select() : Exit Sub
        If CDate(txtTueClose.Text) < CDate(txtTueStart.Text) Then MsgBox("Please make certain all open times are before close times") : txtTueStart.Select() : Exit Sub
        If CDate(txtWedClose.Text) < CDate(txtWedStart.Text) Then MsgBox("Please make certain all open times are before close times") : txtWedStart.Select() : Exit Sub
        If CDate(txtThuClose.Text) < CDate(txtThuStart.Text) Then MsgBox("Please make certain all open times are before close times") : txtThuStart.Select() : Exit Sub
        If CDate(txtFriClose.Text) < CDate(txtFriStart.Text) Then MsgBox("Please make certain all open times are before close times") : txtFriStart.Select() : Exit Sub
        If CDate(txtSatClose.Text) < CDate(txtSatStart.Text) Then MsgBox("Please make certain all open times are before close times") : txtSatStart.Select() : Exit Sub

        ' Each parameter is looked up and written with its own statements, so the form's values
        ' replace whatever is stored.
        Save_Expanded_Property("WeekStartsOn", cboDayOfWeek.Text)
        Save_Expanded_Property("HoursStartSun", txtSunStart.Text)
        Save_Expanded_Property("HoursCloseSun", txtSunClose.Text)
        Save_Expanded_Property("HoursStartSat", txtSatStart.Text)
        Save_Expanded_Property("HoursCloseSat", txtSatClose.Text)
        Save_Expanded_Property("HoursStartFri", txtFriStart.Text)
        Save_Expanded_Property("HoursCloseFri", txtFriClose.Text)
        Save_Expanded_Property("HoursStartThu", txtThuStart.Text)
        Save_Expanded_Property("HoursCloseThu", txtThuClose.Text)
        Save_Expanded_Property("HoursStartWed", txtWedStart.Text)
        Save_Expanded_Property("HoursCloseWed", txtWedClose.Text)
        Save_Expanded_Property("HoursStartTue", txtTueStart.Text)
        Save_Expanded_Property("HoursCloseTue", txtTueClose.Text)
        Save_Expanded_Property("HoursStartMon", txtMonStart.Text)
        Save_Expanded_Property("HoursCloseMon", txtMonClose.Text)
        ' The form closes only after all fifteen writes have run.
        Me.Close()

    End Sub


End Class
