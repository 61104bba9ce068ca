// Stands in for SQL Server Management Objects (SMO): the members of Server and SmoApplication
// that the code calls, done with T-SQL over System.Data.SqlClient and Windows sign-in, as SMO does.
using System;
using System.Collections.Specialized;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace Microsoft.SqlServer.Management.Smo
{
    public enum ShrinkMethod
    {
        Default,
        NoTruncate,
        TruncateOnly,
        EmptyFile
    }

    public class Server
    {
        public Server(string name)
        {
            Name = name;
            Databases = new DatabaseCollection(this);
        }

        public string Name { get; }

        public DatabaseCollection Databases { get; }

        public int VersionMajor => int.Parse(Scalar("master", "select SERVERPROPERTY('ProductVersion')").ToString().Split('.')[0]);

        public string BackupDirectory => Folder("InstanceDefaultBackupPath");

        public string InstallDataDirectory => Folder("InstanceDefaultDataPath");

        /// <summary>
        /// This gives the instance's default data folder, which can differ from the folder SMO
        /// reports for the master database files.
        /// </summary>
        public string MasterDBPath => Folder("InstanceDefaultDataPath");

        public string InstallSharedDirectory => Path.GetDirectoryName(InstallDataDirectory);

        // Connects, so an unreachable server throws here.
        public bool Initialize()
        {
            Scalar("master", "select 1");
            return true;
        }

        public void AttachDatabase(string name, StringCollection files)
        {
            Execute("master", "create database " + Quote(name) + " on " + string.Join(", ", files.Cast<string>().Select(f => "(filename = N'" + f.Replace("'", "''") + "')")) + " for attach");
        }

        // Ends every other session in the database, as SMO's KILL of each session does.
        public void KillAllProcesses(string databaseName)
        {
            Execute("master", "alter database " + Quote(databaseName) + " set single_user with rollback immediate");
            Execute("master", "alter database " + Quote(databaseName) + " set multi_user");
        }

        internal static string Quote(string name)
        {
            return "[" + name.Replace("]", "]]") + "]";
        }

        internal object Scalar(string database, string sql, params SqlParameter[] parameters)
        {
            using (SqlConnection conn = Connect(database))
            using (SqlCommand command = new SqlCommand(sql, conn))
            {
                command.Parameters.AddRange(parameters);
                return command.ExecuteScalar();
            }
        }

        internal void Execute(string database, string sql, params SqlParameter[] parameters)
        {
            using (SqlConnection conn = Connect(database))
            using (SqlCommand command = new SqlCommand(sql, conn))
            {
                command.Parameters.AddRange(parameters);
                command.ExecuteNonQuery();
            }
        }

        private SqlConnection Connect(string database)
        {
            SqlConnectionStringBuilder cs = new SqlConnectionStringBuilder { DataSource = Name, InitialCatalog = database, IntegratedSecurity = true };
            SqlConnection conn = new SqlConnection(cs.ConnectionString);
            conn.Open();
            return conn;
        }

        private string Folder(string property)
        {
            return Scalar("master", "select SERVERPROPERTY('" + property + "')").ToString().TrimEnd('\\', '/');
        }
    }

    public static class SmoApplication
    {
        // Asks SQL Browser on this machine (UDP 1434) for its instances; SMO would also ask the
        // network when localOnly is false, but this workplace has no network to ask.
        public static DataTable EnumAvailableSqlServers(bool localOnly)
        {
            DataTable servers = new DataTable("Servers");
            foreach (string column in new[] { "Name", "Server", "Instance", "IsClustered", "Version" })
                servers.Columns.Add(column);
            servers.Columns.Add("IsLocal", typeof(bool));
            using (UdpClient udp = new UdpClient())
            {
                udp.Client.ReceiveTimeout = 1000;
                try
                {
                    udp.Send(new byte[] { 3 }, 1, "127.0.0.1", 1434);
                    IPEndPoint from = null;
                    byte[] answer = udp.Receive(ref from);
                    foreach (string entry in Encoding.ASCII.GetString(answer, 3, answer.Length - 3).Split(new[] { ";;" }, StringSplitOptions.RemoveEmptyEntries))
                    {
                        // ServerName;HOST;InstanceName;NAME;IsClustered;No;Version;15.0...;tcp;1433
                        string[] parts = entry.Split(';');
                        var info = Enumerable.Range(0, parts.Length / 2).ToDictionary(i => parts[2 * i], i => parts[2 * i + 1], StringComparer.OrdinalIgnoreCase);
                        string server = info["ServerName"];
                        string instance = info["InstanceName"].Equals("MSSQLSERVER", StringComparison.OrdinalIgnoreCase) ? "" : info["InstanceName"];
                        servers.Rows.Add(instance == "" ? server : server + "\\" + instance, server, instance, info["IsClustered"], info["Version"], true);
                    }
                }
                catch (SocketException)
                {
                    // No SQL Browser answered: no servers.
                }
            }
            return servers;
        }
    }
}
