/*
 * Main hands the first command-line argument, or an empty ID when there is none, to Start and
 * either shows Start's message and exits or runs the main window. Start checks in a fixed order:
 * settings file and server, licence, cashier, and station for this machine. It returns null with a
 * reason at the first failure. Otherwise it returns a menu manager holding the settings, licence,
 * cashier ID and station, with both wrappers built for the same server.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    public static class Program
    {
        /// <summary>
        /// Starts the back office: reads the server from FenvoTiaSettings.dat, checks the licence,
        /// takes the cashier ID that EPOSCore hands over on the command line, finds this machine's
        /// station and opens the main window.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            string message;
            clsMenuManager cmm = Start(args.Length > 0 ? args[0] : "", out message);
            if (cmm == null)
            {
                MessageBox.Show(message, "FenvoTia");
                return;
            }
            Application.Run(new frmMain(cmm));
        }

        /// <summary>
        /// Builds the menu manager for the cashier, or gives null and the reason.
        /// </summary>
        public static clsMenuManager Start(string CashierID, out string Message)
        {
            StoreSettings settings = new StoreSettings();
            if (!settings.SettingsExist() || settings.DatabaseServer == "")
            {
                Message = "No database server is set up (FenvoTiaSettings.dat).";
                return null;
            }
            // The server is stored in EntityUtility before the cashier and station lookups below
            // run.
            EntityUtility.Server = settings.DatabaseServer;

            // Load fills Message with its own reason, and on failure that reason is kept after the
            // prefix added below.
            eposl.License license = eposl.License.Load(settings.DatabaseServer, out Message);
            if (license == null)
            {
                Message = "No valid licence was found: " + Message;
                return null;
            }

            EmployeeWrapper ew;
            try
            {
                // Any exception from the EmployeeWrapper constructor is reported as an unknown
                // cashier, and the exception's details are dropped.
                ew = new EmployeeWrapper(CashierID);
            }
            catch
            {
                Message = "Unknown cashier \"" + CashierID + "\".";
                return null;
            }

            string host = Environment.MachineName;
            // Both sides are upper-cased, so host names match regardless of case. If several
            // stations share the host name the first one is taken, and FirstOrDefault gives null
            // when none match.
            string stationID = EntityUtility.getEntities().Stations.Where(s => s.Host_Name.ToUpper() == host.ToUpper()).Select(s => s.Station_ID).FirstOrDefault();
            if (stationID == null)
            {
                Message = "No station is set up for this computer (" + host + ").";
                return null;
            }

            clsMenuManager cmm = new clsMenuManager();
            cmm.CurrentStoreSettings = settings;
            cmm.mLicense = license;
            cmm.LoggedInCashier = ew.EmployeeID;
            cmm.StationSettings = new StationWrapper(settings.DatabaseServer, stationID);
            cmm.StoreSettings = new StoreWrapper(settings.DatabaseServer);
            cmm.ManageItems = false;
            // Message is cleared so a caller sees empty text on success, not whatever Load left in
            // it.
            Message = "";
            return cmm;
        }
    }
}
