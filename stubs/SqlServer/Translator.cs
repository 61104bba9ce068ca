// T-SQL reading: tokens, statements of a batch, and rewriting a statement into SQLite's dialect.
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn;

enum T { Word, Name, Str, Num, Var, Op, LP, RP, Comma, Dot, Semi }

/// <summary>A token. Word: bare identifier or keyword; Name: [bracketed] or "quoted" identifier; Str: string literal (text unquoted).</summary>
sealed class Tok
{
    public T K; public string S;
    public Tok(T k, string s) { K = k; S = s; }
    public bool Is(string w) => (K == T.Word) && S.Equals(w, StringComparison.OrdinalIgnoreCase);
    public bool IsName => K == T.Word || K == T.Name;
    public string U => S.ToUpperInvariant();
    public override string ToString() => Render();
    public string Render() => K switch
    {
        T.Name => "\"" + S.Replace("\"", "\"\"") + "\"",
        T.Word when S.StartsWith('#') => "\"" + S + "\"",
        T.Str => "'" + S.Replace("'", "''") + "'",
        _ => S
    };
}

static class Lexer
{
    public static List<Tok> Lex(string sql)
    {
        var r = new List<Tok>(); int i = 0, n = sql.Length;
        while (i < n)
        {
            char c = sql[i];
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < n && sql[i + 1] == '-') { while (i < n && sql[i] != '\n') i++; continue; }
            // A block comment with no closing mark silently drops the rest of the text in this
            // stub, unlike SQL Server, which rejects the batch with a missing end comment mark
            // error.
            if (c == '/' && i + 1 < n && sql[i + 1] == '*')
            {
                int depth = 0;
                do { if (sql[i] == '/' && i + 1 < n && sql[i + 1] == '*') { depth++; i += 2; } else if (sql[i] == '*' && i + 1 < n && sql[i + 1] == '/') { depth--; i += 2; } else i++; }
                while (i < n && depth > 0);
                continue;
            }
            // N'...' and '...' both give the same string token here, so the nvarchar and varchar
            // literal types that SQL Server tells apart are not kept.
            if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && sql[i + 1] == '\''))
            {
                if (c != '\'') i++;
                var sb = new StringBuilder(); i++;
                // A string with no closing quote takes the rest of the text as its value in this
                // stub, whereas SQL Server rejects the batch with an unclosed quotation mark
                // error.
                while (i < n) { if (sql[i] == '\'') { if (i + 1 < n && sql[i + 1] == '\'') { sb.Append('\''); i += 2; } else { i++; break; } } else sb.Append(sql[i++]); }
                r.Add(new Tok(T.Str, sb.ToString())); continue;
            }
            if (c == '[')
            {
                var sb = new StringBuilder(); i++;
                while (i < n) { if (sql[i] == ']') { if (i + 1 < n && sql[i + 1] == ']') { sb.Append(']'); i += 2; } else { i++; break; } } else sb.Append(sql[i++]); }
                r.Add(new Tok(T.Name, sb.ToString())); continue;
            }
            if (c == '"')
            {
                var sb = new StringBuilder(); i++;
                while (i < n) { if (sql[i] == '"') { if (i + 1 < n && sql[i + 1] == '"') { sb.Append('"'); i += 2; } else { i++; break; } } else sb.Append(sql[i++]); }
                r.Add(new Tok(T.Name, sb.ToString())); continue;
            }
            if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(sql[i + 1])))
            {
                int s = i;
                if (c == '0' && i + 1 < n && (sql[i + 1] == 'x' || sql[i + 1] == 'X')) { i += 2; while (i < n && Uri.IsHexDigit(sql[i])) i++; r.Add(new Tok(T.Num, sql[s..i])); continue; }
                while (i < n && (char.IsDigit(sql[i]) || sql[i] == '.')) i++;
                if (i < n && (sql[i] == 'e' || sql[i] == 'E') && i + 1 < n && (char.IsDigit(sql[i + 1]) || sql[i + 1] == '-' || sql[i + 1] == '+')) { i += 2; while (i < n && char.IsDigit(sql[i])) i++; }
                r.Add(new Tok(T.Num, sql[s..i])); continue;
            }
            if (c == '@' || c == '#' || char.IsLetter(c) || c == '_')
            {
                int s = i; i++;
                while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '@' || sql[i] == '#' || sql[i] == '$')) i++;
                var w = sql[s..i];
                r.Add(new Tok(c == '@' ? T.Var : T.Word, w)); continue;
            }
            i++;
            switch (c)
            {
                case '(': r.Add(new Tok(T.LP, "(")); break;
                case ')': r.Add(new Tok(T.RP, ")")); break;
                case ',': r.Add(new Tok(T.Comma, ",")); break;
                case '.': r.Add(new Tok(T.Dot, ".")); break;
                case ';': r.Add(new Tok(T.Semi, ";")); break;
                default:
                    var op = c.ToString();
                    if (i < n && ("=<>!|".Contains(c) && "=<>|".Contains(sql[i]) || "+-*/%".Contains(c) && sql[i] == '=')) { op += sql[i]; i++; }
                    r.Add(new Tok(T.Op, op)); break;
            }
        }
        return r;
    }
}

