''' <summary>
''' A paged item browser: it shows one page of dsItems in a grid and re-queries the database through
''' DBClasses.DBUtility.GetDataset when the user moves to the next or previous page. StartRow holds
''' the offset of the current page, and LoadGrid updates the count label and the paging buttons from
''' it. Selecting an item opens frmAddChange, and the quantities and costs entered there are merged
''' into myST.StoreTransferItems. Closing the form, or moving to a search, returns control to
''' frmGenerate or FLookup.
''' </summary>
Public Class frmList
    ''' <summary>
    ''' Zero-based offset of the first row on the current page. It moves in steps of 20.
    ''' </summary>
    Dim StartRow As Integer = 0
 
    ''' <summary>
    ''' Despite its name, this handles FormClosing. It shows frmGenerate again unless either form
    ''' has already been disposed.
    ''' </summary>
    Private Sub frmList_FormClosed(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Me.IsDisposed AndAlso Not frmGenerate.IsDisposed Then
            frmGenerate.Show()
        End If
    End Sub

    Private Sub frmList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadGrid()
    End Sub

    ''' <summary>
    ''' The grid's column collection returns Nothing for a missing column name, so each column named
    ''' here must exist in the Items table, or setting its header throws.
    ''' </summary>
    Private Sub LoadGrid()
        With grdItems
            .DataSource = dsItems.Tables("Items")
            .Columns("ItemNum").HeaderText = "Barcode"
            .Columns("ItemNum").Width = 100
            .Columns("Itemname").HeaderText = "Title"
            .Columns("Itemname").Width = 100
            .Columns("In_Stock").HeaderText = "New in stock"
            .Columns("In_Stock").Width = 75
            .Columns("Used_In_Stock").HeaderText = "Used in stock"
            .Columns("Used_In_Stock").Width = 75
            .Columns("Cost").HeaderText = "New Cost"
            .Columns("Cost").Width = 75
            .Columns("Used_Cost").HeaderText = "Used Cost"
            .Columns("Used_Cost").Width = 75
            .Columns("ItemDesc1").HeaderText = "Description"
            .Columns("ItemDesc1").Width = 100
            .Columns("Dept_ID").HeaderText = "Dept"
            .Columns("Dept_ID").Width = 75
            .Columns("Cat_ID").HeaderText = "Category"
            .Columns("Cat_ID").Width = 75
        End With

        ' For example, StartRow 20 with 20 rows loaded and RecordCount 45 gives "Items 21 to 40 of
        ' 45".
        lblCount.Text = "Items " & (StartRow + 1).ToString & " to " & (StartRow + dsItems.Tables("Items").Rows.Count).ToString & "  of " & RecordCount.ToString

        If StartRow <= 0 Then
            btnPrevious.Enabled = False
        Else
            btnPrevious.Enabled = True
        End If

        ' Next is disabled once the following page would start beyond the last record. With
        ' NumRecordsToShow 20 and RecordCount 45, StartRow 20 leaves Next enabled (40 > 44 is
        ' false), and StartRow 40 disables it.
        If StartRow + NumRecordsToShow > RecordCount - 1 Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A fresh frmLookup replaces FLookup, whereas Modify Search reuses the existing FLookup
    ''' instance.
    ''' </summary>
    Private Sub btnNewSearch_Click(sender As Object, e As EventArgs) Handles btnNewSearch.Click
        Me.Enabled = False
        FLookup = New frmLookup
        FLookup.Show()
        Me.Enabled = True
        Me.Hide()
    End Sub

    Private Sub btnModifySearch_Click(sender As Object, e As EventArgs) Handles btnModifySearch.Click
        Me.Enabled = False
        FLookup.Show()
        Me.Enabled = True
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        frmGenerate.Show()
        Me.Close()
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        ' All buttons are locked during the fetch. LoadGrid then sets Next and Previous from the
        ' new position, and Select is re-enabled last.
        btnNext.Enabled = False
        btnPrevious.Enabled = False
        btnSelect.Enabled = False

        ' The step is fixed at 20 and does not depend on NumRecordsToShow.
        StartRow += 20
        dsItems = DBClasses.DBUtility.GetDataset(SQLItems, "Items", GConn, StartRow, NumRecordsToShow)
        LoadGrid()

        btnSelect.Enabled = True
    End Sub

    Private Sub btnPrevious_Click(sender As Object, e As EventArgs) Handles btnPrevious.Click
        btnNext.Enabled = False
        btnPrevious.Enabled = False
        btnSelect.Enabled = False

        StartRow -= 20
        ' StartRow is clamped so the query never asks for a negative offset.
        If StartRow < 0 Then StartRow = 0
        dsItems = DBClasses.DBUtility.GetDataset(SQLItems, "Items", GConn, StartRow, NumRecordsToShow)
        LoadGrid()

        btnSelect.Enabled = True
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Using dlg As New frmAddChange
        Dim drv As DataGridViewRow

        drv = grdItems.CurrentRow
        If drv Is Nothing Then Exit Sub
        ' The item is processed only when InitializeData returns True for the selected barcode.
        If dlg.InitializeData(drv.Cells("ItemNum").Value.ToString) Then
            Dim sti As CorpPOCO.StoreTransferItem = Nothing
            ' This is a linear search, and the last matching entry wins.
            For Each sti1 As CorpPOCO.StoreTransferItem In myST.StoreTransferItems
                If sti1.ItemID = drv.Cells("ItemNum").Value.ToString Then
                    sti = sti1
                End If
            Next
            ' A new entry starts with all quantities at zero. It is added to the transfer only
            ' after OK and the negative check both pass.
            If IsNothing(sti) Then
                sti = New CorpPOCO.StoreTransferItem
                sti.ItemID = drv.Cells("ItemNum").Value.ToString
                sti.NewQuantityReceived = 0
                sti.NewQuantity = 0
                sti.UsedQuantity = 0
                sti.UsedQuantityReceived = 0
            End If
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If dlg.Used Then
                    ' The dialog quantity may be negative to reduce a line. If the total would
                    ' drop below zero, the item is left unchanged and a new entry is never added.
                    If sti.UsedQuantity + dlg.Quantity < 0 Then
                        MsgBox("This would result in negative quantity being transferred.  Quantity not added to transfer.", , "FenvoTia")
                        Exit Sub
                    End If
                    sti.UsedQuantity += dlg.Quantity
                Else
                    If sti.NewQuantity + dlg.Quantity < 0 Then
                        MsgBox("This would result in negative quantity being transferred.  Quantity not added to transfer.", , "FenvoTia")
                        Exit Sub
                    End If
                    sti.NewQuantity += dlg.Quantity
                End If
                ' Costs are overwritten with the dialog's values rather than accumulated.
                sti.UsedCost = dlg.UsedCost
                sti.NewCost = dlg.NewCost
                ' The Contains check stops an entry that is already in the list from being added
                ' twice.
                If Not myST.StoreTransferItems.Contains(sti) Then
                    myST.StoreTransferItems.Add(sti)
                End If
                frmGenerate.LoadGrid()
            End If
            drv = Nothing
        End If
        End Using
    End Sub

    Private Sub grdItems_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdItems.CellContentDoubleClick
        ' Double-clicking a cell reuses the Select button's logic.
        btnSelect_Click(btnSelect, New System.EventArgs)
    End Sub
End Class
