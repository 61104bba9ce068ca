''' <summary>
''' Receives a store transfer sent to this store: lists the transfers the store server holds for it
''' that are not yet received, shows the chosen one's items, reports the received quantities to the
''' store server, and records the transfer in the store database with its quantities added to stock.
''' </summary>
Public Class frmReceive
    ''' <summary>
    ''' Holds only transfers with no DateReceived, in the same order as cboTransfers, so the combo
    ''' index selects from it.
    ''' </summary>
    Private Transfers As List(Of CorpPOCO.StoreTransfer)
    ''' <summary>
    ''' This store's ID, used both to fetch the transfers and as the store whose stock is increased.
    ''' </summary>
    Private ThisStore As String

    ''' <summary>
    ''' Builds a new client from the enterprise settings on each call.
    ''' </summary>
    Private Function StoreS() As Clients.StoreSClient
        Return New Clients.StoreSClient(myEnterpriseSettings.StoreServerIP, myEnterpriseSettings.StorePort, New Clients.Credentials(myEnterpriseSettings.UserName, myEnterpriseSettings.Password, myEnterpriseSettings.SC, ""))
    End Function

    Private Sub frmReceive_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ThisStore = AppFunctions.StoreID().ToString
        Dim Response As String = ""
        Try
            ' Received transfers are filtered out here, after the store server returns the list.
            Transfers = StoreS().GetStoreTransfers(Response, ThisStore).Where(Function(t) t.DateReceived Is Nothing).ToList()
        Catch ex As Exception
            MsgBox("Store Server could not be reached.  Check that it is running, check your settings, and then try again.", MsgBoxStyle.OkOnly, "Error")
            ' An empty list lets the rest of Load run, leaving the combo empty and Receive
            ' disabled.
            Transfers = New List(Of CorpPOCO.StoreTransfer)
        End Try
        cboTransfers.Items.Clear()
        For Each ST As CorpPOCO.StoreTransfer In Transfers
            cboTransfers.Items.Add("ID: " & ST.StoreTransferID.ToString & ",  From: " & ST.Source & ",  Date Created: " & ST.DateFilled.ToString)
        Next
        If cboTransfers.Items.Count > 0 Then cboTransfers.SelectedIndex = 0
        btnReceive.Enabled = cboTransfers.Items.Count > 0
    End Sub

    Private Sub cboTransfers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTransfers.SelectedIndexChanged
        ' The projection shows the five item columns in the grid.
        grdItems.DataSource = Transfers(cboTransfers.SelectedIndex).StoreTransferItems.Select(Function(i) New With {i.ItemID, i.NewQuantity, i.UsedQuantity, i.NewCost, i.UsedCost}).ToList()
    End Sub

    Private Sub btnReceive_Click(sender As Object, e As EventArgs) Handles btnReceive.Click
        Dim ST As CorpPOCO.StoreTransfer = Transfers(cboTransfers.SelectedIndex)
        ST.DateReceived = Now
        ' Each item is marked as received in full, with the quantities equal to those sent.
        For Each sti As CorpPOCO.StoreTransferItem In ST.StoreTransferItems
            sti.NewQuantityReceived = sti.NewQuantity
            sti.UsedQuantityReceived = sti.UsedQuantity
        Next

        Dim Response As String = ""
        Try
            ' The store server is updated first; stock is changed locally only after it accepts.
            If Not StoreS().SaveStoreTransfer(Response, ST) Then
                MsgBox("The transfer was not received: " & Response, , "Store Transfers")
                Return
            End If
        Catch ex As Exception
            MsgBox("Store Server could not be reached.  Check that it is running, check your settings, and then try again.", MsgBoxStyle.OkOnly, "Error")
            Return
        End Try

        ' Sign 1 with this store adds the received quantities to stock.
        frmGenerate.SaveTransfer(ST, ThisStore, 1)
        MsgBox("Transfer " & ST.StoreTransferID.ToString & " from store " & ST.Source & " was received into stock.", , "Store Transfers")
        ' Load fetches the list again; the saved transfer now carries a DateReceived, so the Where
        ' filter drops it when the server reports that date.
        frmReceive_Load(Me, EventArgs.Empty)
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
