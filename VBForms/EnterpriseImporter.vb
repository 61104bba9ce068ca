' Imports items, categories, departments and vendors from CorpPOCO objects into the local
' Inventory, Categories, Departments and Vendors tables. Each import loads the row matching the
' object's key through a DBClasses.DataClassSQL adapter, edits it or adds a new row, and writes
' the table back with Update. The constructor loads this station's default tax flags and the
' server's ManageVendors option into fields that every later inventory import reads.
' ImportToInventory can first import the item's category and department. When ManageVendors is on,
' it runs each vendor number through CheckVendor, which fetches and imports unknown vendors
' through ImportVendor before the item refers to them. Failures inside the Try blocks come back as
' a False result.
Imports CorpPOCO

Public Class EnterpriseImporter
    ''' <summary>
    ''' The three tax defaults are overwritten in the constructor from the station's DefTax columns.
    ''' They are written to Tax_1 through Tax_3 in both the update and insert branches of
    ''' ImportToInventory.
    ''' </summary>
    Dim DefaultTax1 As Boolean = True
    Dim DefaultTax2 As Boolean = False
    Dim DefaultTax3 As Boolean = False
    ''' <summary>
    ''' Stays True unless the server's options say otherwise; a failed option fetch in the
    ''' constructor leaves it True. While True, an item is rejected unless each of its non-empty
    ''' vendor numbers exists locally or can be imported.
    ''' </summary>
    Dim ManageVendors As Boolean = True

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil. The table keys built into queries in this class pass through here.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Returns False when a step in the first Try throws, when a vendor check fails, or when Update
    ''' throws; otherwise True. Passing ImportCatDept as False skips the category and department
    ''' refresh.
    ''' </summary>
    Public Function ImportToInventory(ByVal CurrItem As CorpPOCO.Item, Optional ByVal ImportCatDept As Boolean = True) As Boolean
        ' Selects the Inventory row with this item number; its Table holds that row if the item
        ' exists, and the Update call at the end sends back whichever edit or add happened here.
        Dim DAInv As New DBClasses.DataClassSQL("Select * from Inventory where itemnum = '" & SqlText(CurrItem.ItemID) & "'", "Inventory", GConn, True)
        Dim CurrInvItem As DataRow

        Try
            ' Runs before the item is written so the Cat_ID and Dept_ID it points to are present
            ' locally; the item import goes on whatever these two calls return.
            If ImportCatDept Then
                ImportCategory(CurrItem.Category)
                ImportDepartment(CurrItem.Department)
            End If
            ' The count is used as a Boolean: any non-zero count edits row 0 in place, and zero
            ' builds a new row.
            If DAInv.Table.Rows.Count Then
                ' BeginEdit here and EndEdit further down group all field changes into one edit of
                ' the existing row, which Update then sends as a modification.
                DAInv.Table.Rows(0).BeginEdit()
                DAInv.Table.Rows(0)("Active") = CurrItem.Active
                DAInv.Table.Rows(0)("Cat_ID") = CurrItem.CategoryID
                DAInv.Table.Rows(0)("ItemDesc1") = CurrItem.Description
                DAInv.Table.Rows(0)("ItemDesc2") = CurrItem.Description2
                DAInv.Table.Rows(0)("AltItemNum") = CurrItem.ItemID2
                DAInv.Table.Rows(0)("ItemNum") = CurrItem.ItemID
                DAInv.Table.Rows(0)("ItemName") = CurrItem.Name
                DAInv.Table.Rows(0)("Manufacturer") = CurrItem.Manufacturer
                ' Store_ID is fixed to "1001" here and in the category, department and vendor
                ' rows, so all imported rows carry the same store.
                DAInv.Table.Rows(0)("Store_ID") = "1001"
                DAInv.Table.Rows(0)("Dept_ID") = CurrItem.DepartmentID

                Dim LabelsToPrint As Integer
                ' The stored price must be read before it is overwritten below. Example: stored
                ' 9.99 against incoming 12.99 differ, so with In_Stock 5 five labels are queued;
                ' equal prices queue none. A NULL stored price makes CDbl throw, and the Catch
                ' turns that into False.
                If CDbl(DAInv.Table.Rows(0)("Price")) <> CDbl(CurrItem.Price) Then
                    LabelsToPrint = DAInv.Table.Rows(0)("In_Stock")
                Else
                    LabelsToPrint = 0
                End If

                DAInv.Table.Rows(0)("Price") = CurrItem.Price
                DAInv.Table.Rows(0)("Retail_Price") = CurrItem.RetailPrice
                DAInv.Table.Rows(0)("Reorder_Level") = CurrItem.NewMin
                DAInv.Table.Rows(0)("Reorder_Quantity") = CurrItem.ReorderQuantity
                DAInv.Table.Rows(0)("Tax_1") = DefaultTax1
                DAInv.Table.Rows(0)("Tax_2") = DefaultTax2
                DAInv.Table.Rows(0)("Tax_3") = DefaultTax3
                ' The And operator evaluates all three CheckVendor calls even after one fails, so
                ' each missing vendor is still tried. Returning here skips the Update call, so
                ' nothing from this item is written.
                If ManageVendors Then
                    If Not (CheckVendor(CurrItem.VendorID) And CheckVendor(CurrItem.VendorID2) And CheckVendor(CurrItem.VendorID3)) Then
                        Return False
                    End If
                    ' An empty vendor number leaves the stored Vendor_Number column as it was
                    ' instead of clearing it. CheckVendor accepts such numbers without a lookup.
                    If Not String.IsNullOrEmpty(CurrItem.VendorID) Then DAInv.Table.Rows(0)("Vendor_Number") = CurrItem.VendorID
                    If Not String.IsNullOrEmpty(CurrItem.VendorID2) Then DAInv.Table.Rows(0)("Vendor_Number2") = CurrItem.VendorID2
                    If Not String.IsNullOrEmpty(CurrItem.VendorID3) Then DAInv.Table.Rows(0)("Vendor_Number3") = CurrItem.VendorID3
                End If
                DAInv.Table.Rows(0)("Vendor_Part_Num") = CurrItem.VendorPartNum
                DAInv.Table.Rows(0)("Vendor_Part_Num2") = CurrItem.VendorPartNum2
                DAInv.Table.Rows(0)("Vendor_Part_Num3") = CurrItem.VendorPartNum3
                ' The two-argument If yields the cost when it has a value and DBNull.Value
                ' otherwise, so a missing cost is stored as NULL rather than zero.
                DAInv.Table.Rows(0)("Vendor_Cost") = If(CurrItem.VendorCost, DBNull.Value)
                DAInv.Table.Rows(0)("Vendor_Cost2") = If(CurrItem.VendorCost2, DBNull.Value)
                DAInv.Table.Rows(0)("Vendor_Cost3") = If(CurrItem.VendorCost3, DBNull.Value)
                DAInv.Table.Rows(0)("IsKit") = False
                DAInv.Table.Rows(0)("IsModifier") = False
                DAInv.Table.Rows(0)("Inv_Num_Barcode_Labels") = 1
                DAInv.Table.Rows(0)("Use_Serial_Numbers") = CurrItem.SerialNumbered
                DAInv.Table.Rows(0)("Num_Bonus_Points") = 0
                DAInv.Table.Rows(0)("IsRental") = False
                DAInv.Table.Rows(0)("Use_Bulk_Pricing") = False
                DAInv.Table.Rows(0)("Print_Ticket") = False
                DAInv.Table.Rows(0)("Print_Voucher") = False
                DAInv.Table.Rows(0)("Num_Days_Valid") = 0
                DAInv.Table.Rows(0)("Amazon") = False
                DAInv.Table.Rows(0)("Enable_OnSale") = False
                DAInv.Table.Rows(0)("IsMatrixItem") = False
                DAInv.Table.Rows(0)("Location") = CurrItem.Location
                DAInv.Table.Rows(0)("AutoWeigh") = False
                DAInv.Table.Rows(0)("numBoxes") = 0
                ' Dirty is set on every imported row here, as it is on categories, departments and
                ' vendors.
                DAInv.Table.Rows(0)("Dirty") = 1

                'Added 4/25/2018
                DAInv.Table.Rows(0)("ISBN") = CurrItem.ItemID3
                DAInv.Table.Rows(0)("Rated") = CurrItem.Rated
                DAInv.Table.Rows(0)("StreetDate") = If(CurrItem.StreetDate, DBNull.Value)
                DAInv.Table.Rows(0)("Returnable") = CurrItem.Returnable
                DAInv.Table.Rows(0)("Internet") = CurrItem.Online
                DAInv.Table.Rows(0)("Vendor_Disc1") = If(CurrItem.VendorDiscount, DBNull.Value)
                DAInv.Table.Rows(0)("Vendor_Disc2") = If(CurrItem.VendorDiscount2, DBNull.Value)
                DAInv.Table.Rows(0)("Vendor_Disc3") = If(CurrItem.VendorDiscount3, DBNull.Value)
                ' UseVendorDisc1-3 and PreorderMinPayment take no NULL: an empty value writes their default.
                DAInv.Table.Rows(0)("UseVendorDisc1") = If(CurrItem.UseVendorDiscount, False)
                DAInv.Table.Rows(0)("UseVendorDisc2") = If(CurrItem.UseVendorDiscount, False)
                DAInv.Table.Rows(0)("UseVendorDisc3") = If(CurrItem.UseVendorDiscount, False)

                Dim LabelsToPrint2 As Integer
                ' Same rule for used stock. Example: a used price going from 4.00 to 3.50 with
                ' Used_In_stock 2 gives LabelsToPrint2 = 2.
                If CDbl(DAInv.Table.Rows(0)("Used_Price")) <> CDbl(CurrItem.UsedPrice) Then
                    LabelsToPrint2 = DAInv.Table.Rows(0)("Used_In_stock")
                Else
                    LabelsToPrint2 = 0
                End If

                DAInv.Table.Rows(0)("Used_Price") = CurrItem.UsedPrice
                DAInv.Table.Rows(0)("Used_Max") = CurrItem.UsedMax
                DAInv.Table.Rows(0)("CutOut_Date") = If(CurrItem.CutOutDate, DBNull.Value)
                DAInv.Table.Rows(0)("InvFld1") = CurrItem.CustomerDisplay1
                DAInv.Table.Rows(0)("InvFld2") = CurrItem.CustomerDisplay2
                DAInv.Table.Rows(0)("DateEntered") = CurrItem.DateCreated
                DAInv.Table.Rows(0)("IsService") = CurrItem.Service
                DAInv.Table.Rows(0)("Tradein_Price") = CurrItem.TradeinPrice
                DAInv.Table.Rows(0)("Tradein_Price_2") = CurrItem.TradeinPrice2
                DAInv.Table.Rows(0)("Used_Price_2") = CurrItem.UsedPrice2
                DAInv.Table.Rows(0)("Tradein_Price_Cash") = CurrItem.TradeinPriceCash
                DAInv.Table.Rows(0)("Tradein_Price_Cash_2") = CurrItem.TradeinPriceCash2
                DAInv.Table.Rows(0)("Preorder_Date") = If(CurrItem.PreorderDate, DBNull.Value)
                DAInv.Table.Rows(0)("Label_Studio_Name") = CurrItem.Manufacturer2
                DAInv.Table.Rows(0)("IsDiscountCard") = False
                DAInv.Table.Rows(0)("ScriptMark") = False
                DAInv.Table.Rows(0)("Preorder") = CurrItem.Preorder
                DAInv.Table.Rows(0)("PreorderMinPayment") = If(CurrItem.PreorderMinPayment, 0D)
                DAInv.Table.Rows(0)("LockPrices") = False
                DAInv.Table.Rows(0)("EnableAutofill") = False
                DAInv.Table.Rows(0)("Notes") = CurrItem.Note
                ' A missing weight is stored as 0 rather than NULL; the insert branch does the
                ' same.
                If IsNothing(CurrItem.Weight) Then
                    DAInv.Table.Rows(0)("Weight") = 0
                Else
                    DAInv.Table.Rows(0)("Weight") = CurrItem.Weight
                End If
                DAInv.Table.Rows(0).EndEdit()
                ' Any earlier label rows for the item are removed first, so it ends with only the
                ' counts computed here. Each insert carries the item number, the new count and the
                ' used count positionally, one of them zero. When both prices changed, two rows
                ' result: e.g. ('X',5,0) and ('X',0,2). These statements run immediately, ahead of
                ' the inventory Update below.
                If LabelsToPrint2 > 0 Or LabelsToPrint > 0 Then DBClasses.DBUtility.ExecuteNonQuery("delete from labelstoprint where itemnum = '" & SqlText(CurrItem.ItemID) & "'", GConn)
                If LabelsToPrint2 > 0 Then DBClasses.DBUtility.ExecuteNonQuery("insert into labelstoprint values ('" & SqlText(CurrItem.ItemID) & "',0," & LabelsToPrint2 & ")", GConn)
                If LabelsToPrint > 0 Then DBClasses.DBUtility.ExecuteNonQuery("insert into labelstoprint values ('" & SqlText(CurrItem.ItemID) & "'," & LabelsToPrint & ",0)", GConn)
            Else
                ' NewRow takes the table's columns, but the row only joins the table at Rows.Add
                ' near the end of this branch.
                CurrInvItem = DAInv.Table.NewRow
                CurrInvItem("Active") = CurrItem.Active
                CurrInvItem("Cat_ID") = CurrItem.CategoryID
                ' Cost is written only for new items; the update branch leaves the stored cost
                ' unchanged.
                CurrInvItem("Cost") = CurrItem.Cost
                CurrInvItem("AltItemNum") = CurrItem.ItemID2
                CurrInvItem("ItemNum") = CurrItem.ItemID
                CurrInvItem("ItemName") = CurrItem.Name
                CurrInvItem("ItemDesc1") = CurrItem.Description
                CurrInvItem("ItemDesc2") = CurrItem.Description2
                CurrInvItem("Manufacturer") = CurrItem.Manufacturer
                CurrInvItem("Store_ID") = "1001"
                CurrInvItem("Dept_ID") = CurrItem.DepartmentID
                CurrInvItem("Price") = CurrItem.Price
                CurrInvItem("Retail_Price") = CurrItem.RetailPrice
                ' New items start with zero new and used stock, so no labels are queued for them.
                CurrInvItem("In_Stock") = 0
                CurrInvItem("Reorder_Level") = CurrItem.NewMin
                ' Derived from the range rather than copied as in the update branch: NewMin 3 and
                ' NewMax 10 give 10 - 3 + 1 = 8.
                CurrInvItem("Reorder_Quantity") = CurrItem.NewMax - CurrItem.NewMin + 1
                CurrInvItem("Tax_1") = DefaultTax1
                CurrInvItem("Tax_2") = DefaultTax2
                CurrInvItem("Tax_3") = DefaultTax3
                If ManageVendors Then
                    If Not (CheckVendor(CurrItem.VendorID) And CheckVendor(CurrItem.VendorID2) And CheckVendor(CurrItem.VendorID3)) Then
                        Return False
                    End If
                    If Not String.IsNullOrEmpty(CurrItem.VendorID) Then CurrInvItem("Vendor_Number") = CurrItem.VendorID
                    If Not String.IsNullOrEmpty(CurrItem.VendorID2) Then CurrInvItem("Vendor_Number2") = CurrItem.VendorID2
                    If Not String.IsNullOrEmpty(CurrItem.VendorID3) Then CurrInvItem("Vendor_Number3") = CurrItem.VendorID3
                End If
                CurrInvItem("Vendor_Part_Num") = CurrItem.VendorPartNum
                CurrInvItem("Vendor_Part_Num2") = CurrItem.VendorPartNum2
                CurrInvItem("Vendor_Part_Num3") = CurrItem.VendorPartNum3
                CurrInvItem("Vendor_Cost") = If(CurrItem.VendorCost, DBNull.Value)
                CurrInvItem("Vendor_Cost2") = If(CurrItem.VendorCost2, DBNull.Value)
                CurrInvItem("Vendor_Cost3") = If(CurrItem.VendorCost3, DBNull.Value)
                CurrInvItem("IsKit") = False
                CurrInvItem("IsModifier") = False
                CurrInvItem("Inv_Num_Barcode_Labels") = 1
                CurrInvItem("Use_Serial_Numbers") = CurrItem.SerialNumbered
                CurrInvItem("Num_Bonus_Points") = 0
                CurrInvItem("IsRental") = False
                CurrInvItem("Use_Bulk_Pricing") = False
                CurrInvItem("Print_Ticket") = False
                CurrInvItem("Print_Voucher") = False
                CurrInvItem("Num_Days_Valid") = 0
                CurrInvItem("Enable_OnSale") = False
                CurrInvItem("IsMatrixItem") = False
                CurrInvItem("Location") = CurrItem.Location
                CurrInvItem("AutoWeigh") = False
                CurrInvItem("numBoxes") = 0
                CurrInvItem("Dirty") = 1

                'Added 4/25/2018
                CurrInvItem("ISBN") = CurrItem.ItemID3
                CurrInvItem("Rated") = CurrItem.Rated
                CurrInvItem("StreetDate") = If(CurrItem.StreetDate, DBNull.Value)
                CurrInvItem("Returnable") = CurrItem.Returnable
                CurrInvItem("Internet") = CurrItem.Online
                CurrInvItem("Vendor_Disc1") = If(CurrItem.VendorDiscount, DBNull.Value)
                CurrInvItem("Vendor_Disc2") = If(CurrItem.VendorDiscount2, DBNull.Value)
                CurrInvItem("Vendor_Disc3") = If(CurrItem.VendorDiscount3, DBNull.Value)
                ' UseVendorDisc1-3 and PreorderMinPayment take no NULL: an empty value writes their default.
                CurrInvItem("UseVendorDisc1") = If(CurrItem.UseVendorDiscount, False)
                CurrInvItem("UseVendorDisc2") = If(CurrItem.UseVendorDiscount, False)
                CurrInvItem("UseVendorDisc3") = If(CurrItem.UseVendorDiscount, False)
                ' Used_Cost, like Cost, is set only when the item is first created.
                CurrInvItem("Used_In_stock") = 0
                CurrInvItem("Used_Cost") = CurrItem.UsedCost
                CurrInvItem("Used_Price") = CurrItem.UsedPrice
                CurrInvItem("Used_Max") = CurrItem.UsedMax
                CurrInvItem("CutOut_Date") = If(CurrItem.CutOutDate, DBNull.Value)
                CurrInvItem("InvFld1") = CurrItem.CustomerDisplay1
                CurrInvItem("InvFld2") = CurrItem.CustomerDisplay2
                CurrInvItem("DateEntered") = CurrItem.DateCreated
                CurrInvItem("IsService") = CurrItem.Service
                CurrInvItem("Tradein_Price") = CurrItem.TradeinPrice
                CurrInvItem("Tradein_Price_2") = CurrItem.TradeinPrice2
                CurrInvItem("Used_Price_2") = CurrItem.UsedPrice2
                CurrInvItem("Tradein_Price_Cash") = CurrItem.TradeinPriceCash
                CurrInvItem("Tradein_Price_Cash_2") = CurrItem.TradeinPriceCash2
                CurrInvItem("Preorder_Date") = If(CurrItem.PreorderDate, DBNull.Value)
                CurrInvItem("Label_Studio_Name") = CurrItem.Manufacturer2
                CurrInvItem("IsDiscountCard") = False
                CurrInvItem("ScriptMark") = False
                CurrInvItem("Preorder") = CurrItem.Preorder
                CurrInvItem("PreorderMinPayment") = If(CurrItem.PreorderMinPayment, 0D)
                CurrInvItem("LockPrices") = False
                CurrInvItem("EnableAutofill") = False
                CurrInvItem("Notes") = CurrItem.Note
                ' LocalOnly and the fields from the Synced columns down to Schedule are written
                ' only for new rows; later imports of the item keep whatever is stored.
                CurrInvItem("LocalOnly") = False
                If IsNothing(CurrItem.Weight) Then
                    CurrInvItem("Weight") = 0
                Else
                    CurrInvItem("Weight") = CurrItem.Weight
                End If
                ' New rows start with -1 for both synced quantities and 0 for the synced costs and
                ' SyncError.
                CurrInvItem("SyncedNewQuantity") = -1
                CurrInvItem("SyncedUsedQuantity") = -1
                CurrInvItem("SyncedNewCost") = 0
                CurrInvItem("SyncedUsedCost") = 0
                CurrInvItem("SyncError") = 0
                ' Missing NewMax or UsedMin values are stored as 0.
                If IsNothing(CurrItem.NewMax) Then
                    CurrInvItem("NewMax") = 0
                Else
                    CurrInvItem("NewMax") = CurrItem.NewMax
                End If
                If IsNothing(CurrItem.UsedMin) Then
                    CurrInvItem("UsedMin") = 0
                Else
                    CurrInvItem("UsedMin") = CurrItem.UsedMin
                End If
                CurrInvItem("Amazon") = False
                CurrInvItem("AgeRestricted") = False
                CurrInvItem("MinAge") = 0
                CurrInvItem("Schedule") = False

                ' Rows.Add puts the row in the Added state, which makes Update insert it.
                DAInv.Table.Rows.Add(CurrInvItem)
            End If
        Catch ex As Exception
            ' The message is shown and nothing is written back, since Update sits in the second
            ' Try.
            MsgBox(ex.Message)
            Return False
        End Try

        Try
            ' Sends the edited or added row to the database; on failure the message is shown and
            ' False returned, but any labelstoprint changes above are already done.
            DAInv.Update()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns True for an empty vendor number or one already in Vendors, without contacting the
    ''' server. Otherwise it fetches the vendor and imports it; an exception or a failed import
    ''' returns False.
    ''' </summary>
    Public Function CheckVendor(ByVal VendorID As String) As Boolean
        If Not String.IsNullOrEmpty(VendorID) Then
            ' Only a zero count triggers a server fetch. This query runs outside the Try, so a
            ' failure here propagates to the caller, where ImportToInventory's Catch turns it into
            ' False.
            If DBClasses.DBUtility.ExecuteCount("select count(*) from vendors where vendor_number = '" & SqlText(VendorID) & "'", GConn) = 0 Then
                Try
                    ' A new client is built from myEnterpriseSettings for each missing vendor.
                    Dim CorpClient As New Clients.CorpSClient(myEnterpriseSettings.CorpServerIP, myEnterpriseSettings.CorpPort, New Clients.Credentials(myEnterpriseSettings.UserName, myEnterpriseSettings.Password, myEnterpriseSettings.SC, ""))
                    Dim CorpVendor As Vendor
                    Dim ErrorMessage As String = ""
                    ' ErrorMessage is not examined; an exception from the call or the import, or a
                    ' False result from the import, aborts.
                    CorpVendor = CorpClient.GetVendor(ErrorMessage, VendorID)
                    If Not ImportVendor(CorpVendor) Then Return False
                Catch ex As Exception
                    ' The user is told which vendor failed; ImportToInventory then returns False
                    ' for the item.
                    MsgBox("Error importing vendor with vendor number " & VendorID & ".  Task aborted; if this error persists, contact Brightfield support.")
                    Return False
                End Try
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Writes one department keyed by Dept_ID, editing the existing row or adding a new one.
    ''' Failures return False without a message.
    ''' </summary>
    Public Function ImportDepartment(ByVal CurrDepartment As CorpPOCO.Department) As Boolean
        Dim DAdepartments As New DBClasses.DataClassSQL("Select * from Departments where Dept_ID='" & SqlText(CurrDepartment.DepartmentID) & "'", "Products", GConn, True)
        Dim CurrEPOSDept As DataRow
        ' A non-zero count reuses the fetched row; otherwise an unattached new row is filled and
        ' added afterwards.
        If DAdepartments.Table.Rows.Count Then
            CurrEPOSDept = DAdepartments.Table.Rows(0)
        Else
            CurrEPOSDept = DAdepartments.Table.NewRow
        End If
        Try
            CurrEPOSDept("Dept_ID") = CurrDepartment.DepartmentID
            CurrEPOSDept("Description") = CurrDepartment.Name
            CurrEPOSDept("TSDisplay") = True
            CurrEPOSDept("Type") = 0
            CurrEPOSDept("Cost_MarkUp") = False
            CurrEPOSDept("Dirty") = True
            ' Active is forced True, so re-importing reactivates an inactive department.
            CurrEPOSDept("Active") = True
            CurrEPOSDept("Dirty") = True
            CurrEPOSDept("Store_ID") = "1001"
            ' Only a row built with NewRow needs adding; the fetched row is already in the table
            ' and is written back as a modification.
            If DAdepartments.Table.Rows.Count = 0 Then DAdepartments.Table.Rows.Add(CurrEPOSDept)
        Catch ex As Exception
            Return False
        End Try
        Try
            ' An Update failure returns False silently, like the row-filling failure above.
            DAdepartments.Update()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes one category keyed by Cat_ID with the same fetch, edit or add, then Update pattern as
    ''' ImportDepartment, setting fewer columns. Failures return False without a message.
    ''' </summary>
    Public Function ImportCategory(ByVal CurrCategory As CorpPOCO.Category) As Boolean
        Dim DACategories As New DBClasses.DataClassSQL("Select * from Categories where Cat_ID='" & SqlText(CurrCategory.CategoryID) & "'", "Products", GConn, True)
        Dim CurrEposCat As DataRow
        If DACategories.Table.Rows.Count Then
            CurrEposCat = DACategories.Table.Rows(0)
        Else
            CurrEposCat = DACategories.Table.NewRow
        End If
        Try
            CurrEposCat("Cat_ID") = CurrCategory.CategoryID
            CurrEposCat("Description") = CurrCategory.Name
            CurrEposCat("TSDisplay") = True
            CurrEposCat("Active") = True
            CurrEposCat("Dirty") = True
            CurrEposCat("Store_ID") = "1001"
            ' Adds the row only when the query found none, so an existing category is updated
            ' rather than duplicated.
            If DACategories.Table.Rows.Count = 0 Then DACategories.Table.Rows.Add(CurrEposCat)
        Catch ex As Exception
            Return False
        End Try
        Try
            DACategories.Update()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    Public Sub New()
        ' A stations row whose host_name is this computer's name must exist; Rows(0) sits outside
        ' any Try, so with no such row the constructor throws.
        Dim dt As DataSet = DBClasses.DBUtility.GetDataset("select * from stations where host_name = '" & My.Computer.Name & "'", "stations", GConn)
        ' The DefTax column values are converted to Boolean on assignment.
        Me.DefaultTax1 = dt.Tables(0).Rows(0)("DefTax1")
        Me.DefaultTax2 = dt.Tables(0).Rows(0)("DefTax2")
        Me.DefaultTax3 = dt.Tables(0).Rows(0)("DefTax3")

        ' Any failure here, from connecting to reading the options, is swallowed, and
        ' ManageVendors keeps its current value.
        Try
            Dim CorpClient As New Clients.CorpSClient(myEnterpriseSettings.CorpServerIP, myEnterpriseSettings.CorpPort, New Clients.Credentials(myEnterpriseSettings.UserName, myEnterpriseSettings.Password, myEnterpriseSettings.SC, ""))
            Dim ErrorMessage As String = ""
            Dim OptionList As List(Of CorpPOCO.Option)
            OptionList = CorpClient.GetOptions(ErrorMessage)
            For Each option1 As CorpPOCO.Option In OptionList
                ' Value is converted to Boolean; if several options share the name, the last one
                ' in the list wins.
                If option1.Name = "ManageVendors" Then ManageVendors = option1.Value
            Next
        Catch

        End Try

    End Sub


    ''' <summary>
    ''' Writes one vendor keyed by Vendor_Number, editing the fetched row or adding a new one.
    ''' CheckVendor calls it only for vendors not yet present, so there it always takes the insert
    ''' branch.
    ''' </summary>
    Public Function ImportVendor(ByVal CurrVendor As CorpPOCO.Vendor) As Boolean
        Dim DAVendors As New DBClasses.DataClassSQL("Select * from Vendors where Vendor_Number='" & SqlText(CurrVendor.VendorID) & "'", "Vendors", GConn, True)

        Try
            If DAVendors.Table.Rows.Count Then
                DAVendors.Table.Rows(0).BeginEdit()
                DAVendors.Table.Rows(0)("Vendor_Number") = CurrVendor.VendorID
                DAVendors.Table.Rows(0)("First_Name") = CurrVendor.FirstName
                DAVendors.Table.Rows(0)("Last_Name") = CurrVendor.LastName
                DAVendors.Table.Rows(0)("Company") = CurrVendor.Company
                DAVendors.Table.Rows(0)("Address_2") = CurrVendor.Address2
                DAVendors.Table.Rows(0)("Address_1") = CurrVendor.Address
                DAVendors.Table.Rows(0)("City") = CurrVendor.City
                DAVendors.Table.Rows(0)("State") = CurrVendor.State
                DAVendors.Table.Rows(0)("Zip_Code") = CurrVendor.Zip
                DAVendors.Table.Rows(0)("Phone") = CurrVendor.Phone
                DAVendors.Table.Rows(0)("Phone2") = CurrVendor.Phone2
                DAVendors.Table.Rows(0)("Phone3") = CurrVendor.Phone3
                DAVendors.Table.Rows(0)("Fax") = CurrVendor.Fax
                DAVendors.Table.Rows(0)("email1") = CurrVendor.Email
                DAVendors.Table.Rows(0)("email2") = CurrVendor.Email2
                DAVendors.Table.Rows(0)("Vendor_Tax_Id") = CurrVendor.TaxID
                ' Missing commission or rent values become NULL through the two-argument If.
                DAVendors.Table.Rows(0)("Commission") = If(CurrVendor.Commission, DBNull.Value)
                DAVendors.Table.Rows(0)("Rent") = If(CurrVendor.Rent, DBNull.Value)
                DAVendors.Table.Rows(0)("Dirty") = True
                ' Active is forced True on update, so importing a vendor reactivates it.
                DAVendors.Table.Rows(0)("Active") = True
                DAVendors.Table.Rows(0)("Store_ID") = "1001"
                DAVendors.Table.Rows(0)("DefDiscount") = CurrVendor.DefaultDiscount
                DAVendors.Table.Rows(0)("UseVendorDisc") = CurrVendor.UseDiscount

                DAVendors.Table.Rows(0).EndEdit()
            Else
                ' The new row copies the same columns as the update branch and joins the table
                ' only at Rows.Add.
                Dim viewrow As DataRow = DAVendors.Table.NewRow
                viewrow("Vendor_Number") = CurrVendor.VendorID
                viewrow("First_Name") = CurrVendor.FirstName
                viewrow("Last_Name") = CurrVendor.LastName
                viewrow("Company") = CurrVendor.Company
                viewrow("Address_2") = CurrVendor.Address2
                viewrow("Address_1") = CurrVendor.Address
                viewrow("City") = CurrVendor.City
                viewrow("State") = CurrVendor.State
                viewrow("Zip_Code") = CurrVendor.Zip
                viewrow("Phone") = CurrVendor.Phone
                viewrow("Phone2") = CurrVendor.Phone2
                viewrow("Phone3") = CurrVendor.Phone3
                viewrow("Fax") = CurrVendor.Fax
                viewrow("email1") = CurrVendor.Email
                viewrow("email2") = CurrVendor.Email2
                viewrow("Vendor_Tax_Id") = CurrVendor.TaxID
                viewrow("Commission") = If(CurrVendor.Commission, DBNull.Value)
                viewrow("Rent") = If(CurrVendor.Rent, DBNull.Value)
                viewrow("Dirty") = True
                viewrow("Active") = True
                viewrow("Store_ID") = "1001"
                viewrow("DefDiscount") = CurrVendor.DefaultDiscount
                viewrow("UseVendorDisc") = CurrVendor.UseDiscount

                DAVendors.Table.Rows.Add(viewrow)
            End If
        Catch ex As Exception
            ' A failure while filling the row shows the message and returns False before any
            ' write.
            MsgBox(ex.Message)
            Return False
        End Try

        Try
            ' Unlike the row-filling failure, an Update failure returns False without a message,
            ' and CheckVendor then returns False as well.
            DAVendors.Update()
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
End Class
