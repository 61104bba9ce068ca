/*
 * Integration tests that drive the store data layer against a live database, each through the same
 * calls the back office makes. Every test seeds rows directly through the entity context with Add,
 * mostly built by Item, then checks results through the wrapper and management classes or by
 * reading the entities back. The constructor points the shared static EntityUtility.Server at the
 * fixture's server before each test. Keys carry a per-test prefix such as J2- or J7 so that rows
 * left by one test do not match another test's queries.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using StoreClasses;
using StoreClasses.Models;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>The store database layer on ESC_V20 made by the shipped scripts, as the back office calls it.</summary>
    [Collection("Database")]
    public class StoreClassesTests
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so this runs before every test. Because
        /// EntityUtility.Server is static, every later getEntities call, including those inside the
        /// classes under test, reaches the fixture database.
        /// </summary>
        public StoreClassesTests()
        {
            EntityUtility.Server = DatabasesFixture.Server;
        }

        /// <summary>
        /// Seeds any mix of entity rows through one context. Each row goes to the set chosen by its
        /// runtime type, and one SaveChanges stores them all.
        /// </summary>
        private static void Add(params object[] rows)
        {
            var db = EntityUtility.getEntities();
            foreach (var r in rows) db.Set(r.GetType()).Add(r);
            db.SaveChanges();
        }

        /// <summary>
        /// Builds an active inventory row whose name is "Item " plus the id, which the name
        /// searches below depend on. Used stock is nullable, so a test can pass null to leave it
        /// unset.
        /// </summary>
        private static Inventory Item(string id, double stock = 0, double? used = 0)
        {
            return new Inventory { ItemNum = id, ItemName = "Item " + id, Store_ID = "1001", In_Stock = stock, Used_In_Stock = used, Active = true };
        }

        [Fact]
        public void ItemSavesAndLoadsIgnoringCase()
        {
            var item = new ItemWrapper() { ItemID = "J1-A", ItemName = "Test item", NewPrice = 9.99M };
            Assert.True(item.SaveOrUpdate());
            // Loading with the lower-case key "j1-a" is expected to find the row stored as "J1-A".
            var back = new ItemWrapper("j1-a");
            Assert.Equal("Test item", back.ItemName);
            Assert.Equal(9.99M, back.NewPrice);
            // An update with other casing keeps the stored key.
            back.ItemID = "j1-a";
            // The save below goes through the lower-case key. The next asserts check that the
            // stored ItemID stays "J1-A" while the name changes.
            back.ItemName = "Renamed";
            Assert.True(back.SaveOrUpdate());
            Assert.Equal("J1-A", new ItemWrapper("J1-A").ItemID);
            Assert.Equal("Renamed", new ItemWrapper("J1-A").ItemName);
        }

        [Fact]
        public void ItemsAreSearchedCountedAndPaged()
        {
            // Seeds new stock of 5, 0 and 1. The third item has used stock left null.
            Add(Item("J2-1", 5), Item("J2-2", 0), Item("J2-3", 1, null));
            var im = new ItemManagement();
            // A lower-case id still counts the one matching item.
            Assert.Equal(1, im.ScanCount("j2-1"));
            // The quick search "item j2-" matches the generated names "Item J2-1" and the others
            // without regard to case, so all three ids come back.
            Assert.Equal(new[] { "J2-1", "J2-2", "J2-3" }, im.GetItems(new ItemFilter { QuickSearch = true, QuickSearchString = "item j2-" }));
            // The InStockNew level keeps only items with new stock above zero: J2-1 (5) and J2-3
            // (1), but not J2-2 (0).
            Assert.Equal(new[] { "J2-1", "J2-3" }, im.GetItems(new ItemFilter { QuickSearchString = "", ItemName = "j2-", stocklevel = ItemFilter.StockLevel.InStockNew }));
            int count;
            // StartRecord acts as an offset. With 3 matches, skipping 2 leaves only the third,
            // J2-3, even though PageSize is 2. The out count is the total before paging.
            var page = im.GetItemsPaged(new ItemFilter { QuickSearch = true, QuickSearchString = "J2-", PageSize = 2, StartRecord = 2 }, out count);
            Assert.Equal(3, count);
            Assert.Equal("J2-3", page.Single().ItemID);
            string tsv = System.IO.Path.GetTempFileName();
            Assert.True(im.WriteItemsTabDelimited(new ItemFilter { QuickSearch = true, QuickSearchString = "J2-" }, tsv, new List<string> { "ItemID", "Location" }));
            // One header line plus one line per matching item gives 3 + 1 = 4 lines. The first
            // data line starts with the ItemID column.
            Assert.Equal(4, System.IO.File.ReadAllLines(tsv).Length);
            Assert.StartsWith("J2-1\t", System.IO.File.ReadAllLines(tsv)[1]);
            System.IO.File.Delete(tsv);
            string upc = im.GenerateRandomUPC();
            Assert.Equal(12, upc.Length);
            // The 12th character of the generated code must equal GetCheckDigit of the first 11.
            // Subtracting '0' turns that character into its digit value.
            Assert.Equal(ItemManagement.GetCheckDigit(upc.Substring(0, 11)), upc[11] - '0');
        }

        [Fact]
        public void BundleIsSavedFetchedAndDeleted()
        {
            Add(Item("J3-A"), Item("J3-B"));
            var b = new Bundle { BundleItemID = "J3-KIT", BundleItemName = "Kit", OverridePrice = 12.5M, Items = new List<BundleItem> { new BundleItem { ItemID = "J3-A", Quantity = 2 }, new BundleItem { ItemID = "J3-B", Quantity = 1 } } };
            Assert.True(b.SaveOrUpdate());
            var bm = new BundleManagement();
            var back = bm.FetchBundleWithItems("J3-KIT");
            Assert.Equal(12.5M, back.OverridePrice);
            // The quantities are paired with their ids and sorted, so the check does not depend on
            // the order in which the lines are fetched.
            Assert.Equal(new[] { "J3-A:2", "J3-B:1" }, back.Items.Select(i => i.ItemID + ":" + i.Quantity).OrderBy(s => s));
            Assert.Contains(bm.GetAllBundles(), z => z.BundleItemID == "J3-KIT");
            Assert.True(bm.DeleteBundle("J3-KIT"));
            Assert.DoesNotContain(bm.GetAllBundles(), z => z.BundleItemID == "J3-KIT");
            // Deleting the bundle must also leave no Kit_Index rows keyed by the bundle id.
            Assert.Equal(0, EntityUtility.getEntities().Kit_Index.Count(z => z.Kit_ID == "J3-KIT"));
            // A deleted bundle saved again is a bundle again.
            Assert.True(b.SaveOrUpdate());
            Assert.Contains(bm.GetAllBundles(), z => z.BundleItemID == "J3-KIT");
        }

        [Fact]
        public void DepartmentsMerge()
        {
            Assert.True(new DepartmentWrapper { DepartmentID = "J4OLD", Description = "Old" }.SaveOrUpdate());
            Assert.True(new DepartmentWrapper { DepartmentID = "J4NEW", Description = "New" }.SaveOrUpdate());
            var item = Item("J4-I");
            item.Dept_ID = "J4OLD";
            Add(item);
            // Merging is expected to remove J4OLD and move its items to J4NEW. The asserts below
            // check both the department list and the item's DepartmentID.
            Assert.True(new DepartmentWrapper().MergeDepartment("J4OLD", "J4NEW"));
            var all = new DepartmentManagement().GetAllDepartments(true);
            Assert.DoesNotContain(all, d => d.DepartmentID == "J4OLD");
            // ToString of a department returns its Description.
            Assert.Equal("New", all.Single(d => d.DepartmentID == "J4NEW").ToString());
            Assert.Equal("J4NEW", new ItemWrapper("J4-I").DepartmentID);
            // Merging a department into itself still returns true and must not delete that
            // department.
            Assert.True(new DepartmentWrapper().MergeDepartment("J4NEW", "J4NEW"));
            Assert.Contains(new DepartmentManagement().GetAllDepartments(true), d => d.DepartmentID == "J4NEW");
        }

        [Fact]
        public void EmployeeWithPermissionsAndLayouts()
        {
            var e = new EmployeeWrapper { EmployeeID = "J5", FirstName = "Ann", LastName = "Lee", Password = "pw", Active = true, ShowOnSchedule = true };
            e.PermissionList.Reports = true;
            Assert.True(e.SaveOrUpdate());
            // Loading by the lower-case "j5" finds the employee saved as "J5", together with its
            // permissions.
            var back = new EmployeeWrapper("j5");
            Assert.Equal("Ann", back.FirstName);
            Assert.True(back.PermissionList.Reports);
            Assert.False(back.PermissionList.VoidPast);
            back.PermissionList.VoidPast = true;
            Assert.True(back.SaveOrUpdate());
            Assert.True(new EmployeeWrapper("J5").PermissionList.VoidPast);
            // A PayrollID of 51 characters makes SaveOrUpdate return false. The next assert checks
            // that the earlier stored permissions, such as Reports, are still there afterwards.
            var failing = new EmployeeWrapper("J5") { PayrollID = new string('9', 51) };
            Assert.False(failing.SaveOrUpdate());
            Assert.True(new EmployeeWrapper("J5").PermissionList.Reports);
            Assert.True(back.SaveItemGridLayout(new List<string> { "ItemID", "ItemName" }));
            Assert.Equal(new[] { "ItemID", "ItemName" }, new EmployeeWrapper("J5").GetItemGrid());
            Assert.True(back.SaveDashboardLayout(new List<int> { 1, 5 }));
            Assert.Equal(new[] { 1, 5 }, new EmployeeWrapper("J5").GetDashboard());
            // The test expects the database to already hold an employee with id ADMIN.
            Assert.Contains(new EmployeeManagement().GetAllEmployees(), z => z.EmployeeID == "ADMIN");
        }

        [Fact]
        public void MessagesAreSentReadAndDeleted()
        {
            var mm = new MessagingManagement(DatabasesFixture.Server);
            Assert.True(mm.SendMessage(new MessagingWrapper { EmployeeID = "J6", Sender = "ADMIN", Message = "hello", DateSent = DateTime.Now }));
            var m = mm.GetAllMessagesForEmployee("J6").Single();
            // A newly sent message starts unread.
            Assert.True(m.Unread);
            Assert.True(mm.MarkMessageRead(m.MessageID));
            Assert.False(new MessagingWrapper(m.MessageID).Unread);
            Assert.True(mm.MarkMessageDeleted(m.MessageID));
            // After MarkMessageDeleted, the message no longer appears in the employee's list.
            Assert.Empty(mm.GetAllMessagesForEmployee("J6"));
        }

        [Fact]
        public void InvoiceVoidPutsStockBackAndReversesAccount()
        {
            var item = Item("J7-I", 3);
            item.Used_In_Stock = 1;
            // Seeds item J7-I with new stock 3 and used stock 1, and customer J7C with balance 50
            // and 100 points. Invoice 7001 has 10 paid on account and 10 in cash. It holds a new
            // line of 2.5 and a used line of 1.
            Add(item,
                new Customer { CustNum = "J7C", Since = DateTime.Now, Acct_Balance = 50, Bonus_Points = 100, Bonus_Plan_Member = true },
                new Invoice_Totals { Invoice_Number = 7001, CustNum = "J7C", DateTime = DateTime.Now, Status = "C", Payment_Method = "CA", Total_Price = 20, Grand_Total = 20, OA_Amount = 10, CA_Amount = 10 },
                new Invoice_Itemized { Invoice_Number = 7001, LineNum = 1, ItemNum = "J7-I", Quantity = 2.5, PricePer = 4 },
                new Invoice_Itemized { Invoice_Number = 7001, LineNum = 2, ItemNum = "J7-I", Quantity = 1, PricePer = 10, Used_Item = true });
            // Quantities come back as decimals in line order.
            Assert.Equal(new[] { 2.5M, 1M }, new InvoiceManagement().GetItems(7001).OrderBy(z => z.LineNumber).Select(z => z.Quantity));
            string msg;
            // The message is passed to Assert.True so that it shows if the check refuses the void.
            Assert.True(InvoiceManagement.CheckBeforeVoidInvoice(7001, out msg), msg);
            Assert.True(InvoiceManagement.VoidInvoice(7001, false, false));
            var db = EntityUtility.getEntities();
            var inv = db.Inventories.Single(z => z.ItemNum == "J7-I");
            // The new line's 2.5 goes back onto new stock: 3 + 2.5 = 5.5.
            Assert.Equal(5.5, inv.In_Stock);
            // The used line's 1 goes back onto used stock: 1 + 1 = 2.
            Assert.Equal(2, inv.Used_In_Stock);
            var cust = db.Customers.Single(z => z.CustNum == "J7C");
            // The on-account part of the invoice is taken off the balance: 50 − 10 = 40.
            Assert.Equal(40, cust.Acct_Balance);
            // 20 with no discount takes 20 points back.
            Assert.Equal(80, cust.Bonus_Points);
            // After voiding, the invoice status reads "V".
            Assert.Equal("V", new InvoiceWrapper(7001).Status);
        }

        [Fact]
        public void OldInvoicesCannotBeVoided()
        {
            // A completed invoice dated two days back is expected to be refused, with a message
            // containing "older".
            Add(new Invoice_Totals { Invoice_Number = 7002, DateTime = DateTime.Now.AddDays(-2), Status = "C" });
            string msg;
            Assert.False(InvoiceManagement.CheckBeforeVoidInvoice(7002, out msg));
            Assert.Contains("older", msg);
        }

        [Fact]
        public void VoidIsRefusedWhenAGiftCardWouldGoNegative()
        {
            Add(new Invoice_Totals { Invoice_Number = 7003, DateTime = DateTime.Now, Status = "C" });
            // The card holds a balance of 5, while the transaction recorded on invoice 7003 is 25.
            // Taking the sale back would leave the card at 5 − 25 = −20, which the check must
            // refuse.
            var card = new StoreClasses.GiftCard("J7-GC") { Balance = 5, DateCreated = DateTime.Now, OriginalInvoiceID = 7003 };
            Assert.True(card.SaveOrUpdate());
            Assert.True(new GiftTransaction { GiftCardID = "J7-GC", InvoiceID = 7003, TransType = "SL", Amount = 25, EndBalance = 25, TransactionDate = DateTime.Now }.SaveOrUpdate());
            // The card is found by the invoice it was created on.
            Assert.Equal("J7-GC", new GiftCardManagement().GiftCardSearch(new GiftCardFilter { OriginalInvoice = 7003 }).Single().GiftCardID);
            Assert.Single(GiftTransactionManagement.GetGiftTransactionsForGiftCardID("J7-GC"));
            string msg;
            Assert.False(InvoiceManagement.CheckBeforeVoidInvoice(7003, out msg));
            Assert.Contains("gift card", msg);
        }

        [Fact]
        public void OpenSpecialOrdersWithStock()
        {
            // Seeds one open ("O") and one closed ("C") order for the same customer, with the item
            // holding 2 in stock.
            Add(Item("J8-I", 2), new SpecialOrder { ItemNum = "J8-I", CustNum = "J8C", Status = "O", Quan = 1, DateTime = DateTime.Now, ScheduledFillDate = DateTime.Now, TotalPrice = 30, AmountPaid = 10 },
                new SpecialOrder { ItemNum = "J8-I", CustNum = "J8C", Status = "C", Quan = 1, DateTime = DateTime.Now, ScheduledFillDate = DateTime.Now });
            // Only the open order is returned, carrying the item's name and its new stock of 2.
            var open = SpecialOrderManagement.GetOpenSpecialOrdersForCustomer("J8C");
            Assert.Equal("Item J8-I", open.Single().ItemName);
            Assert.Equal(2, open.Single().NewQuantity);
            // GetSpecialOrders without a status filter returns both orders.
            Assert.Equal(2, SpecialOrderManagement.GetSpecialOrders(new SpecialOrderFilter { CustomerID = "J8C" }).Count);
            // An order whose item is no longer in inventory is still found, with no stock.
            Add(new SpecialOrder { ItemNum = "J8-GONE", CustNum = "J8G", Status = "O", Quan = 1, DateTime = DateTime.Now, ScheduledFillDate = DateTime.Now });
            // NewQuantity is 0 for an item that has no inventory row.
            Assert.Equal(0, SpecialOrderManagement.GetSpecialOrders(new SpecialOrderFilter { CustomerID = "J8G" }).Single().NewQuantity);
        }

        [Fact]
        public void PurchaseOrderQuantitiesAndDelete()
        {
            // PO 901 has a line for 3 and a second, used line whose ordered quantity is null.
            Add(Item("J9-I"), new PO_Summary { PO_Number = 901, Vendor_Number = "V1", Status = "O", Total_Cost = 12 },
                new PO_Details { PO_Number = 901, LineNum = 1, ItemNum = "J9-I", Quan_Ordered = 3, LastDateReceived = DateTime.Now },
                new PO_Details { PO_Number = 901, LineNum = 2, ItemNum = "J9-I", Quan_Ordered = null, Used = true, LastDateReceived = DateTime.Now });
            var pm = new PurchaseOrderManager();
            Assert.Equal(12, pm.GetPurchaseOrders().Single(z => z.PurchaseOrderID == 901).Cost);
            Assert.True(pm.NextPONumber() > 901);
            var q = pm.GetOrderedQuantities(901, PurchaseOrderManager.POSortBy.ItemID, null);
            // The line quantities sum to 3, so the line with the null ordered quantity adds
            // nothing.
            Assert.Equal(3, q.Sum(z => z.NewQuantity));
            Assert.True(pm.DeletePO(901));
            Assert.Empty(new PurchaseOrderWrapper(901).Items);
        }

        [Fact]
        public void VendorReturnListedLoadedAndDeleted()
        {
            // Seeds return 1001 with one line of 2 at 4 each, and a purchase-order line that
            // reuses the number 1001.
            Add(Item("J10-I"), new Vendor { Vendor_Number = "J10V", Company = "Vendor Co" }, new Ret_Summary { Ret_Number = 1001, Vendor_Number = "J10V", Status = "O", Total_Cost = 8 },
                new Ret_Details { Ret_Number = 1001, LineNum = 1, ItemNum = "J10-I", Quan_Returned = 2, CostPer = 4 },
                new PO_Details { PO_Number = 1001, LineNum = 1, ItemNum = "J10-I", Quan_Ordered = 1, LastDateReceived = DateTime.Now });
            var vrm = new VendorReturnManager();
            Assert.Contains(vrm.GetVendorReturns(), z => z.VendorReturnID == 1001 && z.Cost == 8);
            // With 1001 the highest return number present, the next number is 1002.
            Assert.Equal(1002, vrm.NextVendorReturnNumber());
            var r = new VendorReturnWrapper(1001);
            Assert.Equal("Item J10-I", r.Items.Single().Name);
            // Cost per unit times quantity returned gives 4 × 2 = 8, matching Total_Cost.
            Assert.Equal(8, r.Items.Sum(z => z.CostPer * z.QuantityReturned));
            // The vendor is found by the lower-case "j10v", and ToString gives its Company.
            Assert.Equal("Vendor Co", new VendorWrapper("j10v", true).ToString());
            Assert.True(vrm.DeleteVendorReturn(1001));
            Assert.Empty(new VendorReturnWrapper(1001).Items);
            // The purchase order with the same number keeps its lines.
            Assert.Single(new PurchaseOrderWrapper(1001).Items);
        }

        [Fact]
        public void PhysicalInventoryCountSetsStock()
        {
            // Both items share the category and department passed to InitiatePhysicalInventory
            // below, so both fall within the count.
            var a = Item("PI-A", 5);
            var b = Item("PI-B", 2);
            a.Cat_ID = b.Cat_ID = "PIC";
            a.Dept_ID = b.Dept_ID = "PID";
            Add(a, b);
            var pi = new PhysicalInventory();
            Assert.True(pi.InitiatePhysicalInventory(new List<CategoryWrapper> { new CategoryWrapper { CategoryID = "PIC" } }, new List<DepartmentWrapper> { new DepartmentWrapper { DepartmentID = "PID" } }));
            Assert.True(pi.CheckInProgress());
            // The scan "pi-a" matches PI-A without regard to case. PI-X is not in inventory and is
            // named in the returned error text.
            string errors = pi.ProcessCipherlab(new List<CipherlabItems> { new CipherlabItems { ItemID = "pi-a", Quantity = 3 }, new CipherlabItems { ItemID = "PI-X", Quantity = 1 } });
            Assert.Contains("PI-X", errors);
            // PI-B was never scanned, so it shows in the discrepancy report.
            Assert.Contains("PI-B", pi.GetDiscrepancyReport(false, new List<string> { "My Store" }));
            Assert.True(pi.CompletePhysicalInventory());
            Assert.False(pi.CheckInProgress());
            // Completing the count sets each item's new stock to its counted amount: PI-A to 3.
            // PI-B, which was never scanned, goes to 0.
            Assert.Equal(3, new ItemWrapper("PI-A").NewInStock);
            Assert.Equal(0, new ItemWrapper("PI-B").NewInStock);
        }

        [Fact]
        public void IngramOrderFileHasOneLineRecordPerItem()
        {
            // A unique directory per run. The trailing separator is needed because the file path
            // below is built by concatenating the directory and the file name.
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "j11-" + Guid.NewGuid().ToString("N")) + System.IO.Path.DirectorySeparatorChar;
            System.IO.Directory.CreateDirectory(dir);
            var po = new IngramPOs { POStoreSAN = "1234567", PONumber = 42, POCreationDate = new DateTime(2026, 3, 4), POOrderDate = new DateTime(2026, 3, 4), POStoreName = "My Store",
                POCustBillTo = "", POBOCode = "N", POShipToAcc = "", POType = "1", POOrderType = "", POWareHouseCode = "", POBOHoldRelease = "", POConfType = "", POShipToPassword = "", POShippingInstr = "" };
            // Only the first item is given a price, 12.5.
            Assert.True(po.AddItem("9780001", 2, 12.5));
            Assert.True(po.AddItem("9780002", 3));
            Assert.Equal(1, po.CreateOrderFile("My Store", dir));
            // The expected file name begins with the POStoreSAN "1234567" and the PONumber 42 set
            // above.
            var lines = System.IO.File.ReadAllLines(dir + "123456742030426");
            // The first item, which has a price, is followed by an extra "41" record at index 4
            // that carries 12.5. The second item has only its "40" record, at index 5.
            Assert.Equal(new[] { "00", "10", "21", "40", "41", "40", "50", "90" }, lines.Select(l => l.Substring(0, 2)));
            Assert.Contains("9780002", lines[5]);
            Assert.Contains("12.5", lines[4]);
            // Two lines, five items in all.
            Assert.Equal("0000000002" + "0000000005", lines[6].Substring(34, 20));
            System.IO.Directory.Delete(dir, true);
        }

        [Fact]
        public void IngramAcknowledgementIsSavedWithItems()
        {
            // The summary is built for PO 1201 with one item. SaveOrUpdate must store the item
            // along with the header.
            var ack = new IngramPOASummary(1201) { PONumber = 1201, POStatus = "AC", VendorMessage = "ok", StoreID = "1001" };
            ack.Items.Add(new IngramPOAItem { PONumber = 1201, LineItem = 1, ItemNum = "9780001", POAStatus = "IA", QuanOrdered = 2 });
            Assert.True(ack.SaveOrUpdate());
            var back = new IngramPOASummary(1201);
            Assert.Equal("AC", back.POStatus);
            Assert.Equal("9780001", back.Items.Single().ItemNum);
        }

        [Fact]
        public void VendorCatalogueSearchPagesAndFlagsStock()
        {
            // A BRE price book made by VendorClasses' scripts, with three items.
            QuickImporterTests.CreateCatalogue("BRE", "createBRETables.sql", string.Concat(new[] { "J14-1", "J14-2", "J14-3" }.Select(upc =>
                "insert into Items values ('" + upc + "', '" + upc + "', 'Game " + upc + "', 'NES', 'Nintendo', 10, 5, 4, 2, 3, 1); ")));
            // The finally drops both catalogue databases even when an assert fails, so later tests
            // start without them.
            try
            {
                // Only J14-2 is given an inventory row, with new stock 4, so it alone should be
                // flagged as in stock.
                Add(Item("J14-2", 4, null));
                var vdf = new VendorDatabaseFunctions();
                Assert.True(vdf.BREExists());
                var f = new BREFilter { Title = "game", PageSize = 2, FillInventoryInformation = true };
                // The filter is passed by ref, and the search writes TotalRecords, here 3, back
                // into it.
                var first = vdf.SearchBRE(ref f);
                Assert.Equal(3, f.TotalRecords);
                Assert.Equal(new[] { "J14-1", "J14-2" }, first.Select(z => z.UPC));
                Assert.Equal(10, first[0].UsedPriceComplete);
                Assert.True(first[1].ExistsInInventory);
                Assert.Equal(4, first[1].NewStock);
                // An offset of 2 with a page size of 2 leaves only the third item.
                f.StartRecord = 2;
                Assert.Equal("J14-3", vdf.SearchBRE(ref f).Single().UPC);
                // An Ingram item that is no preorder has no preorder date and is still found.
                QuickImporterTests.CreateCatalogue("IngEnt", "createIngEnttables.sql",
                    "insert into Products values ('XBX124', 'Halo 2', 'XBOX/SHOOTER', 'Bungie', 19.99, 9, '710425370629', null, '2004-11-09', 'XBX', 'GAMES')");
                var ingram = new IngramFilter { Title = "halo", PageSize = 2 };
                // The Ingram row has null in one column. The test expects the product to be found
                // with a null Preorder.
                Assert.Null(vdf.SearchIngramENT(ref ingram).Single().Preorder);
            }
            finally
            {
                QuickImporterTests.DropCatalogues("BRE", "IngEnt");
            }
        }

        [Fact]
        public void StoreSettingsRoundTrip()
        {
            var db = EntityUtility.getEntities();
            // With the CostMarkup row removed from Setup_Expanded, PricebyCostPercent is expected
            // to read the 25 written to Setup on the next line.
            db.Database.ExecuteSqlCommand("delete from Setup_Expanded where Parameter = 'CostMarkup'");
            db.Database.ExecuteSqlCommand("update Setup set CostMarkUpPerc = 25");
            var s = new StoreWrapper(DatabasesFixture.Server);
            Assert.Equal("My Store", s.CompanyInfo[0]);
            // The last argument compares the doubles to 5 decimal places.
            Assert.Equal(25, s.PricebyCostPercent, 5);
            s.CompanyInfo[1] = "Main Street 1";
            // A null EmailFrom must not stop the save.
            s.EmailFrom = null;
            s.EmailServer = "mail.example";
            s.TaxRates[0] = 0.07;
            Assert.True(s.SaveOrUpdate());
            var back = new StoreWrapper(DatabasesFixture.Server);
            Assert.Equal("Main Street 1", back.CompanyInfo[1]);
            Assert.Equal("mail.example", back.EmailServer);
            Assert.Equal(0.07, back.TaxRates[0], 5);
        }

        [Fact]
        public void StationSettingsRoundTrip()
        {
            // Loads the settings for station "1". The saved values must come back unchanged on a
            // fresh load.
            var s = new StationWrapper(DatabasesFixture.Server, "1");
            s.ReceiptPrinter = "Receipt1";
            s.StoreIP = "127.0.0.1";
            s.UseReceiptCutter = false;
            Assert.True(s.SaveOrUpdate());
            var back = new StationWrapper(DatabasesFixture.Server, "1");
            Assert.False(back.UseReceiptCutter);
            Assert.Equal("Receipt1", back.ReceiptPrinter);
            Assert.Equal("127.0.0.1", back.StoreIP);
        }

        [Fact]
        public void RepairIsSavedWithItems()
        {
            Add(Item("J17-P"));
            var r = new StoreClasses.Repair { CustomerID = "101", Status = "E", Estimate = 40, DateInitiated = DateTime.Now, Description = "Screen", Items = new List<RepairItem> { new RepairItem { ItemID = "J17-P", ItemName = "Part", Price = 15, Quantity = 1 } } };
            Assert.True(r.SaveOrUpdate());
            // The save assigns a positive RepairID, which the queries below use.
            Assert.True(r.RepairID > 0);
            var db = EntityUtility.getEntities();
            Assert.Equal("Screen", db.Repairs.Single(z => z.RepairID == r.RepairID).Description);
            Assert.Equal(15, db.Repair_Items.Single(z => z.RepairID == r.RepairID).Price);
            // The same part entered twice cannot be stored, and the stored part stays.
            r.Items.Add(new RepairItem { ItemID = "J17-P", ItemName = "Part", Price = 20, Quantity = 1 });
            // A second line for the same part makes the save return false. The next assert checks
            // that the first line's price of 15 is still stored.
            Assert.False(r.SaveOrUpdate());
            Assert.Equal(15, EntityUtility.getEntities().Repair_Items.Single(z => z.RepairID == r.RepairID).Price);
            // A repair saved before any status is set.
            Assert.True(new StoreClasses.Repair { CustomerID = "101", DateInitiated = DateTime.Now, Description = "Not yet looked at" }.SaveOrUpdate());
        }

        [Fact]
        public void StockReceiptIsStored()
        {
            var i = new InventoryInWrapper { ItemNum = "J18-I", Quantity = 4, CostPer = 2.5M, DateTimeOrdered = DateTime.Now, CashierID = "ADMIN" };
            // This save takes the server name as an argument, unlike the other wrappers.
            Assert.True(i.SaveOrUpdate(DatabasesFixture.Server));
            Assert.Equal(4, EntityUtility.getEntities().Inventory_In.Single(z => z.ItemNum == "J18-I").Quantity);
        }

        [Fact]
        public void DiscountCardPromotionsAreTheActiveTypeD()
        {
            // Builds a one-day promotion that runs today, with the given type and active flag.
            Func<string, bool, StoreClasses.Models.Promotion> promo = (type, active) => new StoreClasses.Models.Promotion { Type = type, Active = active, StartDate = DateTime.Today, EndDate = DateTime.Today };
            var d = promo("d", true);
            Add(d, promo("D", false), promo("X", true));
            // Of the three promotions, only the active one with lower-case type "d" is returned.
            // The inactive "D" and the active "X" are excluded.
            Assert.Equal(new[] { d.Promotion_ID }, StoreClasses.Promotion.GetDiscountCardPromotions());
        }
    }
}
