// Result sets: SQL Server column types from declared types, select-list hints and the values themselves.
using System.Data;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed partial class Session
{
    static readonly Regex DateLike = new(@"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$");

    /// <summary>Sends a result set; returns its row count.</summary>
    long SendRows(SqliteDataReader r, List<Tok> toks)
    {
        var (cols, rows) = Read(r, toks);
        o.ColMetadata(cols);
        if (browse)
        {
            var tables = cols.Where(c => c.BaseTable != null).Select(c => c.BaseTable).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            foreach (var c in cols) c.TableNum = c.BaseTable == null ? 0 : tables.FindIndex(x => x.Equals(c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1;
            o.TabName(tables); o.ColInfo(cols);
        }
        if (fmtOnly) return 0;
        foreach (var row in rows) { o.Row(cols, row); o.Send(); }
        return rows.Count;
    }

    /// <summary>The declared type with its size (the reader's type name drops the size).</summary>
    string DeclaredType(string catalog, string table, string column)
    {
        if (string.IsNullOrEmpty(table)) return null;
        using var c = conn.CreateCommand();
        c.CommandText = "SELECT type FROM pragma_table_info(@t, @s) WHERE name = @c COLLATE NOCASE";
        c.Parameters.AddWithValue("@t", table); c.Parameters.AddWithValue("@s", string.IsNullOrEmpty(catalog) ? "main" : catalog); c.Parameters.AddWithValue("@c", column);
        return c.ExecuteScalar() as string;
    }

    (List<Col>, List<object[]>) Read(SqliteDataReader r, List<Tok> toks)
    {
        int n = r.FieldCount;
        var cols = new List<Col>();
        DataTable schema = null; try { schema = r.GetSchemaTable(); } catch { }
        var hints = Hints(toks);
        // SQL Server names an unaliased column as the select list spells it; SQLite gives the declared spelling.
        var spelled = topItems != null && !topItems.Any(x => x.star) && topItems.Count == n ? topItems : null;
        for (int i = 0; i < n; i++)
        {
            var c = new Col { Name = r.GetName(i) };
            var spelling = spelled?[i].alias ?? (spelled?[i].expr.Count > 0 && spelled[i].expr[^1].IsName ? spelled[i].expr[^1].S : null);
            if (string.Equals(spelling, c.Name, StringComparison.OrdinalIgnoreCase)) c.Name = spelling;
            var row = schema?.Rows[i];
            var bc = row?["BaseColumnName"] as string;
            if (!string.IsNullOrEmpty(bc))
            {
                c.Type = SqlT.FromDecl(DeclaredType(row["BaseCatalogName"] as string, row["BaseTableName"] as string, bc) ?? row["DataTypeName"] as string);
                c.NotNull = row["AllowDBNull"] is false;
                c.BaseColumn = bc; c.BaseTable = row["BaseTableName"] as string;
                c.Key = row["IsKey"] is true; c.Identity = row["IsAutoIncrement"] is true; c.Updatable = !c.Identity;
            }
            if (c.BaseColumn == null && c.Name.IndexOfAny("()+-*/' |,".ToCharArray()) >= 0) c.Name = "";
            cols.Add(c);
        }
        var rows = new List<object[]>();
        while (r.Read()) { var v = new object[n]; r.GetValues(v); rows.Add(v); }
        for (int i = 0; i < n; i++)
        {
            var c = cols[i];
            var hint = hints != null && i < hints.Count ? hints[i] : null;
            // Where no declared type is found, the type comes from the select-list hint and the
            // fetched values, so one query can give different column types for different data,
            // unlike SQL Server, whose result types follow from the query alone.
            if (c.Type == null) c.Type = Infer(hint, rows, i);
            if (c.NotNull && rows.Any(x => x[i] is null or DBNull)) c.NotNull = false;
            // A string column whose fetched values exceed 4000 characters is widened to
            // nvarchar(max), for this result set only.
            if (c.Type.K == K.Str && !c.Type.Max && rows.Any(x => x[i] is string s && s.Length > 4000)) c.Type = SqlT.NVarMax;
            if (c.Type.K == K.Dec)
            {
                int scale = c.Type.Scale;
                foreach (var x in rows) if (x[i] is double or string) { try { var dv = Conv.ToDec(x[i]); scale = Math.Max(scale, Math.Min(12, (decimal.GetBits(dv)[3] >> 16) & 0xFF)); } catch { } }
                // Decimal columns are always sent with precision 38, and the scale grows to the
                // largest scale seen in the values, capped at 12.
                c.Type = SqlT.Of(K.Dec, 0, 38, (byte)scale);
            }
        }
        return (cols, rows);
    }

    SqlT Infer(SqlT hint, List<object[]> rows, int i)
    {
        bool text = false, real = false, integer = false, blob = false, allDate = true; long min = 0, max = 0;
        foreach (var row in rows)
        {
            switch (row[i])
            {
                case string s: text = true; if (!DateLike.IsMatch(s)) allDate = false; break;
                case double: real = true; break;
                case long l: integer = true; min = Math.Min(min, l); max = Math.Max(max, l); break;
                case byte[]: blob = true; break;
            }
        }
        bool fitsInt = min >= int.MinValue && max <= int.MaxValue;
        if (hint != null)
        {
            if (hint.K == K.Int && hint.Size < 8 && !fitsInt) return SqlT.BigInt;
            if (hint.K == K.Int && real && !text) return SqlT.Float;
            if (hint.K is K.Str or K.Guid or K.Bin || !text) return hint;
            if (hint.K == K.DateTime && allDate) return hint;
            if (rows.All(x => x[i] is not string s || decimal.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out _)) && hint.K is K.Int or K.Dec or K.Money or K.Float or K.Bit) return hint;
            return SqlT.NVarChar;
        }
        // Text columns whose every value has the 'yyyy-MM-dd HH:mm:ss.fff' form are sent as
        // datetime; a mix of text with numbers falls back to nvarchar.
        if (text) return allDate && !real && !integer ? SqlT.DateTime : SqlT.NVarChar;
        if (blob) return SqlT.VarBin;
        if (real) return SqlT.Float;
        if (integer) return fitsInt ? SqlT.Int : SqlT.BigInt;
        // A column with no rows or only nulls, and no hint, is typed int.
        return SqlT.Int;
    }

    List<(string alias, int depth, List<Tok> expr)> defs = new();

    /// <summary>Type hints for the items of the outermost select list, or null when it has a *; names of derived tables resolve to their items.</summary>
    List<(string alias, List<Tok> expr, bool star)> topItems;

    List<SqlT> Hints(List<Tok> t)
    {
        defs = new(); List<(string alias, List<Tok> expr, bool star)> top = null; int d = 0;
        for (int i = 0; i < t.Count; i++)
        {
            if (t[i].K == T.LP) d++; else if (t[i].K == T.RP) d--;
            else if (t[i].Is("SELECT"))
            {
                var items = Items(t, i);
                foreach (var it in items) if (it.alias != null) defs.Add((it.alias, d, it.expr));
                if (top == null && d == 0) top = items;
            }
        }
        topItems = top;
        if (top == null || top.Any(x => x.star)) return null;
        return top.Select(x => Hint(x.expr, 0, 0)).ToList();
    }

    static List<(string alias, List<Tok> expr, bool star)> Items(List<Tok> t, int s)
    {
        int i0 = s + 1;
        if (i0 < t.Count && (t[i0].Is("DISTINCT") || t[i0].Is("ALL"))) i0++;
        if (i0 + 1 < t.Count && t[i0].Is("TOP")) { i0 += t[i0 + 1].K == T.LP ? Rewriter.Close(t, i0 + 1) - i0 + 1 : 2; if (i0 < t.Count && t[i0].Is("PERCENT")) i0++; }
        var items = new List<List<Tok>>(); var cur = new List<Tok>(); int d = 0;
        for (int i = i0; i < t.Count; i++)
        {
            var k = t[i];
            if (k.K == T.LP) d++; else if (k.K == T.RP) d--;
            if (d == 0 && (k.Is("FROM") || k.Is("INTO") || k.Is("WHERE") || k.Is("GROUP") || k.Is("ORDER") || k.Is("UNION") || k.Is("HAVING") || k.Is("OPTION") || k.K == T.Semi)) break;
            if (d < 0) break;
            if (d == 0 && k.K == T.Comma) { items.Add(cur); cur = new List<Tok>(); } else cur.Add(k);
        }
        items.Add(cur);
        var res = new List<(string, List<Tok>, bool)>();
        foreach (var it in items)
        {
            bool star = it.Count == 0 || it.Any(k => k.K == T.Op && k.S == "*" && (it.Count == 1 || it[it.IndexOf(k) - 1].K == T.Dot));
            var e = it.ToList(); string alias = null;
            if (e.Count >= 2 && e[^2].Is("AS")) { alias = e[^1].S; e.RemoveRange(e.Count - 2, 2); }
            else if (e.Count >= 2 && e[^1].IsName && (e[^2].IsName || e[^2].K is T.RP or T.Str or T.Num)) { alias = e[^1].S; e.RemoveAt(e.Count - 1); }
            if (e.Count >= 3 && e[1].K == T.Op && e[1].S == "=" && e[0].IsName) { alias = e[0].S; e.RemoveRange(0, 2); }
            if (alias == null && e.Count > 0 && e[^1].IsName) alias = e[^1].S;
            res.Add((alias, e, star));
        }
        return res;
    }

    /// <summary>The type of a column name seen at a depth: an item of a derived table below it, else a table column.</summary>
    SqlT Resolve(string name, int depth, int guard)
    {
        if (guard < 20)
        {
            var def = defs.Where(x => x.depth > depth && x.alias.Equals(name, StringComparison.OrdinalIgnoreCase)).OrderBy(x => x.depth).FirstOrDefault();
            if (def.expr != null && !(def.expr.Count == 1 && def.expr[0].S.Equals(name, StringComparison.OrdinalIgnoreCase) && ColumnType(name) != null)) return Hint(def.expr, def.depth, guard + 1);
        }
        return ColumnType(name);
    }

    SqlT Hint(List<Tok> e, int depth, int guard)
    {
        if (e.Count == 0) return null;
        if (e.All(k => k.IsName || k.K == T.Dot) && e[^1].IsName) return Resolve(e[^1].S, depth, guard);
        if (e[0].Is("CASE"))
        {
            // the type of the first THEN (or ELSE) branch
            int d = 0; List<Tok> branch = null;
            for (int i = 1; i < e.Count; i++)
            {
                if (e[i].K == T.LP) d++; else if (e[i].K == T.RP) d--;
                else if (d == 0 && (e[i].Is("THEN") || e[i].Is("ELSE")) && branch == null) branch = new List<Tok>();
                else if (d == 0 && (e[i].Is("WHEN") || e[i].Is("ELSE") || e[i].Is("END")) && branch != null) { var h = Hint(branch, depth, guard + 1); if (h != null) return h; branch = e[i].Is("ELSE") ? new List<Tok>() : null; continue; }
                if (branch != null && !(d == 0 && (e[i].Is("THEN") || e[i].Is("ELSE")))) branch.Add(e[i]);
            }
        }
        if (e.Count == 1 && e[0].K == T.Str) return SqlT.NVarChar;
        // A literal with a point gets precision 38 and the digits after the point as scale, e.g.
        // 1.25 gives 4 - 1 - 1 = 2, so decimal(38,2), where SQL Server types it as numeric(3,2).
        if (e.Count == 1 && e[0].K == T.Num) return e[0].S.Contains('.') ? SqlT.Of(K.Dec, 0, 38, (byte)(e[0].S.Length - e[0].S.IndexOf('.') - 1)) : SqlT.Int;
        if (e.Count == 1 && e[0].K == T.Var) return varTypes.TryGetValue(e[0].S, out var vt) ? SqlT.FromDecl(vt) : null;
        for (int i = 0; i < e.Count; i++)
        {
            if (e[i].K == T.LP && i + 1 < e.Count && e[i + 1].Is("SELECT")) { i = Rewriter.Close(e, i); continue; }
            if (e[i].K != T.Word || i + 1 >= e.Count || e[i + 1].K != T.LP) continue;
            var u = e[i].U; int close = Rewriter.Close(e, i + 1);
            if (u is "CAST" or "TRY_CAST")
            {
                int dd = 0;
                for (int j = i + 2; j < close; j++) { if (e[j].K == T.LP) dd++; else if (e[j].K == T.RP) dd--; else if (dd == 0 && e[j].Is("AS")) return SqlT.FromDecl(string.Concat(e.GetRange(j + 1, close - j - 1).Select(k => k.K == T.Comma ? "," : k.S))); }
            }
            if (u is "CONVERT" or "TRY_CONVERT")
            {
                int j = i + 2; var ty = ""; while (j < close && e[j].K != T.Comma) ty += e[j++].S;
                return SqlT.FromDecl(ty);
            }
            if (i == 0 || e[i - 1].Is("CASE") == false)
            {
                switch (u)
                {
                    case "COUNT": return SqlT.Int;
                    case "COUNT_BIG": case "ROW_NUMBER": case "RANK": case "DENSE_RANK": return SqlT.BigInt;
                    case "LEN": case "CHARINDEX": case "DATEDIFF": case "DATEPART": case "YEAR": case "MONTH": case "DAY": case "DATALENGTH": case "OBJECT_ID": case "DB_ID": return SqlT.Int;
                    case "GETDATE": case "SYSDATETIME": case "GETUTCDATE": case "DATEADD": return SqlT.DateTime;
                    case "NEWID": return SqlT.Guid;
                }
                if (Rewriter.StrFuncs.Contains(u) && i == 0) return SqlT.NVarChar;
            }
        }
        SqlT best = null; bool anyStr = false;
        foreach (var k in e)
        {
            if (k.K == T.Str) anyStr = true;
            if (k.K == T.Num && k.S.Contains('.') && best == null) best = SqlT.Decimal;
            if (!k.IsName) continue;
            var ty = Resolve(k.S, depth, guard); if (ty == null) continue;
            if (ty.K == K.Str) anyStr = true;
            else if (ty.K == K.DateTime && best == null) best = ty;
            else if (best == null || ty.Rank > best.Rank) best = ty;
        }
        if (anyStr && e.Any(k => k.K == T.Op && k.S == "+")) return SqlT.NVarChar;
        if (best == null && anyStr && e.Count > 1 && (e[0].Is("CASE") || e[0].Is("ISNULL") || e[0].Is("COALESCE") || e[0].Is("MIN") || e[0].Is("MAX"))) return SqlT.NVarChar;
        return best;
    }
}