/// <summary>A statement: a simple one (its tokens), IF, or a BEGIN...END block.</summary>
sealed class Stmt
{
    public List<Tok> Toks; public List<Tok> Cond; public Stmt Then, Else; public List<Stmt> Block;
}

static class Parser
{
    static readonly HashSet<string> Starts = new(StringComparer.OrdinalIgnoreCase) {
        "SELECT","INSERT","UPDATE","DELETE","CREATE","DROP","ALTER","USE","SET","DECLARE","EXEC","EXECUTE","BACKUP","RESTORE","TRUNCATE",
        "BEGIN","COMMIT","ROLLBACK","IF","PRINT","GRANT","RETURN","SAVE","RAISERROR","DBCC","CHECKPOINT","WHILE","ELSE","END","WITH","GO","MERGE","DENY","REVOKE" };

    public static List<Stmt> Parse(List<Tok> toks)
    {
        var list = new List<Stmt>(); int i = 0;
        while (i < toks.Count) { var s = One(toks, ref i); if (s != null) list.Add(s); }
        return list;
    }

    static Stmt One(List<Tok> t, ref int i)
    {
        while (i < t.Count && (t[i].K == T.Semi || t[i].Is("GO"))) i++;
        if (i >= t.Count) return null;
        if (t[i].Is("IF"))
        {
            i++; var cond = new List<Tok>(); int d = 0;
            while (i < t.Count && !(d == 0 && cond.Count > 0 && t[i].K == T.Word && Starts.Contains(t[i].S) && !t[i].Is("WITH")))
            { if (t[i].K == T.LP) d++; if (t[i].K == T.RP) d--; cond.Add(t[i++]); }
            var s = new Stmt { Cond = cond, Then = One(t, ref i) };
            while (i < t.Count && t[i].K == T.Semi) i++;
            if (i < t.Count && t[i].Is("ELSE")) { i++; s.Else = One(t, ref i); }
            return s;
        }
        if (t[i].Is("BEGIN") && !(i + 1 < t.Count && (t[i + 1].Is("TRAN") || t[i + 1].Is("TRANSACTION") || t[i + 1].Is("DISTRIBUTED"))))
        {
            bool tryBlock = i + 1 < t.Count && (t[i + 1].Is("TRY") || t[i + 1].Is("CATCH"));
            i += tryBlock ? 2 : 1;
            var b = new Stmt { Block = new List<Stmt>() };
            while (i < t.Count && !t[i].Is("END")) { var s = One(t, ref i); if (s != null) b.Block.Add(s); }
            i++; if (tryBlock && i < t.Count && (t[i].Is("TRY") || t[i].Is("CATCH"))) i++;
            // The CATCH block's tokens are stepped over and never become statements in this stub,
            // while SQL Server runs that block when an error is raised inside TRY.
            if (tryBlock && i + 1 < t.Count && t[i].Is("BEGIN") && t[i + 1].Is("CATCH"))
            { i += 2; int d = 1; while (i < t.Count && d > 0) { if (t[i].Is("BEGIN")) d++; if (t[i].Is("END")) d--; i++; } if (i < t.Count && t[i].Is("CATCH")) i++; }
            return b;
        }
        if (t[i].Is("CREATE") && i + 1 < t.Count && t[i + 1].Is("FUNCTION")) { var f = t.GetRange(i, t.Count - i); i = t.Count; return new Stmt { Toks = f }; }
        var toks = new List<Tok> { t[i++] }; string first = toks[0].U;
        int depth = 0, cases = 0; bool sawSet = false, sawBody = false;
        for (; i < t.Count; i++)
        {
            var k = t[i];
            if (k.K == T.LP) depth++;
            else if (k.K == T.RP && --depth < 0) break;
            else if (k.K == T.Semi && depth == 0) break;
            else if (k.Is("CASE")) cases++;
            else if (k.Is("END") && cases > 0) cases--;
            else if (depth == 0 && k.K == T.Word && Starts.Contains(k.S) && !(cases > 0 && k.Is("ELSE")))
            {
                // a statement keyword starts the next statement unless it belongs to this one
                var prev = toks[^1]; string u = k.U;
                bool cont = prev.Is("ON") || prev.Is("WITH") || prev.Is("UNION") || prev.Is("ALL") || prev.Is("EXCEPT") || prev.Is("INTERSECT") || u == "WITH"
                    || u == "SELECT" && (first == "INSERT" && !sawBody || first == "CREATE")
                    || u == "SET" && (first == "UPDATE" || first == "ALTER") && !sawSet
                    || (u == "DROP" || u == "ALTER") && first == "ALTER"
                    || u == "EXEC" && first == "INSERT" && !sawBody
                    || first == "WITH" && !sawBody && u is "SELECT" or "INSERT" or "UPDATE" or "DELETE";
                if (!cont) break;
                if (u == "SET") sawSet = true;
                if (first == "INSERT" && u == "SELECT" || first == "WITH") sawBody = true;
            }
            if (depth == 0 && k.Is("VALUES")) sawBody = true;
            toks.Add(k);
        }
        return new Stmt { Toks = toks };
    }
}

