Imports System.Data.SqlClient

''' <summary>
''' Receives a store transfer sent to this store: lists the transfers addressed to it, shows the
''' chosen one's items, adds their quantities to this store's stock and reports the received
''' quantities to the store server.
''' </summary>
Public Class frmReceive
    Private Transfers As DataTable
    Private Items As DataTable
    Private ThisStore As String

    Private Sub frmReceive_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ThisStore = AppFunctions.StoreID().ToString
        Transfers = GetTable("select * from storetransfers where to_storeid = @Store", "@Store", ThisStore)
        cboTransfers.Items.Clear()
        For Each DR As DataRow In Transfers.Rows
            cboTransfers.Items.Add("ID: " & DR("storetransferid").ToString & ",  From: " & DR("from_storeid").ToString & ",  Date Created: " & DR("Date_Created").ToString)
        Next
        If cboTransfers.Items.Count > 0 Then cboTransfers.SelectedIndex = 0
        btnReceive.Enabled = cboTransfers.Items.Count > 0
    End Sub

    Private Sub cboTransfers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTransfers.SelectedIndexChanged
        Dim DR As DataRow = Transfers.Rows(cboTransfers.SelectedIndex)
        Items = GetTable("select itemnum, new_quan, used_quan, new_cost, used_cost from storetransferitems where storetransferid = @ID and from_storeid = @Source", "@ID", DR("storetransferid"), "@Source", DR("from_storeid").ToString)
        grdItems.DataSource = Items
    End Sub

    Private Function GetTable(SQL As String, ParamArray NamesAndValues() As Object) As DataTable
        Dim Table As New DataTable
        Using Cmd As New SqlCommand(SQL, GConn)
            For i As Integer = 0 To NamesAndValues.Length - 1 Step 2
                Cmd.Parameters.AddWithValue(NamesAndValues(i).ToString, NamesAndValues(i + 1))
            Next
            Using Adapter As New SqlDataAdapter(Cmd)
                Adapter.Fill(Table)
            End Using
        End Using
        Return Table
    End Function

    Private Sub btnReceive_Click(sender As Object, e As EventArgs) Handles btnReceive.Click
        Dim DR As DataRow = Transfers.Rows(cboTransfers.SelectedIndex)
        Dim ST As New CorpPOCO.StoreTransfer
        ST.StoreTransferID = CInt(DR("storetransferid"))
        ST.Source = DR("from_storeid").ToString
        ST.Destination = ThisStore
        ST.DateReceived = Now
        For Each Item As DataRow In Items.Rows
            Dim sti As New CorpPOCO.StoreTransferItem
            sti.ItemID = Item("itemnum").ToString
            sti.NewQuantity = CDec(Item("new_quan"))
            sti.UsedQuantity = CDec(Item("used_quan"))
            sti.NewQuantityReceived = sti.NewQuantity
            sti.UsedQuantityReceived = sti.UsedQuantity
            sti.NewCost = CDec(Item("new_cost"))
            sti.UsedCost = CDec(Item("used_cost"))
            ST.StoreTransferItems.Add(sti)
        Next

        Dim Response As String = ""
        Try
            Dim StoreS As New Clients.StoreSClient(myEnterpriseSettings.StoreServerIP, myEnterpriseSettings.StorePort, New Clients.Credentials(myEnterpriseSettings.UserName, myEnterpriseSettings.Password, myEnterpriseSettings.SC, ""))
            If Not StoreS.SaveStoreTransfer(Response, ST) Then
                MsgBox("The transfer was not received: " & Response, , "Store Transfers")
                Return
            End If
        Catch ex As Exception
            MsgBox("Store Server could not be reached.  Check that it is running, check your settings, and then try again.", MsgBoxStyle.OkOnly, "Error")
            Return
        End Try

        GConn.Open()
        Dim Trans As SqlTransaction = GConn.BeginTransaction()
        Try
            For Each sti As CorpPOCO.StoreTransferItem In ST.StoreTransferItems
                frmGenerate.AdjustStock(sti.ItemID, ThisStore, sti.NewQuantityReceived, sti.UsedQuantityReceived, Trans)
            Next
            Trans.Commit()
        Catch
            Trans.Rollback()
            Throw
        Finally
            GConn.Close()
        End Try
        MsgBox("Transfer " & ST.StoreTransferID.ToString & " from store " & ST.Source & " was received into stock.", , "Store Transfers")
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
