' Hosts the STL workflow as a borderless form embedded in another window. The Go button makes an
' STLdb instance download a file and then convert it. Update writes the result into the store
' database, with options for price and street date. A third button asks STLdb for a price-change
' report. Go and Update disable all three buttons through EnableButtons before starting and
' re-enable them on every exit path. The status label is set from resources before each stage, so
' the user can see which step failed.
Imports VendorClasses

Public Class frmSTL
    Private WithEvents STL As STLdb
    Private Conn As SqlClient.SqlConnection
    Public Sub New (Servername As String, License as eposl.License)
        ' STLdb is given the user's Documents folder, the application's startup folder, and the
        ' server name and license passed to this form.
        STL = New STLdb(FileIO.SpecialDirectories.MyDocuments, Application.StartupPath, Servername, License)
        Conn = Utilities.Database.CreateConnection(Servername, "STL", "sa", "YOUR_DB_PASSWORD")

        ' Turning TopLevel off and removing the border lets the form be placed inside another
        ' container rather than shown as its own window.
        Me.TopLevel = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        
        InitializeComponent()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        EnableButtons(false)
        lblStatus.Text = My.Resources.DBMResources.rsSTLDownloading
        ' Each failing stage sets its own message and re-enables the buttons before returning, so
        ' conversion never runs after a failed download.
        If STL.DownloadFile(True) = False Then
            lblStatus.Text = My.Resources.DBMResources.rsSTLUnabletoDownload
            EnableButtons(True)
            Return
        End If
        lblStatus.Text = My.Resources.DBMResources.rsSTLConverting
        MsgBox(My.Resources.DBMResources.rsSTLConvertingWarning)
        If STL.ConvertFile = False Then
            lblStatus.Text = My.Resources.DBMResources.rsSTLUnableToConvert
            EnableButtons(True)
            Return
        End If
        lblStatus.Text = My.Resources.DBMResources.rsSTLSuccessfully
        EnableButtons(True)
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim ItemsUpdated As Integer

        EnableButtons(False)
        ItemsUpdated = STL.UpdateStoreDB(chkPrice.Checked, chkStreetDate.Checked)
        ' UpdateStoreDB signals failure with -1; any other value, including 0, is reported as the
        ' number of items updated.
        If ItemsUpdated <> -1 Then
            MsgBox(My.Resources.DBMResources.rsVPDSuccessfullyUpdatedStore & vbCrLf & ItemsUpdated.ToString & My.Resources.DBMResources.rsVPDItemsUpdated)
        Else
            MsgBox(My.Resources.DBMResources.rsVPDUnabletoUpdate)
        End If

        EnableButtons(True)
    End Sub

    Private Sub EnableButtons(ByVal Val As Boolean)
        btnGo.Enabled = Val
        btnUpdate.Enabled = Val
        btnPriceChange.Enabled = val
    End Sub

    Private Sub btnPriceChange_Click(sender As Object, e As EventArgs) Handles btnPriceChange.Click
        STL.PriceChangeReport()
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub frmSTL_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
