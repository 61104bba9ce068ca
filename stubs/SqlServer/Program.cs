// Stand-in for Microsoft SQL Server (instance FENVOTIA) and the SQL Browser service.
// Speaks TDS on port 1433 of every address of this machine (a client that names the server by the
// machine's name reaches it there) and answers SQL Browser requests for its instance on UDP 1434. The folder
// given on the command line is laid out as an instance's MSSQL folder: each database is one SQLite file in
// its Data folder, backups go to its Backup folder by default; T-SQL is rewritten into SQLite's dialect.
// Usage: SqlServer <datadir> [port]
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

static class Server
{
    public const string Instance = "FENVOTIA";
    public static string Root, DataDir;
    public static int Generation;
    public static readonly string Name = Environment.MachineName.ToUpperInvariant() + "\\" + Instance;
    public const string Version = "Microsoft SQL Server 2019 (RTM) - 15.0.2000.5 (X64) \n\tExpress Edition (64-bit) (stand-in on SQLite)";
    const string Ext = ".sqlite";
    static readonly object gate = new();

    static void Main(string[] args)
    {
        Root = Path.GetFullPath(args.Length > 0 ? args[0] : "data");
        DataDir = Path.Combine(Root, "Data");
        int port = args.Length > 1 ? int.Parse(args[1]) : 1433;
        Directory.CreateDirectory(DataDir);
        Directory.CreateDirectory(Path.Combine(Root, "Backup"));
        if (Canonical("master") == null) CreateDb("master");
        var listener = new TcpListener(IPAddress.Any, port);
        listener.Start();
        new Thread(() => Browser(port)) { IsBackground = true }.Start();
        Console.WriteLine($"SQL Server stand-in listening on port {port}, data in {DataDir}");
        while (true)
        {
            var c = listener.AcceptTcpClient(); c.NoDelay = true;
            new Thread(() => new Session(c).Run()) { IsBackground = true }.Start();
        }
    }

