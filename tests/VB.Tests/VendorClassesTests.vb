Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports System.IO
Imports VendorClasses
Imports Xunit

''' <summary>
''' The vendor loaders of VendorClasses against the SQL Server stand-in and the feed hosts: each loader's
''' update flow as the tool screens run it, then the rules those flows rest on.
''' </summary>
<Collection("VendorFeeds")>
Public Class VendorClassesTests
    Implements IDisposable

    Private Const Server As String = VendorFeedsFixture.Server
    Private ReadOnly Fixture As VendorFeedsFixture
    Private ReadOnly AppPath As String = AppContext.BaseDirectory
    Private ReadOnly Folder As String = VendorFeedsFixture.NewFolder()

    Public Sub New(Fixture As VendorFeedsFixture)
        Me.Fixture = Fixture
    End Sub

    <Fact>
    Public Sub BREUpdateFlowPricesTheStoreFromTheEncryptedPriceBook()
        AddItem("711719000011", 25D, 22D, 1, 0, False)
        AddItem("B2", 35D, 30D, 2, 0, False)
        AddItem("711719000035", 15D, 1D, 1, 0, True)
        ' Both items that are not locked get their store prices rewritten (711719000011 goes from
        ' a seeded used price of 22 to 20). The locked 711719000035 keeps its seeded used price of
        ' 1, which fits UpdateStoreDB counting 2 of the 3 items.
        Dim BRE As New BREdb(Folder, AppPath, Server, Fixture.License)
        Using New MessageBoxes
            ' CheckForUpdate returns 1 while no price book has been downloaded and 0 once
            ' DownloadFile has fetched one. The refused login further down shows -1.
            Assert.Equal(1, BRE.CheckForUpdate())
            Assert.True(BRE.DownloadFile(False))
            Assert.Equal(0, BRE.CheckForUpdate())
            Assert.True(BRE.UpdateFile())
            ' The loaded price book goes into the BRE database's Items table, separate from the
            ' store's Inventory in ESC_V20.
            Assert.Equal(3, Value("BRE", "select count(*) from Items"))
            Assert.Equal(0D, CDec(Value("BRE", "select Credit_Buy_Price_Complete from Items where SKU = 'B2'")))

            ' Two labels are queued, one fewer than the three seeded items.
            Assert.Equal(2, BRE.QueueLabels(False))
            Assert.Contains("711719000011", Report(Sub() BRE.PriceChangeReport()))
            ' The three flags select which store prices are written. With all three given here,
            ' both the used price and the two trade-in columns change.
            Assert.Equal(2, BRE.UpdateStoreDB(True, True, False))
            Assert.Equal(20D, CDec(Item("711719000011", "Used_Price")))
            Assert.Equal(10D, CDec(Item("711719000011", "Tradein_Price")))
            Assert.Equal(12D, CDec(Item("B2", "Tradein_Price_Cash")))
            Assert.Equal(1D, CDec(Item("711719000035", "Used_Price")))

            ' Pricing is adjusted on the price book rows, not on Inventory. B1 is read only from
            ' Items, since no store item with that number is seeded.
            Assert.Equal(3, BRE.AdjustPricing(50, 100))
            Assert.Equal(6, BRE.AdjustCents(99))
            Assert.Equal(5D, CDec(Value("BRE", "select Credit_Buy_Price_Complete from Items where SKU = 'B1'")))
            Assert.Equal(20.99D, CDec(Value("BRE", "select Used_Price_Complete from Items where SKU = 'B1'")))
        End Using
    End Sub

    ' The BRE screen as the user runs it: Update downloads and loads the price book, which enables
    ' Adjust Pricing, then the store update prices the store.
    <Fact>
    Public Sub BREScreenUpdatesThePriceBookThenPricesTheStore()
        AddItem("711719000011", 25D, 22D, 1, 0, False)
        ' The screen is hosted in a window so its buttons and message boxes behave as they do for
        ' a user.
        Using Screen As New VBForms.frmBRE(Server, Fixture.License), Window As Form = VBFormsTests.Host(Screen)
            ' Yes is the answer passed for the dialogs raised by the Update click.
            VBFormsTests.Run(AddressOf Screen.btnUpdates.PerformClick, DialogResult.Yes)
            Assert.Equal(VBForms.My.Resources.DBMResources.rsSuccessfullyCompletedBREUpdate, Screen.lblStatus.Text)
            Assert.True(Screen.btnAdjustPricing.Enabled)
            ' Only the trade-in box is ticked. So Tradein_Price moves from the seeded 0 to 10,
            ' while Used_Price keeps its seeded 22.
            Screen.chkUsed.Checked = False
            Screen.chkCategoryFilter.Checked = False
            Screen.chkTradeIn.Checked = True
            Dim Messages = VBFormsTests.Run(AddressOf Screen.btnUpdate.PerformClick, DialogResult.OK)
            Assert.Single(Messages)
            Assert.Equal(10D, CDec(Item("711719000011", "Tradein_Price")))
            Assert.Equal(22D, CDec(Item("711719000011", "Used_Price")))
        End Using
    End Sub

    ' The STL screen's Go downloads and converts the catalogue; its report opens on the desktop.
    <Fact>
    Public Sub STLScreenBuildsTheCatalogueAndOpensThePriceChangeReport()
        AddItem("978031000001", 20D, 0D, 0, 1, False)
        ' Item 978031000001 is seeded so the price-change report has a store item to compare
        ' against the catalogue.
        Using Screen As New VBForms.frmSTL(Server, Fixture.License), Window As Form = VBFormsTests.Host(Screen)
            VBFormsTests.Run(AddressOf Screen.btnGo.PerformClick, DialogResult.OK)
            Assert.Equal(VBForms.My.Resources.DBMResources.rsSTLSuccessfully, Screen.lblStatus.Text)
            Assert.Equal(2, Value("STL", "select count(*) from Products"))
            Dim Messages = VBFormsTests.Run(AddressOf Screen.btnPriceChange.PerformClick, DialogResult.OK)
            ' The single message is the saved-as text followed by the report path. Stripping the
            ' prefix's length leaves the path, which must be the file opened on the desktop.
            Assert.True(Desktop.Opened(Messages.Single().Substring(VendorClasses.My.Resources.DBMResources.rsVPDReportSavedAs.Length)))
        End Using
    End Sub

    <Fact>
    Public Sub BRECategoryFilterTakesTheCategoriesMarkedForUpdate()
        AddItem("711719000011", 25D, 22D, 1, 0, False)
        AddItem("B2", 35D, 30D, 2, 0, False)
        Dim BRE As BREdb = LoadBRE()
        ' My.Settings is shared by every test in the process, so the category list is put back in
        ' Finally even when an assertion fails.
        Dim Saved As StringCollection = VendorClasses.My.Settings.CatPercents
        Try
            ' Three fields: always applied; a fourth field says whether the category is updated.
            VendorClasses.My.Settings.CatPercents = New StringCollection From {"NES" & vbTab & "100" & vbTab & "100", "SNES" & vbTab & "100" & vbTab & "100" & vbTab & "False"}
            ' Only one item is counted. 711719000011 drops from 22 to 20, while B2 keeps its
            ' seeded used price of 30 because its category's fourth field is False.
            Assert.Equal(1, BRE.UpdateStoreDB(False, True, True))
            Assert.Equal(20D, CDec(Item("711719000011", "Used_Price")))
            Assert.Equal(30D, CDec(Item("B2", "Used_Price")))
        Finally
            VendorClasses.My.Settings.CatPercents = Saved
        End Try
    End Sub

    ' The list the category screen saves is the one the BRE screen's store update filters by.
    <Fact>
    Public Sub BREScreenFiltersByTheCategoriesTheCategoryScreenSaved()
        AddItem("711719000011", 25D, 22D, 1, 0, False)
        ' B2 is seeded at 25 so an update that wrongly reached it would show as a changed used
        ' price.
        AddItem("B2", 35D, 25D, 2, 0, False)
        LoadBRE()
        Dim Saved As StringCollection = VendorClasses.My.Settings.CatPercents
        Try
            Using Host As New Form, Screen As New VBForms.frmBRE(Server, Fixture.License)
                Host.Controls.Add(Screen)
                Host.Show()
                Screen.Show()
                ' The click opens the category screen as a separate form, found below among the
                ' open forms. Single fails if none or several are open.
                Screen.btnCatAdjustment.PerformClick()
                Dim Categories = Application.OpenForms.OfType(Of VBForms.frmCategoryAdjustments)().Single()
                For Each Row As DataGridViewRow In Categories.dgvExclusions.Rows
                    ' Column 1 is ticked for every category except SNES, leaving SNES as the one
                    ' category not updated.
                    Row.Cells(1).Value = Row.Cells(0).Value.ToString() <> "SNES"
                Next
                ' Saving writes the list into CatPercents, which the BRE screen's category filter
                ' reads.
                Categories.btnSave.PerformClick()
                Screen.chkUsed.Checked = True
                Screen.chkTradeIn.Checked = False
                Screen.chkCategoryFilter.Checked = True
                ' With the category filter on, B2 keeps 25 while 711719000011 is repriced to 20.
                VBFormsTests.Run(AddressOf Screen.btnUpdate.PerformClick, DialogResult.No)
                Assert.Equal(20D, CDec(Item("711719000011", "Used_Price")))
                Assert.Equal(25D, CDec(Item("B2", "Used_Price")))
            End Using
        Finally
            VendorClasses.My.Settings.CatPercents = Saved
            ' Saving after the restore persists the original list, so a later run does not start
            ' from the one this test saved.
            VendorClasses.My.Settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub FeedsAreRefusedWithoutTheLicensedFTPCredentials()
        ' Same FTP user name as the fixture's licence but a wrong password, so the feed host
        ' refuses the login.
        Dim Other As New eposl.License("VC9", "Enterprise", Date.Today.AddYears(1), Fixture.License.FTPUserName, "wrong")
        Dim VGPC As New VGPCdb(Folder, AppPath, Server, Other, False)
        Using Boxes As New MessageBoxes
            Assert.Equal(-1, New BREdb(Folder, AppPath, Server, Other).CheckForUpdate())
            Assert.False(VGPC.DownloadFile(False))
            ' The refusal is reported to the user through at least one window, which MessageBoxes
            ' closes and records.
            Assert.NotEmpty(Boxes.Shown)
        End Using
        ' The screens clean up after a failed download.
        VGPC.Cleanup()
        ' Cleanup removes the Downloaded folder under the loader's folder.
        Assert.False(Directory.Exists(Path.Combine(Folder, "Downloaded")))
    End Sub

    <Fact>
    Public Sub VGPCUpdateFlowPricesTheStoreFromThePriceGuide()
        AddItem("045496900001", 50D, 20D, 2, 1, False)
        AddItem("045496900002", 30D, 10D, 1, 1, False)
        AddItem("045496900003", 15D, 8D, 1, 0, False)
        ' The final False selects the regular price guide; the alternate feed test below passes
        ' True.
        Dim VGPC As New VGPCdb(Folder, AppPath, Server, Fixture.License, False)
        Using New MessageBoxes
            Assert.Equal(1, VGPC.CheckForUpdate())
            Assert.True(VGPC.DownloadFile(False))
            ' As with BRE, a completed download makes the next check report nothing new.
            Assert.Equal(0, VGPC.CheckForUpdate())
            Assert.True(VGPC.UpdateFile())
            ' Both rows of the twice-listed UPC are dropped; a row without ASIN is kept.
            Assert.Equal(2, Value("VGPC", "select count(*) from ItemsNew"))
            Assert.Equal("", Value("VGPC", "select ASIN from ItemsNew where SKU = 'V3'"))

            ' Used and new labels are queued separately and counted separately.
            Assert.Equal(2, VGPC.QueueUsedLabels())
            Assert.Equal(1, VGPC.QueueNewLabels())
            Assert.Contains("045496900001", Report(Sub() VGPC.PriceChangeReport()))
            ' All three flags are on. New price, used price and trade-in price are all written, so
            ' 045496900001 goes from 50/20 to 59.99/25.
            Assert.Equal(2, VGPC.UpdateStoreDB(True, True, True))
            Assert.Equal(59.99D, CDec(Item("045496900001", "Price")))
            Assert.Equal(25D, CDec(Item("045496900001", "Used_Price")))
            Assert.Equal(3D, CDec(Item("045496900003", "Tradein_Price")))
            ' 045496900002 keeps its seeded price of 30.
            Assert.Equal(30D, CDec(Item("045496900002", "Price")))

            Assert.Equal(2, VGPC.AdjustPricing(50, 100))
            ' AdjustCents(49) sets the cents of the adjusted prices, giving V1 a used price of
            ' 25.49.
            Assert.Equal(2, VGPC.AdjustCents(49))
            Assert.Equal(25.49D, CDec(Value("VGPC", "select Used_Price_Complete from ItemsNew where SKU = 'V1'")))
            Assert.Equal(6D, CDec(Value("VGPC", "select Credit_Buy_Price_Complete from ItemsNew where SKU = 'V1'")))
        End Using
    End Sub

    <Fact>
    Public Sub VGPCAlternateFeedTakesTheMajorRetailerPrices()
        AddItem("045496900001", 50D, 20D, 2, 1, False)
        ' True picks the alternate feed, whose prices differ from the regular guide's for the same
        ' UPC (54.99 here against 59.99).
        Dim VGPC As New VGPCdb(Folder, AppPath, Server, Fixture.License, True)
        Using New MessageBoxes
            Assert.True(VGPC.DownloadFile(False))
            Assert.True(VGPC.UpdateFile())
        End Using
        ' New prices alone are a store update too.
        Assert.Equal(1, VGPC.UpdateStoreDB(False, False, True))
        Assert.Equal(54.99D, CDec(Item("045496900001", "Price")))
        ' Used price is not selected, so the seeded 20 survives the first update.
        Assert.Equal(20D, CDec(Item("045496900001", "Used_Price")))
        ' Running again with used and trade-in selected sets used to 22 and trade-in to 11 and
        ' leaves the new price at 54.99.
        Assert.Equal(1, VGPC.UpdateStoreDB(True, True, True))
        Assert.Equal(54.99D, CDec(Item("045496900001", "Price")))
        Assert.Equal(22D, CDec(Item("045496900001", "Used_Price")))
        Assert.Equal(11D, CDec(Item("045496900001", "Tradein_Price")))
    End Sub

    <Fact>
    Public Sub STLFlowDownloadsTheCatalogueAndPricesTheStore()
        AddItem("978031000001", 20D, 0D, 0, 1, False)
        AddItem("9780310000022", 8.99D, 0D, 0, 1, False)
        Dim STL As New STLdb(Folder, AppPath, Server, Fixture.License)
        Using New MessageBoxes
            ' The STL file comes over HTTP, not FTP.
            Assert.True(STL.DownloadFile(False))
            ' The downloaded CSV holds no "=" characters.
            Assert.DoesNotContain("=", File.ReadAllText(Path.Combine(Folder, "Downloaded", "STL.csv")))
            Assert.True(STL.ConvertFile())
            Assert.Equal(2, STL.NumItems())
            ' EAN 9780310000022 gets category ZZ in Products.
            Assert.Equal("ZZ", Value("STL", "select Category from Products where EAN = '9780310000022'"))
            ' The cost is kept to three decimals (14.994).
            Assert.Equal(14.994D, CDec(Value("STL", "select Cost from Products where EAN = '978031000001'")))

            Assert.Contains("978031000001", Report(Sub() STL.PriceChangeReport()))
            Assert.Equal(2, STL.UpdateStoreDB(True, True))
            Assert.Equal(24.99D, CDec(Item("978031000001", "Price")))
            ' The update writes the catalogue's street date into the store item as well as the
            ' price.
            Assert.Equal(New Date(2026, 4, 15), Item("9780310000022", "Streetdate"))
        End Using
    End Sub

    <Fact>
    Public Sub AECFlowBuildsTheCatalogueThenMergesTheUpdate()
        ' Only 0746460000241 of the three seeded codes is repriced by the first update; the merged
        ' update reprices two.
        AddItem("0746460000241", 20D, 0D, 0, 1, False)
        AddItem("075678000010", 15.99D, 0D, 0, 1, False)
        AddItem("0724300000041", 5D, 0D, 0, 1, False)
        Dim AEC As New AECdb(Folder, AppPath, Server, Fixture.License)
        Using New MessageBoxes
            ' jbddata0.txt is the full catalogue that ConvertFile loads; jbddata.txt is the later
            ' update that UpdateFile merges.
            Feed("AEC", "jbddata0.txt")
            Assert.True(AEC.ConvertFile(1))
            ' 12-digit codes get their EAN-13 check digit, 11-digit codes their UPC-A check digit.
            Assert.Equal(3, AEC.NumItems())
            Assert.Equal("0746460000241", Value("AEC", "select UPC from Products where SKU = 'A2'"))
            Assert.Equal("075678000010", Value("AEC", "select UPC from Products where SKU = 'A1'"))
            Assert.Contains("0746460000241", Report(Sub() AEC.PriceChangeReport()))
            Assert.Equal(1, AEC.UpdateStoreDB(True))
            ' The first store update writes Retail_Price (20 to 21.99); after the merge the
            ' asserts read Price.
            Assert.Equal(21.99D, CDec(Item("0746460000241", "Retail_Price")))

            Feed("AEC", "jbddata.txt")
            Assert.True(AEC.UpdateFile())
            Assert.Equal(3, AEC.NumItems())
            ' The merge removes SKU A3 yet the count stays at 3.
            Assert.Equal(0, Value("AEC", "select count(*) from Products where SKU = 'A3'"))
            Assert.Equal(2, AEC.UpdateStoreDB(True))
            Assert.Equal(23.99D, CDec(Item("0746460000241", "Price")))
            Assert.Equal(11.99D, CDec(Item("0724300000041", "Price")))
        End Using
    End Sub

    <Fact>
    Public Sub SuperfileCatalogueIsReadAsItemsByTheSearchScreens()
        AddItem("0746460000241", 20D, 0D, 0, 1, False)
        Dim Superfile As New Superfiledb(Folder, AppPath, Server, Fixture.License)
        Using New MessageBoxes
            Feed("AEC", "jbddata0.txt")
            Assert.True(Superfile.ConvertFile(1))
            Feed("AEC", "jbddata.txt")
            Assert.True(Superfile.UpdateFile())
        End Using
        Assert.Equal(3, Superfile.NumItems())
        ' The title and suggested retail price come from the merged update, and that same 23.99
        ' reaches the store's Price.
        Assert.Equal("Second Album", Value("Superfile", "select Item_Title from Items where UPC_Number = '0746460000241'"))
        Assert.Equal(23.99D, CDec(Value("Superfile", "select Suggested_Retail_Price from Items where UPC_Number = '0746460000241'")))
        Assert.Equal(1, Superfile.UpdateStoreDB(True))
        Assert.Equal(23.99D, CDec(Item("0746460000241", "Price")))
    End Sub

    <Fact>
    Public Sub IngEntFlowFillsCategoryAndDepartmentAndSkipsLockedPrices()
        AddItem("711719500011", 60D, 0D, 0, 1, False)
        ' This item is locked, so its price of 25 survives the store update.
        AddItem("711719500028", 25D, 0D, 0, 1, True)
        Dim IngEnt As New IngEntdb(Folder, AppPath, Server, Fixture.License)
        Feed("IngEnt", "jbddata.txt")
        Using New MessageBoxes
            ' The string passed to ConvertFile is stored as the Department of the loaded products.
            Assert.True(IngEnt.ConvertFile("GAME"))
            Assert.Equal({"PS5", "XB1"}, IngEnt.GetItemCategories().Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).OrderBy(Function(c) c))
            Assert.Equal("GAME", Value("IngEnt", "select Department from Products where SKU = 'PS5-0001'"))
            Assert.Equal(1, IngEnt.UpdateStoreDB(True))
            Assert.Equal(69.99D, CDec(Item("711719500011", "Price")))
            Assert.Equal(25D, CDec(Item("711719500028", "Price")))

            ' The update replaces the rows of the SKUs it lists.
            Assert.True(IngEnt.UpdateFile("MOV"))
            Assert.Equal(2, IngEnt.NumItems())
            Assert.Equal("MOV", Value("IngEnt", "select Category from Products where SKU = 'PS5-0001'"))
        End Using
    End Sub

    ' ---------------- helpers ----------------

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes a new instance for each test and disposes it afterwards, so each test's
        ' folder is deleted along with everything it downloaded or wrote.
        Directory.Delete(Folder, True)
    End Sub

    ' The BRE price book downloaded and loaded into the BRE database.
    Private Function LoadBRE() As BREdb
        ' Used by the tests that only need the price book in place before exercising the store
        ' update.
        Dim BRE As New BREdb(Folder, AppPath, Server, Fixture.License)
        Using New MessageBoxes
            Assert.True(BRE.DownloadFile(False))
            Assert.True(BRE.UpdateFile())
        End Using
        Return BRE
    End Function

    ' A feed file dropped into the loader's Downloaded folder as jbddata.txt or jbddata0.txt.
    Private Sub Feed(Vendor As String, Name As String)
        ' Overwrite is on, so the update file can be dropped over a catalogue file of the same
        ' name.
        File.Copy(Path.Combine(AppPath, "Feeds", Vendor, Name), Path.Combine(Folder, "Downloaded", Name), True)
    End Sub

    ' Runs a price-change report and returns the report it wrote, once it shows on the desktop.
    Private Function Report(Job As Action) As String
        Job()
        ' Single requires exactly one .txt in the folder's root, so each test runs at most one
        ' report.
        Dim Written As String = Directory.GetFiles(Folder, "*.txt").Single()
        Assert.True(Desktop.Opened(Written))
        Return File.ReadAllText(Written)
    End Function

    Private Sub AddItem(ItemNum As String, Price As Decimal, UsedPrice As Decimal, UsedStock As Double, InStock As Double, Locked As Boolean)
        ' Existing rows and queued labels for the number are deleted first, so a seeded item
        ' always starts fresh and label counts see only this test's queue.
        Execute("ESC_V20", "delete from Inventory where ItemNum = @ItemNum; delete from LabelsToPrint where ItemNum = @ItemNum; " &
                "insert into Inventory (ItemNum, ItemName, Price, Retail_Price, Used_Price, Used_In_Stock, In_Stock, LockPrices) " &
                "values (@ItemNum, @ItemNum, @Price, @Price, @UsedPrice, @UsedStock, @InStock, @Locked)",
                New SqlParameter("@ItemNum", ItemNum), New SqlParameter("@Price", Price), New SqlParameter("@UsedPrice", UsedPrice),
                New SqlParameter("@UsedStock", UsedStock), New SqlParameter("@InStock", InStock), New SqlParameter("@Locked", Locked))
    End Sub

    Private Function Item(ItemNum As String, Column As String) As Object
        ' Only the item number is passed as a parameter; the column name is concatenated into the
        ' SQL text.
        Return Execute("ESC_V20", "select " & Column & " from Inventory where ItemNum = @ItemNum", New SqlParameter("@ItemNum", ItemNum))
    End Function

    Private Function Value(Database As String, Sql As String) As Object
        Return Execute(Database, Sql)
    End Function

    Private Function Execute(Database As String, Sql As String, ParamArray Parameters As SqlParameter()) As Object
        Using Conn As SqlConnection = Utilities.Database.CreateConnection(Server, Database, "", "")
            Conn.Open()
            Using Command As New SqlCommand(Sql, Conn)
                Command.Parameters.AddRange(Parameters)
                ' ExecuteScalar returns the first column of the first row, Nothing when there are
                ' no rows, and DBNull for a null value.
                Return Command.ExecuteScalar()
            End Using
        End Using
    End Function
End Class
