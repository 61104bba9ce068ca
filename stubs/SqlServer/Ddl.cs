// Statements that need more than a rewrite: databases, tables, backups, procedures, UPDATE/DELETE with FROM, SELECT INTO, system views.
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed partial class Session
{
    static string Q(string name) => "\"" + name.Replace("\"", "\"\"") + "\"";

    string PathArg(List<Tok> t, int from)
    {
        for (int i = from; i < t.Count; i++)
            if (t[i].K == T.Str) return t[i].S;
            else if (t[i].K == T.Var) return Conv.ToStr(vars.GetValueOrDefault(t[i].S));
        throw new SqlError(102, "Incorrect syntax: a file name is expected.", 15);
    }

    // ---------------- CREATE / DROP / ALTER ----------------
    void Create(List<Tok> t)
    {
        int i = 1; bool unique = false;
        while (i < t.Count && (t[i].Is("UNIQUE") || t[i].Is("CLUSTERED") || t[i].Is("NONCLUSTERED") || t[i].Is("OR"))) { if (t[i].Is("UNIQUE")) unique = true; i++; }
        var what = t[i].U;
        if (what == "DATABASE")
        {
            var name = t[i + 1].S;
            if (Server.Canonical(name) != null) throw new SqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
            // FOR ATTACH takes the first file given (a database file this server wrote, e.g. a backup) as the database.
            if (Find(t, "ATTACH") > 0) Server.RestoreDb(name, Server.MapPath(PathArg(t, t.FindIndex(k => k.Is("FILENAME")))));
            else Server.CreateDb(name);
            DoneCount(0, 0, false); return;
        }
        colTypes = null;
        if (what == "TABLE") { CreateTable(t, i + 1); DoneCount(0, 0, false); return; }
        if (what == "INDEX")
        {
            var ix = t[i + 1].S; int on = Find(t, "ON"); int lp = t.FindIndex(on, k => k.K == T.LP); int rp = Rewriter.Close(t, lp);
            var table = t.GetRange(on + 1, lp - on - 1); var cols = t.GetRange(lp, rp - lp + 1).Where(k => !k.Is("ASC") && !k.Is("DESC")).ToList();
            var tbl = rw.Sql(table);
            Exec($"CREATE {(unique ? "UNIQUE " : "")}INDEX IF NOT EXISTS {Q(table.Last().S + "_" + ix)} ON {tbl} {Rewriter.Render(cols)}");
            DoneCount(0, 0, false); return;
        }
        if (what == "VIEW") { Query(t); return; }
        // procedures, functions, triggers, logins, users, schemas: accepted, not kept
        DoneCount(0, 0, false);
    }

    void CreateTable(List<Tok> t, int at)
    {
        int lp = t.FindIndex(at, k => k.K == T.LP);
        var nameToks = t.GetRange(at, lp - at); var tname = nameToks.Last().S;
        bool temp = tname.StartsWith("#");
        var items = Rewriter.Args(t, lp, Rewriter.Close(t, lp));
        var defs = new List<string>(); var extra = new List<string>();
        string identity = null; long seed = 1; List<string> pk = null; var colNames = new List<string>();
        // table-level primary key first (to know whether the identity column is the key)
        foreach (var it in items)
        {
            int p = it.FindIndex(k => k.Is("PRIMARY"));
            if (p >= 0 && (it[0].Is("CONSTRAINT") || it[0].Is("PRIMARY"))) { int l = it.FindIndex(p, k => k.K == T.LP); pk = it.GetRange(l + 1, Rewriter.Close(it, l) - l - 1).Where(k => k.IsName && !k.Is("ASC") && !k.Is("DESC")).Select(k => k.S).ToList(); }
        }
        foreach (var it in items)
        {
            if (it.Count == 0) continue;
            if (it[0].Is("CONSTRAINT") || it[0].Is("PRIMARY") || it[0].Is("UNIQUE") || it[0].Is("FOREIGN") || it[0].Is("CHECK") || it[0].Is("INDEX"))
            {
                int u = it.FindIndex(k => k.Is("UNIQUE") || k.Is("PRIMARY"));
                if (u < 0) continue;
                int l = it.FindIndex(u, k => k.K == T.LP);
                var cols = it.GetRange(l + 1, Rewriter.Close(it, l) - l - 1).Where(k => k.IsName && !k.Is("ASC") && !k.Is("DESC")).Select(k => Q(k.S)).ToList();
                if (it[u].Is("UNIQUE")) extra.Add($"UNIQUE ({string.Join(", ", cols)})");
                continue;
            }
            var col = it[0].S; colNames.Add(col);
            int j = 1; var type = new StringBuilder();
            if (j < it.Count && it[j].IsName && !it[j].Is("IDENTITY")) { type.Append(it[j].S.ToLowerInvariant()); j++; if (j + 1 < it.Count && it[j].K == T.Dot) { type.Clear().Append(it[j + 1].S.ToLowerInvariant()); j += 2; } }
            if (j < it.Count && it[j].K == T.LP) { int c = Rewriter.Close(it, j); type.Append('(').Append(string.Concat(it.GetRange(j + 1, c - j - 1).Select(k => k.K == T.Comma ? "," : k.S.ToLowerInvariant()))).Append(')'); j = c + 1; }
            if (it.Count > 1 && it[1].Is("AS")) { defs.Add($"{Q(col)} AS ({rw.Sql(it.Skip(2).ToList())})"); continue; }
            bool notNull = false, isPk = false, isUnique = false, isId = false; string def = null;
            for (; j < it.Count; j++)
            {
                var k = it[j];
                if (k.Is("IDENTITY")) { isId = true; if (j + 1 < it.Count && it[j + 1].K == T.LP) { var a = Rewriter.Args(it, j + 1, Rewriter.Close(it, j + 1)); if (a.Count > 0) long.TryParse(string.Concat(a[0].Select(x => x.S)), out seed); j = Rewriter.Close(it, j + 1); } }
                else if (k.Is("NOT") && j + 1 < it.Count && it[j + 1].Is("NULL")) { notNull = true; j++; }
                else if (k.Is("PRIMARY")) { isPk = true; j++; }
                else if (k.Is("UNIQUE")) isUnique = true;
                else if (k.Is("DEFAULT"))
                {
                    int e = j + 1;
                    if (e < it.Count && it[e].K == T.LP) e = Rewriter.Close(it, e) + 1;
                    else { e++; if (e < it.Count && it[e].K == T.LP) e = Rewriter.Close(it, e) + 1; else if (it[j + 1].K == T.Op && e < it.Count) e++; }
                    def = DefaultExpr(it.GetRange(j + 1, e - j - 1)); j = e - 1;
                }
                else if (k.Is("REFERENCES") || k.Is("CHECK")) { while (j + 1 < it.Count && it[j + 1].K != T.LP && !it[j + 1].Is("NOT") && !it[j + 1].Is("DEFAULT")) j++; if (j + 1 < it.Count && it[j + 1].K == T.LP) j = Rewriter.Close(it, j + 1); while (j + 1 < it.Count && it[j + 1].Is("ON")) j += 3; }
            }
            var ty = type.ToString(); if (ty == "") ty = "int";
            if (isPk && pk == null) pk = new List<string> { col };
            if (isId) { identity = col; }
            var sb = new StringBuilder(Q(col) + " ");
            bool idKey = isId && (pk == null || pk.Count == 1 && pk[0].Equals(col, StringComparison.OrdinalIgnoreCase));
            if (isId && !idKey) extra.Add($"UNIQUE ({string.Join(", ", pk.Select(Q))})");
            if (isId) { sb.Append("INTEGER PRIMARY KEY AUTOINCREMENT"); pk = null; }
            else
            {
                sb.Append(ty);
                if (notNull) sb.Append(" NOT NULL");
                if (def != null) sb.Append(" DEFAULT ").Append(def);
                if (SqlT.FromDecl(ty)?.K is K.Str) sb.Append(" COLLATE NOCASE");
                if (isUnique) sb.Append(" UNIQUE");
            }
            defs.Add(sb.ToString());
        }
        if (pk != null && pk.Count > 0) defs.Add($"PRIMARY KEY ({string.Join(", ", pk.Select(Q))})");
        defs.AddRange(extra);
        string target = temp ? "TEMP TABLE " + Q(tname) : "TABLE " + rw.Sql(nameToks);
        Exec($"CREATE {target} ({string.Join(", ", defs)})");
        if (!temp) { var full = rw.Sql(nameToks); int dot = full.IndexOf("\".\""); DateTriggers(dot > 0 ? full[..dot].Trim('"') : "main", tname); }
        if (identity != null && seed != 1)
        {
            var schema = rw.Sql(nameToks); var sch = schema.Contains('.') ? schema[..schema.LastIndexOf('.')] + "." : "";
            Exec($"INSERT INTO {sch}sqlite_sequence(name, seq) VALUES (@n, @s)", ("@n", tname), ("@s", seed - 1));
        }
    }

    string DefaultExpr(List<Tok> e)
    {
        var flat = e.Where(k => k.K != T.LP && k.K != T.RP).ToList();
        if (flat.Count == 1 && (flat[0].Is("getdate") || flat[0].Is("sysdatetime") || flat[0].Is("current_timestamp") || flat[0].Is("getutcdate")))
            return flat[0].Is("getutcdate") ? "(strftime('%Y-%m-%d %H:%M:%f','now'))" : "(strftime('%Y-%m-%d %H:%M:%f','now','localtime'))";
        if (flat.Count == 1 && (flat[0].Is("newid") || flat[0].Is("newsequentialid")))
            return "(upper(hex(randomblob(4)) || '-' || hex(randomblob(2)) || '-4' || substr(hex(randomblob(2)),2) || '-' || hex(randomblob(2)) || '-' || hex(randomblob(6))))";
        if (flat.Count == 1 && flat[0].Is("NULL")) return "NULL";
        if (flat.Count == 1) return "(" + flat[0].Render() + ")";
        if (flat.Count == 2 && flat[0].K == T.Op && flat[0].S == "-") return "(-" + flat[1].S + ")";
        return "(" + Rewriter.Render(e) + ")";
    }

    void Drop(List<Tok> t)
    {
        var what = t[1].U; int i = 2;
        bool ifExists = i + 1 < t.Count && t[i].Is("IF") && t[i + 1].Is("EXISTS"); if (ifExists) i += 2;
        if (what == "DATABASE")
        {
            foreach (var nameTok in t.Skip(i).Where(k => k.IsName))
            {
                var canon = Server.Canonical(nameTok.S);
                if (canon == null) { if (ifExists) continue; throw new SqlError(3701, $"Cannot drop the database '{nameTok.S}', because it does not exist or you do not have permission."); }
                if (canon.Equals("master", StringComparison.OrdinalIgnoreCase) || IsCurrent(canon)) throw new SqlError(3702, $"Cannot drop database \"{canon}\" because it is currently in use.");
                conn.Dispose(); Server.DropDb(canon); Open();
            }
            DoneCount(0, 0, false); return;
        }
        colTypes = null;
        if (what == "TABLE" || what == "VIEW")
        {
            var names = Rewriter.Split(t.Skip(i));
            foreach (var n in names)
            {
                bool tmp = n.Last().S.StartsWith("#");
                var sql = tmp ? "temp." + Q(n.Last().S) : rw.Sql(n);
                if (!ifExists && !tmp)
                {
                    var exists = Builtin("OBJECT_ID", new List<string> { string.Join(".", n.Where(k => k.IsName).Select(k => k.S)) });
                    if (exists.Is("NULL")) throw new SqlError(3701, $"Cannot drop the {what.ToLowerInvariant()} '{n.Last().S}', because it does not exist or you do not have permission.");
                }
                Exec($"DROP {what} IF EXISTS {sql}");
            }
            DoneCount(0, 0, false); return;
        }
        if (what == "INDEX")
        {
            int on = Find(t, "ON");
            if (on > 0) Exec($"DROP INDEX IF EXISTS {Q(t[on + 1 + (t.Count > on + 3 && t[on + 2].K == T.Dot ? 2 : 0)].S + "_" + t[on - 1].S)}");
            else Exec($"DROP INDEX IF EXISTS {Q(t[^3].S + "_" + t[^1].S)}");
        }
        DoneCount(0, 0, false);
    }

    void Alter(List<Tok> t)
    {
        if (!t[1].Is("TABLE")) { DoneCount(0, 0, false); return; }
        colTypes = null;
        int i = 2; var name = new List<Tok>();
        while (i < t.Count && !t[i].Is("ADD") && !t[i].Is("DROP") && !t[i].Is("ALTER") && !t[i].Is("WITH") && !t[i].Is("NOCHECK") && !t[i].Is("CHECK")) name.Add(t[i++]);
        var tbl = rw.Sql(name);
        if (i < t.Count && t[i].Is("ADD") && !(i + 1 < t.Count && (t[i + 1].Is("CONSTRAINT") || t[i + 1].Is("PRIMARY") || t[i + 1].Is("FOREIGN") || t[i + 1].Is("UNIQUE") || t[i + 1].Is("CHECK"))))
        {
            var cols = Rewriter.Split(t.Skip(i + 1));
            foreach (var c in cols)
            {
                var fake = new List<Tok> { new(T.Word, "CREATE"), new(T.Word, "TABLE"), new(T.Name, "__x"), new(T.LP, "(") }; fake.AddRange(c); fake.Add(new Tok(T.RP, ")"));
                var def = ColumnDef(fake);
                if (def.Contains(" NOT NULL") && !def.Contains(" DEFAULT ")) def = def.Replace(" NOT NULL", "");
                if (def.Contains("strftime")) def = def.Replace(" DEFAULT (strftime('%Y-%m-%d %H:%M:%f','now','localtime'))", "");
                Exec($"ALTER TABLE {tbl} ADD COLUMN {def}");
            }
            int dot = tbl.IndexOf("\".\""); DateTriggers(dot > 0 ? tbl[..dot].Trim('"') : "main", (dot > 0 ? tbl[(dot + 2)..] : tbl).Trim('"'));
        }
        else if (i + 1 < t.Count && t[i].Is("DROP") && t[i + 1].Is("COLUMN"))
            foreach (var c in t.Skip(i + 2).Where(k => k.IsName)) Exec($"ALTER TABLE {tbl} DROP COLUMN {Q(c.S)}");
        DoneCount(0, 0, false);
    }

    /// <summary>The SQLite column definition CreateTable would make, for ALTER TABLE ADD.</summary>
    string ColumnDef(List<Tok> fake)
    {
        var saved = fake[2]; fake[2] = new Tok(T.Word, "#__coldef");
        CreateTable(fake, 2);
        var sql = (string)Scalar("SELECT sql FROM temp.sqlite_master WHERE name = '#__coldef'");
        Exec("DROP TABLE temp.\"#__coldef\""); fake[2] = saved;
        int a = sql.IndexOf('('); return sql[(a + 1)..sql.LastIndexOf(')')].Replace("PRIMARY KEY AUTOINCREMENT", "");
    }

    // ---------------- BACKUP / RESTORE ----------------
    void Backup(List<Tok> t)
    {
        if (!t[1].Is("DATABASE")) throw new SqlError(3013, "Only BACKUP DATABASE is supported by this server.");
        var db = Server.Canonical(t[2].S) ?? throw new SqlError(911, $"Database '{t[2].S}' does not exist.");
        var path = Server.MapPath(PathArg(t, 3));
        if (!Directory.Exists(Path.GetDirectoryName(path)))
        {
            o.Message(true, 3201, 1, 16, $"Cannot open backup device '{path}'. Operating system error 3(The system cannot find the path specified.).", Server.Name, 1);
            throw new SqlError(3013, "BACKUP DATABASE is terminating abnormally.");
        }
        File.Delete(path);
        using (var c = new SqliteConnection($"Data Source={Server.PathOf(db)};Mode=ReadWrite;Pooling=False"))
        { c.Open(); using var k = c.CreateCommand(); k.CommandText = "VACUUM INTO @p"; k.Parameters.AddWithValue("@p", path); k.ExecuteNonQuery(); }
        long pages = new FileInfo(path).Length / 8192 + 1;
        o.Message(false, 4035, 1, 0, $"Processed {pages} pages for database '{db}', file '{db}' on file 1.", Server.Name, 1);
        o.Message(false, 3014, 1, 0, $"BACKUP DATABASE successfully processed {pages} pages.", Server.Name, 1);
        DoneCount(0, 0, false);
    }

    void Restore(List<Tok> t)
    {
        if (!t[1].Is("DATABASE")) { DoneCount(0, 0, false); return; }
        var name = t[2].S; var path = Server.MapPath(PathArg(t, 3));
        if (!File.Exists(path))
        {
            o.Message(true, 3201, 1, 16, $"Cannot open backup device '{path}'. Operating system error 2(The system cannot find the file specified.).", Server.Name, 1);
            throw new SqlError(3013, "RESTORE DATABASE is terminating abnormally.");
        }
        var canon = Server.Canonical(name);
        if (canon != null && IsCurrent(canon)) throw new SqlError(3101, "Exclusive access could not be obtained because the database is in use.");
        conn.Dispose(); Server.RestoreDb(canon ?? name, path); Open();
        o.Message(false, 3014, 1, 0, $"RESTORE DATABASE successfully processed {new FileInfo(path).Length / 8192 + 1} pages.", Server.Name, 1);
        DoneCount(0, 0, false);
    }

    // ---------------- EXEC ----------------
    void ExecProc(List<Tok> t)
    {
        int i = 1; string retVar = null;
        if (t[i].K == T.Var && t.Count > i + 2 && t[i + 1].S == "=") { retVar = t[i].S; i += 2; }
        if (t[i].K == T.LP) { var sql = Conv.ToStr(Eval(Sel(t.GetRange(i + 1, Rewriter.Close(t, i) - i - 1)))); foreach (var s in Parser.Parse(Lexer.Lex(sql))) if (!Run(s)) break; return; }
        var parts = new List<string> { t[i++].S }; while (i + 1 < t.Count && t[i].K == T.Dot) { i++; if (t[i].IsName) parts.Add(t[i++].S); }
        var proc = parts.Last().ToLowerInvariant();
        var args = Rewriter.Split(t.Skip(i));
        object Arg(List<Tok> a) { if (a.Count == 1 && a[0].K == T.Name) return a[0].S; int eq = a.FindIndex(k => k.K == T.Op && k.S == "="); var e = (eq > 0 ? a.Skip(eq + 1) : a).Where(k => !k.Is("OUTPUT") && !k.Is("OUT")).ToList(); return Eval(Sel(e)); }
        switch (proc)
        {
            case "xp_fileexist":
                {
                    var p = Server.MapPath(Conv.ToStr(Arg(args[0])));
                    long fe = File.Exists(p) ? 1 : 0, de = Directory.Exists(p) ? 1 : 0, pe = Directory.Exists(Path.GetDirectoryName(p.TrimEnd('/')) ?? "/") ? 1 : 0;
                    if (args.Count > 1 && args[1].Any(k => k.K == T.Var)) { vars[args[1].First(k => k.K == T.Var).S] = fe; DoneCount(0, 0, false); return; }
                    var cols = new List<Col> { new() { Name = "File Exists", Type = SqlT.Int }, new() { Name = "File is a Directory", Type = SqlT.Int }, new() { Name = "Parent Directory Exists", Type = SqlT.Int } };
                    o.ColMetadata(cols); o.Row(cols, new object[] { fe, de, pe }); DoneCount(0xC1, 1);
                    return;
                }
            case "sp_executesql":
                {
                    var sql = Conv.ToStr(Arg(args[0]));
                    foreach (var a in args.Skip(2)) if (a.Count > 2 && a[0].K == T.Var) vars[a[0].S] = Arg(a);
                    foreach (var s in Parser.Parse(Lexer.Lex(sql))) if (!Run(s)) break;
                    return;
                }
            case "sp_detach_db": case "sp_dboption": case "sp_configure": case "sp_addlogin": case "sp_grantdbaccess": case "sp_addrolemember": case "sp_changedbowner": case "sp_who": case "sp_lock": case "sp_msforeachtable":
                DoneCount(0, 0, false); return;
            default:
                throw new SqlError(2812, $"Could not find stored procedure '{string.Join(".", parts)}'.");
        }
    }

    // ---------------- SELECT INTO, UPDATE/DELETE with FROM ----------------
    void SelectInto(List<Tok> t)
    {
        int into = Find(t, "INTO"), from = Find(t, "FROM"); if (from < 0) from = t.Count;
        var target = t.GetRange(into + 1, from - into - 1); var q = t.Take(into).Concat(t.Skip(from)).ToList();
        var tname = rw.Sql(target.Last().S.StartsWith("#") ? new List<Tok> { target.Last() } : target);
        List<Col> cols; List<object[]> rows;
        using (var c = Command(q)) using (var r = c.ExecuteReader()) (cols, rows) = Read(r, q);
        var decl = cols.Select(c => Q(c.Name) + " " + Decl(c.Type)).ToList();
        Exec($"CREATE {(target.Last().S.StartsWith("#") ? "TEMP " : "")}TABLE {(target.Last().S.StartsWith("#") ? Q(target.Last().S) : tname)} ({string.Join(", ", decl)})");
        colTypes = null;
        if (!inTran) Exec("BEGIN");
        try
        {
            using var ins = conn.CreateCommand();
            ins.CommandText = $"INSERT INTO {(target.Last().S.StartsWith("#") ? Q(target.Last().S) : tname)} VALUES ({string.Join(", ", cols.Select((_, i) => "@p" + i))})";
            var ps = cols.Select((_, i) => ins.Parameters.Add("@p" + i, SqliteType.Text)).ToArray();
            foreach (var row in rows)
            {
                for (int i = 0; i < cols.Count; i++) ps[i].Value = Store(cols[i].Type, row[i]);
                ins.ExecuteNonQuery();
            }
            if (!inTran) Exec("COMMIT");
        }
        catch { if (!inTran) Exec("ROLLBACK"); throw; }
        rowCount = rows.Count; DoneCount(0xC3, rows.Count, !noCount);
    }

    static object Store(SqlT t, object v)
    {
        if (v == null || v is DBNull) return DBNull.Value;
        try
        {
            var x = Conv.To(t, v);
            return x switch { DateTime d => Conv.DateText(d), decimal m => (double)m, bool b => b ? 1L : 0L, Guid g => g.ToString().ToUpperInvariant(), _ => x };
        }
        catch { return v; }
    }

    static string Decl(SqlT t) => t.K switch
    {
        K.Int => t.Size switch { 1 => "tinyint", 2 => "smallint", 8 => "bigint", _ => "int" },
        K.Bit => "bit", K.Dec => $"decimal({t.Prec},{t.Scale})", K.Money => "money", K.Float => t.Size == 4 ? "real" : "float",
        K.DateTime => "datetime", K.Guid => "uniqueidentifier", K.Bin => "varbinary(max)",
        _ => (t.Max ? "nvarchar(max)" : $"nvarchar({Math.Max(t.Size, 1)})") + " COLLATE NOCASE"
    };

    sealed class FromItem { public List<Tok> Join = new(), Body = new(), On = new(); }

    static List<FromItem> FromItems(List<Tok> f)
    {
        var items = new List<FromItem> { new() }; int d = 0; bool inOn = false;
        for (int i = 0; i < f.Count; i++)
        {
            var k = f[i];
            if (k.K == T.LP) d++; else if (k.K == T.RP) d--;
            if (d == 0 && (k.K == T.Comma || k.Is("INNER") || k.Is("LEFT") || k.Is("RIGHT") || k.Is("FULL") || k.Is("CROSS") || k.Is("JOIN") && !(items[^1].Join.Count > 0 && items[^1].Body.Count == 0)))
            {
                if (items[^1].Body.Count > 0) { items.Add(new FromItem()); inOn = false; }
                items[^1].Join.Add(k); continue;
            }
            if (d == 0 && (k.Is("OUTER")) && items[^1].Body.Count == 0) { items[^1].Join.Add(k); continue; }
            if (d == 0 && k.Is("JOIN")) { items[^1].Join.Add(k); continue; }
            if (d == 0 && k.Is("ON") && !inOn) { inOn = true; continue; }
            (inOn ? items[^1].On : items[^1].Body).Add(k);
        }
        return items;
    }
    static string AliasOf(List<Tok> body) => body.Count >= 2 && body[^1].IsName && (body[^2].Is("AS") || body[^2].IsName || body[^2].K == T.RP) ? body[^1].S : body.Count > 0 ? body.Last(k => k.IsName).S : "";

    List<Tok> UpdateFrom(List<Tok> t)
    {
        int set = Find(t, "SET"), from = Find(t, "FROM", set + 1);
        var target = t.GetRange(1, set - 1);
        int where = from < 0 ? -1 : Find(t, "WHERE", from + 1);
        int setEnd = from >= 0 ? from : (Find(t, "WHERE", set) is var w && w >= 0 ? w : t.Count);
        var assigns = StripQualifiers(t.GetRange(set + 1, setEnd - set - 1));
        if (from < 0) { var r0 = t.Take(set + 1).ToList(); r0.AddRange(assigns); r0.AddRange(t.Skip(setEnd)); return r0; }
        var items = FromItems(t.GetRange(from + 1, (where < 0 ? t.Count : where) - from - 1));
        var whereToks = where < 0 ? new List<Tok>() : t.Skip(where + 1).ToList();
        string tn = target.Last().S;
        int ti = items.FindIndex(it => AliasOf(it.Body).Equals(tn, StringComparison.OrdinalIgnoreCase));
        if (ti < 0) ti = items.FindIndex(it => it.Body.Count > 0 && it.Body.Where(k => k.IsName && !k.Is("AS")).First().S.Equals(tn, StringComparison.OrdinalIgnoreCase) && target.Count == 1);
        var r = new List<Tok> { t[0] };
        var conds = new List<List<Tok>>();
        if (ti >= 0)
        {
            var it = items[ti]; r.AddRange(it.Body); if (it.On.Count > 0) conds.Add(it.On);
            items.RemoveAt(ti);
            if (ti == 0 && items.Count > 0) { if (items[0].On.Count > 0) conds.Add(items[0].On); items[0].On = new(); items[0].Join = new(); }
        }
        else r.AddRange(target);
        r.Add(new Tok(T.Word, "SET")); r.AddRange(assigns);
        if (items.Count > 0)
        {
            r.Add(new Tok(T.Word, "FROM"));
            foreach (var it in items) { r.AddRange(it.Join); r.AddRange(it.Body); if (it.On.Count > 0) { r.Add(new Tok(T.Word, "ON")); r.AddRange(it.On); } }
        }
        if (whereToks.Count > 0) conds.Add(whereToks);
        if (conds.Count > 0)
        {
            r.Add(new Tok(T.Word, "WHERE"));
            for (int i = 0; i < conds.Count; i++) { if (i > 0) r.Add(new Tok(T.Word, "AND")); r.Add(new Tok(T.LP, "(")); r.AddRange(conds[i]); r.Add(new Tok(T.RP, ")")); }
        }
        return r;
    }

    static List<Tok> StripQualifiers(List<Tok> a)
    {
        var r = new List<Tok>(); int d = 0;
        for (int i = 0; i < a.Count; i++)
        {
            if (a[i].K == T.LP) d++; else if (a[i].K == T.RP) d--;
            bool start = i == 0 || (d == 0 && a[i - 1].K == T.Comma);
            if (start && a[i].IsName)
            {
                int j = i; while (j + 2 < a.Count && a[j + 1].K == T.Dot && a[j + 2].IsName) j += 2;
                while (j + 1 < a.Count && a[j + 1].K == T.Dot) j++;
                if (j > i) { r.Add(a[j].K == T.Dot ? a[j + 1] : a[j]); i = a[j].K == T.Dot ? j + 1 : j; continue; }
            }
            r.Add(a[i]);
        }
        return r;
    }

    List<Tok> DeleteFrom(List<Tok> t)
    {
        int i = 1; if (t[i].Is("FROM")) i++;
        int from2 = Find(t, "FROM", i);
        if (from2 < 0) return t;
        var target = t.GetRange(i, from2 - i);
        int where = Find(t, "WHERE", from2 + 1);
        var items = FromItems(t.GetRange(from2 + 1, (where < 0 ? t.Count : where) - from2 - 1));
        string tn = target.Last().S;
        var it = items.FirstOrDefault(x => AliasOf(x.Body).Equals(tn, StringComparison.OrdinalIgnoreCase)) ?? items[0];
        var table = it.Body.TakeWhile(k => !k.Is("AS")).ToList(); if (table.Count > 1 && table[^1].IsName && table[^2].IsName) table.RemoveAt(table.Count - 1);
        var r = new List<Tok> { new(T.Word, "DELETE"), new(T.Word, "FROM") }; r.AddRange(table);
        r.Add(new Tok(T.Word, "WHERE")); r.Add(new Tok(T.Word, "rowid")); r.Add(new Tok(T.Word, "IN")); r.Add(new Tok(T.LP, "("));
        r.Add(new Tok(T.Word, "SELECT")); r.Add(new Tok(T.Name, tn)); r.Add(new Tok(T.Dot, ".")); r.Add(new Tok(T.Word, "rowid"));
        r.AddRange(t.Skip(from2)); r.Add(new Tok(T.RP, ")"));
        return r;
    }

    // ---------------- system views ----------------
    public List<Tok> SysView(string obj, string db)
    {
        string s = db == null || IsCurrent(db) || obj.Equals("sys.databases", StringComparison.OrdinalIgnoreCase) ? "main" : Attach(db);
        obj = obj.ToLowerInvariant(); string tn = "__" + obj.Replace('.', '_') + "_" + s;
        string cols, select;
        switch (obj)
        {
            case "sys.databases":
                Exec($"CREATE TEMP TABLE IF NOT EXISTS {tn}(name nvarchar(128) COLLATE NOCASE, database_id int, create_date datetime, compatibility_level tinyint, collation_name nvarchar(128), state tinyint, state_desc nvarchar(60), recovery_model_desc nvarchar(60), user_access_desc nvarchar(60))");
                Exec($"DELETE FROM temp.{tn}");
                foreach (var (name, id, created) in Server.List())
                    Exec($"INSERT INTO temp.{tn} VALUES (@n, @i, @c, 150, 'SQL_Latin1_General_CP1_CI_AS', 0, 'ONLINE', 'SIMPLE', 'MULTI_USER')", ("@n", name), ("@i", id), ("@c", Conv.DateText(created)));
                return new List<Tok> { new(T.Word, "temp"), new(T.Dot, "."), new(T.Word, tn) };
            case "sys.tables": case "sys.objects": case "sys.views": case "sys.all_objects": case "information_schema.tables":
                cols = "name nvarchar(128) COLLATE NOCASE, object_id int, schema_id int, type nvarchar(2), type_desc nvarchar(60), create_date datetime, TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME nvarchar(128) COLLATE NOCASE, TABLE_TYPE nvarchar(20)";
                var filter = obj switch { "sys.views" => "type = 'view'", "sys.tables" => "type = 'table'", _ => "type IN ('table','view')" };
                select = $"SELECT name, rowid, 1, CASE type WHEN 'view' THEN 'V' ELSE 'U' END, CASE type WHEN 'view' THEN 'VIEW' ELSE 'USER_TABLE' END, NULL, '{(db ?? Db).Replace("'", "''")}', 'dbo', name, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END FROM \"{s}\".sqlite_master WHERE {filter} AND name NOT LIKE 'sqlite%' AND name NOT LIKE '\\_\\_%' ESCAPE '\\'";
                break;
            case "sys.columns": case "sys.all_columns":
                cols = "object_id int, name nvarchar(128) COLLATE NOCASE, column_id int, is_nullable bit, is_identity bit";
                select = $"SELECT m.rowid, p.name, p.cid + 1, 1 - p.\"notnull\", p.pk = 1 AND p.type = 'INTEGER' FROM \"{s}\".sqlite_master m JOIN pragma_table_info(m.name, '{s}') p WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite%'";
                break;
            case "information_schema.columns":
                cols = "TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME nvarchar(128) COLLATE NOCASE, COLUMN_NAME nvarchar(128) COLLATE NOCASE, ORDINAL_POSITION int, COLUMN_DEFAULT nvarchar(4000), IS_NULLABLE nvarchar(3), DATA_TYPE nvarchar(128), CHARACTER_MAXIMUM_LENGTH int";
                select = $"SELECT '{(db ?? Db).Replace("'", "''")}', 'dbo', m.name, p.name, p.cid + 1, p.dflt_value, CASE p.\"notnull\" WHEN 1 THEN 'NO' ELSE 'YES' END, CASE WHEN p.type = 'INTEGER' THEN 'int' WHEN instr(p.type, '(') > 0 THEN lower(substr(p.type, 1, instr(p.type, '(') - 1)) ELSE lower(p.type) END, CASE WHEN instr(p.type, '(') > 0 AND p.type LIKE '%char%' THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) END FROM \"{s}\".sqlite_master m JOIN pragma_table_info(m.name, '{s}') p WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite%' AND m.name NOT LIKE '\\_\\_%' ESCAPE '\\'";
                break;
            case "sys.schemas":
                cols = "name nvarchar(128) COLLATE NOCASE, schema_id int"; select = "SELECT 'dbo', 1"; break;
            default: throw new SqlError(208, $"Invalid object name '{obj}'.");
        }
        Exec($"DROP TABLE IF EXISTS temp.{tn}"); Exec($"CREATE TEMP TABLE {tn}({cols})"); Exec($"INSERT INTO temp.{tn} {select}");
        return new List<Tok> { new(T.Word, "temp"), new(T.Dot, "."), new(T.Word, tn) };
    }
}
