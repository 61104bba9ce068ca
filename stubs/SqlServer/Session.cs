// One client connection: login, requests (batches, RPC, transactions) and running statements on SQLite.
using System.Data;
using System.Net.Sockets;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed class SqlError : Exception
{
    public int Number; public byte Class;
    public SqlError(int number, string msg, byte cls = 16) : base(msg) { Number = number; Class = cls; }
}

sealed partial class Session
{
    static int nextSpid = 51;
    readonly NetworkStream ns; TdsOut o; bool mars, marsOffered; readonly Dictionary<int, (TdsOut o, MemoryStream buf, byte type, byte st)> smp = new(); readonly int spid = Interlocked.Increment(ref nextSpid);
    public string Db = "master", User = "dbo"; string loginDb = "master", host = "", app = "";
    SqliteConnection conn; int connGen;
    readonly Dictionary<string, object> vars = new(StringComparer.OrdinalIgnoreCase);
    readonly Dictionary<string, string> varTypes = new(StringComparer.OrdinalIgnoreCase);
    readonly HashSet<string> attached = new(StringComparer.OrdinalIgnoreCase);
    Dictionary<string, SqlT> colTypes;
    bool inTran, noCount, fmtOnly, browse, rpc, hadError, xactAbort, aborted;
    long tranId, rowCount; object lastId = DBNull.Value;
    readonly Rewriter rw;

    public Session(TcpClient c) { ns = c.GetStream(); o = new TdsOut(ns); rw = new Rewriter(this); }

    // ---------------- messages ----------------
    byte[] ReadN(int n)
    {
        var b = new byte[n]; int got = 0;
        while (got < n) { int k = ns.Read(b, got, n - got); if (k <= 0) return null; got += k; }
        return b;
    }
    (byte type, byte status, byte[] data)? ReadMsg()
    {
        if (mars) return ReadSmp();
        var ms = new MemoryStream(); byte type = 0, st = 0; bool first = true;
        while (true)
        {
            var h = ReadN(8); if (h == null) return null;
            if (first) { type = h[0]; st = h[1]; first = false; }
            int len = h[2] << 8 | h[3]; var body = ReadN(len - 8); if (body == null) return null;
            ms.Write(body); if ((h[1] & 1) != 0) break;
        }
        return (type, st, ms.ToArray());
    }

    /// <summary>MARS: SMP frames (16-byte header: 0x53, flags SYN 1/ACK 2/FIN 4/DATA 8, session id, length, seq, window) carry each session's TDS packets.</summary>
    (byte type, byte status, byte[] data)? ReadSmp()
    {
        while (true)
        {
            var h = ReadN(16); if (h == null || h[0] != 0x53) return null;
            int sid = BitConverter.ToUInt16(h, 2), len = BitConverter.ToInt32(h, 4);
            var body = len > 16 ? ReadN(len - 16) : Array.Empty<byte>(); if (body == null) return null;
            if ((h[1] & 1) != 0) { smp[sid] = (new TdsOut(ns) { PacketSize = o.PacketSize, Sid = sid }, new MemoryStream(), 0, 0); smp[sid].o.Smp(2); continue; }
            if ((h[1] & 4) != 0) { smp.Remove(sid); continue; }
            if ((h[1] & 8) == 0 || !smp.TryGetValue(sid, out var ss)) continue;
            if (ss.buf.Length == 0) smp[sid] = ss = (ss.o, ss.buf, body[0], body[1]);
            ss.buf.Write(body, 8, body.Length - 8);
            if ((body[1] & 1) == 0) continue;
            var data = ss.buf.ToArray(); ss.buf.SetLength(0); o = ss.o;
            return (ss.type, ss.st, data);
        }
    }

    public void Run()
    {
        try
        {
            while (true)
            {
                var m = ReadMsg(); if (m == null) break;
                var (type, st, data) = m.Value;
                switch (type)
                {
                    case 0x12: PreLogin(data); break;
                    case 0x10: if (!Login(data)) return; break;
                    case 0x01: case 0x03: case 0x0E:
                        Prepare(st);
                        var inp = new TdsIn(data); inp.SkipAllHeaders();
                        if (type == 0x01) Batch(inp.Uni((data.Length - inp.P) / 2), false);
                        else if (type == 0x03) Rpc(inp);
                        else Tm(inp);
                        break;
                    // The attention message is read only after the previous request has run to its
                    // end, so it is acknowledged with the attention flag but cancels nothing,
                    // unlike SQL Server, which stops the running request.
                    case 0x06: o.Done(0xFD, 0x20, 0, 0); o.Flush(4, true); break;
                    default: Log($"unknown packet type {type}"); break;
                }
            }
        }
        catch (Exception e) when (e is IOException or SocketException or ObjectDisposedException) { }
        catch (Exception e) { Log("session error: " + e); }
        finally { try { if (inTran) Exec("ROLLBACK"); } catch { } conn?.Dispose(); ns.Dispose(); }
    }

