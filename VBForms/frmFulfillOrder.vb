Imports System.Data.SqlClient
Imports Clients

''' <summary>
''' Fulfils the web shop's orders: lists the store server's orders with their shipments, and brings
''' an ordered item that this store does not stock yet into inventory (the store server's copy of the
''' item, completed in frmImportItem).
''' </summary>
Public Class frmFulfillOrder
    ''' <summary>
    ''' The client is built once in Load and reused by btnImport_Click.
    ''' </summary>
    Private myStoreS As StoreSClient
    ''' <summary>
    ''' Filled in the same order as cboOrders, so a combo index is also an index into this list.
    ''' </summary>
    Private Orders As List(Of CommercePOCO.Order)

    Private Sub frmFulfillOrder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Any exception, whether from building the client or from GetOrders, goes to the
            ' Catch, which closes the form.
            myStoreS = New StoreSClient(myEnterpriseSettings.StoreServerIP, myEnterpriseSettings.StorePort, New Credentials(myEnterpriseSettings.UserName, myEnterpriseSettings.Password, myEnterpriseSettings.SC, ""))
            Dim errmsg As String = ""
            Dim TotalRows As Integer
            ' GetOrders is called with an empty OrderFilter and the arguments 0 and 100; it fills
            ' errmsg and TotalRows.
            Orders = myStoreS.GetOrders(errmsg, TotalRows, New EPOSStoreServiceS.OrderFilter, 0, 100)
            cboOrders.Items.Clear()
            For Each order As CommercePOCO.Order In Orders
                cboOrders.Items.Add(order.OrderID & ": " & order.DateOrdered)
            Next
            ' Setting index 0 raises SelectedIndexChanged, which fills the shipments for the first
            ' order.
            If cboOrders.Items.Count > 0 Then cboOrders.SelectedIndex = 0
        Catch
            MsgBox("Store Server could not be reached.  Check that it is running, check your settings, and then try again.", MsgBoxStyle.OkOnly, "Error")
            Me.Close()
        End Try
    End Sub

    Private Sub cboOrders_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOrders.SelectedIndexChanged
        lstShipments.Items.Clear()
        ' The combo index is used directly as an index into Orders, which relies on the two
        ' staying aligned.
        For Each ship As CommercePOCO.Shipment In Orders(cboOrders.SelectedIndex).Shipments
            lstShipments.Items.Add(ship.ShipmentID & ": " & ship.Carrier & " " & ship.TrackingNumber)
        Next
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim ItemNum As String = txtItemNum.Text.Trim
        ' A blank item number does nothing.
        If ItemNum = "" Then Return

        ' The local inventory is checked first, so an item already stocked is not fetched from the
        ' store server. GConn is opened here, and the Finally closes it even when the Return
        ' inside the Try runs.
        Using Cmd As New SqlCommand("select count(*) from inventory where itemnum = @ItemNum", GConn)
            Cmd.Parameters.AddWithValue("@ItemNum", ItemNum)
            GConn.Open()
            Try
                If CInt(Cmd.ExecuteScalar()) > 0 Then
                    MsgBox("Item " & ItemNum & " is already in inventory.", , "FenvoTia")
                    Return
                End If
            Finally
                GConn.Close()
            End Try
        End Using

        Dim errmsg As String = ""
        ' GetItem fills errmsg, which is shown with the not-found message.
        Dim StoreItem As CorpPOCO.Item = myStoreS.GetItem(errmsg, ItemNum)
        If StoreItem Is Nothing Then
            MsgBox("Item " & ItemNum & " was not found on the store server. " & errmsg, , "FenvoTia")
            Return
        End If
        ' The success message appears only when the import dialog returns OK.
        If ImportItem(StoreItem) Then MsgBox("Item " & ItemNum & " was added to inventory.", , "FenvoTia")
    End Sub

    ''' <summary>
    ''' Opens the import dialog for the web shop's copy of the item; True when it was saved.
    ''' </summary>
    Protected Overridable Function ImportItem(StoreItem As CorpPOCO.Item) As Boolean
        ' frmFulfillOrderAmazon overrides this to build a CommercePOCO.AZItem and open
        ' frmImportAmazonItem instead.
        Dim ShopItem As New CommercePOCO.Item
        CopyItem(StoreItem, ShopItem)
        Return New frmImportItem(ShopItem).ShowDialog() = DialogResult.OK
    End Function

    ''' <summary>
    ''' Shared and Protected so derived forms can reuse it with their own item type; fields are
    ''' copied one by one from the store item.
    ''' </summary>
    Protected Shared Sub CopyItem(StoreItem As CorpPOCO.Item, ShopItem As CommercePOCO.Item)
        ShopItem.ItemID = StoreItem.ItemID
        ShopItem.ItemID2 = StoreItem.ItemID2
        ShopItem.ItemID3 = StoreItem.ItemID3
        ShopItem.CategoryID = StoreItem.CategoryID
        ShopItem.Name = StoreItem.Name
        ShopItem.Description = StoreItem.Description
        ShopItem.Description2 = StoreItem.Description2
        ShopItem.Location = StoreItem.Location
        ShopItem.Manufacturer = StoreItem.Manufacturer
        ShopItem.Manufacturer2 = StoreItem.Manufacturer2
        ShopItem.Note = StoreItem.Note
        ShopItem.Online = StoreItem.Online
        ShopItem.Price = StoreItem.Price
        ShopItem.UsedPrice = StoreItem.UsedPrice
        ' The store item's Weight is nullable; a missing weight becomes the type's default value.
        ShopItem.Weight = StoreItem.Weight.GetValueOrDefault()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
