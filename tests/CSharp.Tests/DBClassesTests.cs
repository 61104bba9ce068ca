/*
 * Exercises DBUtility and DataClassSQL against a local SQL Server database with a single Items
 * table. A collection fixture drops and recreates that database once for the collection. Each test
 * instance re-seeds Items in its constructor, so every test starts from A1, B2 and C3. The last
 * tests read text files through a Jet text connection, writing each file and an optional
 * Schema.ini into a new temp folder, and check how the columns are named and typed.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using DBClasses;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>A fresh scratch database DBClassesTest with one table, Items.</summary>
    public class ScratchDatabaseFixture
    {
        public const string Name = "DBClassesTest";
        public const string ConnectionString = "Server=localhost;Database=" + Name + ";Integrated Security=True";

        public ScratchDatabaseFixture()
        {
            // Uses master because the scratch database may not exist yet; the table is then
            // created through a connection to the new database.
            var master = new SqlConnection("Server=localhost;Database=master;Integrated Security=True");
            if (DBUtility.ExecuteCount("select count(*) from master.sys.databases where name = '" + Name + "'", master) > 0)
                DBUtility.ExecuteNonQuery("drop database " + Name, master);
            DBUtility.ExecuteNonQuery("create database " + Name, master);
            // ItemNum is the primary key, Name is NOT NULL and Price is nullable; the tests rely
            // on each of these rules.
            DBUtility.ExecuteNonQuery("create table Items (ItemNum nvarchar(20) not null primary key, Name nvarchar(50) not null, Price money null)", Connection());
        }

        /// <summary>
        /// Returns a new, unopened connection on each call, so tests can check whether DBUtility
        /// leaves it closed.
        /// </summary>
        public static SqlConnection Connection() => new SqlConnection(ConnectionString);

        /// <summary>Items holds A1 Apple 1.50, B2 Banana 0.25, C3 Cherry 3.00.</summary>
        public static void Reset()
        {
            // Delete and insert run as one batch, so the table holds exactly the three seeded rows
            // afterwards.
            DBUtility.ExecuteNonQuery("delete from Items; insert into Items values ('A1', 'Apple', 1.50), ('B2', 'Banana', 0.25), ('C3', 'Cherry', 3.00)", Connection());
        }
    }

    [CollectionDefinition("ScratchDatabase")]
    public class ScratchDatabaseCollection : ICollectionFixture<ScratchDatabaseFixture> { }

    [Collection("ScratchDatabase")]
    public class DBClassesTests
    {
        public DBClassesTests()
        {
            // Runs before each test because xUnit builds a new instance per test, so rows that one
            // test updates or deletes do not reach the next.
            ScratchDatabaseFixture.Reset();
        }

        [Fact]
        public void ExecuteNonQueryOpensAndClosesTheConnectionAndReturnsRowsAffected()
        {
            var conn = ScratchDatabaseFixture.Connection();
            // Prices below 2 are A1 (1.50) and B2 (0.25), so 2 rows change and 2 is returned.
            Assert.Equal(2, DBUtility.ExecuteNonQuery("update Items set Price = Price + 1 where Price < 2", conn, 600));
            // The connection was passed in closed, so DBUtility opened it for the command and
            // closed it again.
            Assert.Equal(ConnectionState.Closed, conn.State);
        }

        [Fact]
        public void AConnectionTheCallerOpenedStaysOpen()
        {
            using (var conn = ScratchDatabaseFixture.Connection())
            {
                conn.Open();
                // Because the caller opened the connection, ExecuteNonQuery leaves it open, and
                // the using block closes it.
                DBUtility.ExecuteNonQuery("delete from Items where ItemNum = 'A1'", conn);
                Assert.Equal(ConnectionState.Open, conn.State);
            }
        }

        [Fact]
        public void ExecuteCountGivesTheFirstValueOrZeroWithoutRows()
        {
            var conn = ScratchDatabaseFixture.Connection();
            Assert.Equal(3, DBUtility.ExecuteCount("select count(*) from Items", conn));
            // A query that returns no rows has no first value, so ExecuteCount returns 0 instead
            // of throwing.
            Assert.Equal(0, DBUtility.ExecuteCount("select * from Items where ItemNum = 'none'", conn));
        }

        [Fact]
        public void GetDatasetFillsTheNamedTable()
        {
            var conn = ScratchDatabaseFixture.Connection();
            DataSet ds = DBUtility.GetDataset("select * from Items order by ItemNum", "Items", conn, 60000);
            Assert.Equal(new[] { "Apple", "Banana", "Cherry" }, ds.Tables["Items"].Rows.Cast<DataRow>().Select(r => (string)r["Name"]));
            // A money column comes back as decimal; row 0 in ItemNum order is Apple at 1.50.
            Assert.Equal(1.50m, (decimal)ds.Tables[0].Rows[0]["Price"]);
            Assert.Equal(ConnectionState.Closed, conn.State);
        }

        [Fact]
        public void GetDatasetPagingReturnsOnePageAndAnEmptyTablePastTheEnd()
        {
            var conn = ScratchDatabaseFixture.Connection();
            // Here (1, 1) yields only B2, the second row by ItemNum, and (20, 20) starts past the
            // three rows, giving an empty table rather than an error.
            DataSet page = DBUtility.GetDataset("select * from Items order by ItemNum", "Items", conn, 1, 1);
            Assert.Equal("B2", Assert.Single(page.Tables["Items"].Rows.Cast<DataRow>())["ItemNum"]);
            Assert.Empty(DBUtility.GetDataset("select * from Items order by ItemNum", "Items", conn, 20, 20).Tables["Items"].Rows);
        }

        [Fact]
        public void ErrorsReachTheCallerAsExceptionsAndTheConnectionIsClosedAgain()
        {
            var conn = ScratchDatabaseFixture.Connection();
            // Inserting A1 again breaks the primary key; the SqlException reaches the caller, and
            // the connection the call opened is closed again.
            Assert.Throws<SqlException>(() => DBUtility.ExecuteNonQuery("insert into Items values ('A1', 'Again', 1)", conn));
            Assert.Equal(ConnectionState.Closed, conn.State);
            Assert.Throws<SqlException>(() => DBUtility.GetDataset("select * from NoSuchTable", "T", conn));
        }

        [Fact]
        public void DataClassSQLUpdateWritesAddedChangedAndDeletedRows()
        {
            var data = new DataClassSQL("select * from Items", "Items", ScratchDatabaseFixture.Connection(), true);
            DataRow added = data.Table.NewRow();
            added["ItemNum"] = "D4";
            added["Name"] = "Date";
            data.Table.Rows.Add(added);
            // Name is set on the new row because the column is NOT NULL; Price is left unset and
            // is stored as NULL.
            data.Table.Select("ItemNum = 'A1'")[0]["Price"] = 9.99m;
            data.Table.Select("ItemNum = 'B2'")[0].Delete();
            // 3 rows are written: the insert of D4, the price update of A1 and the delete of B2.
            Assert.Equal(3, data.Update());

            DataTable now = DBUtility.GetDataset("select * from Items order by ItemNum", "Items", ScratchDatabaseFixture.Connection()).Tables[0];
            Assert.Equal(new[] { "A1", "C3", "D4" }, now.Rows.Cast<DataRow>().Select(r => (string)r["ItemNum"]));
            Assert.Equal(9.99m, (decimal)now.Rows[0]["Price"]);
            Assert.Equal(DBNull.Value, now.Rows[2]["Price"]);
        }

        [Fact]
        public void DataClassSQLRefusesANullInANotNullColumn()
        {
            // "where 1 = 0" loads the table's schema with no rows, so the DataTable carries the
            // NOT NULL rule on Name. Adding a row without a Name is refused by the DataTable
            // itself, at Rows.Add.
            var data = new DataClassSQL("select * from Items where 1 = 0", "Items", ScratchDatabaseFixture.Connection(), true);
            DataRow row = data.Table.NewRow();
            row["ItemNum"] = "E5";
            Assert.Throws<NoNullAllowedException>(() => data.Table.Rows.Add(row));
        }

        [Fact]
        public void TextFileWithSchemaIniTakesItsColumnsTypesAndWidths()
        {
            // Schema.ini has a section for another file first; only the [VGPCNew.txt] section
            // applies here. UPC is limited to 12 characters, so 0123456789012345 is read as
            // 012345678901, and an empty Price field becomes DBNull.
            string folder = Feed("VGPCNew.txt", "0123456789012345\tZelda\t19.99\n042\tMario\t\n",
                "[Other.txt]\nCol1=X Long\n[VGPCNew.txt]\nFormat=TabDelimited\nColNameHeader=False\nCol1=UPC Text Width 12\nCol2=\"Item Title\" Text\nCol3=Price Currency\n");
            // The result table takes its name from the second argument, not from the file.
            DataTable t = DBUtility.GetDataset("SELECT * FROM VGPCNew.txt", "Itemsnew", Jet(folder, "TabDelimited", "NO"), ConnectionTypes.ODBC).Tables[0];
            Assert.Equal("Itemsnew", t.TableName);
            Assert.Equal(new[] { "UPC", "Item Title", "Price" }, t.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            Assert.Equal("012345678901", t.Rows[0]["UPC"]);
            Assert.Equal(19.99m, t.Rows[0]["Price"]);
            Assert.Equal(DBNull.Value, t.Rows[1]["Price"]);
        }

        [Fact]
        public void TextFileWithAHeaderRowGivesTheSelectedColumnsInOrder()
        {
            // The quoted field with doubled quotes decodes to Hello, "World", and the second row
            // has an empty Price.
            string folder = Feed("jbddata.txt", "SKU,Title,Price\r\n1,\"Hello, \"\"World\"\"\",2.50\r\n2,Plain,\r\n", null);
            DataTable t = DBUtility.GetDataset("SELECT sku, title, sku FROM jbddata.txt", "ProductsUpdate", Jet(folder, "Delimited", "Yes"), ConnectionTypes.OleDb).Tables[0];
            // Column names follow the header's case, not the query's, and the second copy of sku
            // is renamed SKU1.
            Assert.Equal(new[] { "SKU", "Title", "SKU1" }, t.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(new object[] { "1", "Hello, \"World\"", "1" }, t.Rows[0].ItemArray);
            Assert.Equal(2, t.Rows.Count);
        }

        [Fact]
        public void TextFileWithoutHeaderOrSchemaNamesColumnsF1ToFn()
        {
            string folder = Feed("BRE.txt", "a\tb\nc\td\te\n", null);
            DataTable t = DBUtility.GetDataset("SELECT * FROM BRE.txt", "Items", Jet(folder, "TabDelimited", "NO"), ConnectionTypes.MSAccess).Tables[0];
            // With no header and no Schema.ini, columns are named F1 to Fn, with n taken from the
            // widest row; the shorter first row gets DBNull in F3.
            Assert.Equal(new[] { "F1", "F2", "F3" }, t.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(DBNull.Value, t.Rows[0]["F3"]);
        }

        private static string Jet(string folder, string format, string header)
        {
            // HDR says whether the first line is a header; FMT selects comma-delimited or
            // tab-delimited fields.
            return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + folder + ";Extended Properties='text;FMT=" + format + ";HDR=" + header + "'";
        }

        private static string Feed(string file, string text, string schemaIni)
        {
            // Each call makes a new folder, because Jet treats the folder as the database and
            // reads Schema.ini from it; the folders are not deleted afterwards.
            string folder = Path.Combine(Path.GetTempPath(), "feed-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, file), text);
            if (schemaIni != null)
                File.WriteAllText(Path.Combine(folder, "Schema.ini"), schemaIni);
            return folder;
        }
    }
}