    static void Log(string s) => Console.WriteLine($"{DateTime.Now:HH:mm:ss.fff} {s}");
    static readonly bool trace = Environment.GetEnvironmentVariable("SQLSERVER_TRACE") == "1";
    void Trace(string what, string sql) { if (trace) Log($"spid {spid} {what}: {sql}"); }

    void PreLogin(byte[] req)
    {
        for (int i = 0; i + 4 < req.Length && req[i] != 0xFF; i += 5)
            if (req[i] == 4) { int at = req[i + 1] << 8 | req[i + 2]; marsOffered = at < req.Length && req[at] == 1; }
        // VERSION, ENCRYPTION (NOT_SUP), INSTOPT, THREADID, MARS (off)
        var opts = new (byte id, byte[] v)[] { (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, BitConverter.GetBytes(spid)), (4, new byte[] { (byte)(marsOffered ? 1 : 0) }) };
        int off = opts.Length * 5 + 1;
        foreach (var (id, v) in opts) { o.B(id); o.B((byte)(off >> 8)); o.B((byte)off); o.B((byte)(v.Length >> 8)); o.B((byte)v.Length); off += v.Length; }
        o.B(0xFF); foreach (var (_, v) in opts) o.Bytes(v);
        o.Flush(4, true);
    }

    bool Login(byte[] d)
    {
        int packetSize = BitConverter.ToInt32(d, 8);
        string Str(int at) { int off = BitConverter.ToUInt16(d, at), len = BitConverter.ToUInt16(d, at + 2); return Encoding.Unicode.GetString(d, off, len * 2); }
        string user = Str(40), db = Str(68); host = Str(36); app = Str(48);
        int sspiOff = BitConverter.ToUInt16(d, 78), sspiLen = BitConverter.ToUInt16(d, 80);
        if (sspiLen > 0)
        {
            var tok = new byte[sspiLen]; Array.Copy(d, sspiOff, tok, 0, sspiLen);
            var ch = Ntlm.Challenge(tok);
            o.B(0xED); o.U16(ch.Length); o.Bytes(ch); o.Flush(4, true);
            var m = ReadMsg(); if (m == null) return false;
            // The user name is taken from the AUTHENTICATE message without checking its response;
            // if none is found, the name of the account running this process is used.
            User = NtlmUser(m.Value.data) ?? Environment.UserName;
        }
        else User = string.IsNullOrEmpty(user) ? "sa" : user;
        if (packetSize >= 512 && packetSize <= 32767) o.PacketSize = packetSize;
        string name = string.IsNullOrEmpty(db) ? "master" : db;
        var canon = Server.Canonical(name);
        if (canon == null)
        {
            o.Message(true, 4060, 1, 11, $"Cannot open database \"{name}\" requested by the login. The login failed.", Server.Name, 1);
            o.Message(true, 18456, 1, 14, $"Login failed for user '{User}'.", Server.Name, 1);
            o.Done(0xFD, 0x02, 0, 0); o.Flush(4, true); return false;
        }
        loginDb = Db = canon; Open();
        o.EnvChange(1, Db, "master");
        o.Message(false, 5701, 2, 0, $"Changed database context to '{Db}'.", Server.Name, 1);
        o.EnvChangeBin(7, TdsOut.Collation, Array.Empty<byte>());
        o.EnvChange(2, "us_english", "");
        o.LoginAck("Microsoft SQL Server");
        o.EnvChange(4, o.PacketSize.ToString(), "4096");
        o.Done(0xFD, 0, 0, 0); o.Flush(4, true);
        mars = marsOffered;
        Log($"spid {spid}: login {User} db {Db}" + (mars ? " (MARS)" : ""));
        return true;
    }

    static string NtlmUser(byte[] d)
    {
        // SPNEGO-wrapped or raw NTLM AUTHENTICATE: find "NTLMSSP\0" + type 3, read domain and user
        var sig = Encoding.ASCII.GetBytes("NTLMSSP\0");
        for (int i = 0; i + 64 < d.Length; i++)
            if (d.AsSpan(i, 8).SequenceEqual(sig) && d[i + 8] == 3)
            {
                string F(int at) { int len = BitConverter.ToUInt16(d, i + at), off = BitConverter.ToInt32(d, i + at + 4); return i + off + len <= d.Length ? Encoding.Unicode.GetString(d, i + off, len) : ""; }
                var dom = F(28); var usr = F(36);
                return string.IsNullOrEmpty(dom) ? usr : dom + "\\" + usr;
            }
        return null;
    }

