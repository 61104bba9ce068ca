/*
 * Drives the FenvoTia back office through its real start-up and screens. Before each test, the
 * settings file is written, a licence is stored in FenvotiaL, the program is started as ADMIN and
 * the menu manager gets a fresh Panel as host. Helpers add entity rows, show forms, find controls,
 * press buttons or call private handlers by reflection, and pump Application.DoEvents after each
 * action so that handlers finish before the asserts. Screens that load in the background run under
 * a custom SynchronizationContext whose posted callbacks WaitFor executes on the test thread.
 * Printed jobs, the opened document and the scanner terminal are checked through spool folders,
 * /proc and a helper script.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CardProcessor;
using FenvoTia;
using FenvoTia.DashboardWidgets;
using StoreClasses;
using StoreClasses.Models;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>
    /// DisableParallelization stops these tests from running alongside other collections, and
    /// DatabasesFixture is shared across the whole collection.
    /// </summary>
    [CollectionDefinition("BackOffice", DisableParallelization = true)]
    public class BackOfficeCollection : ICollectionFixture<DatabasesFixture> { }

    /// <summary>
    /// The back office (FenvoTia) as its start makes it: a licence in FenvotiaL, the cashier ADMIN and
    /// this machine's station from the starter data; screens under Xvfb, alone (Mono's forms do
    /// not share the display with other tests' forms on other threads).
    /// </summary>
    [Collection("BackOffice")]
    public class FenvoTiaTests
    {
        /// <summary>
        /// Rebuilt by Program.Start for each test; several screens take it by ref.
        /// </summary>
        private clsMenuManager cmm;

        public FenvoTiaTests()
        {
            // A store's culture: prices print as "$1.00" on labels and receipts.
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-US");
            // Rewritten before every test, so a test that writes a different server into the file
            // does not affect the next one.
            new FenvoTia.StoreSettings().CreateFile(DatabasesFixture.Server, "7597");
            string m;
            var ldb = new eposldb.LicenseDatabase(DatabasesFixture.Server, "FenvotiaL");
            ldb.SaveSetting("CustomerID", "C001", out m);
            ldb.SaveSetting("Product", "Enterprise", out m);
            // StartNeedsALicenceAndFindsCashierAndStation deletes this licence to check that start
            // is then refused.
            ldb.SaveL("C001", "Enterprise", "SN001", "2099-12-31", out m);
            cmm = Program.Start("ADMIN", out m);
            // Start returns null and a message on failure; the message becomes the assert's text.
            Assert.True(cmm != null, m);
            // A detached Panel that hosts switched screens; tests that need the screens to be
            // visible give it a shown parent form.
            cmm.Host = new Panel();
        }

        /// <summary>
        /// Adds each object to the DbSet of its own runtime type, so rows of different entity types
        /// can be saved in one call with one SaveChanges.
        /// </summary>
        private static void Add(params object[] rows)
        {
            var db = EntityUtility.getEntities();
            foreach (var r in rows) db.Set(r.GetType()).Add(r);
            db.SaveChanges();
        }

        private static Inventory Item(string id, decimal price = 10, double stock = 1)
        {
            // Cost 4 is the figure the vendor return test expects as the cost of one returned
            // item.
            return new Inventory { ItemNum = id, ItemName = "Item " + id, Store_ID = "1001", Price = price, Cost = 4, In_Stock = stock, Active = true };
        }

        private static void Sale(int invoice, string item, double quantity, bool tradeIn = false, string customer = "101")
        {
            // Writes a closed ("C") invoice header and one line at 10 per unit; Grand_Total is 10
            // × quantity, so 3 units give 30, which the sales chart test checks.
            Add(new Invoice_Totals { Invoice_Number = invoice, DateTime = DateTime.Now, Status = "C", CustNum = customer, Grand_Total = 10 * (decimal)quantity, Discount = 0 },
                new Invoice_Itemized { Invoice_Number = invoice, LineNum = 1, ItemNum = item, DiffItemName = "Item " + item, Quantity = quantity, PricePer = 10, Trade_In = tradeIn });
        }

        /// <summary>Shows a screen (in a window of its own when it is not top-level) and lets it load.</summary>
        private static T Shown<T>(T f) where T : Control
        {
            Form form = f as Form;
            // A form that is not top-level cannot be shown on its own, so it is parented to a new
            // host form first.
            if (form != null && !form.TopLevel)
            {
                var host = new Form();
                f.Parent = host;
                host.Show();
            }
            f.Show();
            // DoEvents lets Load and other queued messages run before the caller inspects the
            // controls.
            Application.DoEvents();
            return f;
        }

        private static T Find<T>(Control root, string name) where T : Control
        {
            // First, unlike Single, accepts a name that appears more than once in nested controls
            // and takes the first match.
            return (T)root.Controls.Find(name, true).First();
        }

        private static void Click(Control root, string name)
        {
            Find<Button>(root, name).PerformClick();
            Application.DoEvents();
        }

        private static void Call(object target, string method, params object[] args)
        {
            // Invokes a private instance handler by name, used for KeyPress handlers that have no
            // button to click; the tests pass null as the sender.
            target.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(target, args);
            Application.DoEvents();
        }

        /// <summary>Runs what is posted to it when the test waits, on the test's thread.</summary>
        private class UiContext : System.Threading.SynchronizationContext
        {
            /// <summary>
            /// Callbacks can be queued from any thread, but they run only when WaitFor drains the
            /// queue on the test thread.
            /// </summary>
            public readonly System.Collections.Concurrent.ConcurrentQueue<System.Action> Posted = new System.Collections.Concurrent.ConcurrentQueue<System.Action>();
            /// <summary>
            /// Only Post is overridden, so Send keeps the base behaviour of running the callback at
            /// once on the calling thread.
            /// </summary>
            public override void Post(System.Threading.SendOrPostCallback d, object state) { Posted.Enqueue(() => d(state)); }
        }

        private readonly UiContext ui = new UiContext();

        private void WaitFor(Func<bool> done)
        {
            // Polls up to 1500 times with a 20 ms sleep, roughly 30 s plus run time, running
            // posted callbacks and window messages on each pass; the final Assert fails the test
            // if done never became true.
            for (int i = 0; i < 1500 && !done(); i++)
            {
                System.Action a;
                while (ui.Posted.TryDequeue(out a)) a();
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            Assert.True(done());
        }

        [Fact]
        public void StartNeedsALicenceAndFindsCashierAndStation()
        {
            Assert.Equal("ADMIN", cmm.LoggedInCashier);
            Assert.Equal(Environment.MachineName, cmm.StationSettings.Host_Name, StringComparer.OrdinalIgnoreCase);
            Assert.Contains("Enterprise", cmm.mLicense.Edition);
            string m;
            // An unknown cashier gets no menu manager back.
            Assert.Null(Program.Start("NOBODY", out m));
            // With the licence removed, start is refused with a message beginning "No valid
            // licence".
            new eposldb.LicenseDatabase(DatabasesFixture.Server, "FenvotiaL").DeleteL("C001", "Enterprise", out m);
            Assert.Null(Program.Start("ADMIN", out m));
            Assert.StartsWith("No valid licence", m);
        }

        [Fact]
        public void SwitchIsRefusedOrCompletedOnceAndLeavesTheNewScreenSubscribed()
        {
            int asked = 0;
            // Both handlers are asked (asked = 2), but the switch does not happen and no current
            // form is set.
            cmm.OnStartSwitch += (s, e) => { asked++; cmm.CompleteSwitch(false); };
            cmm.OnStartSwitch += (s, e) => { asked++; cmm.ClearSwitch(); cmm.CompleteSwitch(true); };
            cmm.StartSwitch("frmGiftCards");
            Assert.Equal(2, asked);
            Assert.Null(cmm.CurrentForm);

            cmm.ClearSwitch();
            // The first two handlers stay subscribed, so this request asks four handlers and still
            // ends with the gift card screen hosted in cmm.Host.
            cmm.OnStartSwitch += (s, e) => { cmm.ClearSwitch(); cmm.CompleteSwitch(true); };
            cmm.OnStartSwitch += (s, e) => { cmm.ClearSwitch(); cmm.CompleteSwitch(true); };
            cmm.StartSwitch("frmGiftCards");
            Form cards = cmm.CurrentForm;
            Assert.IsType<frmGiftCards>(cards);
            Assert.Same(cmm.Host, cards.Parent);
            // The gift card screen stayed subscribed: the next request asks it and it agrees.
            cmm.StartSwitch("frmVendorReturnList");
            // Switching to the next screen disposes the previous one.
            Assert.True(cards.IsDisposed);
            Assert.IsType<frmVendorReturnList>(cmm.CurrentForm);
        }

        [Fact]
        public void LookupListsSearchesAndOffersItsMenu()
        {
            Add(Item("J1F-1"), Item("J1F-2"));
            // The screen's background loads report back on this thread, as on the program's UI
            // thread (Mono's WinForms context would send them to the thread that made it first).
            WindowsFormsSynchronizationContext.AutoInstall = false;
            System.Threading.SynchronizationContext.SetSynchronizationContext(ui);
            var f = Shown(new frmInventoryLookup(ref cmm));
            var grid = Find<DataGridView>(f, "dgvInventory");
            // Waits until the background load has re-enabled the grid and filled the item list iw.
            WaitFor(() => grid.Enabled && f.iw.Count > 0);
            Assert.NotNull(grid.ContextMenuStrip);
            Find<TextBox>(f, "txtQuickSearch").Text = "J1F-2";
            // Enter ('\r') in the quick search box starts a search; the handler is private, so
            // Call invokes it.
            Call(f, "txtQuickSearch_KeyPress", null, new KeyPressEventArgs('\r'));
            WaitFor(() => grid.Enabled && f.iw.Count == 1 && f.iw[0].ItemID == "J1F-2");
            // Restored so that forms created later get the usual WinForms context.
            WindowsFormsSynchronizationContext.AutoInstall = true;

            // Labels of the found items go to the station's label printer: two new, one used.
            string printer = Printer("Labels");
            cmm.StationSettings.BarcodePrinter = "Labels";
            cmm.StationSettings.LabelFields = new List<string> { "NAME", "BARCODE", "PRICE" };
            Assert.True(LabelPrinterUtility.PrintLabelsWithDefaultValuesFromQueue(cmm, new List<BarcodeQueue> { new BarcodeQueue { ItemID = "J1F-2", NewQuantity = 2, UsedQuantity = 1 } }));
            // 2 new and 1 used give three labels; split on form feeds the job yields four pieces,
            // the first holding the barcode text *J1F-2*.
            string[] labels = File.ReadAllText(Path.Combine(printer, "job1.prn")).Split('\f');
            Assert.Equal(4, labels.Length);
            Assert.Contains("*J1F-2*", labels[0]);
        }

        [Fact]
        public void QuickSearchFromTheSecondPageFindsTheItem()
        {
            // 51 items give the lookup more than one page; the search is typed while page 2 is
            // shown and must still find J1Q-07.
            Add(Enumerable.Range(0, 51).Select(i => (object)Item("J1Q-" + i.ToString("00"))).ToArray());
            WindowsFormsSynchronizationContext.AutoInstall = false;
            System.Threading.SynchronizationContext.SetSynchronizationContext(ui);
            var f = Shown(new frmInventoryLookup(ref cmm));
            var grid = Find<DataGridView>(f, "dgvInventory");
            WaitFor(() => grid.Enabled && f.iw.Count > 0);
            Click(f, "btnNext");
            Assert.Equal("2", Find<TextBox>(f, "txtPageNumber").Text);
            Find<TextBox>(f, "txtQuickSearch").Text = "J1Q-07";
            Call(f, "txtQuickSearch_KeyPress", null, new KeyPressEventArgs('\r'));
            WaitFor(() => grid.Enabled && f.iw.Count == 1 && f.iw[0].ItemID == "J1Q-07");
            WindowsFormsSynchronizationContext.AutoInstall = true;
        }

        /// <summary>An empty printer of the printer stand-in (a spool folder).</summary>
        private static string Printer(string name)
        {
            // PRINTER_SPOOL overrides the spool root, which defaults to /tmp/printers; the folder
            // is emptied so that job1.prn is the job this test prints.
            string dir = Path.Combine(Environment.GetEnvironmentVariable("PRINTER_SPOOL") ?? "/tmp/printers", name);
            if (Directory.Exists(dir)) Directory.Delete(dir, true);
            Directory.CreateDirectory(dir);
            return dir;
        }

        private static void BrePriceBook(params string[] upcs)
        {
            // DBExists returns 1 when the database is present; BRE is dropped and rebuilt so that
            // only the given UPCs exist.
            if (Utilities.SQLServer.DBExists(DatabasesFixture.Server, "BRE") == 1) Utilities.Database.ExecuteSQL("DROP DATABASE [BRE]", DatabasesFixture.Server, "master");
            Utilities.Database.ExecuteSQL("CREATE DATABASE [BRE]", DatabasesFixture.Server, "master");
            Utilities.Database.ExecuteSQL("CREATE TABLE Items (UPC varchar(20) NULL, SKU varchar(20) NULL, Title varchar(100) NULL, Category_Abbr varchar(10) NULL, Category_Name varchar(50) NULL, " +
                "Used_Price_Complete money NOT NULL, Used_Price_Incomplete money NOT NULL, Credit_Buy_Price_Complete money NOT NULL, Credit_Buy_Price_Incomplete money NOT NULL, " +
                "Cash_Buy_Price_Complete money NOT NULL, Cash_Buy_Price_Incomplete money NOT NULL)", DatabasesFixture.Server, "BRE");
            foreach (string upc in upcs)
                Utilities.Database.ExecuteSQL("insert into Items values ('" + upc + "', '" + upc + "', 'Game " + upc + "', 'NES', 'Nintendo', 12, 5, 4, 2, 3, 1)", DatabasesFixture.Server, "BRE");
        }

        [Fact]
        public void CatalogueItemIsImportedThroughTheItemScreen()
        {
            BrePriceBook("J2F-1");
            // Imports from the named database directly; QuickImportAppliesTheStationsDefaults goes
            // through the store setting instead.
            ItemWrapper item = QuickImportUtility.QuickImportItemFromSpecificDB(cmm, "J2F-1", "BRE");
            Assert.Equal("Game J2F-1", item.ItemName);
            var edit = Shown(new frmInventoryEdit(ref cmm, item, new List<CategoryWrapper>(), new List<DepartmentWrapper>(), new List<VendorWrapper>(), true, false));
            // OK on the edit form saves the imported item; it is then read back by ID, and
            // ScanCount returns 1 for it.
            Click(edit, "btnOK");
            Assert.Equal(DialogResult.OK, edit.DialogResult);
            Assert.Equal("Game J2F-1", new ItemWrapper("J2F-1").ItemName);
            Assert.Equal(1, new ItemManagement().ScanCount("J2F-1", false, false));
        }

        [Fact]
        public void NewVendorReturnIsSavedAndListed()
        {
            Add(Item("J3F-1"), new Vendor { Vendor_Number = "J3V", Company = "Vendor J3" });
            var list = Shown(new frmVendorReturnList(ref cmm));
            Click(list, "btnNewPO");
            // The edit screen opens as a separate form, so it is found through
            // Application.OpenForms.
            var edit = (frmVendorReturnEdit)Application.OpenForms.Cast<Form>().First(f => f is frmVendorReturnEdit);
            var vendor = Find<ComboBox>(edit, "cboVendor");
            vendor.SelectedItem = vendor.Items.Cast<VendorWrapper>().First(v => v.VendorNumber == "J3V");
            Find<TextBox>(edit, "txtItemID").Text = "J3F-1";
            Click(edit, "btnAddItem");
            Click(edit, "btnSave");
            Assert.True(edit.IsDisposed);
            var saved = new VendorReturnManager().GetVendorReturns().Single(r => r.VendorID == "J3V");
            Assert.Equal("J3F-1", new VendorReturnWrapper(saved.VendorReturnID).Items.Single().ItemID);
            // Cost 4 is the Cost of the one J3F-1 built by Item().
            Assert.Equal(4M, saved.Cost);
        }

        [Fact]
        public void CountsComeFromTheScreenAndTheTerminal()
        {
            Add(Item("J4F-1"), Item("0J4F-2"));
            var pi = new PhysicalInventory();
            // Cancelled first, so an inventory left open by another test cannot block
            // InitiatePhysicalInventory.
            pi.CancelPhysicalInventory();
            Assert.True(pi.InitiatePhysicalInventory(new CategoryManagement().GetAllCategorys(), new DepartmentManagement().GetAllDepartments(false)));
            try
            {
                var count = Shown(new frmPhysicalCount(ref cmm));
                Find<TextBox>(count, "txtItemID").Text = "J4F-1";
                Find<NumericUpDown>(count, "numQuantity").Value = 3;
                Click(count, "btnCount");
                Assert.Equal(3, EntityUtility.getEntities().PhysicalInventoryScans.Single(s => s.ItemNum == "J4F-1").NewScanned);

                // The terminal on COM9 holds two records; the first ID is only known without its zeros.
                string records = Path.GetTempFileName();
                // "00J4F-1" matches no item until its leading zeros are removed, while "0J4F-2" is
                // a real ID whose zero must stay.
                File.WriteAllText(records, "00J4F-1,2\n0J4F-2,1\n");
                // Port 9 corresponds to a file named COM9 in the working directory, which the
                // script creates; it is deleted first so that the wait below sees the new file.
                cmm.StationSettings.CL8000ComPort = 9;
                File.Delete("COM9");
                // The script path is relative to the test binaries' folder.
                var terminal = System.Diagnostics.Process.Start("python3", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/Cipherlab/cipherlab.py") + " " + records + " COM9");
                try
                {
                    WaitFor(() => File.Exists("COM9"));
                    var cl = new CipherlabUtility();
                    var items = cl.ImportFromCipherlab(true, cmm);
                    cl.StripLeadingZeros(ref items, cmm);
                    // Each record keeps its quantity and is marked used, and only the unknown ID
                    // lost its zeros.
                    Assert.Equal(new[] { "J4F-1:2:True", "0J4F-2:1:True" }, items.Select(i => i.ItemID + ":" + i.Quantity + ":" + i.Used));
                }
                finally
                {
                    // Killed in finally so that the script does not outlive a failed assert.
                    terminal.Kill();
                }
            }
            finally
            {
                // Cancelled in finally, so a failing assert does not leave an inventory in
                // progress for the next test.
                pi.CancelPhysicalInventory();
            }
        }

        [Fact]
        public void FinalizeOpensTheDiscrepancyReportAndSetsTheCountedStock()
        {
            var item = Item("J4G-1", stock: 5);
            // Category and department are both J4G, so the inventory started below covers this
            // item.
            item.Cat_ID = item.Dept_ID = "J4G";
            Add(item);
            var pi = new PhysicalInventory();
            pi.CancelPhysicalInventory();
            Assert.True(pi.InitiatePhysicalInventory(new List<CategoryWrapper> { new CategoryWrapper { CategoryID = "J4G" } }, new List<DepartmentWrapper> { new DepartmentWrapper { DepartmentID = "J4G" } }));
            var count = Shown(new frmPhysicalCount(ref cmm));
            Find<TextBox>(count, "txtItemID").Text = "J4G-1";
            Find<NumericUpDown>(count, "numQuantity").Value = 2;
            Click(count, "btnCount");
            // Both settings point at the temp folder, where the discrepancy file is expected.
            cmm.StationSettings.PictureDirectory = Path.GetTempPath();
            cmm.StoreSettings.BackupDirectory = Path.GetTempPath();
            var manage = Shown(new frmPhysicalManagement(ref cmm));
            // Answers Yes to every open message box every 100 ms, because the Click below blocks
            // while such a box is modal.
            var answer = new Timer { Interval = 100 };
            answer.Tick += (s, e) => Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList().ForEach(f => f.DialogResult = DialogResult.Yes);
            answer.Start();
            Click(manage, "btnFinalizeInventory");
            answer.Dispose();
            // The file name is "Discrepancy" followed by today's date in MMddyyyy form.
            Assert.True(Opened(Path.Combine(Path.GetTempPath(), "Discrepancy" + DateTime.Now.ToString("MMddyyyy") + ".txt")));
            // The counted 2 replaces the stock of 5 the item was added with.
            Assert.Equal(2, new ItemWrapper("J4G-1").NewInStock);
            Assert.False(pi.CheckInProgress());
        }

        /// <summary>Waits until the document shows in the viewer of the desktop stand-in (stubs/Desktop), then closes it.</summary>
        private static bool Opened(string document)
        {
            // Scans every process up to 100 times, 100 ms apart (about 10 s), for an xmessage
            // process whose absolute-path argument names the document; backslashes in the document
            // path are turned into slashes before comparing.
            for (int i = 0; i < 100; i++, System.Threading.Thread.Sleep(100))
                foreach (string proc in Directory.GetDirectories("/proc"))
                {
                    string[] args;
                    try { args = File.ReadAllText(Path.Combine(proc, "cmdline")).Split('\0'); }
                    catch (Exception e) when (e is IOException || e is UnauthorizedAccessException) { continue; }
                    if (args[0] != "xmessage" || !args.Where(a => a.StartsWith("/")).Any(a => Path.GetFullPath(a) == Path.GetFullPath(document.Replace('\\', '/')))) continue;
                    // Killing the viewer closes the document, so a later test starts with none
                    // open.
                    System.Diagnostics.Process.GetProcessById(int.Parse(Path.GetFileName(proc))).Kill();
                    return true;
                }
            return false;
        }

        [Fact]
        public void HistoryShowsSoldAndBought()
        {
            // The purchase is 100 days old, outside the last 30 days, so the recent line shows 0
            // bought while the total shows 6.
            Add(Item("J5F-1"), new Inventory_In { ItemNum = "J5F-1", Quantity = 6, CostPer = 4, DateTime = DateTime.Now.AddDays(-100), Used = false });
            Sale(5001, "J5F-1", 2);
            var f = Shown(new frmItemHistory(ref cmm, "J5F-1"));
            string summary = Find<TextBox>(f, "txtRecent").Text;
            Assert.Contains("Last 30 Days:  2 Sold, 0 Bought", summary);
            Assert.Contains("Total:  2 Sold, 6 Bought", summary);
        }

        [Fact]
        public void GiftCardHistoryIsShownInTheReport()
        {
            Add(new StoreClasses.Models.GiftCard { GiftCardID = "J6F-1", Balance = 30, CreatingStore = "1001", DateCreated = DateTime.Today });
            // The card row is added without transactions; the SL transaction of 30 is saved
            // separately so that the history report has a row.
            Assert.True(new GiftTransaction { GiftCardID = "J6F-1", TransactionDate = DateTime.Now, TransType = "SL", Amount = 30, EndBalance = 30, CashierID = "ADMIN", StationID = "1" }.SaveOrUpdate());
            var cards = Shown(new frmGiftCards(ref cmm));
            var grid = Find<DataGridView>(cards, "dgvGiftCards");
            int row = grid.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells["GiftCardID"].Value == "J6F-1").Index;
            grid.ClearSelection();
            grid.Rows[row].Selected = true;
            Click(cards, "btnHistory");
            // Last picks the report that was just opened, in case earlier reports are still open.
            var report = Application.OpenForms.Cast<Form>().OfType<FenvoTia.Reports.frmReport>().Last();
            var data = Find<DataGridView>(report, "dgvDataSet1");
            Assert.Equal("SL", data.Rows[0].Cells["TransType"].Value);
            Assert.Equal(30M, Convert.ToDecimal(data.Rows[0].Cells["Amount"].Value));
            report.Close();

            string printer = Printer("Receipts");
            cmm.StationSettings.ReceiptPrinter = "Receipts";
            Click(cards, "btnReprintGiftReceipt");
            Assert.Contains("Card J6F-1", File.ReadAllText(Path.Combine(printer, "job1.prn")));
            // Reprinting also marks the card's gift receipt as printed.
            Assert.True(new StoreClasses.GiftCard("J6F-1").GiftReceiptPrinted);
        }

        [Fact]
        public void AdjustmentChangesBalanceAndIsRecorded()
        {
            Add(new StoreClasses.Models.GiftCard { GiftCardID = "J7F-1", Balance = 10, CreatingStore = "1001" });
            var f = Shown(new frmGiftCardBalanceAdjustment(new StoreClasses.GiftCard("J7F-1"), ref cmm));
            // 500 is added to the starting 10, so the balance becomes 510, recorded as one "A"
            // transaction ending at 510.
            Find<NumericUpDown>(f, "numAmount").Value = 500;
            Click(f, "btnOK");
            Assert.Equal(510M, new StoreClasses.GiftCard("J7F-1").Balance);
            var t = GiftTransactionManagement.GetGiftTransactionsForGiftCardID("J7F-1").Single();
            Assert.Equal("A", t.TransType);
            Assert.Equal(510M, t.EndBalance);
        }

        [Fact]
        public void SelectedLinesBecomeTheReturnList()
        {
            Add(Item("J8F-1"));
            Sale(8001, "J8F-1", 1);
            // Invoice 8001 holds one line of J8F-1 at 10 for customer 101.
            var f = Shown(new frmGenerateReturn(8001, cmm));
            Find<DataGridView>(f, "dgvInvoiceItems").Rows[0].Selected = true;
            Click(f, "btnReturn");
            Assert.Equal(DialogResult.OK, f.DialogResult);
            // ReturnList is a "|"-separated line that starts with the item, its Trade_In flag and
            // the price and ends with 1 and the customer 101.
            Assert.StartsWith("J8F-1|False|10", f.ReturnList);
            Assert.EndsWith("|1|101", f.ReturnList);
        }

        [Fact]
        public void ScannedItemsMakeABundle()
        {
            Add(Item("J9F-1", 5), Item("J9F-2", 7), new Department { Dept_ID = "J9D" }, new Category { Cat_ID = "J9C" });
            var f = Shown(new frmBundleEdit(ref cmm, new Bundle(), true));
            foreach (var id in new[] { "J9F-1", "J9F-2" })
            {
                Find<TextBox>(f, "txtScanItemID").Text = id;
                // Enter in the scan box adds the scanned item to the bundle.
                Call(f, "txtScanItemID_KeyPress", null, new KeyPressEventArgs('\r'));
            }
            var items = Find<DataGridView>(f, "dgvBundleItems");
            // Row 1 is J9F-2; deleting it leaves J9F-1 at 5 as the calculated price.
            items.CurrentCell = items.Rows[1].Cells[0];
            Click(f, "btnDelete");
            Assert.Equal(5M, Find<NumericUpDown>(f, "numCalculatedPrice").Value);
            Find<TextBox>(f, "txtBundleItemID").Text = "J9F-KIT";
            Find<TextBox>(f, "txtBundleName").Text = "Kit";
            // Index 0 picks the first department and category in the lists; which ones they are
            // does not matter to the assert.
            Find<ComboBox>(f, "cboDepartment").SelectedIndex = 0;
            Find<ComboBox>(f, "cboCategory").SelectedIndex = 0;
            Click(f, "btnSave");
            Assert.Equal("J9F-1", new BundleManagement().FetchBundleWithItems("J9F-KIT").Items.Single().ItemID);
        }

        [Fact]
        public void KitPickedInTheLookupIsEditedAndFinishedBundlesHandThePanelBack()
        {
            Add(Item("J9E-1", 5), new Department { Dept_ID = "J9ED" }, new Category { Cat_ID = "J9EC" });
            Assert.True(new Bundle { BundleItemID = "J9E-KIT", BundleItemName = "Kit", CategoryID = "J9EC", DepartmentID = "J9ED", Items = new List<BundleItem> { new BundleItem { ItemID = "J9E-1", Quantity = 1 } } }.SaveOrUpdate());
            var window = new Form();
            // Putting the host panel in a shown window makes the switched screens visible, so
            // their Visible state can be asserted.
            cmm.Host.Parent = window;
            window.Show();
            WindowsFormsSynchronizationContext.AutoInstall = false;
            System.Threading.SynchronizationContext.SetSynchronizationContext(ui);
            cmm.StartSwitch("frmInventoryLookup");
            var lookup = (frmInventoryLookup)cmm.CurrentForm;
            var grid = Find<DataGridView>(lookup, "dgvInventory");
            WaitFor(() => grid.Enabled && lookup.iw.Count > 0);
            Find<TextBox>(lookup, "txtQuickSearch").Text = "J9E-KIT";
            Call(lookup, "txtQuickSearch_KeyPress", null, new KeyPressEventArgs('\r'));
            WaitFor(() => grid.Enabled && lookup.iw.Count == 1 && lookup.iw[0].ItemID == "J9E-KIT");
            WindowsFormsSynchronizationContext.AutoInstall = true;
            grid.Rows[0].Selected = true;
            // Selecting the kit in the lookup hides the lookup and hosts the bundle editor, with
            // the ID box locked because the bundle already exists.
            Click(lookup, "btnSelect");
            var edit = cmm.Host.Controls.OfType<frmBundleEdit>().Single();
            Assert.False(lookup.Visible);
            Assert.False(Find<TextBox>(edit, "txtBundleItemID").Enabled);
            Assert.Equal("J9E-1", Find<DataGridView>(edit, "dgvBundleItems").Rows[0].Cells["ItemID"].Value);
            Click(edit, "btnCancel");
            // Cancelling the editor hands the panel back to the lookup that opened it.
            Assert.True(lookup.Visible);

            // New Bundle from the menu: once cancelled, the panel shows the dashboard.
            cmm.StartSwitch("frmBundleEdit");
            Click(cmm.CurrentForm, "btnCancel");
            // An editor opened from the menu has no lookup to return to, so the panel falls back
            // to the dashboard.
            Assert.IsType<frmDashboard>(cmm.CurrentForm);
            window.Dispose();
        }

        [Fact]
        public void ChosenCategoryOrDateRangeIsTheInput()
        {
            Add(new Category { Cat_ID = "J10C", Description = "Cat J10" });
            var f = Shown(new frmCustomReportInput(ReportInputTypes.Category, cmm, false));
            var cbo = Find<ComboBox>(f, "cboSelection");
            cbo.SelectedItem = cbo.Items.Cast<CategoryWrapper>().First(c => c.CategoryID == "J10C");
            Click(f, "btnOK");
            // The category choice yields its ID.
            Assert.Equal("J10C", f.InputString);
            f = Shown(new frmCustomReportInput(ReportInputTypes.DateRange, cmm, false));
            DateTime start = new DateTime(2026, 3, 1), end = new DateTime(2026, 3, 31);
            Find<DateTimePicker>(f, "dtpDate1").Value = start;
            Find<DateTimePicker>(f, "dtpDate2").Value = end;
            Click(f, "btnOK");
            // The date range is both DateTime values joined by "|", formatted in the current
            // culture, en-US here.
            Assert.Equal(start + "|" + end, f.InputString);
        }

        [Fact]
        public void DashboardBuildsTheCashiersWidgets()
        {
            // The order of this list sets the order of the panels; the expected names show the
            // control class each widget type maps to.
            cmm.DashboardWidgets = new List<WidgetTypes> { WidgetTypes.LastItemsSold, WidgetTypes.Messaging, WidgetTypes.Todo, WidgetTypes.TopItemsSold };
            var f = Shown(new frmDashboard(ref cmm));
            var widgets = Find<Panel>(f, "DashboardPanel").Controls.Cast<Control>().Select(c => c.GetType().Name);
            Assert.Equal(new[] { "ReportPanel", "CommunicationBox", "ToDo", "BarGraphPanel" }, widgets);
        }

        [Fact]
        public void SalesChartHasTodaysNetSales()
        {
            Add(Item("J12F-1"));
            Sale(12001, "J12F-1", 3);
            // The chart is taken from a widget that is never shown; DataBind fills its series.
            var chart = Find<System.Windows.Forms.DataVisualization.Charting.Chart>(new BarGraphPanel(cmm, WidgetTypes.SalesReport), "chtBasicChart");
            chart.DataBind();
            var today = chart.Series[0].Points.Single(p => p.AxisLabel == DateTime.Today.ToShortDateString());
            // At least 30 because invoice 12001 sold 3 × 10 today; other sales made today may add
            // to it.
            Assert.True(today.YValues[0] >= 30);
        }

        [Fact]
        public void MessageIsSentToTheChosenEmployee()
        {
            var box = Shown(new CommunicationBox(cmm));
            // The first btnCompose click opens the compose view and the second sends the message.
            Click(box, "btnCompose");
            Find<ComboBox>(box, "cmbToFrom").SelectedItem = "ADMIN";
            Find<RichTextBox>(box, "rtbMessage").Text = "J13 hello";
            Click(box, "btnCompose");
            // ADMIN is both sender and recipient, so the message shows up in ADMIN's own list.
            Assert.Contains(new MessagingManagement(DatabasesFixture.Server).GetAllMessagesForEmployee("ADMIN"), z => z.Message == "J13 hello" && z.Sender == "ADMIN");
        }

        [Fact]
        public void QuickImportAppliesTheStationsDefaults()
        {
            BrePriceBook("J15F-1");
            Add(new Department { Dept_ID = "J15D", Description = "Dept J15" });
            // Saving this screen stores the defaults for the station; QuickImportItem then applies
            // the chosen department.
            var defaults = Shown(new frmNewItemDefaults(ref cmm, new List<CategoryWrapper>(), new DepartmentManagement().GetAllDepartments(false), new List<VendorWrapper>()));
            Find<CheckBox>(defaults, "chkUseDefaults").Checked = true;
            Find<CheckBox>(defaults, "chkUseDepartment").Checked = true;
            // The department combo is taken as the first ComboBox among the form's direct
            // children, not looked up by name.
            var dept = (ComboBox)defaults.Controls.Cast<Control>().First(c => c is ComboBox);
            dept.SelectedItem = dept.Items.Cast<DepartmentWrapper>().First(d => d.DepartmentID == "J15D");
            Click(defaults, "btnSave");
            // QuickImportItem reads its source database from ImportDatabase1.
            cmm.StoreSettings.ImportDatabase1 = "BRE";
            ItemWrapper item = QuickImportUtility.QuickImportItem(cmm, "J15F-1");
            Assert.Equal("Game J15F-1", item.ItemName);
            Assert.Equal("J15D", item.DepartmentID);
        }

        [Fact]
        public void OverlappingAppointmentsOfOneResourceConflict()
        {
            var res = new Scheduler.ScheduleResource("ADMIN", "Admin", Scheduler.ScheduleTypes.Employee);
            var nine = DateTime.Today.AddHours(9);
            // a runs 9 to 10, b 9:30 to 11 and c 10 to 11, all for one resource; a and c meet at
            // ten but do not overlap.
            var a = new Scheduler.Appointment(nine, nine.AddHours(1), res, null, null, "", false, 1);
            var b = new Scheduler.Appointment(nine.AddMinutes(30), nine.AddHours(2), res, null, null, "", false, 2);
            var c = new Scheduler.Appointment(nine.AddHours(1), nine.AddHours(2), res, null, null, "", false, 3);
            Assert.True(SchedulerUtility.Conflicts(a, b));
            Assert.False(SchedulerUtility.Conflicts(a, c));
            // b and one other booking at a time: a until ten, then c.
            Assert.Equal(2, SchedulerUtility.GetConflicts(new List<Scheduler.Appointment> { a, c }, b));
            // A ten-minute booking inside a.
            var d = new Scheduler.Appointment(nine.AddMinutes(40), nine.AddMinutes(50), res, null, null, "", false, 4);
            Assert.Equal(2, SchedulerUtility.GetConflicts(new List<Scheduler.Appointment> { a }, d));
        }

        [Fact]
        public void CardSaleIsVoidedAndADebitReturnRefunds()
        {
            var p = new Processor(new ProcessorSettings { ProcessingMethod = ProcessingMethods.DSIEMVX, MerchantID = "M1001", EMVDeviceType = "EMV_VX805", PDCXDeviceType = "EMV_VX805", DevicePort = 1, CreditServer1 = "localhost", GiftServer1 = "localhost", LaneID = "1" });
            Assert.True(p.ProcessTransaction(TransactionTypesNoVoid.CreditSale, 17001, 25M, false, false, "ADMIN", "101"));
            // The reply's Token is expected to equal its RecordNo.
            Assert.Equal(p.Transaction.response.Token, p.Transaction.response.RecordNo);
            Assert.True(p.VoidCreditTransaction(p.Transaction));
            // A stored sale is voided from its record.
            Sale(17004, "J17F", 1);
            Assert.True(p.ProcessTransaction(TransactionTypesNoVoid.CreditSale, 17004, 10M, false, false, "ADMIN", "101"));
            Assert.True(p.SaveCreditTransaction());
            // Voided by the database ID of the saved record for invoice 17004.
            Assert.True(p.VoidCreditTransaction(EntityUtility.getEntities().CC_Trans.Single(c => c.InvoiceID == 17004).ID));
            // More than the card's open-to-buy: only a refund is approved.
            Assert.True(p.ProcessTransaction(TransactionTypesNoVoid.DebitReturn, 17002, 1500M, false, false, "ADMIN", "101"));
            // DebitReturn has the same underlying value in both enums, which the cast relies on.
            Assert.Equal(TransactionTypes.DebitReturn, (TransactionTypes)TransactionTypesNoVoid.DebitReturn);
            // A processor with only the TransSentry method set returns false for the sale.
            Assert.False(new Processor(new ProcessorSettings { ProcessingMethod = ProcessingMethods.TransSentry }).ProcessTransaction(TransactionTypesNoVoid.CreditSale, 17003, 5M, false, false, "ADMIN", "101"));
        }

        [Fact]
        public void SettingsFileKeepsTheServer()
        {
            var s = new FenvoTia.StoreSettings();
            // The backslash in the server name survives a write and a fresh read; the constructor
            // rewrites the file before the next test.
            Assert.True(s.CreateFile("SERVER18\\FENVOTIA", "7597"));
            Assert.Equal("SERVER18\\FENVOTIA", new FenvoTia.StoreSettings().DatabaseServer);
        }

        [Fact]
        public void ToolsMenuHostsTheLaunchersScreens()
        {
            // Clicks every Tools entry. The entry's name must start with "mnu" plus the hosted
            // form's type name, and the form must sit in cmm.Host.
            using (var main = new frmMain(cmm))
                foreach (ToolStripMenuItem item in ((ToolStripMenuItem)main.MainMenuStrip.Items["mnuTools"]).DropDownItems)
                {
                    item.PerformClick();
                    Assert.StartsWith("mnu" + cmm.CurrentForm.GetType().Name, item.Name);
                    Assert.Same(cmm.Host, cmm.CurrentForm.Parent);
                    // Only the second VGPC entry opens the alternate feed.
                    object alt = cmm.CurrentForm.GetType().GetField("UseAltFeed", BindingFlags.Instance | BindingFlags.NonPublic)?.GetValue(cmm.CurrentForm);
                    Assert.Equal(item.Name == "mnufrmVGPCAlt", Equals(alt, true));
                }
        }

        [Fact]
        public void HelpersCentreTextAndTabulateLists()
        {
            // "abc" in 8 columns leaves 5 spaces, 2 before and 3 after.
            Assert.Equal("  abc   ", "abc".PadBoth(8));
            // ToDataTable makes a column for each property, and Quantity keeps its value 2.
            var table = new List<PurchaseReport> { new PurchaseReport { ID = "X", Quantity = 2 } }.ToDataTable();
            Assert.Equal(2, table.Rows[0]["Quantity"]);
        }
    }
}
