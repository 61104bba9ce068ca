Imports System.Data.SqlClient
Imports DBClasses

''' <summary>
''' Builds a store transfer from this store (myST) with the item search (frmLookup, frmList,
''' frmAddChange), sends it to the store server, and records it in the store database: the transfer
''' and its items, with the sent quantities taken out of stock.
''' </summary>
Public Class frmGenerate

    ''' <summary>
    ''' myST is not a field of this form, so a transfer in progress survives while this form is
    ''' hidden during the item search. A new transfer is started only when none is in progress.
    ''' </summary>
    Private Sub frmGenerate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If myST Is Nothing Then
            myST = New CorpPOCO.StoreTransfer
            myST.Source = AppFunctions.StoreID().ToString
            ' The next ID is one past the highest ID for this source store. For example, if
            ' transfers 1 to 7 exist, the result is 8; with none, isnull yields 0, so the first
            ' transfer is 1.
            Using Cmd As New SqlCommand("select isnull(max(storetransferid), 0) + 1 from storetransfers where from_storeid = @Source", GConn)
                Cmd.Parameters.AddWithValue("@Source", myST.Source)
                GConn.Open()
                Try
                    myST.StoreTransferID = CInt(Cmd.ExecuteScalar())
                Finally
                    GConn.Close()
                End Try
            End Using
        End If
        lblFrom.Text = "Transfer " & myST.StoreTransferID.ToString & " from store " & myST.Source
        LoadGrid()
    End Sub

    ''' <summary>
    ''' Public so the item-search forms can refresh the grid after changing myST's items.
    ''' </summary>
    Public Sub LoadGrid()
        grdItems.Rows.Clear()
        For Each sti As CorpPOCO.StoreTransferItem In myST.StoreTransferItems
            grdItems.Rows.Add(sti.ItemID, sti.NewQuantity, sti.UsedQuantity, FormatCurrency(sti.NewCost), FormatCurrency(sti.UsedCost))
        Next
        ' Sending is allowed only when the transfer has at least one item.
        btnSend.Enabled = myST.StoreTransferItems.Count > 0
    End Sub

    Private Sub btnAddItems_Click(sender As Object, e As EventArgs) Handles btnAddItems.Click
        ' This form hides rather than closes, so it and myST stay available when the lookup
        ' returns.
        FLookup = New frmLookup
        FLookup.Show()
        Me.Hide()
    End Sub

    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        ' A destination is required and must differ from the source store.
        If txtTo.Text.Trim = "" OrElse txtTo.Text.Trim = myST.Source Then
            MsgBox("Enter the store the transfer goes to.", , "Store Transfers")
            Return
        End If
        myST.Destination = txtTo.Text.Trim
        ' DateFilled is set before sending, so the store server and the local record get the same
        ' date.
        myST.DateFilled = Now

        Dim Response As String = ""
        Try
            Dim StoreS As New Clients.StoreSClient(myEnterpriseSettings.StoreServerIP, myEnterpriseSettings.StorePort, New Clients.Credentials(myEnterpriseSettings.UserName, myEnterpriseSettings.Password, myEnterpriseSettings.SC, ""))
            ' The store server is saved first; the local record and stock change are written only
            ' after it accepts, so a failed send leaves local stock unchanged.
            If Not StoreS.SaveStoreTransfer(Response, myST) Then
                MsgBox("The transfer was not sent: " & Response, , "Store Transfers")
                Return
            End If
        Catch ex As Exception
            MsgBox("Store Server could not be reached.  Check that it is running, check your settings, and then try again.", MsgBoxStyle.OkOnly, "Error")
            Return
        End Try

        ' Sign -1 with the source store takes the sent quantities out of this store's stock; for
        ' example, NewQuantity 5 lowers in_stock by 5.
        SaveTransfer(myST, myST.Source, -1)
        MsgBox("Transfer " & myST.StoreTransferID.ToString & " was sent to store " & myST.Destination & ".", , "Store Transfers")
        ' Clearing myST makes the next open of this form start a new transfer.
        myST = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the transfer and its items to the store database and moves their quantities in Store's
    ''' stock (Sign -1: a sent transfer leaves its source store; 1: a received one enters this store),
    ''' all in one transaction.
    ''' </summary>
    Public Shared Sub SaveTransfer(ST As CorpPOCO.StoreTransfer, Store As String, Sign As Integer)
        GConn.Open()
        ' The header, item rows and stock changes share one transaction, so a failure at any step
        ' rolls all of them back.
        Dim Trans As SqlTransaction = GConn.BeginTransaction()
        Try
            Using Cmd As New SqlCommand("insert into storetransfers (storetransferid, from_storeid, to_storeid, date_created) values (@ID, @Source, @Destination, @Created)", GConn, Trans)
                Cmd.Parameters.AddWithValue("@ID", ST.StoreTransferID)
                Cmd.Parameters.AddWithValue("@Source", ST.Source)
                Cmd.Parameters.AddWithValue("@Destination", ST.Destination)
                ' DateFilled is nullable; when it has no value, the current time is stored
                ' instead.
                Cmd.Parameters.AddWithValue("@Created", If(ST.DateFilled, Now))
                Cmd.ExecuteNonQuery()
            End Using
            For Each sti As CorpPOCO.StoreTransferItem In ST.StoreTransferItems
                ' Each item row is keyed by the same transfer ID and source store pair as the
                ' header.
                Using Cmd As New SqlCommand("insert into storetransferitems (storetransferid, from_storeid, itemnum, new_quan, used_quan, new_cost, used_cost) values (@ID, @Source, @ItemNum, @NewQuan, @UsedQuan, @NewCost, @UsedCost)", GConn, Trans)
                    Cmd.Parameters.AddWithValue("@ID", ST.StoreTransferID)
                    Cmd.Parameters.AddWithValue("@Source", ST.Source)
                    Cmd.Parameters.AddWithValue("@ItemNum", sti.ItemID)
                    Cmd.Parameters.AddWithValue("@NewQuan", sti.NewQuantity)
                    Cmd.Parameters.AddWithValue("@UsedQuan", sti.UsedQuantity)
                    Cmd.Parameters.AddWithValue("@NewCost", sti.NewCost)
                    Cmd.Parameters.AddWithValue("@UsedCost", sti.UsedCost)
                    Cmd.ExecuteNonQuery()
                End Using
                ' Sign turns the quantities into a decrease (-1) or an increase (1); for example,
                ' receiving UsedQuantity 2 adds 2 to used_in_stock.
                AdjustStock(sti.ItemID, Store, Sign * sti.NewQuantity, Sign * sti.UsedQuantity, Trans)
            Next
            Trans.Commit()
        Catch
            Trans.Rollback()
            ' The rollback runs first, then Throw passes the original exception to the caller.
            Throw
        Finally
            GConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the given new and used quantities to an item's stock in this store (negative to take
    ''' them out), on the open GConn inside Trans.
    ''' </summary>
    Private Shared Sub AdjustStock(ItemNum As String, Store As String, NewQuantity As Decimal, UsedQuantity As Decimal, Trans As SqlTransaction)
        ' The update matches on both item number and store; an item with no inventory row for that
        ' store matches nothing and leaves stock unchanged without an error.
        Using Cmd As New SqlCommand("update inventory set in_stock = in_stock + @NewQuan, used_in_stock = used_in_stock + @UsedQuan where itemnum = @ItemNum and store_id = @Store", GConn, Trans)
            Cmd.Parameters.AddWithValue("@NewQuan", NewQuantity)
            Cmd.Parameters.AddWithValue("@UsedQuan", UsedQuantity)
            Cmd.Parameters.AddWithValue("@ItemNum", ItemNum)
            Cmd.Parameters.AddWithValue("@Store", Store)
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Clearing myST discards the transfer in progress.
        myST = Nothing
        Me.Close()
    End Sub
End Class
