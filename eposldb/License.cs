using eposldb;
using System;
using System.Globalization;
using System.Linq;

namespace eposl
{
    /// <summary>
    /// The store's licence, read from the licence database: its settings name the customer
    /// (CustomerID), the product (Product) and the feed FTP credentials; the licence record for
    /// that customer and product gives the edition (P) and the expiration date (ES, yyyy-MM-dd).
    /// </summary>
    public class License
        {
        public string Edition { get; private set; }
        public string CustomerID { get; private set; }
        public DateTime ExpirationDate { get; private set; }
        public string FTPUserName { get; private set; }
        public string FTPPassword { get; private set; }

        public License(string CustomerID, string Edition, DateTime ExpirationDate, string FTPUserName, string FTPPassword)
            {
            this.CustomerID = CustomerID; this.Edition = Edition; this.ExpirationDate = ExpirationDate;
            this.FTPUserName = FTPUserName; this.FTPPassword = FTPPassword;
            }

        /// <summary>
        /// Returns the licence, or null with Message "Not Found", "Expired" or "Error" when there
        /// is no valid licence record.
        /// </summary>
        public static License Load(string ServerName, out string Message, string DatabaseName = "FenvotiaL")
            {
            var db = new LicenseDatabase(ServerName, DatabaseName);
            var settings = db.GetSettings(out Message);
            if (settings == null)
                return null;
            Func<string, string> setting = name => settings.Where(s => String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)).Select(s => s.Value).FirstOrDefault();
            var record = db.GetL(setting("CustomerID"), setting("Product"), out Message);
            if (record == null)
                return null;
            DateTime expires;
            if (!DateTime.TryParseExact(record.ES, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out expires))
                {
                Message = "Error";
                return null;
                }
            if (expires < DateTime.Today)
                {
                Message = "Expired";
                return null;
                }
            Message = "OK";
            return new License(record.CID, record.P, expires, setting("FTPUserName"), setting("FTPPassword"));
            }

        /// <summary>
        /// Compares the installed EPOSCore version with the launcher's (major.minor.build):
        /// "OK" when they match, "Update" when EPOSCore is older and can be updated from the
        /// launcher's copy, "Incompatible" when EPOSCore is newer than the launcher.
        /// </summary>
        public string CompareVersions(string InstalledVersion, string LauncherVersion)
            {
            int[] installed = Parts(InstalledVersion), launcher = Parts(LauncherVersion);
            for (int i = 0; i < 3; i++)
                {
                if (installed[i] < launcher[i]) return "Update";
                if (installed[i] > launcher[i]) return "Incompatible";
                }
            return "OK";
            }

        private static int[] Parts(string Version)
            {
            var parts = new int[3];
            var given = (Version ?? String.Empty).Split('.');
            for (int i = 0; i < 3 && i < given.Length; i++)
                int.TryParse(given[i], out parts[i]);
            return parts;
            }
        }
}
