// TDS wire format: packets, tokens, SQL Server types of result columns and RPC parameters.
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

/// <summary>Writes a server response as TDS packets (type 4), flushing full packets as it goes.</summary>
sealed class TdsOut
{
    readonly Stream net; readonly MemoryStream buf = new();
    byte packetId = 1;
    public int PacketSize = 4096, Sid = -1;
    uint seq;
    public TdsOut(Stream s) { net = s; }
    /// <summary>An SMP frame header (MARS) for this session: flags 2 = ACK, 8 = DATA; the window offered is never the limit.</summary>
    public void Smp(byte flags, int len = 0)
    {
        if (flags == 8) seq++;
        var h = new byte[16]; h[0] = 0x53; h[1] = flags; BitConverter.GetBytes((ushort)Sid).CopyTo(h, 2);
        BitConverter.GetBytes(16 + len).CopyTo(h, 4); BitConverter.GetBytes(seq).CopyTo(h, 8); BitConverter.GetBytes(0x7FFFFFF0).CopyTo(h, 12);
        net.Write(h); if (flags != 8) net.Flush();
    }

    public void B(byte v) => buf.WriteByte(v);
    public void U16(int v) { B((byte)v); B((byte)(v >> 8)); }
    public void I32(int v) { U16(v & 0xFFFF); U16((v >> 16) & 0xFFFF); }
    public void I64(long v) { I32((int)v); I32((int)(v >> 32)); }
    public void Bytes(byte[] b) => buf.Write(b, 0, b.Length);
    public void BVar(string s) { s ??= ""; B((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public void UsVar(string s) { s ??= ""; U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

    public void Send(byte type = 4)
    {
        if (buf.Length > PacketSize * 8) Flush(type, false);
    }
    public void Flush(byte type, bool eom)
    {
        var data = buf.ToArray(); int body = PacketSize - 8, pos = 0;
        while (data.Length - pos > body || (eom && pos <= data.Length))
        {
            int n = Math.Min(body, data.Length - pos); bool last = eom && pos + n == data.Length;
            if (!last && n < body) break;
            // The two SPID bytes of every packet header are always zero here, whereas SQL Server
            // puts the session's server process id in them.
            var h = new byte[] { type, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, packetId++, 0 };
            if (Sid >= 0) Smp(8, n + 8);
            net.Write(h); net.Write(data, pos, n); pos += n;
            if (last) break;
        }
        buf.SetLength(0); buf.Write(data, pos, data.Length - pos);
        if (eom) { net.Flush(); buf.SetLength(0); packetId = 1; }
    }

    // ---- tokens ----
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    public void EnvChange(byte type, string nv, string ov)
    {
        var n = Encoding.Unicode.GetBytes(nv ?? ""); var o = Encoding.Unicode.GetBytes(ov ?? "");
        B(0xE3); U16(3 + n.Length + o.Length); B(type); BVar(nv); BVar(ov);
    }
    public void EnvChangeBin(byte type, byte[] nv, byte[] ov)
    {
        B(0xE3); U16(3 + nv.Length + ov.Length); B(type); B((byte)nv.Length); Bytes(nv); B((byte)ov.Length); Bytes(ov);
    }
    public void Done(byte token, int status, int curCmd, long count)
    {
        B(token); U16(status); U16(curCmd); I64(count);
    }
    public void Message(bool error, int number, byte state, byte cls, string msg, string server, int line)
    {
        var m = Encoding.Unicode.GetBytes(msg); var s = Encoding.Unicode.GetBytes(server);
        B(error ? (byte)0xAA : (byte)0xAB);
        U16(4 + 1 + 1 + 2 + m.Length + 1 + s.Length + 1 + 4);
        // The procedure name is always sent empty here, whereas SQL Server names the stored
        // procedure that raised the error or message.
        I32(number); B(state); B(cls); UsVar(msg); BVar(server); BVar(""); I32(line);
    }
    public void LoginAck(string progName)
    {
        var p = Encoding.Unicode.GetBytes(progName);
        // The TDS version and the server version bytes are the same for every login here, whereas
        // SQL Server answers with the TDS version it agreed on with the client's login request.
        B(0xAD); U16(1 + 4 + 1 + p.Length + 4); B(1); Bytes(new byte[] { 0x74, 0, 0, 4 }); BVar(progName);
        Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
    }
    public void ReturnStatus(int v) { B(0x79); I32(v); }

    public void ColMetadata(IList<Col> cols)
    {
        B(0x81); U16(cols.Count);
        foreach (var c in cols)
        {
            I32(0);
            int flags = (c.NotNull ? 0 : 0x01) | (c.Updatable ? 0x08 : 0) | (c.Identity ? 0x10 : 0);
            U16(flags);
            var t = c.Type;
            if (c.NotNull && Fixed(t) != 0) { B(Fixed(t)); BVar(c.Name); continue; }
            switch (t.K)
            {
                case K.Int: B(0x26); B((byte)t.Size); break;
                case K.Bit: B(0x68); B(1); break;
                // Every decimal column is declared with length 17 here, whatever its precision.
                // SQL Server instead sends 5, 9, 13 or 17 bytes for precisions 1–9, 10–19, 20–28
                // and 29–38. Value writes the same fixed 17 for each row.
                case K.Dec: B(0x6A); B(17); B(t.Prec); B(t.Scale); break;
                case K.Money: B(0x6E); B(8); break;
                case K.Float: B(0x6D); B((byte)t.Size); break;
                case K.DateTime: B(0x6F); B(8); break;
                case K.Guid: B(0x24); B(16); break;
                case K.Str: B(0xE7); U16(t.Max ? 0xFFFF : Math.Clamp(t.Size, 1, 4000) * 2); Bytes(Collation); break;
                case K.Bin: B(0xA5); U16(t.Max ? 0xFFFF : Math.Clamp(t.Size, 1, 8000)); break;
            }
            BVar(c.Name);
        }
    }

    public void Row(IList<Col> cols, object[] vals)
    {
        B(0xD1);
        for (int i = 0; i < cols.Count; i++) { noLen = cols[i].NotNull && Fixed(cols[i].Type) != 0; Value(cols[i].Type, vals[i]); noLen = false; }
    }

    /// <summary>The fixed-length type SQL Server sends for a NOT NULL column of this type (0 where it has none).</summary>
    static byte Fixed(SqlT t) => t.K switch
    {
        K.Int => t.Size switch { 1 => 0x30, 2 => 0x34, 4 => 0x38, _ => 0x7F },
        K.Bit => 0x32, K.Money => 0x3C, K.DateTime => 0x3D, K.Float => t.Size == 4 ? (byte)0x3B : (byte)0x3E,
        _ => 0
    };
    bool noLen;
    void Len(int n) { if (!noLen) B((byte)n); }

    void Plp(byte[] data)
    {
        if (data == null) { I64(-1); return; }
        I64(data.Length); if (data.Length > 0) { I32(data.Length); Bytes(data); } I32(0);
    }

    public void Value(SqlT t, object v)
    {
        if (v != null && v is not DBNull)
        {
            try { v = Conv.To(t, v); } catch { v = null; }
        }
        bool nul = v == null || v is DBNull;
        if (nul && noLen) { Bytes(new byte[t.K == K.Bit ? 1 : t.K is K.Money or K.DateTime ? 8 : t.Size]); return; }
        switch (t.K)
        {
            case K.Int:
                if (nul) { B(0); break; }
                long l = (long)v; Len(t.Size);
                if (t.Size == 1) B((byte)l); else if (t.Size == 2) U16((int)l); else if (t.Size == 4) I32((int)l); else I64(l);
                break;
            case K.Bit: if (nul) B(0); else { Len(1); B((bool)v ? (byte)1 : (byte)0); } break;
            case K.Dec:
                if (nul) { B(0); break; }
                {
                    var d = Math.Round((decimal)v, t.Scale, MidpointRounding.AwayFromZero);
                    var bi = new BigInteger(Math.Abs(d) * Pow10(t.Scale));
                    var mag = bi.ToByteArray(true, false); B(17); B(d < 0 ? (byte)0 : (byte)1);
                    var m16 = new byte[16]; Array.Copy(mag, m16, Math.Min(16, mag.Length)); Bytes(m16);
                }
                break;
            case K.Money:
                if (nul) { B(0); break; }
                { long m = (long)Math.Round((decimal)v * 10000m, MidpointRounding.AwayFromZero); Len(8); I32((int)(m >> 32)); I32((int)m); }
                break;
            case K.Float:
                if (nul) { B(0); break; }
                if (t.Size == 4) { Len(4); Bytes(BitConverter.GetBytes((float)(double)v)); } else { Len(8); Bytes(BitConverter.GetBytes((double)v)); }
                break;
            case K.DateTime:
                if (nul) { B(0); break; }
                {
                    var dt = (DateTime)v; var baseD = new DateTime(1900, 1, 1);
                    int days = (int)(dt.Date - baseD).TotalDays;
                    long ticks = (long)Math.Round((dt - dt.Date).Ticks / 10000.0 * 0.3);
                    if (ticks >= 25920000) { ticks = 0; days++; }
                    Len(8); I32(days); I32((int)ticks);
                }
                break;
            case K.Guid: if (nul) B(0); else { B(16); Bytes(((Guid)v).ToByteArray()); } break;
            case K.Str:
                {
                    var b = nul ? null : Encoding.Unicode.GetBytes((string)v);
                    if (t.Max) Plp(b); else if (b == null) U16(0xFFFF); else { U16(b.Length); Bytes(b); }
                }
                break;
            case K.Bin:
                {
                    var b = nul ? null : (byte[])v;
                    if (t.Max) Plp(b); else if (b == null) U16(0xFFFF); else { U16(b.Length); Bytes(b); }
                }
                break;
        }
    }
    static decimal Pow10(int n) { decimal r = 1; for (int i = 0; i < n; i++) r *= 10; return r; }

    public void TabName(IList<string> tables)
    {
        var ms = new MemoryStream();
        foreach (var t in tables) { ms.WriteByte(1); var b = Encoding.Unicode.GetBytes(t); ms.WriteByte((byte)t.Length); ms.WriteByte((byte)(t.Length >> 8)); ms.Write(b); }
        B(0xA4); U16((int)ms.Length); Bytes(ms.ToArray());
    }
    public void ColInfo(IList<Col> cols)
    {
        var ms = new MemoryStream();
        for (int i = 0; i < cols.Count; i++)
        {
            var c = cols[i]; ms.WriteByte((byte)(i + 1)); ms.WriteByte((byte)c.TableNum);
            bool diff = c.BaseColumn != null && !string.Equals(c.BaseColumn, c.Name, StringComparison.Ordinal);
            int st = (c.TableNum == 0 ? 0x04 : 0) | (c.Key ? 0x08 : 0) | (c.Hidden ? 0x10 : 0) | (diff ? 0x20 : 0);
            ms.WriteByte((byte)st);
            if (diff) { var b = Encoding.Unicode.GetBytes(c.BaseColumn); ms.WriteByte((byte)c.BaseColumn.Length); ms.Write(b); }
        }
        B(0xA5); U16((int)ms.Length); Bytes(ms.ToArray());
    }
}

enum K { Int, Bit, Dec, Money, Float, DateTime, Str, Bin, Guid }

/// <summary>A SQL Server type of a column or value.</summary>
sealed class SqlT
{
    public K K; public int Size; public byte Prec, Scale; public bool Max;
    public static SqlT Of(K k, int size = 0, byte p = 0, byte s = 0, bool max = false) => new() { K = k, Size = size, Prec = p, Scale = s, Max = max };
    public static readonly SqlT Int = Of(K.Int, 4), BigInt = Of(K.Int, 8), Bit = Of(K.Bit), Float = Of(K.Float, 8), DateTime = Of(K.DateTime),
        NVarChar = Of(K.Str, 4000), NVarMax = Of(K.Str, 0, max: true), Money = Of(K.Money), Guid = Of(K.Guid), VarBin = Of(K.Bin, 8000, max: true),
        Decimal = Of(K.Dec, 0, 38, 4);

    /// <summary>The type of a declared SQL Server (or SQLite) type name, or null when not known.</summary>
    public static SqlT FromDecl(string decl)
    {
        if (string.IsNullOrWhiteSpace(decl)) return null;
        var d = decl.Trim().ToLowerInvariant(); var name = d; var args = "";
        int p = d.IndexOf('('); if (p >= 0) { name = d[..p].Trim(); args = d[(p + 1)..].TrimEnd(')', ' '); }
        var a = args.Split(',', StringSplitOptions.TrimEntries | StringSplitOptions.RemoveEmptyEntries);
        int A(int i, int def) => a.Length > i && int.TryParse(a[i], out var x) ? x : def;
        bool max = args.Contains("max");
        switch (name)
        {
            case "int": case "integer": return Int;
            case "bigint": return BigInt;
            case "smallint": return Of(K.Int, 2);
            case "tinyint": return Of(K.Int, 1);
            case "bit": case "boolean": return Bit;
            case "decimal": case "numeric": case "dec": return Of(K.Dec, 0, (byte)A(0, 18), (byte)A(1, 0));
            // smallmoney is reported as the 8-byte money type here, unlike SQL Server, which sends
            // it with length 4.
            case "money": case "smallmoney": return Money;
            case "float": case "double": return Float;
            case "real": return Of(K.Float, 4);
            // smalldatetime, date, datetime2 and datetimeoffset all come back as the 8-byte
            // datetime type here. SQL Server instead sends date, datetime2 and datetimeoffset as
            // their own TDS types with their own range and precision, and sends smalldatetime with
            // length 4.
            case "datetime": case "smalldatetime": case "datetime2": case "date": case "datetimeoffset": return DateTime;
            case "uniqueidentifier": return Guid;
            case "varbinary": case "binary": case "image": case "timestamp": case "rowversion": case "blob":
                return Of(K.Bin, A(0, 8000), max: max || name == "image" || name == "blob" || A(0, 1) > 8000);
            case "nvarchar": case "varchar": case "char": case "nchar": case "sysname": case "character":
                // varchar, char and character come back as Unicode nvarchar here, whereas SQL
                // Server sends non-Unicode columns as single-byte varchar or char with their own
                // collation.
                return max || A(0, 1) > 4000 ? NVarMax : Of(K.Str, A(0, name == "sysname" ? 128 : 4000));
            case "text": case "ntext": case "xml": case "clob": return NVarMax;
            // time is sent as a 16-character nvarchar here, whereas SQL Server sends it as its own
            // time type.
            case "time": return Of(K.Str, 16);
            default: return null;
        }
    }
    public int Rank => K switch { K.Float => 6, K.Money => 5, K.Dec => 5, K.Int => Size >= 8 ? 4 : 3, K.Bit => 2, _ => 0 };
}

/// <summary>A result column.</summary>
sealed class Col
{
    public string Name; public SqlT Type; public bool Key, Hidden, Identity, Updatable, NotNull; public int TableNum; public string BaseColumn, BaseTable;
}

/// <summary>Converting stored SQLite values to CLR values of a SQL Server type.</summary>
static class Conv
{
    public static readonly string[] DateFormats = {
        "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss",
        "yyyyMMdd", "yyyyMMdd HH:mm:ss", "M/d/yyyy", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "M/d/yyyy H:mm", "M-d-yyyy", "M-d-yyyy H:mm:ss", "M-d-yyyy H:mm",
        "M/d/yyyy H:mm:ss.FFF", "M-d-yyyy H:mm:ss.FFF", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "MMM d yyyy", "MMM d yyyy h:mmtt", "d MMM yyyy", "yyyy-MM-dd HH:mm:ss.FFFFFFFzzz" };
    static readonly System.Globalization.CultureInfo Inv = System.Globalization.CultureInfo.InvariantCulture;

    public static bool TryDate(string s, out DateTime d)
    {
        s = s.Trim();
        if (DateTime.TryParseExact(s, DateFormats, Inv, System.Globalization.DateTimeStyles.AllowWhiteSpaces, out d)) return true;
        return DateTime.TryParse(s, Inv, System.Globalization.DateTimeStyles.None, out d);
    }
    public static DateTime ToDate(object v) => v switch
    {
        DateTime d => d,
        string s => TryDate(s, out var d) ? d : throw new FormatException("Conversion failed when converting date and/or time from character string."),
        long l => new DateTime(1900, 1, 1).AddDays(l),
        double f => new DateTime(1900, 1, 1).AddDays(f),
        _ => throw new FormatException("bad date")
    };
    public static string DateText(DateTime d) => d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);

    public static decimal ToDec(object v) => v switch
    {
        long l => l, double f => (decimal)f, decimal m => m, bool b => b ? 1 : 0,
        string s => decimal.Parse(s.Trim(), System.Globalization.NumberStyles.Float, Inv),
        _ => Convert.ToDecimal(v, Inv)
    };
    public static string ToStr(object v) => v switch
    {
        string s => s, double f => f.ToString("R", Inv), decimal m => m.ToString(Inv), DateTime d => DateText(d), byte[] b => Encoding.UTF8.GetString(b),
        bool b => b ? "1" : "0", _ => Convert.ToString(v, Inv)
    };

    public static object To(SqlT t, object v) => t.K switch
    {
        K.Int => v is string s ? (long)decimal.Parse(s.Trim(), System.Globalization.NumberStyles.Float, Inv) : v is double f ? (long)Math.Truncate(f) : Convert.ToInt64(v, Inv),
        K.Bit => v is string s ? (s.Trim() == "1" || s.Trim().Equals("true", StringComparison.OrdinalIgnoreCase)) : Convert.ToDouble(v, Inv) != 0,
        K.Dec or K.Money => ToDec(v),
        K.Float => v is string s ? double.Parse(s, Inv) : Convert.ToDouble(v, Inv),
        K.DateTime => ToDate(v),
        K.Guid => v is byte[] b && b.Length == 16 ? new Guid(b) : v is Guid g ? g : Guid.Parse(ToStr(v)),
        K.Bin => v is byte[] b ? b : Encoding.UTF8.GetBytes(ToStr(v)),
        _ => ToStr(v)
    };
}

/// <summary>Reads the payload of a client message.</summary>
sealed class TdsIn
{
    public readonly byte[] D; public int P;
    public TdsIn(byte[] d, int p = 0) { D = d; P = p; }
    public bool More => P < D.Length;
    public byte B() => D[P++];
    public int U16() { int v = D[P] | D[P + 1] << 8; P += 2; return v; }
    public int I32() { int v = BitConverter.ToInt32(D, P); P += 4; return v; }
    public long I64() { long v = BitConverter.ToInt64(D, P); P += 8; return v; }
    public byte[] Bytes(int n) { var b = new byte[n]; Array.Copy(D, P, b, 0, n); P += n; return b; }
    public string Uni(int chars) { var s = Encoding.Unicode.GetString(D, P, chars * 2); P += chars * 2; return s; }
    public string BVar() => Uni(B());
    public string UsVar() => Uni(U16());
    public void SkipAllHeaders() { if (D.Length >= 4) { int n = BitConverter.ToInt32(D, P); if (n >= 4 && n <= D.Length) P += n; } }

    byte[] Plp()
    {
        long total = I64(); if (total == -1) return null;
        var ms = new MemoryStream();
        while (true) { int n = I32(); if (n == 0) break; ms.Write(D, P, n); P += n; }
        return ms.ToArray();
    }

    /// <summary>Reads one RPC parameter's TYPE_INFO and value; returns the value as stored in SQLite (long, double, string, byte[] or null).</summary>
    public object ParamValue(out string typeName)
    {
        byte t = B(); typeName = "";
        switch (t)
        {
            case 0x1F: typeName = "nvarchar"; return null;
            case 0x30: typeName = "tinyint"; return (long)B();
            case 0x32: typeName = "bit"; return (long)B();
            case 0x34: typeName = "smallint"; return (long)(short)U16();
            case 0x38: typeName = "int"; return (long)I32();
            case 0x7F: typeName = "bigint"; return I64();
            case 0x3B: typeName = "real"; { var f = BitConverter.ToSingle(D, P); P += 4; return (double)f; }
            case 0x3E: typeName = "float"; { var f = BitConverter.ToDouble(D, P); P += 8; return f; }
            // Money, smallmoney and decimal parameters are handed on as double here, so any digits
            // beyond double precision are lost, while SQL Server keeps these values exact.
            case 0x3C: typeName = "money"; { long hi = I32(); long lo = (uint)I32(); return (double)((decimal)((hi << 32) | lo) / 10000m); }
            case 0x7A: typeName = "smallmoney"; return (double)(I32() / 10000m);
            case 0x3D: typeName = "datetime"; return DateTimeVal(8);
            case 0x3A: typeName = "smalldatetime"; return DateTimeVal(4);
            case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                {
                    B(); int n = B();
                    typeName = t switch { 0x26 => "int", 0x68 => "bit", 0x6D => "float", 0x6E => "money", 0x6F => "datetime", _ => "uniqueidentifier" };
                    if (n == 0) return null;
                    switch (t)
                    {
                        case 0x26: var v = n == 1 ? B() : n == 2 ? (short)U16() : n == 4 ? I32() : I64(); if (n == 8) typeName = "bigint"; return (long)v;
                        case 0x68: return (long)B();
                        case 0x6D: if (n == 4) { var f = BitConverter.ToSingle(D, P); P += 4; return (double)f; } else { var f = BitConverter.ToDouble(D, P); P += 8; return f; }
                        case 0x6E: if (n == 4) return (double)(I32() / 10000m); else { long hi = I32(); long lo = (uint)I32(); return (double)((decimal)((hi << 32) | lo) / 10000m); }
                        case 0x6F: return DateTimeVal(n);
                        default: return new Guid(Bytes(16)).ToString().ToUpperInvariant();
                    }
                }
            case 0x6A: case 0x6C:
                {
                    typeName = "decimal"; B(); byte prec = B(); byte scale = B(); int n = B();
                    if (n == 0) return null;
                    int sign = B(); var mag = new BigInteger(Bytes(n - 1), true, false);
                    var d = (decimal)mag; for (int i = 0; i < scale; i++) d /= 10;
                    return (double)(sign == 0 ? -d : d);
                }
            case 0x28: { typeName = "date"; int n = B(); if (n == 0) return null; return Conv.DateText(Date3()); }
            case 0x29: { typeName = "time"; B(); int n = B(); if (n == 0) return null; var tm = Time(n); return new TimeSpan(tm).ToString(@"hh\:mm\:ss\.fffffff"); }
            case 0x2A: case 0x2B:
                {
                    typeName = "datetime2"; byte scale = B(); int n = B(); if (n == 0) return null;
                    int tl = n - 3 - (t == 0x2B ? 2 : 0); long ticks = Time(tl, scale); var d = Date3().AddTicks(ticks);
                    if (t == 0x2B) { short off = (short)U16(); d = d.AddMinutes(off); }
                    return Conv.DateText(d);
                }
            case 0xA5: case 0xAD: case 0xA7: case 0xAF: case 0xE7: case 0xEF:
                {
                    int max = U16(); bool chars = t != 0xA5 && t != 0xAD; if (chars) P += 5;
                    typeName = t switch { 0xA5 => "varbinary", 0xAD => "binary", 0xA7 => "varchar", 0xAF => "char", 0xE7 => "nvarchar", _ => "nchar" };
                    byte[] data;
                    if (max == 0xFFFF) data = Plp(); else { int n = U16(); data = n == 0xFFFF ? null : Bytes(n); }
                    if (data == null) return null;
                    if (!chars) return data;
                    return t == 0xE7 || t == 0xEF ? Encoding.Unicode.GetString(data) : Encoding.Latin1.GetString(data);
                }
            case 0x23: case 0x63: case 0x22:
                {
                    I32(); if (t != 0x22) P += 5;
                    typeName = t == 0x63 ? "ntext" : t == 0x23 ? "text" : "image";
                    int n = I32(); if (n == -1) return null; var data = Bytes(n);
                    return t == 0x63 ? Encoding.Unicode.GetString(data) : t == 0x23 ? Encoding.Latin1.GetString(data) : data;
                }
            default: throw new NotSupportedException($"parameter type 0x{t:X2}");
        }
    }
    object DateTimeVal(int n)
    {
        var b = new DateTime(1900, 1, 1);
        if (n == 4) { int days = U16(); int mins = U16(); return Conv.DateText(b.AddDays(days).AddMinutes(mins)); }
        int d = I32(); uint ticks = (uint)I32();
        return Conv.DateText(b.AddDays(d).AddMilliseconds(Math.Round(ticks * 10 / 3.0)));
    }
    DateTime Date3() { int d = D[P] | D[P + 1] << 8 | D[P + 2] << 16; P += 3; return new DateTime(1, 1, 1).AddDays(d); }
    long Time(int n, int scale = 7)
    {
        long v = 0; for (int i = 0; i < n; i++) v |= (long)D[P + i] << (8 * i); P += n;
        for (int i = scale; i < 7; i++) v *= 10; return v;
    }
}
