/*
 * Exercises the database helpers against a scratch SQL Server database on localhost that holds an
 * Items table with three rows. Each test checks a success case and, where there is one, the error
 * value the helper returns instead of throwing.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Data.SqlClient;
using DBClasses;
using Utilities;
using Xunit;

namespace CSharp.Tests
{
    [Collection("ScratchDatabase")]
    public class UtilitiesDatabaseTests
    {
        private const string Server = "localhost";
        private const string Db = ScratchDatabaseFixture.Name;

        /// <summary>
        /// xUnit builds a new instance for each test, so Reset runs before every test and undoes
        /// changes such as the price update below.
        /// </summary>
        public UtilitiesDatabaseTests()
        {
            ScratchDatabaseFixture.Reset();
        }

        [Fact]
        public void CreateConnectionGivesAnUnopenedWindowsSignInConnection()
        {
            SqlConnection conn = Database.CreateConnection(Server, Db, "sa", "ignored");
            Assert.Equal(ConnectionState.Closed, conn.State);
            // The connection is still closed here, yet the count succeeds, so ExecuteCount must
            // open it itself.
            Assert.Equal(3, DBUtility.ExecuteCount("select count(*) from Items", conn));
        }

        [Fact]
        public void GetDataSetFillsTable1OrGivesNullOnError()
        {
            DataSet ds = Database.GetDataSet("select Name from Items where ItemNum = 'C3'", Server, Db, "sa", "ignored");
            Assert.Equal("Cherry", ds.Tables["Table1"].Rows[0]["Name"]);
            // A bad query yields null, not an exception.
            Assert.Null(Database.GetDataSet("select * from NoSuchTable", Server, Db));
        }

        [Fact]
        public void ExecuteSQLGivesRowsAffectedOrZeroOnError()
        {
            // Three rows are affected because Reset restores all three Items rows.
            Assert.Equal(3, Database.ExecuteSQL("update Items set Price = 0", Server, Db));
            Assert.Equal(0, Database.ExecuteSQL("update NoSuchTable set Price = 0", Server, Db));
        }

        [Fact]
        public void SmoFindsDatabasesTablesAndColumns()
        {
            // The lowercase name still matches, returning 1.
            Assert.Equal(1, SQLServer.DBExists(Server, Db.ToLower()));
            Assert.Equal(0, SQLServer.DBExists(Server, "NoSuchDatabase"));
            Assert.Equal(1, SQLServer.TableExists(Server, Db, "items"));
            Assert.Equal(0, SQLServer.TableExists(Server, Db, "NoSuchTable"));
            // A missing database gives -1, unlike 0 for a missing table.
            Assert.Equal(-1, SQLServer.TableExists(Server, "NoSuchDatabase", "Items"));
            Assert.True(SQLServer.GetVersion(Server) >= 10);
        }

        [Fact]
        public void BackupShrinksThenWritesTheBackupFile()
        {
            // A GUID folder keeps runs apart, and the path ends with a separator.
            string folder = Path.Combine(Path.GetTempPath(), "backup-" + Guid.NewGuid().ToString("N")) + "/";
            Directory.CreateDirectory(folder);
            Assert.True(SQLServer.Backup(Server, Db, folder, false));
            Assert.Single(Directory.GetFiles(folder, Db + "_*.bak"));
        }
    }
}
