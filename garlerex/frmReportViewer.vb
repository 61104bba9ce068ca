Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class frmReportViewer

    '
    '   Shows a Crystal report on the given server and database, limited to the records of the
    '   selection formula (e.g. {OrderItems.OrderID} = 12). An empty formula shows every record.
    '
    Public Sub New(ReportFile As String, Server As String, Database As String, IntegratedSecurity As Boolean, UserName As String, Password As String, Selection As String)
        InitializeComponent()

        Dim Report As New ReportDocument
        Report.Load(ReportFile)
        Report.RecordSelectionFormula = Selection

        Dim LogOn As New TableLogOnInfo
        LogOn.ConnectionInfo.ServerName = Server
        LogOn.ConnectionInfo.DatabaseName = Database
        LogOn.ConnectionInfo.IntegratedSecurity = IntegratedSecurity
        If Not IntegratedSecurity Then
            LogOn.ConnectionInfo.UserID = UserName
            LogOn.ConnectionInfo.Password = Password
        End If
        crViewer.LogOnInfo.Add(LogOn)
        crViewer.ReportSource = Report
        Me.Text = IO.Path.GetFileName(ReportFile)
    End Sub

End Class
