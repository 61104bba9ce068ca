/*
 * Checks against a local SQL Server that the shared fixture has created the licence and store
 * databases. It also checks that LicenseDatabase saves, replaces and deletes licences, settings
 * and messages. Finally, it checks that License.Load returns a licence only when one stored under
 * the CustomerID and Product settings has not expired. xUnit builds the fixture once for the
 * "Database" collection, so every test in that collection shares one server state. Tests therefore
 * use their own keys or clean up in finally.
 */
using System;
using System.Linq;
using eposl;
using eposldb;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>Creates ESC_V20 and FenvotiaL from the shipped scripts, as the programs do.</summary>
    public class DatabasesFixture
    {
        public const string Server = "localhost";

        public DatabasesFixture()
        {
            // Runs once before the first test of the collection; if CheckDB returns false, the
            // constructor fails and so does every test in the collection.
            Assert.True(Utilities.SQLServer.CheckDB(Server));
        }
    }

    [CollectionDefinition("Database")]
    public class DatabaseCollection : ICollectionFixture<DatabasesFixture> { }

    [Collection("Database")]
    public class LicenceTests
    {
        /// <summary>
        /// xUnit makes a new class instance for each test, so each test gets its own
        /// LicenseDatabase on the FenvotiaL catalogue.
        /// </summary>
        private readonly LicenseDatabase db = new LicenseDatabase(DatabasesFixture.Server, "FenvotiaL");

        [Fact]
        public void CheckDBCreatesBothDatabasesFromTheScripts()
        {
            Assert.Equal(1, Utilities.SQLServer.DBExists(DatabasesFixture.Server, "esc_v20"));
            Assert.Equal(1, Utilities.SQLServer.DBExists(DatabasesFixture.Server, "fenvotial"));
            var setup = Utilities.Database.GetDataSet("select Store_ID from Setup", DatabasesFixture.Server, "esc_v20");
            // Store 1001 is the Setup row the scripts seed; the import tests insert their
            // settings, categories and departments under that store ID.
            Assert.Equal(1001, Convert.ToInt32(setup.Tables[0].Rows[0]["Store_ID"]));
        }

        [Fact]
        public void SaveGetAndDeleteALicence()
        {
            string message;
            Assert.True(db.SaveL("T1", "Standard", "SN1", "2001-01-01", out message));
            // A second save for the same customer and product replaces the first rather than
            // adding a row, so GetL then returns serial SN2.
            Assert.True(db.SaveL("T1", "Standard", "SN2", "2099-12-31", out message));
            var l = db.GetL("T1", "Standard", out message);
            Assert.Equal("OK", message);
            Assert.Equal("SN2", l.SN);

            Assert.True(db.DeleteL("T1", "Standard", out message));
            // After a delete, GetL gives null with "Not Found", and a second delete returns false
            // with the same message.
            Assert.Null(db.GetL("T1", "Standard", out message));
            Assert.Equal("Not Found", message);
            Assert.False(db.DeleteL("T1", "Standard", out message));
            Assert.Equal("Not Found", message);
        }

        [Fact]
        public void SaveSettingReplacesTheValue()
        {
            string message;
            Assert.True(db.SaveSetting("TestSetting", "a", out message));
            Assert.True(db.SaveSetting("TestSetting", "b", out message));
            // Single throws if the second save added a row instead of replacing the value, so this
            // also proves there is one TestSetting.
            Assert.Equal("b", db.GetSettings(out message).Single(s => s.Name == "TestSetting").Value);
        }

        [Fact]
        public void MessagesAreListedPerSerialAndCleared()
        {
            string message;
            var now = new DateTime(2026, 1, 2, 3, 4, 5);
            // Fresh serials keep messages left by earlier runs out of GetMessages. now.Millisecond
            // is 0, so id is TickCount % 100000; a tick count of 123456789 gives 56789, and
            // message b takes 56790.
            string a = Guid.NewGuid().ToString("N"), b = Guid.NewGuid().ToString("N");
            int id = now.Millisecond + Environment.TickCount % 100000;
            Assert.True(db.SaveMessage(a, id, "hello", now, out message));
            Assert.True(db.SaveMessage(b, id + 1, "other", now, out message));

            var forA = db.GetMessages(a, out message);
            Assert.Equal(new[] { "hello" }, forA.Select(m => m.MessageText));
            Assert.Null(forA[0].DateCleared);

            // Clearing by id sets DateCleared on that message only, and an id with no message
            // returns false with "Not Found".
            Assert.True(db.ClearMessage(id, out message));
            Assert.NotNull(db.GetMessages(a, out message)[0].DateCleared);
            Assert.False(db.ClearMessage(-1, out message));
            Assert.Equal("Not Found", message);
        }

        [Fact]
        public void TheLicenceLoadsOnlyFromAValidRecord()
        {
            string message;
            // Load is given only the server, so it finds the licence through these saved settings;
            // they are not removed afterwards.
            db.SaveSetting("CustomerID", "C42", out message);
            db.SaveSetting("Product", "Enterprise", out message);
            db.SaveSetting("FTPUserName", "feeduser", out message);
            db.SaveSetting("FTPPassword", "feedpass", out message);
            // Removes any licence left by an earlier run so the first Load sees none.
            db.DeleteL("C42", "Enterprise", out message);
            try
            {
                Assert.Null(License.Load(DatabasesFixture.Server, out message));
                Assert.Equal("Not Found", message);

                // SaveL replaces the record, so the same key first holds a past expiry, which
                // gives null with "Expired", and then a future one.
                db.SaveL("C42", "Enterprise", "SN42", "2001-01-01", out message);
                Assert.Null(License.Load(DatabasesFixture.Server, out message));
                Assert.Equal("Expired", message);

                db.SaveL("C42", "Enterprise", "SN42", "2099-06-30", out message);
                var license = License.Load(DatabasesFixture.Server, out message);
                Assert.Equal("OK", message);
                Assert.Equal("Enterprise", license.Edition);
                Assert.Equal("C42", license.CustomerID);
                Assert.Equal(new DateTime(2099, 6, 30), license.ExpirationDate);
                Assert.Equal("feeduser", license.FTPUserName);
            }
            finally
            {
                db.DeleteL("C42", "Enterprise", out message);
            }
        }

        [Fact]
        public void CompareVersionsTellsUpdateFromIncompatible()
        {
            var license = new License("C1", "Standard", DateTime.Today, "", "");
            Assert.Equal("OK", license.CompareVersions("1.2.3", "1.2.3.0"));
            Assert.Equal("Update", license.CompareVersions("1.2.2", "1.2.10"));
            Assert.Equal("Incompatible", license.CompareVersions("2.0.0", "1.9.9"));
        }
    }
}
