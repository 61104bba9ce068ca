Imports System.IO
Imports Xunit

''' <summary>
''' Starts the enterprise server stand-in with its script on a fresh data folder (head office on
''' port 7598, store server on 7599, one program), seeded with what no client call saves: the
''' account, the stores, their stock of item MS-1, the head-office options and two web-shop orders.
''' The settings file the COM classes read points at it.
''' </summary>
Public Class EnterpriseServerFixture
    Implements IDisposable

    ''' <summary>
    ''' The per-run folder that the fixture seeds and hands to the server script. Dispose reads
    ''' server.pid from this folder, so the script has to write that file here.
    ''' </summary>
    Private ReadOnly DataDir As String
    ''' <summary>
    ''' This instance is read back from the settings file after CreateFile has written it, so the
    ''' tests check what the file holds and not the instance that wrote it.
    ''' </summary>
    Public ReadOnly Settings As ClientsCOM.EnterpriseSettings

    Public Sub New()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries until it reaches a folder holding Enterprise.sln, so the
        ' tests have to run from somewhere beneath a checkout that has that file.
        Do Until File.Exists(Path.Combine(root, "Enterprise.sln"))
            root = Path.GetDirectoryName(root)
        Loop
        DataDir = Path.Combine(root, ".data", "enterprise-vb")
        ' Deleting the folder first means every run starts from the seed below alone, and records
        ' saved by earlier runs cannot reach the assertions.
        If Directory.Exists(DataDir) Then Directory.Delete(DataDir, True)
        Directory.CreateDirectory(DataDir)
        ' Seeds what the tests read but never save: the pos/secret account the settings use,
        ' stores 1001 Main and 1002 North, their MS-1 stock (5 new and 1 used at 1001, 2 and 0 at
        ' 1002), two options in this order, and orders 1 and 2 for CheckForNewOrders.
        File.WriteAllText(Path.Combine(DataDir, "data.json"), "{""Users"": {""pos"": ""secret""}, " &
            """Stores"": [{""StoreID"": ""1001"", ""Description"": ""Main""}, {""StoreID"": ""1002"", ""Description"": ""North""}], " &
            """ItemStoreInformations"": [{""StoreID"": ""1001"", ""ItemID"": ""MS-1"", ""NewQuantity"": 5, ""UsedQuantity"": 1}, " &
            "{""StoreID"": ""1002"", ""ItemID"": ""MS-1"", ""NewQuantity"": 2, ""UsedQuantity"": 0}], " &
            """Options"": [{""Name"": ""ManageVendors"", ""Value"": ""False""}, {""Name"": ""Tax"", ""Value"": ""7""}], " &
            """Orders"": [{""OrderID"": 1, ""DateOrdered"": ""2026-01-01T10:00:00""}, {""OrderID"": 2, ""DateOrdered"": ""2026-01-02T10:00:00""}]}")
        ' WaitForExit waits only for the script. The server keeps serving ports 7598 and 7599
        ' until Dispose kills it by its recorded process ID.
        Process.Start(New ProcessStartInfo("bash", Path.Combine(root, "stubs", "EnterpriseServer", "start.sh") & " " & DataDir & " 7598 7599") With {.UseShellExecute = False}).WaitForExit()
        Dim written As New ClientsCOM.EnterpriseSettings
        Assert.True(written.CreateFile("127.0.0.1", "7598", "localhost", "7599", "pos", "secret", ""))
        Settings = New ClientsCOM.EnterpriseSettings
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kills the server whose ID the start script wrote. Without this the ports stay taken for
        ' the next run.
        Process.GetProcessById(CInt(File.ReadAllText(Path.Combine(DataDir, "server.pid")).Trim())).Kill()
    End Sub
End Class

''' <summary>
''' One fixture instance, and so one server and one data set, serves every test in this collection.
''' Records saved by one test stay visible to the others, so each test uses its own IDs.
''' </summary>
<CollectionDefinition("EnterpriseServer")>
Public Class EnterpriseServerCollection
    Implements ICollectionFixture(Of EnterpriseServerFixture)
End Class

''' <summary>
''' The COM classes as the POS calls them: Initialize with the settings, then each method.
''' </summary>
<Collection("EnterpriseServer")>
Public Class ClientsCOMTests
    Private ReadOnly Settings As ClientsCOM.EnterpriseSettings
    Private ReadOnly Corp As New ClientsCOM.CorpSClient
    Private ReadOnly Store As New ClientsCOM.StoreSClient
    ''' <summary>
    ''' Each call that takes this overwrites it with the server's reply text.
    ''' </summary>
    Private Response As String = ""

    Public Sub New(fixture As EnterpriseServerFixture)
        Settings = fixture.Settings
        ' Both clients get the shared settings before any test method calls them.
        Corp.Initialize(Settings)
        Store.Initialize(Settings)
    End Sub

    <Fact>
    Public Sub SettingsFileGivesBothServersAddresses()
        Assert.Equal("7598", Settings.CorpPort)
        Assert.Equal("127.0.0.1", Settings.StoreServerIP)
        ' Test's reply includes pos, the account name taken from the settings.
        Assert.True(Corp.Test(Response))
        Assert.Contains("pos", Response)
    End Sub

    <Fact>
    Public Sub CustomerSavedAtTheStoreIsKeptAtHeadOfficeWithItsBalance()
        Dim c As New ClientsCOM.Customer
        c.CustomerID = "C-1"
        c.FirstName = "Ann"
        c.CreditLimit = 1
        Assert.True(Store.SaveCustomer(Response, c))
        Dim t As New ClientsCOM.CustomerTransaction
        t.CustomerID = "C-1"
        t.TransactionID = 1
        ' The transactions alternate between the head-office and store clients, so both paths have
        ' to land on the same head-office balance.
        t.Amount = 25
        Assert.True(Corp.SaveCustomerTransaction(Response, t))
        t.TransactionID = 2
        t.Amount = -5.5
        Assert.True(Store.SaveCustomerTransaction(Response, t))
        ' 25 + (-5.5) = 19.5.
        Assert.Equal(19.5, Corp.GetCustomerBalance("C-1"))
        t.TransactionID = 3
        t.Amount = -18.5
        ' Brings the balance to 19.5 - 18.5 = 1.0, which GetCustomer has to report.
        Assert.True(Corp.SaveCustomerTransaction(Response, t))

        c = Corp.GetCustomer("C-1")
        Assert.Equal(1.0, c.Balance)
        Assert.Equal(1.0, c.CreditLimit)
        c.FirstName = "Anne"
        ' An update made at head office for store 1001 has to be readable through the store
        ' client.
        Assert.True(Corp.UpdateCustomer(Response, c, "1001"))
        Assert.Equal("Anne", Store.GetCustomer("C-1").FirstName)
        c.LastName = "Lee"
        Assert.True(Corp.SaveCustomer(Response, c))
        Assert.Equal("Lee", Corp.GetCustomer("C-1").LastName)
        ' An unknown ID still returns a customer object, whose CustomerID is Nothing, so callers
        ' test the ID rather than the object.
        Assert.Null(Corp.GetCustomer("NONE").CustomerID)
    End Sub

    <Fact>
    Public Sub GiftCardBalanceFollowsItsTransactions()
        Dim g As New ClientsCOM.GiftCard
        g.GiftCardID = "G-1"
        g.Balance = 50
        Assert.True(Corp.SaveGiftCard(Response, g))
        Dim t As New ClientsCOM.GiftCardTransaction
        t.GiftCardID = "G-1"
        t.TransactionID = 1
        t.Amount = -20
        Assert.True(Store.SaveGiftCardTransaction(Response, t))
        t.TransactionID = 2
        t.Amount = 5
        Assert.True(Corp.SaveGiftCardTransaction(Response, t))
        ' 50 - 20 + 5 = 35, the same whether read through the balance call or through the card
        ' record.
        Assert.Equal(35.0, Corp.GetGiftCardBalance("G-1"))
        Assert.Equal(35.0, Corp.GetGiftCard("G-1").Balance)
        g.GiftCardID = "G-2"
        ' The same object saved at the store under a new ID: G-2 gets its own 50 at head office
        ' without any transactions.
        Assert.True(Store.SaveGiftCard(Response, g))
        Assert.Equal(50.0, Corp.GetGiftCardBalance("G-2"))
    End Sub

    ''' <summary>
    ''' Builds an item that carries department D-1, category K-1 and vendor V-1, so each save of it
    ''' also brings those records along.
    ''' </summary>
    Private Function NewItem(id As String) As ClientsCOM.Item
        Dim v As New ClientsCOM.Vendor
        v.VendorID = "V-1"
        v.Company = "Supplier"
        Dim i As New ClientsCOM.Item
        i.ItemID = id
        i.Name = "Item " & id
        i.Price = 9.99
        i.SetDepartment("D-1", "Games")
        i.SetCategory("K-1", "Boxed")
        i.SetVendor1(v)
        Return i
    End Function

    <Fact>
    Public Sub ItemSavedAtHeadOfficeComesFromTheStoreWithItsDepartmentCategoryAndVendor()
        Assert.True(Corp.SaveItem(Response, NewItem("IT-1")))
        Dim i As ClientsCOM.Item = Store.GetItem("IT-1")
        Assert.Equal("Games", i.Department.Name)
        Assert.Equal("Boxed", i.Category.Name)
        ' The department, category and vendor saved with the item can also be read on their own,
        ' from the store and, for the vendor, from head office.
        Assert.Equal("Boxed", Store.GetCategory("K-1").Name)
        Assert.Equal("Games", Store.GetDepartment("D-1").Name)
        Assert.Equal("Supplier", Store.GetVendor("V-1").Company)
        Assert.Equal("Supplier", Corp.GetVendor("V-1").Company)

        i.Price = 12.5
        Assert.True(Store.SaveItem(Response, i))
        ' A price changed at the store has to reach head office.
        Assert.Equal(12.5, Corp.GetItem("IT-1").Price)
    End Sub

    <Fact>
    Public Sub OptionsNotificationsAndTheHeadOfficeAddress()
        Dim corpOptions As ClientsCOM.Options() = Corp.GetOptions()
        ' Two options were seeded, and the first is ManageVendors, so the returned order follows
        ' the seed.
        Assert.Equal(2, corpOptions.Length)
        Assert.Equal("False", corpOptions(0).Value)

        Dim o As New ClientsCOM.Options
        o.Name = "ReceiptFooter"
        o.Value = "Thanks"
        Assert.True(Store.SaveOptions(Response, {o}))
        o.Value = "Thank you"
        Assert.True(Store.SaveOptions(Response, {o}))
        ' Saving the same Name twice replaces its value. Single fails if a second entry was added.
        Assert.Equal("Thank you", Store.GetOptions().Single().Value)

        Assert.True(Store.SaveCorpAddress(Response, "10.1.1.5", "7597"))
        ' The store returns the saved head-office address as IP:port.
        Assert.Equal("10.1.1.5:7597", Store.GetServer())
        Assert.True(Corp.Notify(Response, "Price file ready"))
        ' Notify puts head office's reply into Response.
        Assert.Equal("Received", Response)
        ' After both clients refresh, Test still has to reach head office, even though the store's
        ' saved head-office address was changed.
        Corp.Refresh()
        Store.Refresh()
        Assert.True(Corp.Test(Response))
    End Sub

    <Fact>
    Public Sub TasksTransfersAndNewOrders()
        Dim a As New ClientsCOM.AssignedTask
        a.Destination = "1002"
        a.Status = "New"
        Dim task As New ClientsCOM.Task
        task.TaskID = 7
        task.Source = "1001"
        task.Type = "Item"
        task.AssignedTasks = a
        Assert.True(Store.SaveTask(Response, task))
        a.Status = "Done"
        Assert.True(Store.UpdateTaskStatus(Response, a))
        a.Destination = "9999"
        ' Destination 9999 matches no assigned task, so the status update is refused.
        Assert.False(Store.UpdateTaskStatus(Response, a))

        Dim st As New ClientsCOM.StoreTransfer
        st.Source = "1001"
        st.Destination = "1002"
        Assert.True(Store.SaveStoreTransfer(Response, st))
        Assert.StartsWith("Saved transfer", Response)

        ' The two seeded orders are counted once, and a second check finds nothing new.
        Assert.Equal(2, Store.CheckForNewOrders())
        Assert.Equal(0, Store.CheckForNewOrders())
    End Sub

    ''' <summary>
    ''' Runs act on the first visible form of type T once it is shown (by a modal or modeless Show).
    ''' </summary>
    Private Shared Sub WhenShown(Of T As Form)(act As Action(Of T))
        ' The timer ticks on the UI thread while a modal form runs its message loop, so act can
        ' drive a form that blocks the calling code.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   ' The timer stops before act runs, so act runs only once even
                                   ' if the form stays open.
                                   timer.Stop()
                                   act(f)
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function Find(Of C As Control)(f As Form, name As String) As C
        ' Single throws when the name matches no control or more than one, so a renamed control
        ' fails the test at once.
        Return DirectCast(f.Controls.Find(name, True).Single(), C)
    End Function

    <Fact>
    Public Sub SearchItemAndSearchCustomerReturnThePickedRecordsOrAnEmptyOneOnExit()
        Assert.True(Corp.SaveItem(Response, NewItem("SI-1")))
        WhenShown(Of SearchScreens.frmItems)(
            Sub(f)
                Dim grid = Find(Of DataGridView)(f, "Grid")
                ' Selects the row whose first cell is SI-1. First throws if the saved item is not
                ' in the grid.
                grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "SI-1").Selected = True
                Find(Of Button)(f, "btnSelect").PerformClick()
            End Sub)
        ' Blocks until the handler set up above clicks Select. The returned item still has the
        ' department that NewItem gave it.
        Dim picked As ClientsCOM.Item = Corp.SearchItem()
        Assert.Equal("Item SI-1", picked.Name)
        Assert.Equal("Games", picked.Department.Name)

        Dim c As New ClientsCOM.Customer
        c.CustomerID = "C-PICK"
        c.Company = "Acme"
        Assert.True(Corp.SaveCustomer(Response, c))
        WhenShown(Of SearchScreens.frmCustomers)(
            Sub(f)
                Find(Of TextBox)(f, "txtCustomerID").Text = "C-PICK"
                ' Find narrows the list to C-PICK before Select, so the picked record is the one
                ' just saved.
                Find(Of Button)(f, "btnFind").PerformClick()
                Find(Of Button)(f, "btnSelect").PerformClick()
            End Sub)
        Assert.Equal("Acme", Corp.SearchCustomer().Company)

        WhenShown(Of SearchScreens.frmCustomers)(Sub(f) Find(Of Button)(f, "btnExit").PerformClick())
        ' Leaving through Exit returns an empty customer whose CustomerID is Nothing.
        Assert.Null(Corp.SearchCustomer().CustomerID)
    End Sub

    <Fact>
    Public Sub StoreLookupShowsEachStoresStock()
        ' Gives MS-1 a head-office record so that the lookup label can show its name. The stock
        ' per store comes from the seed.
        Assert.True(Corp.SaveItem(Response, NewItem("MS-1")))
        ' The lookup is shown modelessly, so the form can be found among the open forms straight
        ' after this call.
        Corp.ShowStoreLookup(Settings, "MS-1")
        Dim f = Application.OpenForms.OfType(Of ClientsCOM.frmMultistoreLookup)().Single()
        ' Skips the grid's new-row placeholder and joins each row's cell values with spaces.
        Dim rows = Find(Of DataGridView)(f, "DataGridView1").Rows.Cast(Of DataGridViewRow)().
            Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToList()
        Dim label As String = Find(Of Label)(f, "lblResults").Text
        ' Closed before the asserts so that a failure does not leave the form open.
        f.Close()
        ' Each row is the StoreID, the description, and the new and used quantity for one seeded
        ' store.
        Assert.Equal({"1001 Main 5 1", "1002 North 2 0"}, rows)
        Assert.Equal("Item: MS-1, Item MS-1", label)
    End Sub
End Class
