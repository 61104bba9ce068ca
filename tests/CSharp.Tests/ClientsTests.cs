/*
 * Runs the corporate and store service clients and the item picker screens against a server
 * process that one xUnit fixture starts for the whole "EnterpriseServer" collection. The fixture
 * finds the solution root, rebuilds a data folder seeded with one user, one store and three
 * orders, and runs the server's start script. When the collection is done, it kills the process
 * whose id the script wrote to server.pid. Each test instance builds its own client on the
 * fixture's port. The picker tests queue their button presses with WhenShown before calling
 * DoSearch, because DoSearch shows its form modally and does not return until that form closes.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Clients;
using CorpPOCO;
using EPOSCorpServiceS;
using SearchScreens;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>
    /// Starts the enterprise server stand-in with its script on a fresh data folder, seeded with the
    /// account, the stores and the web-shop orders that no client call saves.
    /// </summary>
    public class EnterpriseServerFixture : IDisposable
    {
        /// <summary>
        /// Kept as a string because the client constructors take the port as text; the same value
        /// is passed to start.sh.
        /// </summary>
        public const string Port = "7597";
        /// <summary>
        /// The login pos/secret matches the single Users entry written into data.json, so every
        /// client built from Pos can log in.
        /// </summary>
        public static readonly Credentials Pos = new Credentials("pos", "secret", "", "");
        readonly string data;

        public EnterpriseServerFixture()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            // Walks up from the test binaries' folder until Enterprise.sln is found; if it is
            // never found, GetDirectoryName ends at null and Path.Combine throws.
            while (!File.Exists(Path.Combine(root, "Enterprise.sln")))
                root = Path.GetDirectoryName(root);
            data = Path.Combine(root, ".data", "enterprise-cs");
            // Deleting and recreating the folder gives each run an empty store, so items saved by
            // an earlier run cannot clash with this one.
            if (Directory.Exists(data))
                Directory.Delete(data, true);
            Directory.CreateDirectory(data);
            // Builds three orders with IDs 1 to 3, shipment IDs 10 + i and tracking numbers "1Z" +
            // i; for i = 2 that gives order 2, shipment 12 and tracking 1Z2, which the order test
            // reads back.
            string orders = string.Join(",", new[] { 1, 2, 3 }.Select(i => "{\"OrderID\": " + i + ", \"DateOrdered\": \"2026-01-0" + i
                + "T10:00:00\", \"Shipments\": [{\"ShipmentID\": " + (10 + i) + ", \"Carrier\": \"UPS\", \"TrackingNumber\": \"1Z" + i + "\"}]}"));
            File.WriteAllText(Path.Combine(data, "data.json"), "{\"Users\": {\"pos\": \"secret\"}, "
                + "\"Stores\": [{\"StoreID\": \"1001\", \"Description\": \"Main\"}], \"Orders\": [" + orders + "]}");
            // WaitForExit waits only for the script, so the script has to leave the server running
            // and write server.pid before it returns; Dispose depends on that file.
            Process.Start(new ProcessStartInfo("bash", Path.Combine(root, "stubs", "EnterpriseServer", "start.sh") + " " + data + " " + Port) { UseShellExecute = false }).WaitForExit();
        }

        public void Dispose()
        {
            // Kills the process by the id the script recorded; the data folder stays until the
            // next fixture start deletes it.
            Process.GetProcessById(int.Parse(File.ReadAllText(Path.Combine(data, "server.pid")).Trim())).Kill();
        }
    }

    /// <summary>
    /// Binds the fixture to the collection name, so xUnit creates one server for every class marked
    /// [Collection("EnterpriseServer")] and disposes it after the last one.
    /// </summary>
    [CollectionDefinition("EnterpriseServer")]
    public class EnterpriseServerCollection : ICollectionFixture<EnterpriseServerFixture> { }

    [Collection("EnterpriseServer")]
    public class ClientsTests
    {
        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets a fresh client; all of them
        /// share the one server and its data.
        /// </summary>
        readonly CorpSClient corp = new CorpSClient("127.0.0.1", EnterpriseServerFixture.Port, EnterpriseServerFixture.Pos);
        /// <summary>
        /// Receives the out status text of each client call; tests read it right after the call
        /// that set it.
        /// </summary>
        string message;

        /// <summary>
        /// Builds an active item whose department uses the same string as both ID and name; a test
        /// that needs a different department name overwrites it afterwards.
        /// </summary>
        static Item NewItem(string id, string name, decimal price, string department)
        {
            return new Item { ItemID = id, Name = name, Price = price, Active = true, Department = new Department { DepartmentID = department, Name = department } };
        }

        [Fact]
        public void SavedItemComesBackWithItsDepartmentCategoryAndVendor()
        {
            Item item = NewItem("LNK-1", "Linked", 5m, "LNK");
            item.Department.Name = "Linked things";
            item.Category = new Category { CategoryID = "CAT", Name = "Category" };
            item.Vendor = new Vendor { VendorID = "V1", Company = "Supplier" };
            Assert.True(corp.SaveItem(out message, item));

            // The round trip shows that GetItem rebuilds the links. The department's Items holds
            // this very Item object, and CategoryID is filled from the Category that was saved.
            Item back = corp.GetItem(out message, "LNK-1");
            Assert.Equal("OK", message);
            Assert.Equal("Linked things", back.Department.Name);
            Assert.Equal("CAT", back.CategoryID);
            Assert.Equal("Supplier", back.Vendor.Company);
            Assert.Same(back, back.Department.Items.Single());
            // A missing ID gives null rather than an exception, with "Not Found" as the message.
            Assert.Null(corp.GetItem(out message, "NONE"));
            Assert.Equal("Not Found", message);
        }

        // Pushes a button of an open dialog of type T as soon as it shows.
        static void WhenShown<T>(Action<T> act) where T : Form
        {
            // A WinForms Timer ticks through the thread's message loop, so this handler runs only
            // while a dialog's modal loop is pumping; it checks every 100 ms until a visible T
            // appears.
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                T form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                if (form == null) return;
                // Stopped before act runs, so a nested dialog that act opens cannot make this
                // handler fire a second time.
                timer.Stop();
                act(form);
            };
            timer.Start();
        }

        static C Find<C>(Form form, string name) where C : Control
        {
            // Searches child controls recursively; Single throws if the name is missing or
            // repeated, which fails the test.
            return (C)form.Controls.Find(name, true).Single();
        }

        [Fact]
        public void ItemPickerSearchesPagesAndReturnsThePickedItem()
        {
            Assert.True(corp.SaveItem(out message, NewItem("PG-1", "Cheap", 1m, "PG")));
            Assert.True(corp.SaveItem(out message, NewItem("PG-2", "Dear", 30m, "PG")));
            Assert.True(corp.SaveItem(out message, NewItem("PG-3", "Middle", 20m, "PG")));
            // Filled inside the timer callback but asserted only after DoSearch returns, so no
            // assertion throws while the modal loop is running.
            string firstPage = null, secondPage = null;
            // Queued before DoSearch, which shows frmItems modally. The nested WhenShown then
            // handles the search dialog that btnSearch opens from inside that form.
            WhenShown<frmItems>(items =>
            {
                WhenShown<frmItemSearch>(search =>
                {
                    Find<ComboBox>(search, "cboDepartment").SelectedItem = "PG";
                    // Sorting the PG items by price, descending, two per page: prices 30, 20 and 1
                    // give PG-2 and PG-3 on page 1 and PG-1 alone on page 2.
                    Find<ComboBox>(search, "cboSort").SelectedItem = ItemSortOptions.Price;
                    Find<CheckBox>(search, "chkDescending").Checked = true;
                    Find<NumericUpDown>(search, "nudPageSize").Value = 2;
                    Find<Button>(search, "btnOK").PerformClick();
                });
                Find<Button>(items, "btnSearch").PerformClick();
                firstPage = Find<Label>(items, "lblRecords").Text;
                Find<Button>(items, "btnNext").PerformClick();
                secondPage = Find<Label>(items, "lblRecords").Text;
                DataGridView grid = Find<DataGridView>(items, "Grid");
                // On the second page the only row is PG-1, so selecting row 0 makes DoSearch
                // return PG-1.
                grid.Rows[0].Selected = true;
                Find<Button>(items, "btnSelect").PerformClick();
            });

            Item picked = new clsSearch().DoSearch(corp);

            Assert.Equal("Record(s) 1 - 2 of 3", firstPage);
            Assert.Equal("Record(s) 3 - 3 of 3", secondPage);
            Assert.Equal("PG-1", picked.ItemID);
        }

        [Fact]
        public void SavedGridLayoutComesBackWhenThePickerOpensAgainUntilReset()
        {
            int saved = -1, reset = -1;
            // Looks up a menu entry by name among the drop-down items of every top-level menu in
            // ItemsMenuStrip.
            Func<Form, string, ToolStripItem> menu = (f, name) => Find<MenuStrip>(f, "ItemsMenuStrip").Items.OfType<ToolStripMenuItem>()
                .SelectMany(m => m.DropDownItems.OfType<ToolStripItem>()).Single(i => i.Name == name);
            WhenShown<frmItems>(items =>
            {
                // The width of column 3 is changed so that the saved layout differs from the
                // default, which the test expects to be 200.
                Find<DataGridView>(items, "Grid").Columns[3].Width = 222;
                menu(items, "mnuSaveGrid").PerformClick();
                Find<Button>(items, "btnExit").PerformClick();
            });
            // Closing with btnExit instead of selecting an item makes DoSearch return null.
            Assert.Null(new clsSearch().DoSearch(corp));
            WhenShown<frmItems>(items =>
            {
                saved = Find<DataGridView>(items, "Grid").Columns[3].Width;
                // Reset puts column 3 back to its default width; the form is closed again so that
                // the third DoSearch returns.
                menu(items, "mnuReset").PerformClick();
                reset = Find<DataGridView>(items, "Grid").Columns[3].Width;
                Find<Button>(items, "btnExit").PerformClick();
            });
            new clsSearch().DoSearch(corp);
            Assert.Equal(222, saved);
            Assert.Equal(200, reset);
        }

        [Fact]
        public void WrongPasswordIsRefusedAndRefreshRebuildsTheFaultedClient()
        {
            CorpSClient intruder = new CorpSClient("127.0.0.1", EnterpriseServerFixture.Port, new Credentials("pos", "guess", "", ""));
            // A wrong password fails on the first call with an exception whose message mentions
            // "password". After that, Open throws InvalidOperationException, so the client cannot
            // be reopened.
            Exception refused = Assert.ThrowsAny<Exception>(() => intruder.Test(out message));
            Assert.Contains("password", refused.Message);
            Assert.ThrowsAny<InvalidOperationException>(() => intruder.Open());

            CorpSClient faulted = intruder;
            // Refresh takes the variable by ref and puts a new client object in it, as the NotSame
            // check below shows.
            ClientUtility.Refresh(ref intruder);
            Assert.NotSame(faulted, intruder);
            // The shared client, which uses the right password, still passes Test after the
            // refused login.
            Assert.True(corp.Test(out message));
        }

        [Fact]
        public void OrdersComePagedWithShipmentsAndAreCountedNewOnce()
        {
            StoreSClient store = new StoreSClient("127.0.0.1", EnterpriseServerFixture.Port, EnterpriseServerFixture.Pos);
            int total;
            // With an empty filter and the arguments 2 and 100, the total reports all 3 seeded
            // orders, but the page holds only order 3.
            var page = store.GetOrders(out message, out total, new EPOSStoreServiceS.OrderFilter(), 2, 100);
            Assert.Equal(3, total);
            Assert.Equal(3, page.Single().OrderID);
            Assert.Equal("1Z2", store.GetOrder(out message, 2).Shipments.Single().TrackingNumber);
            // The first call counts the three seeded orders as new; the second returns 0, so each
            // order is counted as new once.
            Assert.Equal(3, store.NewOrdersReceived(out message));
            Assert.Equal(0, store.NewOrdersReceived(out message));
        }
    }
}
