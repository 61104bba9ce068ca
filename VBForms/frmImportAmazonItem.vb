' Collects store-specific details for one AZItem and saves it as a new inventory row. The
' constructor only stores the item, and Load reads it, so the item must be passed in before the
' form is shown. Load shows the item's category, name and number as read-only fields and fills the
' department list. It sets the cost and stock fields to zero and sets the tax boxes from this
' machine's station row. Save checks the four numeric fields, copies the item and the user's
' entries into one row with fixed defaults, writes it, and reports OK to the caller.
Imports System.Environment
Imports DBClasses
Imports CommercePOCO


Public Class frmImportAmazonItem


    Private mItem As AZItem

    Public Sub New(ByRef myItem As AZItem)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mItem = myItem


    End Sub

    ''' <summary>
    ''' Adds exactly one row per click; nothing here checks whether ItemNum already exists.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click

        ' Or evaluates all four checks; an empty box fails IsNumeric, so the defaults from Load
        ' must stay filled.
        If Not IsNumeric(txtNewCost.Text) Or Not IsNumeric(txtNewInStock.Text) Or Not IsNumeric(txtUsedCost.Text) Or Not IsNumeric(txtUsedInStock.Text) Then
            MsgBox("Invalid value", , "FenvoTia")
            Exit Sub
        End If

        ' The 1 = 0 filter returns no rows, so the table holds only the column schema and NewRow
        ' gets every inventory column.
        Dim cmd As New DataClassSQL("Select * from esc_v20..inventory where 1 = 0", "inventory", GConn, True)
        Dim nRow = cmd.Table.NewRow
        nRow("ItemNum") = mItem.ItemID
        ' Missing alternate identifiers are stored as empty strings rather than left unset.
        If Not IsNothing(mItem.ItemID2) Then
            nRow("AltItemNum") = mItem.ItemID2
        Else
            nRow("AltItemNum") = ""
        End If
        nRow("Store_ID") = "1001"
        If Not IsNothing(mItem.ItemID3) Then
            nRow("ISBN") = mItem.ItemID3
        Else
            nRow("ISBN") = ""
        End If

        nRow("cat_id") = mItem.CategoryID


        ' The department comes from the combo's text, so a typed value not in the loaded list is
        ' saved as typed. Load sets it to "0".
        nRow("dept_ID") = cboDeptID.Text

        ' Each null text field on the item is replaced with an empty string before it is copied.
        If IsNothing(mItem.Description) Then mItem.Description = ""
        nRow("itemdesc1") = mItem.Description
        If IsNothing(mItem.Description2) Then mItem.Description2 = ""
        nRow("itemdesc2") = mItem.Description2   'appear on second line of labels


        If IsNothing(mItem.Location) Then mItem.Location = ""
        nRow("location") = mItem.Location 'call item location for sorting order

        If IsNothing(mItem.Manufacturer) Then mItem.Manufacturer = ""
        nRow("Manufacturer") = mItem.Manufacturer

        If IsNothing(mItem.Manufacturer2) Then mItem.Manufacturer2 = ""
        nRow("Label_STudio_Name") = mItem.Manufacturer2

        nRow("ItemName") = mItem.Name

        ' The text from these boxes was checked by IsNumeric above, and the DataRow converts it to
        ' the column's type on assignment.
        nRow("Cost") = txtNewCost.Text

        nRow("Used_Cost") = txtUsedCost.Text


        nRow("In_STock") = txtNewInStock.Text

        nRow("Used_In_Stock") = txtUsedInStock.Text


        If IsNothing(mItem.Note) Then mItem.Note = "" 'notes attached to item  scroll box, history
        nRow("Notes") = mItem.Note

        nRow("Internet") = mItem.Online

        nRow("Price") = mItem.Price

        nRow("Used_Price") = mItem.UsedPrice

        nRow("Weight") = mItem.Weight

        ' Retail_Price reuses the item's Price, so both columns start equal.
        nRow("Retail_Price") = mItem.Price

        nRow("Reorder_Level") = 0

        nRow("Reorder_Quantity") = 0


        nRow("Tax_1") = chkTax1.Checked
        nRow("Tax_2") = chkTax2.Checked
        nRow("Tax_3") = chkTax3.Checked


        nRow("IsKit") = False
        nRow("IsModifier") = False
        nRow("Active") = True 'activate item
        nRow("Vendor_Part_Num") = "" 'always blank
        nRow("Vendor_Part_Num2") = ""
        nRow("Vendor_Part_Num3") = ""
        nRow("Inv_Num_Barcode_Labels") = 1
        nRow("Use_Serial_Numbers") = False
        nRow("Num_Bonus_Points") = 0
        nRow("IsRental") = False
        nRow("Use_Bulk_Pricing") = False
        nRow("Print_Ticket") = False
        nRow("Print_Voucher") = False
        nRow("Num_Days_Valid") = 0
        nRow("Enable_OnSale") = False
        nRow("IsMatrixItem") = False
        nRow("AutoWeigh") = False
        nRow("numBoxes") = 0

        nRow("Dirty") = 1


        nRow("Rated") = False                                  'is it adult rated game or book that requires proof of age?  if so mark checkbox
        nRow("Returnable") = False  'is it returnable?  if so mark checkbox
        ' This replaces the value copied from mItem.Online above, so every imported row is stored
        ' with Internet set to True.
        nRow("Internet") = True    'sold on internet
        nRow("UseVendorDisc1") = False
        nRow("UseVendorDisc2") = False
        nRow("UseVendorDisc3") = False


        nRow("Used_Max") = 0

        nRow("DateEntered") = Now 'date item was entered in the system
        nRow("IsService") = False

        nRow("Tradein_Price") = 0
        nRow("Tradein_Price_2") = 0
        nRow("Used_Price_2") = 0
        nRow("Tradein_Price_Cash") = 0
        nRow("Tradein_Price_Cash_2") = 0
        nRow("IsDiscountCard") = False
        nRow("ScriptMark") = False
        nRow("Preorder") = False
        nRow("PreorderMinPayment") = 0
        nRow("LockPrices") = False
        nRow("EnableAutofill") = False
        nRow("LocalOnly") = False
        nRow("SyncedNewQuantity") = -1
        nRow("SyncedUsedQuantity") = -1
        nRow("SyncedNewCost") = 0
        nRow("SyncedUsedCost") = 0
        nRow("SyncError") = 0
        nRow("NewMax") = 0
        nRow("UsedMin") = 0
        nRow("Amazon") = True
        nRow("AgeRestricted") = False
        nRow("MinAge") = 0
        nRow("Schedule") = False


        ' The row stays in memory until it is added to cmd.Table, and Update is then called to
        ' save it.
        cmd.Table.Rows.Add(nRow)
        cmd.Update()

        ' Setting DialogResult closes a modal form and tells the caller the save ran.
        Me.DialogResult = Windows.Forms.DialogResult.OK


    End Sub



    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmImportItem_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        txtCatID.Text = mItem.CategoryID
        txtCatID.Enabled = False
        txtItemName.Text = mItem.Name
        txtItemName.Enabled = False
        txtItemNum.Text = mItem.ItemID
        txtItemNum.Enabled = False
        cboDeptID.Items.Clear()
        ' The first column of each department row fills the combo list, in whatever order the
        ' query returns them.
        Dim rsdepts As DataSet = DBClasses.DBUtility.GetDataset("select dept_id from esc_v20..departments", "departments", GConn)
        Dim rs As DataSet
        For Each r As DataRow In rsdepts.Tables(0).Rows
            cboDeptID.Items.Add(r(0).ToString)
        Next

        txtNewCost.Text = "0"
        txtNewInStock.Text = "0"
        txtUsedCost.Text = "0"
        txtUsedInStock.Text = "0"
        cboDeptID.Text = "0"
        ' Doubling single quotes keeps a machine name with an apostrophe inside the SQL literal.
        rs = DBClasses.DBUtility.GetDataset("select * from stations where host_name = '" + MachineName.Replace("'", "''") + "'", "stations", GConn)
        ' With no station row, only the first tax defaults to checked; otherwise the station's
        ' DefTax1 to DefTax3 columns decide.
        If rs.Tables(0).Rows.Count = 0 Then
            chkTax1.Checked = True
            chkTax2.Checked = False
            chkTax3.Checked = False
        Else
            chkTax1.Checked = CBool(rs.Tables(0).Rows(0)("DefTax1"))
            chkTax2.Checked = CBool(rs.Tables(0).Rows(0)("DefTax2"))
            chkTax3.Checked = CBool(rs.Tables(0).Rows(0)("DefTax3"))
        End If

    End Sub
End Class