/// <summary>Rewrites a T-SQL statement's tokens into SQLite text.</summary>
sealed class Rewriter
{
    readonly Session ses;
    public Rewriter(Session s) { ses = s; }

    static readonly Dictionary<string, string> Funcs = new(StringComparer.OrdinalIgnoreCase)
    {
        ["ISNULL"] = "ifnull", ["LEN"] = "__len", ["DATALENGTH"] = "length", ["GETDATE"] = "__now", ["SYSDATETIME"] = "__now", ["CURRENT_TIMESTAMP"] = "__now",
        ["GETUTCDATE"] = "__utcnow", ["SYSUTCDATETIME"] = "__utcnow", ["NEWID"] = "__newid", ["CHARINDEX"] = "__charindex", ["SUBSTRING"] = "substr",
        ["LEFT"] = "__left", ["RIGHT"] = "__right", ["DATEADD"] = "__dateadd", ["DATEDIFF"] = "__datediff", ["DATEPART"] = "__datepart", ["DATENAME"] = "__datename",
        ["YEAR"] = "__year", ["MONTH"] = "__month", ["DAY"] = "__day", ["ROUND"] = "__round", ["FLOOR"] = "__floor", ["CEILING"] = "__ceiling", ["POWER"] = "__power",
        ["SQRT"] = "__sqrt", ["SQUARE"] = "__square", ["COUNT_BIG"] = "count",
        ["REVERSE"] = "__reverse", 
        ["TRY_CONVERT"] = "__convert", ["TRY_CAST"] = "__cast", ["CONCAT"] = "__concat", 
        ["ASCII"] = "unicode", ["CHAR"] = "char", ["NCHAR"] = "char", ["UNICODE"] = "unicode"
    };
    static readonly HashSet<string> DatePartFuncs = new(StringComparer.OrdinalIgnoreCase) { "DATEADD", "DATEDIFF", "DATEPART", "DATENAME" };
    public static readonly HashSet<string> StrFuncs = new(StringComparer.OrdinalIgnoreCase) { "UPPER", "LOWER", "LTRIM", "RTRIM", "TRIM", "SUBSTRING", "LEFT", "RIGHT", "REPLACE", "REVERSE", "CONCAT", "CHAR", "NCHAR", "DATENAME", "__left", "__right" };
    static readonly Regex UsDate = new(@"^(\d{1,2})[-/](\d{1,2})[-/](\d{4})(\s+\d{1,2}:\d{2}(:\d{2}(\.\d+)?)?\s*([AaPp][Mm])?)?$|^\d{4}-\d\d-\d\d[ T]\d\d:\d\d(:\d\d(\.\d{1,7})?)?$|^(19|20)\d{6}( \d\d:\d\d:\d\d)?$");

