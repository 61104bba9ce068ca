''' <summary>
''' Lists every store transfer in a combo box and prints the one the user picks. Loading fills the
''' combo box and a parallel array of IDs and store numbers, with matching positions. Opening a
''' transfer drops two work tables, rebuilds them with SELECT INTO holding only that transfer's
''' header and item rows, then asks dn.ViewReport to show a report file from the startup folder
''' using the configured server and login settings.
''' </summary>
Public Class frmViewPrintTransfers
    Private Structure ST
        Public ID As Integer
        Public FromStore As Integer
        Public ToStore As Integer
    End Structure
    ''' <summary>
    ''' Element i holds the keys for combo item i; btnOpen_Click relies on that alignment through
    ''' SelectedIndex.
    ''' </summary>
    Private STs() As ST

    Private Sub frmViewPrintTransfers_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub frmViewPrintTransfers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadStoreTransfers()
    End Sub
    Private Sub LoadStoreTransfers()
        Dim DR As DataRow
        Dim DS As DataSet = DBClasses.DBUtility.GetDataset("Select * from StoreTransfers", "ST", GConn)
        cboDateCreated.Items.Clear()
        For Each DR In DS.Tables(0).Rows
            cboDateCreated.Items.Add("ID: " & DR("storetransferid").ToString & ",  From: " & DR("from_storeid").ToString & ",  To: " & DR("to_storeid").ToString & ",  Date Created: " & DR("Date_Created").ToString)


            ' Grows the array by one each row so its upper bound always equals the newest item's
            ' index.
            ReDim Preserve STs(cboDateCreated.Items.Count - 1)

            With STs(cboDateCreated.Items.Count - 1)
                .ID = DR("storetransferid")
                .FromStore = DR("from_storeid")
                .ToStore = DR("to_storeid")
            End With

        Next
        ' Preselects the first transfer so Open works without an explicit choice; with no rows
        ' nothing is selected and Open does nothing.
        If cboDateCreated.Items.Count > 0 Then
            cboDateCreated.SelectedIndex = 0
        End If
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        If cboDateCreated.SelectedIndex <> -1 Then
            Dim dn As New garlerex.garlerex
            Dim smoDatabase As Microsoft.SqlServer.Management.Smo.Database = New Microsoft.SqlServer.Management.Smo.Server(Settings.DatabaseServerName).Databases("ESC_V20")

            ' The tables are dropped first because SELECT INTO creates its target and fails if a
            ' table from an earlier open still exists.
            If smoDatabase.Tables.Contains("TransferToShowItems") Then
                smoDatabase.Tables("TransferToShowItems").Drop()
            End If

            If smoDatabase.Tables.Contains("TransferToShow") Then
                smoDatabase.Tables("TransferToShow").Drop()
            End If

            Try
                DBClasses.DBUtility.ExecuteNonQuery("Select * Into TransferToShow from StoreTransfers As Xfer Where Xfer.StoreTransferID = " & STs(cboDateCreated.SelectedIndex).ID & " and from_storeid = '" & STs(cboDateCreated.SelectedIndex).FromStore & "'", GConn)
                DBClasses.DBUtility.ExecuteNonQuery("Select * Into TransferToShowItems from StoreTransferItems As Xfer Where Xfer.StoreTransferID = " & STs(cboDateCreated.SelectedIndex).ID & " and from_storeid = '" & STs(cboDateCreated.SelectedIndex).FromStore & "'", GConn)


            Catch ex As Exception
                MsgBox("Error displaying transfer: " & ex.Message, MsgBoxStyle.OkOnly, "FenvoTia")
                ' On a failed copy the report is not shown, and the tables may be missing or
                ' partly built.
                Exit Sub
            End Try

            ' Runs only after both work tables have been rebuilt for the chosen transfer.
            dn.ViewReport(Application.StartupPath & "\ST_ESC_V20.rpt", Settings.DatabaseServerName, "ESC_V20", Settings.Integrated, Settings.SQLUserName, Settings.SQLPassword, "")


        End If

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
