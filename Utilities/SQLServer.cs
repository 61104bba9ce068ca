using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.SqlServer.Management.Smo;

namespace Utilities
{
    public static class SQLServer
    {
        //----------------------------------------------------------
        // Static class that provides
        // functions that make the programmers life easier when
        // dealing with various versions of SQL Server,
        // and with backups and restores.
        //----------------------------------------------------------
        // Installation:
        //----------------------------------------------------------

        // Install SQL Express if it isn't already installed.
        public static bool InstallSQLExpress(string Instance, bool SQLSecurity, string SAPassword)
        {

            string Path = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            Path = Path + "\\Install\\";
            //
            string installer;
            string filename;
            string Source;
            string Args;
            string OSBits = OS.GetOSBits();
            switch (OSBits)
            {
                case "32-bit":
                    installer = "SQLEXPR32_x86_ENU.exe";
                    break;
                case "64-bit":
                    installer = "SQLEXPR_x64_ENU.exe";
                    break;
                default:
                    return false;
            }

            //
            // Create the folder if it doesn't exist already.
            //
            if (!Directory.Exists(Path))
                Directory.CreateDirectory(Path);
            //
            // Download the file.
            //
            Source = "https://www.fenvotia.example/redist/" + installer;
            filename = Path + installer;
            //
            // Delete any existing file so we don't wind up using the wrong version.
            if (File.Exists(filename))
                File.Delete(filename);

            frmDownload frm = new frmDownload(Source, filename);
            frm.ShowDialog();

            if (!frm.Result)
            {
                return false;
            }
            //
            // Setup arguments.
            //
            Args = " /ACTION=Install /HIDECONSOLE /IAcceptSQLServerLicenseTerms /AddCurrentUserAsSqlAdmin /SQLCOLLATION=SQL_Latin1_General_CP1_CI_AS /BROWSERSVCSTARTUPTYPE=Automatic /SQLSVCSTARTUPTYPE=Automatic /FEATURES=SQL /INSTANCENAME=" + Instance + " /SQLSVCACCOUNT=\"NT AUTHORITY\\SYSTEM\" /NPENABLED=1 /TCPENABLED=1 /QUIETSIMPLE";
            if(SQLSecurity && SAPassword != "")
            {
                Args = Args + " /SECURITYMODE=SQL /SAPWD=\"" + (SAPassword ?? "").Replace("\"", "\\\"") + "\"";
            }

            //
            // Run the installer.
            //
            try
            {
                System.Diagnostics.Process P = new Process();
                P.StartInfo = new ProcessStartInfo();
                P.StartInfo.FileName = Path + installer;
                P.StartInfo.Arguments = Args;
                P.StartInfo.UseShellExecute = false;
                P.Start();
                P.WaitForExit();
                // 3010: installed, and Windows asks for a restart.
                if (P.ExitCode != 0 && P.ExitCode != 3010) return false;
            }

            catch
            {
                return false;
            }

            //
            // Start SQL-Browser as it doesn't always start and can't be started by the installer.
            //
            if (OS.StartService("SQLBrowser") == false)
            {
                System.Windows.Forms.MessageBox.Show("Installation failed; this most likely indicates pending Windows updates.  Apply them, restart your computer, and retry.  If this fails, contact Northwind Register Co. support for assistance.");
            }
            return true;
        }
        //
        // Database checks and restore stuff.
        //
        public static bool CheckDB(string ServerName)
        {
            //
            // Create databases if they don't exist.
            //
            try
            {
                //
                // EXT v2.0 Database
                //
                if (DBExists(ServerName, "esc_v20") == 0)
                {
                    if (!CreateV20Database(ServerName)) return false;
                }

                //
                // FenvoTiaL 2.0 database.
                //
                if (DBExists(ServerName, "fenvotial") == 0)
                {
                    if (!CreateFenvoTialDatabase(ServerName)) return false;
                }

                return true;

            }
            catch
            {
                return false;
            }
        }