    /// <summary>Full rewrite of a statement's tokens to SQLite text.</summary>
    public string Sql(List<Tok> toks)
    {
        var t = Names(toks);
        t = Specials(t);
        t = Top(t);
        t = Misc(t);
        t = Concat(t);
        t = Divide(t);
        return Render(t);
    }

    public static string Render(List<Tok> t)
    {
        var sb = new StringBuilder();
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            if (i > 0 && !(k.K == T.Dot || t[i - 1].K == T.Dot || k.K == T.Comma || k.K == T.RP || t[i - 1].K == T.LP || (k.K == T.LP && (t[i - 1].K == T.Word))))
                sb.Append(' ');
            sb.Append(k.Render());
        }
        return sb.ToString();
    }

    /// <summary>Multi-part names: drops dbo/server parts, maps db..table to an attached schema, sys views to their stand-ins.</summary>
    public List<Tok> Names(List<Tok> t)
    {
        var r = new List<Tok>();
        for (int i = 0; i < t.Count; i++)
        {
            if (!t[i].IsName || (i > 0 && t[i - 1].K == T.Dot)) { r.Add(t[i]); continue; }
            // collect parts a.b.c (empty parts allowed)
            var parts = new List<string> { t[i].S }; int j = i + 1;
            while (j + 1 < t.Count && t[j].K == T.Dot)
            {
                if (t[j + 1].IsName) { parts.Add(t[j + 1].S); j += 2; }
                else if (t[j + 1].K == T.Dot) { parts.Add(""); j += 1; }
                else if (t[j + 1].K == T.Op && t[j + 1].S == "*") { parts.Add("*"); j += 2; }
                else break;
            }
            if (parts.Count == 1) { r.Add(t[i]); continue; }
            i = j - 1;
            var low = parts.Select(p => p.ToLowerInvariant()).ToList();
            if (parts.Count >= 4) { parts.RemoveAt(0); low.RemoveAt(0); }
            string db = null, obj;
            if (parts.Count == 3 && (low[1] == "dbo" || low[1] == "" || low[1] == "sys" || low[1] == "information_schema")) { db = parts[0]; obj = (low[1] == "sys" || low[1] == "information_schema" ? low[1] + "." : "") + parts[2]; }
            else if (parts.Count == 3 && low[0] == "dbo") { r.Add(new Tok(T.Name, parts[1])); r.Add(new Tok(T.Dot, ".")); r.Add(Part(parts[2])); continue; }
            else if (parts.Count == 2 && (low[0] == "dbo" || low[0] == "")) obj = parts[1];
            else if (parts.Count == 2 && (low[0] == "sys" || low[0] == "information_schema")) obj = low[0] + "." + parts[1];
            else { for (int p = 0; p < parts.Count; p++) { if (p > 0) r.Add(new Tok(T.Dot, ".")); r.Add(Part(parts[p])); } continue; }
            bool isFunc = j < t.Count && t[j].K == T.LP;
            if (isFunc && ses.Udf(db, obj) is var (ps, body))
            {
                // a scalar function: its RETURN expression with the arguments in place of the parameters
                int close = Close(t, j); var args = Args(t, j, close); var x = new List<Tok> { new(T.LP, "(") };
                foreach (var k in body)
                {
                    int a = k.K == T.Var ? ps.FindIndex(p => p.Equals(k.S, StringComparison.OrdinalIgnoreCase)) : -1;
                    if (a < 0 || a >= args.Count) x.Add(k); else { x.Add(new Tok(T.LP, "(")); x.AddRange(args[a]); x.Add(new Tok(T.RP, ")")); }
                }
                x.Add(new Tok(T.RP, ")")); r.AddRange(Names(x)); i = close; continue;
            }
            if (obj.StartsWith("sys.") || obj.StartsWith("information_schema."))
            { r.AddRange(ses.SysView(obj, db)); continue; }
            if (db != null && !isFunc && !ses.IsCurrent(db)) { r.Add(new Tok(T.Name, ses.Attach(db))); r.Add(new Tok(T.Dot, ".")); }
            r.Add(new Tok(T.Name, obj));
        }
        // bare sys names (sysdatabases etc.)
        for (int i = 0; i < r.Count; i++)
            if (r[i].K == T.Word && (r[i].Is("sysdatabases") || r[i].Is("sysobjects")) && (i == 0 || r[i - 1].K != T.Dot))
            { var v = ses.SysView(r[i].Is("sysdatabases") ? "sys.databases" : "sys.objects", null); r.RemoveAt(i); r.InsertRange(i, v); i += v.Count - 1; }
        return r;
    }
    static Tok Part(string p) => p == "*" ? new Tok(T.Op, "*") : new Tok(T.Name, p);

    /// <summary>Functions, conversions, session values.</summary>
    List<Tok> Specials(List<Tok> t)
    {
        var r = new List<Tok>();
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i]; bool call = i + 1 < t.Count && t[i + 1].K == T.LP;
            if (k.K == T.Var && k.S.StartsWith("@@")) { r.Add(ses.Global(k.S[2..].ToUpperInvariant())); continue; }
            if (k.K == T.Str) { var m = UsDate.Match(k.S); if (m.Success && Conv.TryDate(k.S, out var d)) k = new Tok(T.Str, Conv.DateText(d)); r.Add(k); continue; }
            if (k.K != T.Word) { r.Add(k); continue; }
            string u = k.U;
            if (!call)
            {
                if (u == "SYSTEM_USER" || u == "CURRENT_USER" || u == "SESSION_USER" || u == "USER") { if (i > 0 && t[i - 1].Is("AS")) { r.Add(k); continue; } r.Add(new Tok(T.Str, ses.User)); continue; }
                if (u == "CURRENT_TIMESTAMP") { r.Add(new Tok(T.Word, "__now")); r.Add(new Tok(T.LP, "(")); r.Add(new Tok(T.RP, ")")); continue; }
                if (u == "NOLOCK" || u == "ROWLOCK" || u == "READPAST" || u == "UPDLOCK" || u == "HOLDLOCK" || u == "TABLOCK" || u == "TABLOCKX") { r.Add(k); continue; }
                // A collation becomes SQLite's BINARY when its name contains _CS_ or ends in _BIN,
                // and NOCASE otherwise. The accent, width and language rules of SQL Server
                // collations are therefore lost, and NOCASE folds only ASCII letters.
                if (u == "COLLATE" && i + 1 < t.Count) { r.Add(k); r.Add(new Tok(T.Word, t[i + 1].S.Contains("_CS_", StringComparison.OrdinalIgnoreCase) || t[i + 1].S.EndsWith("_BIN", StringComparison.OrdinalIgnoreCase) ? "BINARY" : "NOCASE")); i++; continue; }
                r.Add(k); continue;
            }
            int close = Close(t, i + 1);
            if (u == "OBJECT_ID" || u == "DB_ID" || u == "DB_NAME" || u == "SERVERPROPERTY" || u == "PERMISSIONS" || u == "SUSER_SNAME" || u == "SUSER_NAME" || u == "USER_NAME"
                || u == "IDENT_CURRENT" || u == "SCOPE_IDENTITY" || u == "HAS_DBACCESS" || u == "IS_SRVROLEMEMBER" || u == "IS_MEMBER" || u == "DATABASEPROPERTYEX" || u == "OBJECTPROPERTY" || u == "COL_LENGTH" || u == "SCHEMA_ID" || u == "SCHEMA_NAME" || u == "HOST_NAME" || u == "APP_NAME")
            {
                var args = Args(t, i + 1, close).Select(a => a.Count == 1 ? a[0].S : Render(a)).ToList();
                r.Add(ses.Builtin(u, args)); i = close; continue;
            }
            if (u == "CAST" || u == "TRY_CAST")
            {
                // CAST(expr AS type) -> __cast(expr, 'type')
                int asAt = -1, d = 0;
                for (int j = i + 2; j < close; j++) { if (t[j].K == T.LP) d++; else if (t[j].K == T.RP) d--; else if (d == 0 && t[j].Is("AS")) asAt = j; }
                if (asAt < 0) { r.Add(k); continue; }
                var inner = Specials(t.GetRange(i + 2, asAt - i - 2));
                r.Add(new Tok(T.Word, "__cast")); r.Add(new Tok(T.LP, "(")); r.AddRange(inner); r.Add(new Tok(T.Comma, ","));
                r.Add(new Tok(T.Str, TypeText(t, asAt + 1, close))); r.Add(new Tok(T.RP, ")")); i = close; continue;
            }
            if (u == "CONVERT" || u == "TRY_CONVERT")
            {
                int comma = -1, d = 0;
                for (int j = i + 2; j < close; j++) { if (t[j].K == T.LP) d++; else if (t[j].K == T.RP) d--; else if (d == 0 && t[j].K == T.Comma) { comma = j; break; } }
                if (comma < 0) { r.Add(k); continue; }
                r.Add(new Tok(T.Word, "__convert")); r.Add(new Tok(T.LP, "(")); r.Add(new Tok(T.Str, TypeText(t, i + 2, comma))); r.Add(new Tok(T.Comma, ","));
                r.AddRange(Specials(t.GetRange(comma + 1, close - comma - 1))); r.Add(new Tok(T.RP, ")")); i = close; continue;
            }
            if (DatePartFuncs.Contains(u) && i + 2 < t.Count && t[i + 2].IsName)
            { r.Add(new Tok(T.Word, Funcs[u])); r.Add(t[i + 1]); r.Add(new Tok(T.Str, t[i + 2].S.ToLowerInvariant())); i += 2; continue; }
            if (u == "ROUND" && Args(t, i + 1, close).Count == 2) { r.Add(new Tok(T.Word, "__round")); continue; }
            if (Funcs.TryGetValue(u, out var f) && (i == 0 || t[i - 1].K != T.Dot)) { r.Add(new Tok(T.Word, f)); continue; }
            r.Add(k);
        }
        return r;
    }

    static string TypeText(List<Tok> t, int from, int to) => string.Concat(t.GetRange(from, to - from).Select(x => x.K == T.Comma ? "," : x.S)).ToLowerInvariant();

    public static int Close(List<Tok> t, int lp)
    {
        int d = 0;
        for (int j = lp; j < t.Count; j++) { if (t[j].K == T.LP) d++; else if (t[j].K == T.RP && --d == 0) return j; }
        return t.Count - 1;
    }
    /// <summary>Splits tokens at top-level commas.</summary>
    public static List<List<Tok>> Split(IEnumerable<Tok> toks) { var l = toks.ToList(); l.Insert(0, new Tok(T.LP, "(")); l.Add(new Tok(T.RP, ")")); return Args(l, 0, l.Count - 1); }
    public static List<List<Tok>> Args(List<Tok> t, int lp, int close)
    {
        var res = new List<List<Tok>>(); var cur = new List<Tok>(); int d = 0;
        for (int j = lp + 1; j < close; j++)
        {
            if (t[j].K == T.LP) d++; else if (t[j].K == T.RP) d--;
            if (d == 0 && t[j].K == T.Comma) { res.Add(cur); cur = new List<Tok>(); } else cur.Add(t[j]);
        }
        if (cur.Count > 0) res.Add(cur);
        return res;
    }

    /// <summary>TOP n -> LIMIT n; OFFSET/FETCH -> LIMIT/OFFSET.</summary>
    static List<Tok> Top(List<Tok> t)
    {
        for (int i = 0; i < t.Count; i++)
        {
            if (!t[i].Is("TOP") || i == 0) continue;
            int s = i - 1; if (t[s].Is("DISTINCT") || t[s].Is("ALL")) s--;
            if (s < 0 || !(t[s].Is("SELECT") || t[s].Is("UPDATE") || t[s].Is("DELETE"))) continue;
            List<Tok> n; int end;
            if (t[i + 1].K == T.LP) { int c = Close(t, i + 1); n = t.GetRange(i + 1, c - i); end = c + 1; }
            else { n = new List<Tok> { t[i + 1] }; end = i + 2; }
            // PERCENT and WITH TIES are removed, so TOP 10 PERCENT turns into LIMIT 10 rows in
            // this stub. SQL Server returns ten percent of the rows, and with TIES it also returns
            // rows tied with the last one.
            bool percent = end < t.Count && t[end].Is("PERCENT"); if (percent) end++;
            if (end + 1 < t.Count && t[end].Is("WITH") && t[end + 1].Is("TIES")) end += 2;
            t.RemoveRange(i, end - i);
            // For UPDATE and DELETE the TOP clause is dropped and no LIMIT takes its place, so the
            // statement affects every matching row here, unlike SQL Server, which stops after n
            // rows.
            if (!t[s].Is("SELECT")) continue;
            int d = 0, j = i;
            for (; j < t.Count; j++)
            {
                if (t[j].K == T.LP) d++;
                else if (t[j].K == T.RP) { if (d == 0) break; d--; }
                else if (d == 0 && (t[j].Is("UNION") || t[j].Is("EXCEPT") || t[j].Is("INTERSECT"))) break;
            }
            var lim = new List<Tok> { new(T.Word, "LIMIT") }; lim.AddRange(n);
            t.InsertRange(j, lim);
        }
        for (int i = 0; i < t.Count; i++)
        {
            if (!t[i].Is("OFFSET")) continue;
            int j = i + 1; var off = new List<Tok>();
            while (j < t.Count && !t[j].Is("ROWS") && !t[j].Is("ROW")) off.Add(t[j++]);
            if (j >= t.Count) continue;
            int end = j + 1; var fetch = new List<Tok> { new(T.Num, "-1") };
            if (end < t.Count && t[end].Is("FETCH"))
            {
                int k = end + 2; fetch = new List<Tok>();
                while (k < t.Count && !t[k].Is("ROWS") && !t[k].Is("ROW")) fetch.Add(t[k++]);
                end = k + 2;
            }
            var rep = new List<Tok> { new(T.Word, "LIMIT") }; rep.AddRange(fetch); rep.Add(new Tok(T.Word, "OFFSET")); rep.AddRange(off);
            t.RemoveRange(i, Math.Min(end, t.Count) - i); t.InsertRange(i, rep); i += rep.Count - 1;
        }
        return t;
    }

    /// <summary>Table hints, INSERT without INTO, misc keywords.</summary>
    static List<Tok> Misc(List<Tok> t)
    {
        for (int i = 0; i < t.Count; i++)
        {
            // Locking and INDEX hints are removed, so they change nothing here, whereas SQL Server
            // applies them to locking and to its choice of plan.
            if (t[i].Is("WITH") && i + 2 < t.Count && t[i + 1].K == T.LP && t[i + 2].K == T.Word && t[i + 2].U is "NOLOCK" or "ROWLOCK" or "READPAST" or "UPDLOCK" or "HOLDLOCK" or "TABLOCK" or "TABLOCKX" or "READUNCOMMITTED" or "INDEX")
            { int c = Close(t, i + 1); t.RemoveRange(i, c - i + 1); i--; continue; }
            if (t[i].K == T.LP && i + 2 < t.Count && t[i + 1].Is("NOLOCK") && t[i + 2].K == T.RP) { t.RemoveRange(i, 3); i--; continue; }
            if (t[i].Is("INSERT") && i + 1 < t.Count && !t[i + 1].Is("INTO")) t.Insert(i + 1, new Tok(T.Word, "INTO"));
            if (t[i].Is("DELETE") && i + 1 < t.Count && !t[i + 1].Is("FROM") && i == 0) t.Insert(i + 1, new Tok(T.Word, "FROM"));
        }
        return t;
    }

    /// <summary>String + -> || when an operand is a string.</summary>
    List<Tok> Concat(List<Tok> t)
    {
        for (int i = 1; i + 1 < t.Count; i++)
        {
            if (t[i].K != T.Op || t[i].S != "+") continue;
            if (IsStrLeft(t, i - 1) || IsStrRight(t, i + 1)) t[i] = new Tok(T.Op, "||");
        }
        return t;
    }
    /// <summary>A money/decimal/float column divided keeps its fraction (SQLite would divide the whole numbers it stores as integers).</summary>
    List<Tok> Divide(List<Tok> t)
    {
        for (int i = 1; i < t.Count; i++)
            if (t[i].K == T.Op && t[i].S == "/" && t[i - 1].IsName && ses.ColumnType(t[i - 1].S)?.K is K.Dec or K.Money or K.Float)
            { t.InsertRange(i, new[] { new Tok(T.Op, "*"), new Tok(T.Num, "1.0") }); i += 2; }
        return t;
    }
    bool IsStrLeft(List<Tok> t, int j)
    {
        var k = t[j];
        if (k.K == T.Str) return true;
        if (k.K == T.Var) return ses.VarIsString(k.S);
        if (k.IsName) return ses.ColumnIsString(k.S);
        if (k.K == T.RP)
        {
            int d = 0, s = j;
            for (; s >= 0; s--) { if (t[s].K == T.RP) d++; else if (t[s].K == T.LP && --d == 0) break; }
            if (s > 0 && t[s - 1].K == T.Word)
            {
                var f = t[s - 1].S;
                if (StrFuncs.Contains(f) || f == "substr" || f.Equals("ifnull", StringComparison.OrdinalIgnoreCase) && IsStrRight(t, s + 1)) return true;
                if ((f == "__cast" || f == "__convert")) { var ty = f == "__cast" ? t[j - 1].S : t[s + 1].S; return ty.Contains("char") || ty.Contains("text"); }
                if (f.Equals("coalesce", StringComparison.OrdinalIgnoreCase) || f.Equals("ifnull", StringComparison.OrdinalIgnoreCase)) return IsStrRight(t, s + 1);
            }
            if (s >= 0 && s + 1 < j) return IsStrRight(t, s + 1);
        }
        return false;
    }
    bool IsStrRight(List<Tok> t, int j)
    {
        var k = t[j];
        if (k.K == T.Str) return true;
        if (k.K == T.Var) return ses.VarIsString(k.S);
        if (k.IsName)
        {
            int e = j; while (e + 2 < t.Count && t[e + 1].K == T.Dot && t[e + 2].IsName) e += 2;
            if (e + 1 < t.Count && t[e + 1].K == T.LP) { int c = Close(t, e + 1); return IsStrLeft(t, c); }
            return ses.ColumnIsString(t[e].S);
        }
        if (k.K == T.LP) { int c = Close(t, j); return c > j + 1 && IsStrRight(t, j + 1); }
        return false;
    }
}