    /// <summary>Before each request: connection reset flag, and reopening after a database was restored or dropped.</summary>
    void Prepare(byte status)
    {
        if ((status & 0x08) != 0)
        {
            if (inTran) { try { Exec("ROLLBACK"); } catch { } inTran = false; }
            vars.Clear(); varTypes.Clear(); noCount = fmtOnly = browse = false;
            if (!Db.Equals(loginDb, StringComparison.OrdinalIgnoreCase) && Server.Canonical(loginDb) != null) { Db = Server.Canonical(loginDb); Open(); }
            o.EnvChangeBin(18, Array.Empty<byte>(), Array.Empty<byte>());
        }
        // A restore or drop in any session bumps Server.Generation; this reopens the file before
        // the next request, but never while a transaction is open, and falls back to master when
        // the current database is gone.
        if (!inTran && (conn == null || connGen != Server.Generation)) { if (Server.Canonical(Db) == null) Db = "master"; Open(); }
    }

    void Open()
    {
        conn?.Dispose(); attached.Clear(); colTypes = null;
        connGen = Server.Generation;
        conn = new SqliteConnection($"Data Source={Server.PathOf(Db)};Mode=ReadWrite;Pooling=False;Default Timeout=30");
        conn.Open();
        Functions.Register(conn);
        Exec("PRAGMA case_sensitive_like=OFF"); Exec("PRAGMA synchronous=OFF");
    }

    /// <summary>Datetimes are kept as text 'yyyy-MM-dd HH:mm:ss.fff': triggers normalise whatever else is written to datetime columns.</summary>
    void DateTriggers(string schema, string table)
    {
        var cols = new List<string>();
        using (var c = conn.CreateCommand()) { c.CommandText = $"SELECT name, type FROM pragma_table_info(@t, @s)"; c.Parameters.AddWithValue("@t", table); c.Parameters.AddWithValue("@s", schema); using var r = c.ExecuteReader(); while (r.Read()) if (SqlT.FromDecl(r.GetString(1))?.K == K.DateTime) cols.Add(r.GetString(0)); }
        static string q(string n) => "\"" + n.Replace("\"", "\"\"") + "\"";
        string tq = q(table), sq = q(schema);
        foreach (var ev in new[] { "i", "u" }) Exec($"DROP TRIGGER IF EXISTS {sq}.{q("__dt_" + table + "_" + ev)}");
        if (cols.Count == 0) return;
        var set = string.Join(", ", cols.Select(c => $"{q(c)} = __todt({q(c)})"));
        var when = string.Join(" OR ", cols.Select(c => $"(NEW.{q(c)} IS NOT NULL AND (typeof(NEW.{q(c)}) <> 'text' OR length(NEW.{q(c)}) <> 23))"));
        Exec($"CREATE TRIGGER {sq}.{q("__dt_" + table + "_i")} AFTER INSERT ON {tq} WHEN {when} BEGIN UPDATE {tq} SET {set} WHERE rowid = NEW.rowid; END");
        Exec($"CREATE TRIGGER {sq}.{q("__dt_" + table + "_u")} AFTER UPDATE OF {string.Join(", ", cols.Select(q))} ON {tq} WHEN {when} BEGIN UPDATE {tq} SET {set} WHERE rowid = NEW.rowid; END");
    }

    public int Exec(string sql, params (string, object)[] ps)
    {
        using var c = conn.CreateCommand(); c.CommandText = sql;
        foreach (var (n, v) in ps) c.Parameters.AddWithValue(n, v ?? DBNull.Value);
        return c.ExecuteNonQuery();
    }
    object Scalar(string sql)
    {
        using var c = conn.CreateCommand(); c.CommandText = sql; return c.ExecuteScalar();
    }

    // ---------------- requests ----------------
    void Batch(string sql, bool isRpc)
    {
        rpc = isRpc; hadError = false; aborted = false; Trace("batch", sql);
        try
        {
            foreach (var s in Parser.Parse(Lexer.Lex(sql))) if (!Run(s)) break;
        }
        catch (Exception e) { Error(e); }
        if (rpc) { o.ReturnStatus(hadError ? -6 : 0); o.Done(0xFE, hadError ? 2 : 0, 0xE0, 0); }
        else o.Done(0xFD, hadError ? 2 : 0, 0, 0);
        o.Flush(4, true);
    }

    void Error(Exception e)
    {
        hadError = true;
        var err = e as SqlError ?? Map(e);
        Log($"spid {spid}: error {err.Number}: {err.Message}" + (e is SqlError ? "" : "\n" + e.StackTrace?.Split('\n').FirstOrDefault()));
        o.Message(true, err.Number, 1, err.Class, err.Message, Server.Name, 1);
    }

