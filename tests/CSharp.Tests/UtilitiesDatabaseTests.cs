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

        public UtilitiesDatabaseTests()
        {
            ScratchDatabaseFixture.Reset();
        }

        [Fact]
        public void CreateConnectionGivesAnUnopenedWindowsSignInConnection()
        {
            SqlConnection conn = Database.CreateConnection(Server, Db, "sa", "ignored");
            Assert.Equal(ConnectionState.Closed, conn.State);
            Assert.Equal(3, DBUtility.ExecuteCount("select count(*) from Items", conn));
        }

        [Fact]
        public void GetDataSetFillsTable1OrGivesNullOnError()
        {
            DataSet ds = Database.GetDataSet("select Name from Items where ItemNum = 'C3'", Server, Db, "sa", "ignored");
            Assert.Equal("Cherry", ds.Tables["Table1"].Rows[0]["Name"]);
            Assert.Null(Database.GetDataSet("select * from NoSuchTable", Server, Db));
        }

        [Fact]
        public void ExecuteSQLGivesRowsAffectedOrZeroOnError()
        {
            Assert.Equal(3, Database.ExecuteSQL("update Items set Price = 0", Server, Db));
            Assert.Equal(0, Database.ExecuteSQL("update NoSuchTable set Price = 0", Server, Db));
        }

        [Fact]
        public void SmoFindsDatabasesTablesAndColumns()
        {
            Assert.Equal(1, SQLServer.DBExists(Server, Db.ToLower()));
            Assert.Equal(0, SQLServer.DBExists(Server, "NoSuchDatabase"));
            Assert.Equal(1, SQLServer.TableExists(Server, Db, "items"));
            Assert.Equal(0, SQLServer.TableExists(Server, Db, "NoSuchTable"));
            Assert.Equal(-1, SQLServer.TableExists(Server, "NoSuchDatabase", "Items"));
            var table = new Microsoft.SqlServer.Management.Smo.Server(Server).Databases[Db].Tables["Items"];
            Assert.True(table.Columns.Contains("Price"));
            Assert.False(table.Columns.Contains("Cost"));
        }

        [Fact]
        public void SmoReportsVersionAndDataFolder()
        {
            Assert.True(SQLServer.GetVersion(Server) >= 10);
            Assert.NotEmpty(new Microsoft.SqlServer.Management.Smo.Server(Server).InstallDataDirectory);
        }

        [Fact]
        public void BackupShrinksThenWritesTheBackupFile()
        {
            string folder = Path.Combine(Path.GetTempPath(), "backup-" + Guid.NewGuid().ToString("N")) + "/";
            Directory.CreateDirectory(folder);
            Assert.True(SQLServer.Backup(Server, Db, folder, false));
            Assert.Single(Directory.GetFiles(folder, Db + "_*.bak"));
        }

        [Fact]
        public void EnumAvailableSqlServersFindsTheLocalInstanceThroughSqlBrowser()
        {
            var servers = Microsoft.SqlServer.Management.Smo.SmoApplication.EnumAvailableSqlServers(false);
            Assert.Contains(servers.Rows.Cast<DataRow>(), r => r["Name"].ToString().EndsWith("\\FENVOTIA", StringComparison.OrdinalIgnoreCase));
        }

        [Fact]
        public void SmoDropsATable()
        {
            DBUtility.ExecuteNonQuery("create table Scratch (Id int)", ScratchDatabaseFixture.Connection());
            new Microsoft.SqlServer.Management.Smo.Server(Server).Databases[Db].Tables["Scratch"].Drop();
            Assert.Equal(0, SQLServer.TableExists(Server, Db, "Scratch"));
        }
    }
}