    /// <summary>SQL Browser (UDP 1434): answers queries for all instances or for this one with this server's TCP port.</summary>
    static void Browser(int port)
    {
        try
        {
            using var udp = new UdpClient(new IPEndPoint(IPAddress.Any, 1434));
            while (true)
            {
                var ep = new IPEndPoint(IPAddress.Any, 0);
                var req = udp.Receive(ref ep);
                if (req.Length == 0 || req[0] is not (2 or 3 or 4)) continue;
                if (req[0] == 4 && !Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0').Equals(Instance, StringComparison.OrdinalIgnoreCase)) continue;
                var text = $"ServerName;{Environment.MachineName.ToUpperInvariant()};InstanceName;{Instance};IsClustered;No;Version;15.0.2000.5;tcp;{port};;";
                var body = Encoding.ASCII.GetBytes(text);
                var resp = new byte[3 + body.Length]; resp[0] = 5; resp[1] = (byte)body.Length; resp[2] = (byte)(body.Length >> 8);
                body.CopyTo(resp, 3);
                udp.Send(resp, resp.Length, ep);
            }
        }
        catch (Exception e) { Console.WriteLine("SQL Browser not started: " + e.Message); }
    }

    // ---------------- databases ----------------
    public static string PathOf(string db) => Path.Combine(DataDir, db + Ext);

    public static string Canonical(string name)
    {
        if (string.IsNullOrEmpty(name)) return null;
        foreach (var f in Directory.GetFiles(DataDir, "*" + Ext))
        {
            var n = Path.GetFileNameWithoutExtension(f);
            if (n.Equals(name, StringComparison.OrdinalIgnoreCase)) return n;
        }
        return null;
    }

    static readonly string[] SystemDbs = { "master", "tempdb", "model", "msdb" };
    /// <summary>Databases with their ids; a database's id is kept in its file's user_version (header bytes 60-63).</summary>
    public static List<(string name, long id, DateTime created)> List()
    {
        var r = new List<(string, long, DateTime)>();
        for (int i = 0; i < SystemDbs.Length; i++) r.Add((SystemDbs[i], i + 1, new DateTime(2003, 4, 8, 9, 13, 36)));
        foreach (var f in Directory.GetFiles(DataDir, "*" + Ext).Select(f => new FileInfo(f)).OrderBy(f => f.Name))
        {
            var n = Path.GetFileNameWithoutExtension(f.Name);
            if (!SystemDbs.Contains(n, StringComparer.OrdinalIgnoreCase)) r.Add((n, IdInFile(f.FullName), f.CreationTime));
        }
        return r.OrderBy(x => x.Item2).ToList();
    }
    static long IdInFile(string path)
    {
        try { using var f = File.OpenRead(path); var b = new byte[4]; f.Position = 60; return f.Read(b, 0, 4) == 4 ? b[0] << 24 | b[1] << 16 | b[2] << 8 | b[3] : 0; }
        catch { return 0; }
    }
    static void SetId(string name, long id)
    {
        using var c = new SqliteConnection($"Data Source={PathOf(name)};Mode=ReadWriteCreate;Pooling=False");
        c.Open(); using var k = c.CreateCommand(); k.CommandText = $"PRAGMA user_version = {id}"; k.ExecuteNonQuery();
    }
    static long NextId() => Math.Max(4, List().Max(x => x.id)) + 1;
    public static object IdOf(string name) => List().Where(x => x.name.Equals(name, StringComparison.OrdinalIgnoreCase)).Select(x => (object)x.id).FirstOrDefault();
    public static object NameOfId(int id) => List().Where(x => x.id == id).Select(x => (object)x.name).FirstOrDefault();

    public static void CreateDb(string name)
    {
        lock (gate)
        {
            if (!Regex.IsMatch(name, @"^[\w\-. $]+$")) throw new SqlError(102, $"Incorrect database name '{name}'.", 15);
            SetId(name, name.Equals("master", StringComparison.OrdinalIgnoreCase) ? 1 : NextId());
        }
    }
    public static void DropDb(string name)
    {
        lock (gate)
        {
            foreach (var s in new[] { "", "-journal", "-wal", "-shm" }) File.Delete(PathOf(name) + s);
            Generation++;
        }
    }
    public static void RestoreDb(string name, string backup)
    {
        lock (gate)
        {
            long id = File.Exists(PathOf(name)) ? IdInFile(PathOf(name)) : NextId();
            var tmp = PathOf(name) + ".restoring";
            File.Copy(backup, tmp, true);
            foreach (var s in new[] { "-journal", "-wal", "-shm" }) File.Delete(PathOf(name) + s);
            File.Move(tmp, PathOf(name), true);
            SetId(name, id);
            Generation++;
        }
    }

    /// <summary>A Windows path as the server's folder layout sees it: C:\x\y -> {root}/drives/c/x/y; Unix paths stay (with \ read as /).</summary>
    public static string MapPath(string p)
    {
        p = (p ?? "").Trim().Replace('\\', '/');
        if (p.StartsWith("/") && !p.StartsWith("//")) return p;
        var m = Regex.Match(p, "^([A-Za-z]):/?(.*)$");
        if (m.Success) return Path.Combine(Root, "drives", m.Groups[1].Value.ToLowerInvariant(), m.Groups[2].Value);
        if (p.StartsWith("//")) return Path.Combine(Root, "unc", p.TrimStart('/'));
        return Path.Combine(Root, p);
    }

    public static object Property(string p) => (p ?? "").ToLowerInvariant() switch
    {
        "productversion" => "15.0.2000.5", "productmajorversion" => "15", "productlevel" => "RTM", "edition" => "Express Edition (64-bit)",
        "engineedition" => 4L, "instancename" => Instance, "servername" => Name, "machinename" => Environment.MachineName.ToUpperInvariant(),
        "instancedefaultdatapath" => DataDir + "/", "instancedefaultlogpath" => DataDir + "/", "instancedefaultbackuppath" => Path.Combine(Root, "Backup") + "/",
        "collation" => "SQL_Latin1_General_CP1_CI_AS", "isintegratedsecurityonly" => 0L, "isclustered" => 0L, "issingleuser" => 0L,
        "processid" => (long)Environment.ProcessId, _ => null
    };
}