    static SqlError Map(Exception e)
    {
        // SQLite errors are mapped to SQL Server error numbers by matching their message text;
        // anything unmatched is reported as error 50000 with SQLite's own message, where SQL
        // Server gives a specific number.
        var m = e.Message;
        if (e is SqliteException se)
        {
            m = m.Replace("SQLite Error " + se.SqliteErrorCode + ": ", "").Trim('\'', ' ', '.');
            int i;
            if ((i = m.IndexOf("no such table: ")) >= 0) return new SqlError(208, $"Invalid object name '{m[(i + 15)..].Replace("main.", "")}'.");
            if ((i = m.IndexOf("no such column: ")) >= 0) return new SqlError(207, $"Invalid column name '{m[(i + 16)..]}'.");
            if (m.Contains("UNIQUE constraint failed")) return new SqlError(2627, $"Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key ({m}).", 14);
            if ((i = m.IndexOf("NOT NULL constraint failed: ")) >= 0) return new SqlError(515, $"Cannot insert the value NULL into column '{m[(i + 28)..].Split('.').Last()}', table '{m[(i + 28)..].Split('.').First()}'; column does not allow nulls. INSERT fails.");
            if (m.Contains("already exists")) return new SqlError(2714, $"There is already an object named in the database ({m}).");
            if (m.Contains("syntax error")) return new SqlError(102, "Incorrect syntax (" + m + ").", 15);
            if (m.Contains("database is locked")) return new SqlError(1222, "Lock request time out period exceeded.");
        }
        return new SqlError(50000, m);
    }

    void Rpc(TdsIn inp)
    {
        rpc = true;
        do
        {
            hadError = false; aborted = false;
            try
            {
                int nameLen = inp.U16(); string proc = nameLen == 0xFFFF ? "#" + inp.U16() : inp.Uni(nameLen);
                inp.U16();
                var ps = new List<(string name, object val, string type)>();
                while (inp.More && inp.D[inp.P] != 0x80 && inp.D[inp.P] != 0xFF && inp.D[inp.P] != 0xFE)
                {
                    var n = inp.BVar(); inp.B(); var v = inp.ParamValue(out var tn); ps.Add((n, v, tn));
                }
                RunProc(proc, ps);
            }
            catch (Exception e) { Error(e); if (e is NotSupportedException) inp.P = inp.D.Length; }
            if (inp.More) inp.P++;
            o.ReturnStatus(hadError ? -6 : 0); o.Done(0xFE, (hadError ? 2 : 0) | (inp.More ? 1 : 0), 0xE0, 0);
        } while (inp.More);
        o.Flush(4, true);
    }

    void RunProc(string proc, List<(string name, object val, string type)> ps)
    {
        var p = proc.ToLowerInvariant().Split('.').Last();
        // Only sp_executesql, by name or as procedure id 10, runs as a batch; any other id becomes
        // an EXEC of a name such as #13. The second parameter, the declaration list, is skipped
        // and variables are typed from their TDS types instead.
        if (p == "#10" || p == "sp_executesql")
        {
            var sql = Conv.ToStr(ps[0].val); Trace("rpc", sql + " -- " + string.Join(", ", ps.Skip(2).Select(x => $"{x.name}={x.val}")));
            var saved = new Dictionary<string, object>(vars, StringComparer.OrdinalIgnoreCase); var savedT = new Dictionary<string, string>(varTypes, StringComparer.OrdinalIgnoreCase);
            foreach (var (n, v, t) in ps.Skip(2)) { vars[n] = v; varTypes[n] = t; }
            try { foreach (var s in Parser.Parse(Lexer.Lex(sql))) if (!Run(s)) break; }
            finally { vars.Clear(); foreach (var kv in saved) vars[kv.Key] = kv.Value; varTypes.Clear(); foreach (var kv in savedT) varTypes[kv.Key] = kv.Value; }
            return;
        }
        // sp_reset_connection does nothing here; resetting is done through the reset flag in
        // Prepare.
        if (p == "sp_reset_connection") return;
        // a procedure by name: EXEC name with its parameters as literals/variables
        foreach (var (n, v, t) in ps) if (!string.IsNullOrEmpty(n)) { vars[n] = v; varTypes[n] = t; }
        var toks = new List<Tok> { new(T.Word, "EXEC"), new(T.Word, proc) };
        int i = 0;
        foreach (var (n, v, t) in ps) { if (i++ > 0) toks.Add(new Tok(T.Comma, ",")); toks.Add(v is string s ? new Tok(T.Str, s) : v == null ? new Tok(T.Word, "NULL") : new Tok(T.Num, Conv.ToStr(v))); }
        Simple(toks);
    }

    void Tm(TdsIn inp)
    {
        rpc = false; hadError = false; aborted = false;
        try
        {
            int req = inp.U16();
            switch (req)
            {
                case 5: Begin(); break;
                case 7: Commit(); if (inp.P + 1 < inp.D.Length) { inp.BVar(); if ((inp.B() & 1) != 0) Begin(); } break;
                case 8: Rollback(); if (inp.P + 1 < inp.D.Length) { inp.BVar(); if ((inp.B() & 1) != 0) Begin(); } break;
                default: break;
            }
        }
        catch (Exception e) { Error(e); }
        o.Done(0xFD, hadError ? 2 : 0, 0, 0); o.Flush(4, true);
    }

