/*
 * Tests QuickImporter's lookups, which fill an ItemWrapper from a scanned code. Catalogue tests
 * build each vendor database from the shipped create scripts and seed it with rows. They then call
 * a GetFrom method and compare chosen fields joined with "|", and drop the catalogues in finally.
 * Web-source tests write tab-separated data files into the folders named by environment variables,
 * and some also store account settings in Setup_Expanded, before calling. Every test resets the
 * ESC_V20 categories, departments and settings it depends on, because the store database is shared
 * with the "Database" collection.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using Microsoft.SqlServer.Management.Smo;
using StoreClasses;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>
    /// Quick import as the back office's QuickImportUtility calls it: from the vendor
    /// catalogue databases made by VendorClasses' scripts, and from the web sources, content@Ingram through
    /// CWS.CWS and Amazon through AmazonMWS.AmazonProducts, against their stand-ins (started by the
    /// test command; data folders INGRAM_CWS_DATA and AMAZON_MWS_DATA). No script of the project
    /// makes the AMS database, so GetFromAMS is not tested.
    /// </summary>
    [Collection("Database")]
    public class QuickImporterTests
    {
        public QuickImporterTests()
        {
            // Runs before each test, so QuickImporter's store lookups use the fixture's server
            // whatever an earlier test set.
            EntityUtility.Server = DatabasesFixture.Server;
        }

        private static void Execute(string sql, params (string, string)[] values)
        {
            // Store-side statements go to ESC_V20, the database the fixture created.
            Execute("ESC_V20", sql, values);
        }

        private static void Execute(string database, string sql, params (string, string)[] values)
        {
            // Each call opens its own connection and runs the whole text as one batch, so several
            // statements separated by semicolons run together; each (name, value) pair becomes a
            // parameter through AddWithValue.
            using (var conn = new SqlConnection("Data Source=" + DatabasesFixture.Server + ";Initial Catalog=" + database + ";Integrated Security=True"))
            {
                conn.Open();
                var cmd = new SqlCommand(sql, conn);
                foreach (var (name, value) in values)
                    cmd.Parameters.AddWithValue(name, value);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Makes a vendor catalogue database as VendorClasses' loaders do: its database script on master
        /// with the server's data folder for &lt;Datadir&gt;, then its tables script on the new
        /// database; then adds the given rows.
        /// </summary>
        internal static void CreateCatalogue(string name, string tablesScript, string rows)
        {
            // Dropping first means each run starts from an empty catalogue even when an earlier
            // run stopped before its finally block.
            DropCatalogues(name);
            string folder = AppContext.BaseDirectory;
            // The scripts are read from the test output folder, so they must be copied there;
            // SMO's InstallDataDirectory supplies the folder that replaces <Datadir>.
            Execute("master", File.ReadAllText(Path.Combine(folder, "create" + name + "Database.sql")).Replace("<Datadir>", new Server(DatabasesFixture.Server).InstallDataDirectory));
            Execute(name, File.ReadAllText(Path.Combine(folder, tablesScript)));
            Execute(name, rows);
        }

        internal static void DropCatalogues(params string[] names)
        {
            foreach (string name in names)
                if (Utilities.SQLServer.DBExists(DatabasesFixture.Server, name) == 1) Execute("master", "DROP DATABASE [" + name + "]");
        }

        private static string Fields(ItemWrapper item, params Func<ItemWrapper, object>[] fields)
        {
            // A null item gives a null string, so Assert.Equal fails with both values instead of
            // throwing. string.Join writes null fields as empty strings, as in "XBX124|", and
            // money columns keep four decimals, so 9.5 shows as 9.5000.
            return item == null ? null : string.Join("|", Array.ConvertAll(fields, f => f(item)));
        }

        [Fact]
        public void CatalogueImportsAddTheVendorsMissingCategoriesAndDepartmentsToTheStore()
        {
            CreateCatalogue("AEC", "createAECtables.sql",
                "insert into Products (SKU, Label_Ab, Configuration, Artist, Title, Music_Cat_3, SellPrice, ListPrice, UPC) values ('A100', 'BLN', 'CD', 'Art Blakey', 'Moanin', 'JAZZ', 9.5, 15.98, '724349532421'); " +
                "insert into Categories values ('JAZZ', 'Jazz'); insert into Configurations values ('CD', 'Compact Disc')");
            CreateCatalogue("IngEnt", "createIngEnttables.sql",
                "insert into Products values ('XBX123', 'Halo', 'XBOX/SHOOTER', 'Bungie', 59.99, 45, '710425370612', '2026-11-20', '2026-12-01', 'XBX', 'GAMES'); " +
                "insert into Products values ('XBX124', 'Halo 2', 'XBOX/SHOOTER', 'Bungie', 19.99, 9, '710425370629', null, '2004-11-09', 'XBX', 'GAMES')");
            CreateCatalogue("BRE", "createBRETables.sql",
                "insert into Items values ('045496730000', 'B-1', 'Zelda', 'SNES', 'Super Nintendo', 20, 12, 10, 6, 8, 4)");
            // Removing these categories and departments makes the imports add them. GAMES is put
            // back with its own description so the Ingram Entertainment import must reuse it, and
            // the check below shows it keeps "Video games".
            Execute("delete from Categories where Cat_ID in ('JAZZ', 'XBX', 'SNES'); delete from Departments where Dept_ID in ('CD', 'GAMES'); " +
                "insert into Departments (Dept_ID, Store_ID, Description) values ('GAMES', '1001', 'Video games')");
            try
            {
                // AEC copies the category and the configuration from its own tables; without the
                // store's switches both stay 0.
                ItemWrapper item = QuickImporter.GetFromAEC("724349532421", new ItemWrapper(), DatabasesFixture.Server, true, true);
                // With both switches on, the item takes category JAZZ and department CD. NewCost
                // comes from SellPrice 9.5, and NewPrice and RetailPrice both come from ListPrice
                // 15.98.
                Assert.Equal("A100|Moanin|Art Blakey|BLN|9.5000|15.9800|15.9800|JAZZ|CD", Fields(item, i => i.ItemID2, i => i.ItemName, i => i.ItemDesc1, i => i.Manufacturer, i => i.NewCost, i => i.NewPrice, i => i.RetailPrice, i => i.CategoryID, i => i.DepartmentID));
                Assert.Equal("0|0", Fields(QuickImporter.GetFromAEC("724349532421", new ItemWrapper(), DatabasesFixture.Server), i => i.CategoryID, i => i.DepartmentID));

                // Ingram Entertainment adds the missing category under its code and takes the
                // department the store has.
                item = QuickImporter.GetFromIngent("710425370612", new ItemWrapper(), DatabasesFixture.Server, true, true);
                // The first date column becomes PreorderDate. The new XBX category gets its code
                // as its description, as the category check below expects.
                Assert.Equal("XBX123|Halo|XBOX/SHOOTER|Bungie|45.0000|59.9900|2026-11-20|XBX|GAMES", Fields(item, i => i.ItemID2, i => i.ItemName, i => i.ItemDesc1, i => i.Manufacturer, i => i.NewCost, i => i.NewPrice, i => i.PreorderDate?.ToString("yyyy-MM-dd"), i => i.CategoryID, i => i.DepartmentID));
                // An item that is no preorder has no preorder date.
                Assert.Equal("XBX124|", Fields(QuickImporter.GetFromIngent("710425370629", new ItemWrapper(), DatabasesFixture.Server, false, false), i => i.ItemID2, i => i.PreorderDate));

                // BRE names the new category by the catalogue's category name.
                item = QuickImporter.GetFromBRE("045496730000", new ItemWrapper { Autofill = true }, DatabasesFixture.Server, true);
                Assert.Equal("B-1|Zelda|False|20.0000|12.0000|10.0000|6.0000|8.0000|4.0000|SNES", Fields(item, i => i.ItemID2, i => i.ItemName, i => i.Autofill, i => i.UsedPrice, i => i.UsedPrice2, i => i.TradeinPrice, i => i.TradeinPrice2, i => i.TradeinPriceCash, i => i.TradeinPriceCash2, i => i.CategoryID));

                var cats = Utilities.Database.GetDataSet("select Cat_ID, Description from Categories where Cat_ID in ('JAZZ', 'XBX', 'SNES') order by Cat_ID", DatabasesFixture.Server, "esc_v20").Tables[0];
                // Ordered by Cat_ID so the joined text does not depend on insert order.
                Assert.Equal("JAZZ Jazz|SNES Super Nintendo|XBX XBX", string.Join("|", cats.Rows.Cast<DataRow>().Select(r => r[0] + " " + r[1])));
                var depts = Utilities.Database.GetDataSet("select Dept_ID, Description from Departments where Dept_ID in ('CD', 'GAMES') order by Dept_ID", DatabasesFixture.Server, "esc_v20").Tables[0];
                Assert.Equal("CD Compact Disc|GAMES Video games", string.Join("|", depts.Rows.Cast<DataRow>().Select(r => r[0] + " " + r[1])));
            }
            finally
            {
                DropCatalogues("AEC", "IngEnt", "BRE");
            }
        }

        [Fact]
        public void CatalogueImportsMatchTheScannedCodeByEachVendorsRule()
        {
            CreateCatalogue("AEC", "createAECtables.sql", "insert into Products (SKU, Title, SellPrice, ListPrice, UPC) values ('A1', 'Blue Train', 8, 12, '724349532421')");
            CreateCatalogue("Superfile", "createSuperfiletables.sql",
                "insert into Products (Artist, Title, Label, Label_Ab, SellPrice, ListPrice, UPC) values ('John Coltrane', 'Giant Steps', 'Atlantic Records', 'ATL', 7.25, 11.98, '07567813372')");
            // This row's UPC is empty, so only the SKU fallback can find it.
            CreateCatalogue("BRE", "createBRETables.sql", "insert into Items values ('', 'B-2', 'Metroid', 'NES', 'Nintendo', 15, 9, 7, 4, 5, 3)");
            CreateCatalogue("STL", "createSTLTables.sql", "insert into Products ([ISBN/UPC], TITLE, Author, Retail, Discount, EAN, Cost) values ('0310000019', 'Psalms', 'A. Writer', 24.99, 40, '9780310000012', 14.99)");
            try
            {
                // AEC also takes a code one character longer, Superfile one character shorter.
                Assert.Equal("A1|Blue Train", Fields(QuickImporter.GetFromAEC("72434953242", new ItemWrapper(), DatabasesFixture.Server), i => i.ItemID2, i => i.ItemName));
                Assert.Null(QuickImporter.GetFromAEC("7243495324", new ItemWrapper(), DatabasesFixture.Server));
                // Superfile stores the 11-digit code; the 12-digit scan matches it, and ItemID is
                // the scanned code.
                Assert.Equal("075678133722|Giant Steps|John Coltrane|ATL|Atlantic Records|7.2500|11.9800", Fields(QuickImporter.GetFromSuperfile("075678133722", new ItemWrapper(), DatabasesFixture.Server),
                    i => i.ItemID, i => i.ItemName, i => i.ItemDesc1, i => i.Manufacturer, i => i.LabelStudioName, i => i.NewCost, i => i.NewPrice));
                Assert.Null(QuickImporter.GetFromSuperfile("0756781337", new ItemWrapper(), DatabasesFixture.Server));

                // BRE falls back from the UPC to the SKU.
                Assert.Equal("B-2|Metroid", Fields(QuickImporter.GetFromBRE("B-2", new ItemWrapper(), DatabasesFixture.Server), i => i.ItemID, i => i.ItemName));
                Assert.Null(QuickImporter.GetFromBRE("B-3", new ItemWrapper(), DatabasesFixture.Server));

                // STL finds the book by its EAN or by its ISBN.
                Assert.Equal("9780310000012|0310000019|Psalms|A. Writer|14.9900|24.9900", Fields(QuickImporter.GetFromSTL("9780310000012", new ItemWrapper(), DatabasesFixture.Server),
                    i => i.ItemID, i => i.ItemID2, i => i.ItemName, i => i.ItemDesc1, i => i.NewCost, i => i.NewPrice));
                // The ISBN finds the same row as its EAN, and an unknown EAN gives null.
                Assert.Equal("Psalms", QuickImporter.GetFromSTL("0310000019", new ItemWrapper(), DatabasesFixture.Server)?.ItemName);
                Assert.Null(QuickImporter.GetFromSTL("9780310000029", new ItemWrapper(), DatabasesFixture.Server));
            }
            finally
            {
                DropCatalogues("AEC", "Superfile", "BRE", "STL");
            }
        }

        [Fact]
        public void VGPCImportTakesTheMajorRetailerPricesWhenTheStoreUsesThatFeed()
        {
            CreateCatalogue("VGPC", "createVGPCTables.sql",
                "insert into ItemsNew values ('045496900001', 'V1', 'Mario Kart', 'N64', 'Nintendo 64', 'Racing', 30, 18, 12, 7, 9, 5, 'B00ASIN001', '1997-02-10', 45, 20, 25, 49.99, 35, 14)");
            try
            {
                // Without the switch, NewPrice takes 45, and the used and trade-in prices take 30,
                // 12, 18, 7, 9 and 5 from the row's first price columns.
                Assert.Equal("V1|B00ASIN001|Mario Kart|Racing|1997-02-10|45.0000|30.0000|12.0000|18.0000|7.0000|9.0000|5.0000", Fields(QuickImporter.GetFromVGPC("045496900001", new ItemWrapper(), DatabasesFixture.Server),
                    i => i.ItemID2, i => i.ASIN, i => i.ItemName, i => i.ItemDesc2, i => i.StreetDate?.ToString("yyyy-MM-dd"), i => i.NewPrice, i => i.UsedPrice, i => i.TradeinPrice, i => i.UsedPrice2, i => i.TradeinPrice2, i => i.TradeinPriceCash, i => i.TradeinPriceCash2));
                // Looked up by SKU; with the switch on, NewPrice, UsedPrice and TradeinPrice take
                // the later columns 49.99, 35 and 14, while UsedPrice2 stays 18.
                Assert.Equal("49.9900|35.0000|14.0000|18.0000", Fields(QuickImporter.GetFromVGPC("V1", new ItemWrapper(), DatabasesFixture.Server, true), i => i.NewPrice, i => i.UsedPrice, i => i.TradeinPrice, i => i.UsedPrice2));
            }
            finally
            {
                DropCatalogues("VGPC");
            }
        }

        [Fact]
        public void GetFromCWSFillsTheItemFromTheFirstQueryTypeThatFindsIt()
        {
            // The test command must set this folder, which the CWS service reads its accounts and
            // products from; the account written here matches the credentials saved below.
            string data = Environment.GetEnvironmentVariable("INGRAM_CWS_DATA");
            File.WriteAllLines(Path.Combine(data, "accounts.tsv"), new[] { "20123\ts3cret" });
            File.WriteAllLines(Path.Combine(data, "products.tsv"), new[] {
                "EAN\tISBN\tUPC\tTitle\tContributor\tCategory\tFormat\tPublisher\tPubDate\tStatus\tListPrice",
                "9780306406157\t0306406152\t\tThe Gardener's Quiet Year: Notes from Twelve Months Outdoors\tAnn Lee\tGARDENING\tBOOKS\tHill Press\t2019-04-02\tActive\t14.95" });
            // Credentials go in as parameters under store 1001. GARDENI and BOOKS are seeded so
            // the item's category and department have rows to match.
            Execute("delete from Setup_Expanded where Parameter in ('IngramFTPUsername', 'IngramAccountPassword'); " +
                "insert into Setup_Expanded (Store_ID, Parameter, Value) values ('1001', 'IngramFTPUsername', @user), ('1001', 'IngramAccountPassword', @password); " +
                "delete from Categories where Cat_ID = 'GARDENI'; insert into Categories (Cat_ID, Store_ID, Description) values ('GARDENI', '1001', 'Gardening'); " +
                "delete from Departments where Dept_ID = 'BOOKS'; insert into Departments (Dept_ID, Store_ID, Description) values ('BOOKS', '1001', 'Books')",
                ("@user", "20123"), ("@password", "s3cret"));

            // Query type 1 (EAN) misses the ISBN; type 2 finds it.
            ItemWrapper item = QuickImporter.GetFromCWS("0306406152", new ItemWrapper(), DatabasesFixture.Server);
            // ItemID keeps the scanned ISBN, ItemID2 is the EAN and ItemID3 the ISBN. The title
            // loses its apostrophe and is cut to 50 characters, so it ends at "Months" instead of
            // running on to 59. The feed's GARDENING category maps to the seeded seven-character
            // GARDENI.
            Assert.Equal("0306406152|9780306406157|0306406152|The Gardeners Quiet Year: Notes from Twelve Months|Ann Lee|BOOKS|Hill Press|GARDENI|BOOKS|14.95",
                string.Join("|", item.ItemID, item.ItemID2, item.ItemID3, item.ItemName, item.ItemDesc1, item.ItemDesc2, item.Manufacturer, item.CategoryID, item.DepartmentID, item.NewPrice));

            Assert.Null(QuickImporter.GetFromCWS("9999999999999", new ItemWrapper(), DatabasesFixture.Server));
            // An account the service refuses gives no item.
            Execute("update Setup_Expanded set Value = 'wrong' where Parameter = 'IngramAccountPassword'");
            Assert.Null(QuickImporter.GetFromCWS("0306406152", new ItemWrapper(), DatabasesFixture.Server));
        }

        [Fact]
        public void GetFromAmazonMWSFillsTheItemFromTheAsinOfItsUpc()
        {
            string data = Environment.GetEnvironmentVariable("AMAZON_MWS_DATA");
            // The header names the columns the service reads; the key, secret, seller and
            // marketplace passed below must match this row.
            File.WriteAllLines(Path.Combine(data, "sellers.tsv"), new[] {
                "SellerId\tAWSAccessKeyId\tSecretKey\tMarketplaceId",
                "A2SELLER\tAKIAKEY1\tsecret+/key=1\tATVPDKIKX0DER" });
            File.WriteAllLines(Path.Combine(data, "products.tsv"), new[] {
                "ASIN\tUPC\tListPrice\tTitle\tArtist\tBinding\tManufacturer",
                "B00TESTCD1\t724384960650\t18.98\tKind of Blue\tMiles Davis\tAudio CD\tColumbia" });
            // Two New offers and one Used offer let the test show which price is taken: NewPrice
            // is the lower New price, 11.75, and UsedPrice the only Used one, 6.20.
            File.WriteAllLines(Path.Combine(data, "offers.tsv"), new[] {
                "ASIN\tCondition\tLandedPrice",
                "B00TESTCD1\tNew\t12.50", "B00TESTCD1\tNew\t11.75", "B00TESTCD1\tUsed\t6.20" });

            ItemWrapper item = QuickImporter.GetFromAmazonMWS("724384960650", "AKIAKEY1", "secret+/key=1", "A2SELLER", "ATVPDKIKX0DER", new ItemWrapper(), DatabasesFixture.Server);
            // ItemID2 holds the ASIN found for the UPC, and RetailPrice is the product's list
            // price, 18.98.
            Assert.Equal("724384960650|B00TESTCD1|Kind of Blue|Miles Davis|Audio CD|Columbia|18.98|11.75|6.20",
                string.Join("|", item.ItemID, item.ItemID2, item.ItemName, item.ItemDesc1, item.ItemDesc2, item.Manufacturer, item.RetailPrice, item.NewPrice, item.UsedPrice));

            // A 10-character id that is no UPC is tried as an ASIN; an unknown one gives no item,
            // and so does a request signed with the wrong secret.
            Assert.Equal("Kind of Blue", QuickImporter.GetFromAmazonMWS("B00TESTCD1", "AKIAKEY1", "secret+/key=1", "A2SELLER", "ATVPDKIKX0DER", new ItemWrapper(), DatabasesFixture.Server).ItemName);
            Assert.Null(QuickImporter.GetFromAmazonMWS("B000000000", "AKIAKEY1", "secret+/key=1", "A2SELLER", "ATVPDKIKX0DER", new ItemWrapper(), DatabasesFixture.Server));
            // A wrong secret key makes the signed request fail, so a known UPC still gives null.
            Assert.Null(QuickImporter.GetFromAmazonMWS("724384960650", "AKIAKEY1", "other", "A2SELLER", "ATVPDKIKX0DER", new ItemWrapper(), DatabasesFixture.Server));
        }
    }
}
