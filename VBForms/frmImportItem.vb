' Shows an Item in a modal dialog and saves it as one new row in the inventory table. The item
' passed to the constructor fills mItem, and Load reads it, so it must not be Nothing. Load shows
' the item's category, name and number as read-only fields, fills the department list and sets the
' four numeric fields to zero. Save checks those four fields, copies the item and a fixed set of
' defaults into a fresh row, and inserts the row. Save sets DialogResult to OK and Cancel sets it
' to Cancel, which is how the caller learns the result.
Imports CommercePOCO
Imports DBClasses
Imports Utilities

Public Class frmImportItem

    Private mItem As Item

    ''' <summary>
    ''' Only the reference is kept in mItem. Load and Save read it later, and Save writes empty
    ''' strings back into its null text fields.
    ''' </summary>
    Sub New(ByRef myItem As CommercePOCO.Item)
        Me.InitializeComponent()
        mItem = myItem
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Or checks all four fields, and any one that is not numeric stops the save. IsNumeric
        ' rejects an empty box, so "12.5" passes but "" or "abc" does not.
        If Not IsNumeric(txtNewCost.Text) Or Not IsNumeric(txtNewInStock.Text) Or Not IsNumeric(txtUsedCost.Text) Or Not IsNumeric(txtUsedInStock.Text) Then
            MsgBox("Invalid value", MsgBoxStyle.OkOnly, "FenvoTia")
            Exit Sub
        End If
        ' The condition 1 = 0 returns no rows but still gives the inventory column layout. NewRow
        ' therefore has every column, and the row added below is the only one Update has to
        ' insert.
        Dim tSQL As String = "Select * from esc_v20..inventory where 1 = 0"
        Dim data As DataClassSQL = New DataClassSQL(tSQL, "inventory", gConn, True)
        Dim row As DataRow = data.Table.NewRow

        row.Item("ItemNum") = mItem.ItemID
        If Not IsNothing(mItem.ItemID2) Then
            row.Item("AltItemNum") = mItem.ItemID2
        Else
            row.Item("AltItemNum") = ""
        End If

        ' Every imported row gets this same store id.
        row.Item("Store_ID") = "1001"
        If Not IsNothing(mItem.ItemID3) Then
            row.Item("ISBN") = mItem.ItemID3
        Else
            row.Item("ISBN") = mItem.ItemID3
        End If
        row.Item("cat_id") = mItem.CategoryID
        ' This takes the combo's text as it stands, so a department typed by hand that is not in
        ' the list is saved too.
        row.Item("dept_ID") = cboDeptID.Text

        ' A null description is replaced on mItem itself, not only in the row.
        If IsNothing(mItem.Description) Then
            mItem.Description = ""
        End If
        row.Item("itemdesc1") = mItem.Description

        If IsNothing(mItem.Description2) Then
            mItem.Description2 = ""
        End If
        row.Item("itemdesc2") = mItem.Description2

        If IsNothing(mItem.Location) Then
            mItem.Location = ""
        End If
        row.Item("location") = mItem.Location

        If IsNothing(mItem.Manufacturer) Then
            mItem.Manufacturer = ""
        End If
        row.Item("Manufacturer") = mItem.Manufacturer

        If IsNothing(mItem.Manufacturer2) Then
            mItem.Manufacturer2 = ""
        End If
        row.Item("Label_STudio_Name") = mItem.Manufacturer2

        row.Item("ItemName") = mItem.Name
        ' These four values are the text that passed the IsNumeric check. The row's column types
        ' decide how each is converted on assignment.
        row.Item("Cost") = txtNewCost.Text
        row.Item("Used_Cost") = txtUsedCost.Text
        row.Item("In_STock") = txtNewInStock.Text
        row.Item("Used_In_Stock") = txtUsedInStock.Text

        If IsNothing(mItem.Note) Then
            mItem.Note = ""
        End If
        row.Item("Notes") = mItem.Note
        row.Item("Internet") = mItem.Online
        row.Item("Price") = mItem.Price
        row.Item("Used_Price") = mItem.UsedPrice
        row.Item("Weight") = mItem.Weight
        row.Item("Retail_Price") = mItem.Price

        '' Remaining Defaults
        row.Item("Reorder_Level") = 0 ' int
        row.Item("Reorder_Quantity") = 0 'int
        row.Item("Tax_1") = chkTax1.Checked ' bool
        row.Item("Tax_2") = chkTax2.Checked
        row.Item("Tax_3") = chkTax3.Checked
        row.Item("IsKit") = False
        row.Item("IsModifier") = False
        row.Item("Active") = True
        row.Item("Vendor_Part_Num") = ""
        row.Item("Vendor_Part_Num2") = ""
        row.Item("Vendor_Part_Num3") = ""
        row.Item("Inv_Num_Barcode_Labels") = 1 ' Integer
        row.Item("Use_Serial_Numbers") = False
        row.Item("Num_Bonus_Points") = 0 ' Int
        row.Item("IsRental") = False
        row.Item("Use_Bulk_Pricing") = False 'Boolean
        row.Item("Print_Ticket") = False
        row.Item("Print_Voucher") = False
        row.Item("Num_Days_Valid") = 0
        row.Item("Enable_OnSale") = False
        row.Item("IsMatrixItem") = False
        row.Item("AutoWeigh") = False
        row.Item("numBoxes") = 0
        row.Item("Dirty") = 1
        row.Item("Rated") = False
        row.Item("Returnable") = False
        row.Item("Internet") = True
        row.Item("UseVendorDisc1") = False
        row.Item("UseVendorDisc2") = False
        row.Item("UseVendorDisc3") = False
        row.Item("Used_Max") = 0
        ' DateEntered is the local time of the save, not of the import.
        row.Item("DateEntered") = DateTime.Now
        row.Item("IsService") = False
        row.Item("Tradein_Price") = 0
        row.Item("Tradein_Price_2") = 0
        row.Item("Used_Price_2") = 0
        row.Item("Tradein_Price_Cash") = 0
        row.Item("Tradein_Price_Cash_2") = 0
        row.Item("IsDiscountCard") = False
        row.Item("ScriptMark") = False
        row.Item("Preorder") = False
        row.Item("PreorderMinPayment") = 0
        row.Item("LockPrices") = False
        row.Item("EnableAutofill") = False
        row.Item("LocalOnly") = False
        row.Item("SyncedNewQuantity") = -1
        row.Item("SyncedUsedQuantity") = -1
        row.Item("SyncedNewCost") = 0
        row.Item("SyncedUsedCost") = 0
        row.Item("SyncError") = 0
        row.Item("NewMax") = 0
        row.Item("UsedMin") = 0
        row.Item("Amazon") = False
        row.Item("AgeRestricted") = False
        row.Item("MinAge") = 0
        row.Item("Schedule") = False

        ' The row only joins the table here, after every column is set. Update then writes it to
        ' the database.
        data.Table.Rows.Add(row)
        data.Update()
        ' This line runs only if Update did not throw. On an exception the dialog stays open
        ' without a result.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmImportItem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtCatID.Text = mItem.CategoryID
        txtCatID.Enabled = False

        txtItemName.Text = mItem.Name
        txtItemName.Enabled = False

        txtItemNum.Text = mItem.ItemID
        txtItemNum.Enabled = False

        ' Clearing first stops the departments from being listed twice if Load runs again.
        cboDeptID.Items.Clear()


        ' Each department id is shown as text, and Save sends back whichever text is selected.
        Dim ds As DataSet = DBUtility.GetDataset("select dept_id from esc_v20..departments", "departments", gConn)
        For Each row As DataRow In ds.Tables(0).Rows
            cboDeptID.Items.Add(row.Item(0).ToString())

        Next
        txtNewCost.Text = "0"
        txtNewInStock.Text = "0"
        txtUsedCost.Text = "0"
        txtUsedInStock.Text = "0"
        ' "0" is the default department when the user picks none.
        cboDeptID.Text = "0"

    End Sub
End Class