    void Begin()
    {
        // Transactions do not nest: BEGIN inside an open transaction is ignored, @@TRANCOUNT never
        // exceeds 1 and the first COMMIT ends everything, unlike SQL Server, which counts each
        // BEGIN.
        if (inTran) return;
        Exec("BEGIN IMMEDIATE"); inTran = true; tranId++;
        o.EnvChangeBin(8, BitConverter.GetBytes(tranId), Array.Empty<byte>());
    }
    void Commit()
    {
        if (!inTran) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        Exec("COMMIT"); inTran = false;
        o.EnvChangeBin(9, Array.Empty<byte>(), BitConverter.GetBytes(tranId));
    }
    void Rollback()
    {
        if (!inTran) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        try { Exec("ROLLBACK"); } catch (SqliteException) { }
        inTran = false;
        o.EnvChangeBin(10, Array.Empty<byte>(), BitConverter.GetBytes(tranId));
    }

    // ---------------- statements ----------------
    /// <summary>Runs a statement; false stops the batch (RETURN).</summary>
    bool Run(Stmt s)
    {
        if (aborted) return false;
        if (s.Block != null) { foreach (var b in s.Block) if (!Run(b)) return false; return true; }
        if (s.Cond != null)
        {
            var cond = new List<Tok> { new(T.Word, "SELECT"), new(T.Word, "CASE"), new(T.Word, "WHEN") };
            cond.AddRange(s.Cond); cond.AddRange(new[] { new Tok(T.Word, "THEN"), new Tok(T.Num, "1"), new Tok(T.Word, "ELSE"), new Tok(T.Num, "0"), new Tok(T.Word, "END") });
            var v = Eval(cond);
            var branch = v is long l && l == 1 ? s.Then : s.Else;
            return branch == null || Run(branch);
        }
        try { return Simple(s.Toks); }
        catch (Exception e) when (e is not SqlError || ((SqlError)e).Class < 20)
        {
            Error(e);
            o.Done(DoneTok, 0x02 | 0x01, 0, 0);
            // SET XACT_ABORT ON: an error rolls the open transaction back and ends the batch.
            if (xactAbort && inTran) { Rollback(); aborted = true; }
            return true;
        }
    }
    byte DoneTok => rpc ? (byte)0xFF : (byte)0xFD;

    void DoneCount(int cmd, long count, bool counted = true) => o.Done(DoneTok, 0x01 | (counted ? 0x10 : 0), cmd, count);

    public object Eval(List<Tok> selectToks)
    {
        using var c = Command(selectToks);
        return c.ExecuteScalar();
    }

    SqliteCommand Command(List<Tok> toks, string sql = null)
    {
        sql ??= rw.Sql(toks); Trace("sqlite", sql);
        var c = conn.CreateCommand(); c.CommandText = sql;
        foreach (var v in toks.Where(k => k.K == T.Var && !k.S.StartsWith("@@")).Select(k => k.S).Distinct(StringComparer.OrdinalIgnoreCase))
        {
            if (!vars.TryGetValue(v, out var val)) throw new SqlError(137, $"Must declare the scalar variable \"{v}\".", 15);
            c.Parameters.AddWithValue(v, val ?? DBNull.Value);
        }
        return c;
    }

    static int Find(List<Tok> t, string word, int from = 0)
    {
        int d = 0;
        for (int i = from; i < t.Count; i++) { if (t[i].K == T.LP) d++; else if (t[i].K == T.RP) d--; else if (d == 0 && t[i].Is(word)) return i; }
        return -1;
    }

