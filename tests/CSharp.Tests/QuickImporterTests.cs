using System;
using System.Data.SqlClient;
using System.IO;
using StoreClasses;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>
    /// J13, quick import from the web sources, as the back office's QuickImportUtility calls it:
    /// content@Ingram through CWS.CWS and Amazon through AmazonMWS.AmazonProducts, against their
    /// stand-ins (started by the test command; data folders INGRAM_CWS_DATA and AMAZON_MWS_DATA).
    /// </summary>
    [Collection("Database")]
    public class QuickImporterTests
    {
        public QuickImporterTests()
        {
            EntityUtility.Server = DatabasesFixture.Server;
        }

        private static void Execute(string sql, params (string, string)[] values)
        {
            using (var conn = new SqlConnection("Data Source=" + DatabasesFixture.Server + ";Initial Catalog=ESC_V20;Integrated Security=True"))
            {
                conn.Open();
                var cmd = new SqlCommand(sql, conn);
                foreach (var (name, value) in values)
                    cmd.Parameters.AddWithValue(name, value);
                cmd.ExecuteNonQuery();
            }
        }

        [Fact]
        public void GetFromCWSFillsTheItemFromTheFirstQueryTypeThatFindsIt()
        {
            string data = Environment.GetEnvironmentVariable("INGRAM_CWS_DATA");
            File.WriteAllLines(Path.Combine(data, "accounts.tsv"), new[] { "20123\ts3cret" });
            File.WriteAllLines(Path.Combine(data, "products.tsv"), new[] {
                "EAN\tISBN\tUPC\tTitle\tContributor\tCategory\tFormat\tPublisher\tPubDate\tStatus\tListPrice",
                "9780306406157\t0306406152\t\tThe Gardener's Quiet Year: Notes from Twelve Months Outdoors\tAnn Lee\tGARDENING\tBOOKS\tHill Press\t2019-04-02\tActive\t14.95" });
            Execute("delete from Setup_Expanded where Parameter in ('IngramFTPUsername', 'IngramAccountPassword'); " +
                "insert into Setup_Expanded (Store_ID, Parameter, Value) values ('1001', 'IngramFTPUsername', @user), ('1001', 'IngramAccountPassword', @password); " +
                "delete from Categories where Cat_ID = 'GARDENI'; insert into Categories (Cat_ID, Store_ID, Description) values ('GARDENI', '1001', 'Gardening'); " +
                "delete from Departments where Dept_ID = 'BOOKS'; insert into Departments (Dept_ID, Store_ID, Description) values ('BOOKS', '1001', 'Books')",
                ("@user", "20123"), ("@password", "s3cret"));

            // Query type 1 (EAN) misses the ISBN; type 2 finds it.
            ItemWrapper item = QuickImporter.GetFromCWS("0306406152", new ItemWrapper(), DatabasesFixture.Server);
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
            File.WriteAllLines(Path.Combine(data, "sellers.tsv"), new[] {
                "SellerId\tAWSAccessKeyId\tSecretKey\tMarketplaceId",
                "A2SELLER\tAKIAKEY1\tsecret+/key=1\tATVPDKIKX0DER" });
            File.WriteAllLines(Path.Combine(data, "products.tsv"), new[] {
                "ASIN\tUPC\tListPrice\tTitle\tArtist\tBinding\tManufacturer",
                "B00TESTCD1\t724384960650\t18.98\tKind of Blue\tMiles Davis\tAudio CD\tColumbia" });
            File.WriteAllLines(Path.Combine(data, "offers.tsv"), new[] {
                "ASIN\tCondition\tLandedPrice",
                "B00TESTCD1\tNew\t12.50", "B00TESTCD1\tNew\t11.75", "B00TESTCD1\tUsed\t6.20" });

            ItemWrapper item = QuickImporter.GetFromAmazonMWS("724384960650", "AKIAKEY1", "secret+/key=1", "A2SELLER", "ATVPDKIKX0DER", new ItemWrapper(), DatabasesFixture.Server);
            Assert.Equal("724384960650|B00TESTCD1|Kind of Blue|Miles Davis|Audio CD|Columbia|18.98|11.75|6.20",
                string.Join("|", item.ItemID, item.ItemID2, item.ItemName, item.ItemDesc1, item.ItemDesc2, item.Manufacturer, item.RetailPrice, item.NewPrice, item.UsedPrice));

            // A 10-character id that is no UPC is tried as an ASIN; an unknown one gives no item,
            // and so does a request signed with the wrong secret.
            Assert.Equal("Kind of Blue", QuickImporter.GetFromAmazonMWS("B00TESTCD1", "AKIAKEY1", "secret+/key=1", "A2SELLER", "ATVPDKIKX0DER", new ItemWrapper(), DatabasesFixture.Server).ItemName);
            Assert.Null(QuickImporter.GetFromAmazonMWS("B000000000", "AKIAKEY1", "secret+/key=1", "A2SELLER", "ATVPDKIKX0DER", new ItemWrapper(), DatabasesFixture.Server));
            Assert.Null(QuickImporter.GetFromAmazonMWS("724384960650", "AKIAKEY1", "other", "A2SELLER", "ATVPDKIKX0DER", new ItemWrapper(), DatabasesFixture.Server));
        }
    }
}