        public static bool CreateV20Database(string ServerName)
        {
            try
            {
                // Create database.
                StreamReader SR = new StreamReader(Application.StartupPath + "\\create_escV20_database.sql");
                string Script = SR.ReadToEnd();
                SR.Close();
                Server S = new Server(ServerName);
                Database.ExecuteSQL(Script.Replace("<Datadir>", S.InstallDataDirectory), ServerName, "Master");
                //
                // Create tables.
                //
                SR = new StreamReader(Application.StartupPath + "\\create_escV20_database_tables.sql");
                Script = SR.ReadToEnd();
                SR.Close();
                Database.ExecuteSQL(Script, ServerName, "esc_v20");
                //
                // Load starter data.
                //
                SR = new StreamReader(Application.StartupPath + "\\write_starter_data.sql");
                Script = SR.ReadToEnd();
                SR.Close();
                Database.ExecuteSQL(Script, ServerName, "esc_v20");
                return true;

            }
            catch (Exception)
            {
                return false;
            }
        }

        public static bool CreateFenvoTialDatabase(string ServerName)
        {
            try
            {
                // Create database.
                StreamReader SR = new StreamReader(Application.StartupPath + "\\create_fenvotial_database.sql");
                string Script = SR.ReadToEnd();
                SR.Close();
                Server S = new Server(ServerName);
                Database.ExecuteSQL(Script.Replace("<Datadir>", S.InstallDataDirectory), ServerName, "Master");
                //
                // Create tables.
                //
                SR = new StreamReader(Application.StartupPath + "\\create_fenvotial_tables.sql");
                Script = SR.ReadToEnd();
                SR.Close();
                Database.ExecuteSQL(Script, ServerName, "fenvotial");
                return true;

            }
            catch (Exception)
            {
                return false;
            }
        }


        public static bool CheckServerConnection(string InstanceName)
        {
            //
            // Attempt to connect to the server; used to test if server is running (SQLExpress
            // typically is not, and must be manually started.)
            // This avoids making the user wait while SMO times out trying to test for databases; just
            // test if the server is in here and running, then create the database if necessary.
            //
            SqlConnection TestConn = new SqlConnection("Server=" + InstanceName + ";Database=master;Trusted_Connection=True;");
            try
            {
                TestConn.Open();
                TestConn.Close();
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static int DBExists(string ServerName, string DatabaseName)
        {
            try
            {
                Server S = new Server(ServerName);
                if (S.Databases.Contains(DatabaseName))
                    return 1;
                else
                    return 0;
            }
            catch
            {
                return -1;
            }
        }

        public static int TableExists(string ServerName, string DatabaseName, string TableName)
        {
            try
            {
                Server S = new Server(ServerName);
                if (S.Databases[DatabaseName].Tables.Contains(TableName))
                    return 1;
                else
                    return 0;
            }
            catch
            {
                return -1;
            }
        }


        public static int GetVersion(string InstanceName)
        {
            //
            // Get the version of SQL Server.
            //
            Server S = new Server(InstanceName);
            return S.VersionMajor;
        }

        public static string GetDataDirectory(string InstanceName)
        {
            Server S = new Server(InstanceName);
            return S.InstallSharedDirectory + "\\Data";
        }

        //
        // Backup a database.
        //
        public static bool Backup(string InstanceName, string DatabaseName, string BackupDirectory, bool Suspect)
        {
            //
            // Shrink the database first to exclude all unused space, which could be
            // otherwise included in the backup.
            //
            Server S = new Server(InstanceName);
            Microsoft.SqlServer.Management.Smo.Database DB = S.Databases[DatabaseName];
            DB.Shrink(20, ShrinkMethod.Default);

            //
            // Now perform backup.
            //
            string Filename;
            Filename = DatabaseName + "_" + DateTime.Now.ToString("yyyy-MM-dd_HH-mm-ss");
            if (Suspect == true)
                Filename += "_suspect.bak";
            else
                Filename += ".bak";

            if (Database.ExecuteSQL("backup database [" + DatabaseName.Replace("]", "]]") + "] to DISK = '" + (BackupDirectory + Filename).Replace("'", "''") + "' with init", InstanceName, DatabaseName) == 0)
            {
                return false;
            }
            return true;
        }
        public static bool Restore(string InstanceName, string DatabaseName, string FileName)
        {
            //
            // Restore a database to the system.
            //
            if (Database.ExecuteSQL("Restore Database [" + (DatabaseName ?? "").Replace("]", "]]") + "] From DISK = '" + (FileName ?? "").Replace("'", "''") + "' With Replace", InstanceName, "Master") == 0)
                return false;
            else
                return true;
        }
    }
}