    bool Simple(List<Tok> t)
    {
        string first = t[0].U, second = t.Count > 1 ? t[1].U : "";
        switch (first)
        {
            case "USE": Use(t[1].S); return true;
            case "SET": SetStmt(t); return true;
            case "DECLARE": Declare(t); return true;
            case "BEGIN": Begin(); return true;
            case "COMMIT": Commit(); return true;
            case "ROLLBACK": Rollback(); return true;
            // These statements are accepted and do nothing; SAVE TRANSACTION sets no savepoint, so
            // a later rollback to it undoes the whole transaction.
            case "SAVE": case "DBCC": case "CHECKPOINT": case "GRANT": case "DENY": case "REVOKE": return true;
            case "RETURN": return false;
            case "PRINT": o.Message(false, 0, 1, 0, Conv.ToStr(Eval(Sel(t.Skip(1)))), Server.Name, 1); return true;
            // Only the message and severity are used: state and substitution arguments are
            // ignored, and a severity above 10 is raised as error 50000 at that class.
            case "RAISERROR": { var a = Rewriter.Args(t, 1, Rewriter.Close(t, 1)); var msg = Conv.ToStr(Eval(Sel(a[0]))); int sev = a.Count > 1 ? int.Parse(a[1][0].S) : 16; if (sev > 10) throw new SqlError(50000, msg, (byte)sev); o.Message(false, 50000, 1, 0, msg, Server.Name, 1); return true; }
            case "EXEC": case "EXECUTE": ExecProc(t); return true;
            case "BACKUP": Backup(t); return true;
            case "RESTORE": Restore(t); return true;
            // TRUNCATE runs as DELETE, then clears the table's AUTOINCREMENT counter, looked up by
            // the last token of the name.
            case "TRUNCATE": { var name = rw.Sql(t.Skip(2).ToList()); Exec($"DELETE FROM {name}"); try { Exec("DELETE FROM sqlite_sequence WHERE name = @n", ("@n", t.Last().S)); } catch (SqliteException) { } DoneCount(0, 0, false); return true; }
            case "CREATE": Create(t); return true;
            case "DROP": Drop(t); return true;
            case "ALTER": Alter(t); return true;
            case "UPDATE": Dml(UpdateFrom(t), 0xC5); return true;
            case "DELETE": Dml(DeleteFrom(t), 0xC4); return true;
            case "INSERT": Dml(PositionalInsert(t), 0xC3); return true;
            case "MERGE": throw new SqlError(40000, "MERGE is not supported by this server.");
            case "SELECT":
                if (t.Count > 2 && t[1].K == T.Var && t[2].K == T.Op && t[2].S == "=") { AssignSelect(t); return true; }
                if (Find(t, "INTO") > 0 && Find(t, "INTO") < (Find(t, "FROM") < 0 ? int.MaxValue : Find(t, "FROM"))) { SelectInto(t); return true; }
                Query(t); return true;
            default: Query(t); return true;
        }
    }

