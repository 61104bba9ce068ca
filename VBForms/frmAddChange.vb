Imports DBClasses

''' <summary>
''' Collects condition, quantity and cost for one transfer item; the caller reads the public fields
''' after OK.
''' </summary>
Public Class frmAddChange

    Public ExistingItem As Boolean  'If the item already exists
    Public Used As Boolean          'True if used part, False if new part
    Public Quantity As Single       'Number of items to transfer
    Public NewCost As Single        'Cost of the new item
    Public UsedCost As Single       'Cost of the used item
    Private NewTotal As Single      'Quantity of new items
    Private UsedTotal As Single     'Quantity of used items

    Public Function InitializeData(ByVal ItemID As String) As Boolean

        'Initialize the dialog box.  If adding a new item, form will have to be
        'repopulated

        Dim ds As DataSet
        Dim rowST As DataRow        'The transfer item
        Dim rowI As DataRow         'The corresponding row from Inventory

        'Find the item.  If it already exists in database, then pull the data from there
        'OW, go look in inventory for this new item

        ds = DBUtility.GetDataset("select * from storetransferitems where itemnum = '" & Replace(ItemID, "'", "''") & "' and storetransferid = " & myST.StoreTransferID.ToString & " and from_storeid = '" & Replace(myST.Source, "'", "''") & "'", "Item", GConn)
        If ds.Tables(0).Rows.Count <> 0 Then
            ExistingItem = True
            rowST = ds.Tables(0).Rows(0)
            ' A NULL in any of these columns makes the conversion to Single throw.
            NewTotal = rowST("new_quan")
            UsedTotal = rowST("used_quan").ToString
            NewCost = rowST("new_cost").ToString
            UsedCost = rowST("used_cost").ToString
        Else

            'Go look in Inventory to find this item

            ExistingItem = False

            ds = DBUtility.GetDataset("select * from inventory where itemnum = '" & Replace(ItemID, "'", "''") & "'", "Item", GConn)

            If ds.Tables(0).Rows.Count = 0 Then
                MsgBox("Item not found", , "Store Transfers")
                Return False
            End If

            rowI = ds.Tables(0).Rows(0)

            NewTotal = 0
            UsedTotal = 0

            NewCost = rowI("cost")
            UsedCost = rowI("used_cost")

        End If

        'Set defaults

        rdoNew.Checked = True
        txtQuan.Text = "1"
        ' CheckedChanged won't fire if New was already checked, so the cost is set here.
        txtCost.Text = FormatCurrency(NewCost)

        Return True

    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Not IsNumeric(txtQuan.Text) Then
            MsgBox("Invalid quantity", , "Store Transfers")
            Return
        End If

        If Not IsNumeric(txtCost.Text) Then
            MsgBox("Invalid cost", , "Store Transfers")
            Return
        End If

        ' Zero passes; only negative costs are rejected, and quantity is only checked for being
        ' numeric.
        If CSng(txtCost.Text) < 0 Then
            MsgBox("Cost must be greater than 0", , "Store Transfers")
            Return
        End If

        Used = rdoUsed.Checked
        Quantity = txtQuan.Text.Trim
        If Used Then
            ' The text is still currency-formatted, e.g. "$12.50", which converts to 12.5.
            UsedCost = txtCost.Text.Trim
        Else
            NewCost = txtCost.Text.Trim
        End If

        ' Setting DialogResult closes the modal dialog; early returns keep it open.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub txtCost_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCost.LostFocus
        'Reformat the currency

        If txtCost.Text <> "" Then
            txtCost.Text = FormatCurrency(txtCost.Text)
        Else
            txtCost.Text = FormatCurrency(0)
        End If

    End Sub

    ''' <summary>
    ''' Fires on check and uncheck, so picking Used swaps in the used cost, discarding any edit.
    ''' </summary>
    Private Sub rdoNew_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoNew.CheckedChanged
        If rdoNew.Checked Then
            txtCost.Text = FormatCurrency(NewCost)
        Else
            txtCost.Text = FormatCurrency(UsedCost)
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmAddChange_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtQuan.Focus()
    End Sub
End Class
