// T-SQL built-in functions, registered on each SQLite connection.
using System.Globalization;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

static class Functions
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    static bool Nul(object v) => v == null || v is DBNull;
    static object N(object v) => v ?? DBNull.Value;

    public static void Register(SqliteConnection c)
    {
        c.CreateFunction("__now", () => Conv.DateText(DateTime.Now), false);
        c.CreateFunction("__utcnow", () => Conv.DateText(DateTime.UtcNow), false);
        c.CreateFunction("__newid", () => Guid.NewGuid().ToString().ToUpperInvariant(), false);
        c.CreateFunction("__len", (object s) => Nul(s) ? DBNull.Value : (object)(long)Conv.ToStr(s).TrimEnd(' ').Length);
        c.CreateFunction("__charindex", (object f, object s) => CharIndex(f, s, 1L));
        c.CreateFunction("__charindex", (object f, object s, object st) => CharIndex(f, s, st));
        // A negative length gives an empty string here, while SQL Server's LEFT raises an invalid
        // length error. __right on the next line clamps the same way, where SQL Server's RIGHT
        // also raises.
        c.CreateFunction("__left", (object s, object n) => Nul(s) || Nul(n) ? DBNull.Value : (object)Left(Conv.ToStr(s), (int)Convert.ToInt64(n)));
        c.CreateFunction<object, object, object>("__right", (object s, object n) => { if (Nul(s) || Nul(n)) return DBNull.Value; var t = Conv.ToStr(s); int k = Math.Max(0, Math.Min(t.Length, (int)Convert.ToInt64(n))); return t[^k..]; });
        c.CreateFunction("__dateadd", (object p, object n, object d) => Nul(n) || Nul(d) ? DBNull.Value : (object)Conv.DateText(DateAdd((string)p, Convert.ToDouble(n), Conv.ToDate(d))));
        c.CreateFunction("__datediff", (object p, object a, object b) => Nul(a) || Nul(b) ? DBNull.Value : (object)DateDiff((string)p, Conv.ToDate(a), Conv.ToDate(b)));
        c.CreateFunction("__datepart", (object p, object d) => Nul(d) ? DBNull.Value : (object)DatePart((string)p, Conv.ToDate(d)));
        c.CreateFunction("__datename", (object p, object d) => Nul(d) ? DBNull.Value : (object)DateName((string)p, Conv.ToDate(d)));
        c.CreateFunction("__year", (object d) => Nul(d) ? DBNull.Value : (object)(long)Conv.ToDate(d).Year);
        c.CreateFunction("__month", (object d) => Nul(d) ? DBNull.Value : (object)(long)Conv.ToDate(d).Month);
        c.CreateFunction("__day", (object d) => Nul(d) ? DBNull.Value : (object)(long)Conv.ToDate(d).Day);
        c.CreateFunction("__round", (object x, object n) => Round(x, n, 0L));
        c.CreateFunction("__round", (object x, object n, object f) => Round(x, n, f));
        c.CreateFunction("__floor", (object x) => Nul(x) ? DBNull.Value : x is long ? x : Math.Floor(Convert.ToDouble(x, Inv)));
        c.CreateFunction("__ceiling", (object x) => Nul(x) ? DBNull.Value : x is long ? x : Math.Ceiling(Convert.ToDouble(x, Inv)));
        c.CreateFunction("__power", (object x, object y) => Nul(x) || Nul(y) ? DBNull.Value : (object)Math.Pow(Convert.ToDouble(x, Inv), Convert.ToDouble(y, Inv)));
        // A negative argument yields NaN from Math.Sqrt here, whereas SQL Server's SQRT raises an
        // invalid floating point operation error.
        c.CreateFunction("__sqrt", (object x) => Nul(x) ? DBNull.Value : (object)Math.Sqrt(Convert.ToDouble(x, Inv)));
        c.CreateFunction("__square", (object x) => Nul(x) ? DBNull.Value : (object)Math.Pow(Convert.ToDouble(x, Inv), 2));
        c.CreateFunction("__reverse", (object s) => Nul(s) ? DBNull.Value : (object)new string(Conv.ToStr(s).Reverse().ToArray()));
        c.CreateFunction("__concat", (object[] a) => string.Concat(a.Where(x => !Nul(x)).Select(Conv.ToStr)));
        c.CreateFunction("__todt", (object v) => v is string s0 ? (Conv.TryDate(s0, out var d0) ? Conv.DateText(d0) : s0) : v is long or double ? Conv.DateText(Conv.ToDate(v)) : v);
        c.CreateFunction("__cast", (object v, object t) => Cast(v, (string)t, null));
        c.CreateFunction("__convert", (object t, object v) => Cast(v, (string)t, null));
        c.CreateFunction("__convert", (object t, object v, object s) => Cast(v, (string)t, s));
    }

    static object CharIndex(object f, object s, object st)
    {
        if (Nul(f) || Nul(s)) return DBNull.Value;
        var t = Conv.ToStr(s); int start = Math.Max(0, (int)Convert.ToInt64(st) - 1);
        if (start > t.Length) return 0L;
        return (long)(t.IndexOf(Conv.ToStr(f), start, StringComparison.OrdinalIgnoreCase) + 1);
    }
    static string Left(string s, int n) => s[..Math.Max(0, Math.Min(s.Length, n))];

    static object Round(object x, object n, object f)
    {
        if (Nul(x) || Nul(n)) return DBNull.Value;
        int digits = (int)Convert.ToInt64(n); bool trunc = !Nul(f) && Convert.ToInt64(f) != 0;
        decimal v = Conv.ToDec(x), scale = 1;
        for (int i = 0; i < Math.Abs(digits); i++) scale *= 10;
        decimal r = digits >= 0 ? (trunc ? Math.Truncate(v * scale) / scale : Math.Round(v, digits, MidpointRounding.AwayFromZero))
                                : (trunc ? Math.Truncate(v / scale) * scale : Math.Round(v / scale, MidpointRounding.AwayFromZero) * scale);
        return x is long ? (object)(long)r : (double)r;
    }

    static string Part(string p) => p.ToLowerInvariant() switch
    {
        "yy" or "yyyy" or "year" => "year", "qq" or "q" or "quarter" => "quarter", "mm" or "m" or "month" => "month",
        "dy" or "y" or "dayofyear" => "dayofyear", "dd" or "d" or "day" => "day", "wk" or "ww" or "week" => "week", "dw" or "w" or "weekday" => "weekday",
        "hh" or "hour" => "hour", "mi" or "n" or "minute" => "minute", "ss" or "s" or "second" => "second", "ms" or "millisecond" => "millisecond", var x => x
    };

    static DateTime DateAdd(string p, double n, DateTime d) => Part(p) switch
    {
        "year" => d.AddYears((int)n), "quarter" => d.AddMonths(3 * (int)n), "month" => d.AddMonths((int)n),
        "dayofyear" or "day" or "weekday" => d.AddDays((int)n), "week" => d.AddDays(7 * (int)n), "hour" => d.AddHours((int)n),
        "minute" => d.AddMinutes((int)n), "second" => d.AddSeconds((int)n), "millisecond" => d.AddMilliseconds((int)n),
        _ => throw new SqlError(155, $"'{p}' is not a recognized dateadd option.", 15)
    };

    static long DateDiff(string p, DateTime a, DateTime b) => Part(p) switch
    {
        "year" => b.Year - a.Year, "quarter" => (b.Year - a.Year) * 4 + (b.Month - 1) / 3 - (a.Month - 1) / 3, "month" => (b.Year - a.Year) * 12 + b.Month - a.Month,
        "dayofyear" or "day" or "weekday" => (long)(b.Date - a.Date).TotalDays,
        "week" => ((long)(b.Date.AddDays(-(int)b.DayOfWeek) - a.Date.AddDays(-(int)a.DayOfWeek)).TotalDays) / 7,
        "hour" => (long)(Trunc(b, TimeSpan.TicksPerHour) - Trunc(a, TimeSpan.TicksPerHour)) / TimeSpan.TicksPerHour,
        "minute" => (long)(Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute)) / TimeSpan.TicksPerMinute,
        "second" => (long)(Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond)) / TimeSpan.TicksPerSecond,
        "millisecond" => (long)(b - a).TotalMilliseconds,
        _ => throw new SqlError(155, $"'{p}' is not a recognized datediff option.", 15)
    };
    static long Trunc(DateTime d, long unit) => d.Ticks / unit * unit;

    static long DatePart(string p, DateTime d) => Part(p) switch
    {
        "year" => d.Year, "quarter" => (d.Month - 1) / 3 + 1, "month" => d.Month, "dayofyear" => d.DayOfYear, "day" => d.Day,
        "week" => CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday), "weekday" => (int)d.DayOfWeek + 1,
        "hour" => d.Hour, "minute" => d.Minute, "second" => d.Second, "millisecond" => d.Millisecond,
        _ => throw new SqlError(155, $"'{p}' is not a recognized datepart option.", 15)
    };
    static string DateName(string p, DateTime d) => Part(p) switch
    {
        "month" => d.ToString("MMMM", Inv), "weekday" => d.DayOfWeek.ToString(), _ => DatePart(p, d).ToString(Inv)
    };

    /// <summary>CAST/CONVERT to a SQL Server type, giving the value as SQLite stores it.</summary>
    public static object Cast(object v, string type, object style)
    {
        if (Nul(v)) return DBNull.Value;
        type = type.Replace(" ", "").ToLowerInvariant();
        var name = type.Split('(')[0]; int len = -1;
        if (type.Contains('(') && int.TryParse(type.Split('(', ',', ')')[1], out var l)) len = l;
        int st = Nul(style) ? -1 : (int)Convert.ToInt64(style);
        switch (name)
        {
            case "int": case "bigint": case "smallint": case "tinyint": case "integer":
                if (v is string s0 && Conv.TryDate(s0, out _) && s0.Contains('-') && s0.Length > 8 && !decimal.TryParse(s0, NumberStyles.Float, Inv, out _)) return (long)(Conv.ToDate(s0) - new DateTime(1900, 1, 1)).TotalDays;
                // Decimal text such as '1.5' is truncated to 1 here, whereas SQL Server fails to
                // convert a varchar holding '1.5' to an integer type.
                return v is double d0 ? (long)Math.Truncate(d0) : (long)Math.Truncate(Conv.ToDec(v));
            // Any non-empty string other than '0' or 'false' becomes 1 in this stub. SQL Server
            // accepts only 'true', 'false' or numeric text for bit and fails to convert any other
            // string.
            case "bit": return v is string s1 ? (s1.Trim().Equals("true", StringComparison.OrdinalIgnoreCase) || s1.Trim() != "0" && s1.Trim() != "" && !s1.Trim().Equals("false", StringComparison.OrdinalIgnoreCase) ? 1L : 0L) : Convert.ToDouble(v, Inv) != 0 ? 1L : 0L;
            case "decimal": case "numeric": case "money": case "smallmoney":
                {
                    var parts = type.Split('(', ',', ')'); int scale = name.Contains("money") ? 4 : parts.Length > 2 && int.TryParse(parts[2], out var sc) ? sc : 0;
                    return (double)Math.Round(Conv.ToDec(v), scale, MidpointRounding.AwayFromZero);
                }
            case "float": case "real": return v is string s2 ? double.Parse(s2, Inv) : Convert.ToDouble(v, Inv);
            case "datetime": case "datetime2": case "smalldatetime": case "datetimeoffset":
                if (v is string s3 && st == 102 && DateTime.TryParseExact(s3, "yyyy.MM.dd", Inv, DateTimeStyles.None, out var d3)) return Conv.DateText(d3);
                if (v is string s5 && (st == 103 || st == 104 || st == 105) && DateTime.TryParseExact(s5, new[] { "dd/MM/yyyy", "dd.MM.yyyy", "dd-MM-yyyy" }, Inv, DateTimeStyles.None, out var d5)) return Conv.DateText(d5);
                return Conv.DateText(Conv.ToDate(v));
            case "date": return Conv.DateText(Conv.ToDate(v).Date);
            case "time": return Conv.ToDate(v).ToString("HH:mm:ss.fffffff", Inv);
            case "uniqueidentifier": return Guid.Parse(Conv.ToStr(v)).ToString().ToUpperInvariant();
            case "varbinary": case "binary": case "image": return v is byte[] ? v : System.Text.Encoding.Unicode.GetBytes(Conv.ToStr(v));
            default:
                {
                    string s;
                    if (v is string sv && st >= 0 && Regex.IsMatch(sv, @"^\d{4}-\d\d-\d\d") && Conv.TryDate(sv, out var dt)) s = DateStyle(dt, st);
                    else if (v is double dv && st < 0) s = dv.ToString("0.############", Inv);
                    else s = Conv.ToStr(v);
                    if (len < 0 && type.IndexOf('(') < 0 && (name == "varchar" || name == "nvarchar" || name == "char" || name == "nchar")) len = 30;
                    if (len > 0 && s.Length > len) s = s[..len];
                    if ((name == "char" || name == "nchar") && len > 0) s = s.PadRight(len);
                    return s;
                }
        }
    }

    static string DateStyle(DateTime d, int st) => st switch
    {
        1 => d.ToString("MM/dd/yy", Inv), 101 => d.ToString("MM/dd/yyyy", Inv), 2 => d.ToString("yy.MM.dd", Inv), 102 => d.ToString("yyyy.MM.dd", Inv),
        3 => d.ToString("dd/MM/yy", Inv), 103 => d.ToString("dd/MM/yyyy", Inv), 104 => d.ToString("dd.MM.yyyy", Inv), 105 => d.ToString("dd-MM-yyyy", Inv),
        108 or 8 => d.ToString("HH:mm:ss", Inv), 10 => d.ToString("MM-dd-yy", Inv), 110 => d.ToString("MM-dd-yyyy", Inv), 111 => d.ToString("yyyy/MM/dd", Inv), 112 => d.ToString("yyyyMMdd", Inv),
        120 or 20 => d.ToString("yyyy-MM-dd HH:mm:ss", Inv), 121 or 21 => d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv), 23 => d.ToString("yyyy-MM-dd", Inv),
        126 or 127 => d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv), _ => d.ToString("MMM d yyyy h:mmtt", Inv)
    };
}