    /// <summary>INSERT [INTO] t VALUES/SELECT without a column list: SQL Server skips the identity column.</summary>
    List<Tok> PositionalInsert(List<Tok> t)
    {
        int i = t.Count > 1 && t[1].Is("INTO") ? 2 : 1, j = i;
        while (j < t.Count && (t[j].IsName || t[j].K == T.Dot) && !t[j].Is("VALUES") && !t[j].Is("SELECT")) j++;
        if (j >= t.Count || !(t[j].Is("VALUES") || t[j].Is("SELECT")) || j == i) return t;
        var name = rw.Sql(t.GetRange(i, j - i)); int dot = name.IndexOf("\".\"");
        string schema = dot > 0 ? name[..dot].Trim('"') : "main", table = (dot > 0 ? name[(dot + 2)..] : name).Trim('"');
        var sql = Scalar($"SELECT sql FROM \"{schema}\".sqlite_master WHERE type = 'table' AND name = '{table.Replace("'", "''")}' COLLATE NOCASE") as string;
        if (sql == null || !sql.Contains("AUTOINCREMENT")) return t;
        var cols = new List<string>();
        using (var c = conn.CreateCommand()) { c.CommandText = $"SELECT name, pk, type FROM pragma_table_info('{table.Replace("'", "''")}', '{schema}')"; using var r = c.ExecuteReader(); while (r.Read()) if (!(r.GetInt64(1) == 1 && r.GetString(2) == "INTEGER")) cols.Add(r.GetString(0)); }
        var res = t.Take(j).ToList(); res.Add(new Tok(T.LP, "("));
        for (int k = 0; k < cols.Count; k++) { if (k > 0) res.Add(new Tok(T.Comma, ",")); res.Add(new Tok(T.Name, cols[k])); }
        res.Add(new Tok(T.RP, ")")); res.AddRange(t.Skip(j));
        return res;
    }

    static List<Tok> Sel(IEnumerable<Tok> expr) { var l = new List<Tok> { new(T.Word, "SELECT") }; l.AddRange(expr); return l; }

    void Dml(List<Tok> t, int cmd)
    {
        if (fmtOnly) return;
        colTypes = null;
        using var c = Command(t);
        int n;
        using (var r = c.ExecuteReader())
        {
            if (r.FieldCount > 0) { SendRows(r, t); n = r.RecordsAffected; }
            else n = r.RecordsAffected;
        }
        rowCount = Math.Max(n, 0);
        // After any insert of rows, SCOPE_IDENTITY and @@IDENTITY give SQLite's last rowid, even
        // for a table with no identity column, where SQL Server gives NULL.
        if (cmd == 0xC3 && n > 0) lastId = Scalar("SELECT last_insert_rowid()");
        DoneCount(cmd, rowCount, !noCount);
    }

    void Query(List<Tok> t)
    {
        using var c = Command(t);
        using var r = c.ExecuteReader();
        if (r.FieldCount == 0) { rowCount = Math.Max(r.RecordsAffected, 0); DoneCount(0, rowCount, r.RecordsAffected >= 0 && !noCount); if (IsDdl(t)) colTypes = null; return; }
        long n = SendRows(r, t);
        rowCount = n;
        DoneCount(0xC1, n);
    }
    static bool IsDdl(List<Tok> t) => t[0].Is("CREATE") || t[0].Is("ALTER") || t[0].Is("DROP");

    void Use(string name)
    {
        var canon = Server.Canonical(name) ?? throw new SqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.");
        if (inTran && !canon.Equals(Db, StringComparison.OrdinalIgnoreCase)) throw new SqlError(50000, "USE of another database inside a transaction is not supported by this server.");
        var old = Db; Db = canon; if (!old.Equals(canon, StringComparison.OrdinalIgnoreCase)) Open();
        o.EnvChange(1, Db, old);
        o.Message(false, 5701, 2, 0, $"Changed database context to '{Db}'.", Server.Name, 1);
    }

    void SetStmt(List<Tok> t)
    {
        if (t.Count > 2 && t[1].K == T.Var)
        {
            // SET @x = e, or SET @x += e
            var expr = t.Skip(3).ToList();
            if (t[2].S.Length == 2) expr.InsertRange(0, new[] { t[1], new Tok(T.Op, t[2].S[..1]) });
            vars[t[1].S] = Eval(Sel(expr)); return;
        }
        // Only these four options take effect; every other SET option is accepted and ignored. ON
        // is read from the last token, so any other value means OFF.
        var opt = t[1].U; bool on = t.Last().Is("ON");
        if (opt == "NOCOUNT") noCount = on;
        else if (opt == "FMTONLY") fmtOnly = on;
        else if (opt == "NO_BROWSETABLE") browse = on;
        else if (opt == "XACT_ABORT") xactAbort = on;
    }

    void Declare(List<Tok> t)
    {
        var parts = Rewriter.Split(t.Skip(1));
        foreach (var p in parts)
        {
            if (p.Count == 0 || p[0].K != T.Var) continue;
            int eq = p.FindIndex(k => k.K == T.Op && k.S == "=");
            var typeToks = p.Skip(1).Take((eq < 0 ? p.Count : eq) - 1).Where(k => !k.Is("AS")).ToList();
            varTypes[p[0].S] = string.Concat(typeToks.Select(k => k.S)).ToLowerInvariant();
            vars[p[0].S] = eq < 0 ? null : Eval(Sel(p.Skip(eq + 1)));
        }
    }

    void AssignSelect(List<Tok> t)
    {
        // SELECT @a = e1, @b = e2 [FROM ...]
        int end = t.Count; foreach (var w in new[] { "FROM", "WHERE", "ORDER", "GROUP" }) { int f = Find(t, w); if (f > 0 && f < end) end = f; }
        var items = Rewriter.Split(t.Skip(1).Take(end - 1));
        var q = new List<Tok> { new(T.Word, "SELECT") }; var names = new List<string>();
        foreach (var it in items) { if (q.Count > 1) q.Add(new Tok(T.Comma, ",")); names.Add(it[0].S); q.AddRange(it.Skip(2)); }
        q.AddRange(t.Skip(end));
        using var c = Command(q); using var r = c.ExecuteReader(); long n = 0;
        while (r.Read()) { n++; for (int i = 0; i < names.Count; i++) vars[names[i]] = r.IsDBNull(i) ? null : r.GetValue(i); }
        rowCount = n;
    }

    public bool VarIsString(string v) => varTypes.TryGetValue(v, out var ty) && (ty.Contains("char") || ty.Contains("text")) || vars.TryGetValue(v, out var val) && val is string && !(varTypes.TryGetValue(v, out var t2) && t2.Contains("date"));
    public bool ColumnIsString(string c) => Columns().TryGetValue(c, out var ty) && ty.K == K.Str;
    public SqlT ColumnType(string c) => Columns().TryGetValue(c, out var ty) ? ty : null;

    Dictionary<string, SqlT> Columns()
    {
        if (colTypes != null) return colTypes;
        var d = new Dictionary<string, SqlT>(StringComparer.OrdinalIgnoreCase);
        var schemas = new List<string>();
        using (var c = conn.CreateCommand()) { c.CommandText = "PRAGMA database_list"; using var r = c.ExecuteReader(); while (r.Read()) schemas.Add(r.GetString(1)); }
        foreach (var s in schemas)
        {
            using var c = conn.CreateCommand();
            c.CommandText = $"SELECT p.name, p.type FROM \"{s}\".sqlite_master m JOIN pragma_table_info(m.name, '{s}') p WHERE m.type = 'table'";
            using var r = c.ExecuteReader();
            while (r.Read()) { var ty = SqlT.FromDecl(r.GetString(1)); if (ty != null) d.TryAdd(r.GetString(0), ty); }
        }
        return colTypes = d;
    }

    // ---------------- names ----------------
    public bool IsCurrent(string db) => db.Equals(Db, StringComparison.OrdinalIgnoreCase);
    public string Attach(string db)
    {
        var canon = Server.Canonical(db) ?? throw new SqlError(208, $"Database '{db}' does not exist.");
        var alias = canon.ToLowerInvariant();
        if (attached.Add(alias))
        {
            try { Exec($"ATTACH DATABASE @p AS \"{alias}\"", ("@p", Server.PathOf(canon))); colTypes = null; }
            catch { attached.Remove(alias); throw; }
        }
        return alias;
    }

    public Tok Global(string name) => name switch
    {
        "VERSION" => new Tok(T.Str, Server.Version),
        "SERVERNAME" => new Tok(T.Str, Server.Name),
        "SERVICENAME" => new Tok(T.Str, Server.Instance),
        "SPID" => new Tok(T.Num, spid.ToString()),
        "TRANCOUNT" => new Tok(T.Num, inTran ? "1" : "0"),
        "ROWCOUNT" => new Tok(T.Num, rowCount.ToString()),
        "IDENTITY" => Lit(lastId),
        "LANGUAGE" => new Tok(T.Str, "us_english"),
        "MAX_PRECISION" => new Tok(T.Num, "38"),
        "DATEFIRST" => new Tok(T.Num, "7"),
        "FETCH_STATUS" => new Tok(T.Num, "-1"),
        "MICROSOFTVERSION" => new Tok(T.Num, "251660240"),
        _ => new Tok(T.Num, "0")
    };
    static Tok Lit(object v) => v == null || v is DBNull ? new Tok(T.Word, "NULL") : v is string s ? new Tok(T.Str, s) : new Tok(T.Num, Conv.ToStr(v));

    public Tok Builtin(string f, List<string> a)
    {
        string A(int i) => i < a.Count ? a[i] : null;
        switch (f)
        {
            case "SCOPE_IDENTITY": return Lit(lastId);
            case "OBJECT_ID":
                {
                    var parts = A(0).Replace("[", "").Replace("]", "").Split('.');
                    string obj = parts.Last(), db = parts.Length >= 3 ? parts[0] : null;
                    if (obj.StartsWith("#")) return Lit(Scalar($"SELECT rowid FROM temp.sqlite_master WHERE name = '{obj.Replace("'", "''")}' COLLATE NOCASE"));
                    string schema = db == null || IsCurrent(db) ? "main" : Server.Canonical(db) == null ? null : Attach(db);
                    if (schema == null) return Lit(null);
                    return Lit(Scalar($"SELECT rowid FROM \"{schema}\".sqlite_master WHERE name = '{obj.Replace("'", "''")}' COLLATE NOCASE AND type IN ('table','view')"));
                }
            case "IDENT_CURRENT": try { return Lit(Scalar($"SELECT seq FROM sqlite_sequence WHERE name = '{A(0).Split('.').Last().Replace("'", "''")}' COLLATE NOCASE")); } catch { return Lit(null); }
            case "DB_NAME": return Lit(A(0) == null ? Db : Server.NameOfId(int.TryParse(A(0), out var id) ? id : 0));
            case "DB_ID": return Lit(A(0) == null ? Server.IdOf(Db) : Server.IdOf(A(0)));
            case "SERVERPROPERTY": return Lit(Server.Property(A(0)));
            // Permission and role checks report full rights for every user and object.
            case "PERMISSIONS": return new Tok(T.Num, "134217727");
            case "SUSER_SNAME": case "SUSER_NAME": return new Tok(T.Str, User);
            case "USER_NAME": return new Tok(T.Str, "dbo");
            case "HAS_DBACCESS": return Lit(Server.Canonical(A(0) ?? "") != null ? 1L : 0L);
            case "IS_SRVROLEMEMBER": case "IS_MEMBER": return new Tok(T.Num, "1");
            // The same fixed properties are returned for every database name, even one that does
            // not exist, where SQL Server gives NULL.
            case "DATABASEPROPERTYEX": return Lit((A(1) ?? "").ToLowerInvariant() switch { "status" => "ONLINE", "recovery" => "SIMPLE", "collation" => "SQL_Latin1_General_CP1_CI_AS", "useraccess" => "MULTI_USER", "updateability" => "READ_WRITE", _ => null });
            case "COL_LENGTH":
                // Any existing column gives 8, whatever its type and size, unlike SQL Server,
                // which gives the column's defined length in bytes.
                try { var ty = Scalar($"SELECT type FROM pragma_table_info('{A(0).Split('.').Last().Replace("'", "''")}') WHERE name = '{A(1).Replace("'", "''")}' COLLATE NOCASE") as string; return Lit(ty == null ? null : 8L); }
                catch { return Lit(null); }
            case "SCHEMA_ID": return new Tok(T.Num, "1");
            case "HOST_NAME": return new Tok(T.Str, host);
            case "APP_NAME": return new Tok(T.Str, app);
            case "SCHEMA_NAME": return new Tok(T.Str, "dbo");
            // Any other built-in gives NULL.
            default: return Lit(null);
        }
    }
}
