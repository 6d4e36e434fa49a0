// Stands in for SQL Server: the T-SQL built-in functions, registered as SQLite functions (tsql_*)
// on every connection, and the case-insensitive collation TSQL (trailing spaces ignored).
using System.Collections.Concurrent;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

public static class Funcs
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    public static readonly HashSet<string> Known = new(StringComparer.OrdinalIgnoreCase)
    {
        "UPPER","LOWER","LTRIM","RTRIM","TRIM","LEN","DATALENGTH","SUBSTRING","CHARINDEX","PATINDEX","REPLACE","STUFF","REVERSE","REPLICATE","SPACE","STR",
        "CHAR","NCHAR","ASCII","UNICODE","ISNUMERIC","ISDATE","ABS","CEILING","FLOOR","ROUND","POWER","SQRT","SIGN","RAND","PI","LOG","EXP","SQUARE",
        "OBJECT_ID","OBJECT_NAME","OBJECTPROPERTY","SERVERPROPERTY","DATABASEPROPERTYEX","DATABASEPROPERTY","FULLTEXTSERVICEPROPERTY","FULLTEXTCATALOGPROPERTY",
        "COL_LENGTH","IS_SRVROLEMEMBER","IS_MEMBER","HAS_DBACCESS","QUOTENAME","EOMONTH","DATEFROMPARTS","FORMAT","FILE_ID","FILE_NAME","COL_NAME","TYPE_NAME"
    };

    public static int CompareTsql(string a, string b)
        => string.Compare(a?.TrimEnd(' '), b?.TrimEnd(' '), Inv, CompareOptions.IgnoreCase | CompareOptions.IgnoreKanaType | CompareOptions.IgnoreWidth);

    static object N(object o) => o is DBNull ? null : o;

    static Exception Wrap(Exception e) => e is SqlErr se ? new Exception($"#ERR#{se.Number}#{se.Class}#{se.Message}") : e;

    static void F0(SqliteConnection c, string name, Func<object> f) => c.CreateFunction(name, () => { try { return f(); } catch (Exception e) { throw Wrap(e); } }, false);
    static void F1(SqliteConnection c, string name, Func<object, object> f) => c.CreateFunction<object, object>(name, a => { try { return f(N(a)); } catch (Exception e) { throw Wrap(e); } }, false);
    static void F2(SqliteConnection c, string name, Func<object, object, object> f) => c.CreateFunction<object, object, object>(name, (a, b) => { try { return f(N(a), N(b)); } catch (Exception e) { throw Wrap(e); } }, false);
    static void F3(SqliteConnection c, string name, Func<object, object, object, object> f) => c.CreateFunction<object, object, object, object>(name, (a, b, d) => { try { return f(N(a), N(b), N(d)); } catch (Exception e) { throw Wrap(e); } }, false);
    static void FV(SqliteConnection c, string name, Func<object[], object> f) => c.CreateFunction<object>(name, args => { try { return f(args.Select(N).ToArray()); } catch (Exception e) { throw Wrap(e); } }, false);

    static string S(object o) => Conv.Str(o);
    static long L(object o) => Conv.ToLong(o) ?? 0;

    public static void Register(SqliteConnection c, Session s)
    {
        c.CreateCollation("TSQL", (a, b) => CompareTsql(a, b));
        F2(c, "tsql_add", Add);
        F2(c, "tsql_div", (a, b) =>
        {
            if (a == null || b == null) return null;
            if (a is long x && b is long y) { if (y == 0) throw new SqlErr(8134, "Divide by zero error encountered.", 16); return x / y; }
            var d = Conv.ToDouble(b).Value; if (d == 0) throw new SqlErr(8134, "Divide by zero error encountered.", 16);
            return Conv.ToDouble(a).Value / d;
        });
        F2(c, "tsql_xor", (a, b) => a == null || b == null ? null : L(a) ^ L(b));
        F1(c, "tsql_num", a => a is string str ? (long.TryParse(str.Trim(), NumberStyles.Integer, Inv, out var l) ? l : (object)Conv.ToDouble(str)) : a);
        F1(c, "tsql_str", a => S(a));
        F3(c, "tsql_convert", (t, v, st) => Conv.To(TypeInfo.Parse(S(t)), v, (int)L(st ?? -1L)));
        F3(c, "tsql_tryconvert", (t, v, st) => { try { return Conv.To(TypeInfo.Parse(S(t)), v, (int)L(st ?? -1L)); } catch (SqlErr) { return null; } });
        F2(c, "tsql_like", (a, p) => a == null || p == null ? null : (Like(S(a), S(p), null) ? 1L : 0L));
        F3(c, "tsql_like", (a, p, e) => a == null || p == null ? null : (Like(S(a), S(p), S(e)) ? 1L : 0L));
        F2(c, "tsql_fulltext", (a, t) =>
        {
            if (a == null || t == null) return 0L;
            var words = Regex.Split(S(t).Replace("\"", " ").Replace("*", " "), @"\s+(?:AND|OR|NEAR)\s+|\s+", RegexOptions.IgnoreCase).Where(w => w.Length > 0);
            return words.Any(w => S(a).Contains(w, StringComparison.OrdinalIgnoreCase)) ? 1L : 0L;
        });
        F0(c, "tsql_getdate", () => Conv.DateStr(DateTime.Now));
        F0(c, "tsql_getutcdate", () => Conv.DateStr(DateTime.UtcNow));
        F0(c, "tsql_newid", () => Guid.NewGuid().ToString("D").ToUpperInvariant());
        F3(c, "tsql_dateadd", (p, n, d) => d == null || n == null ? null : Conv.DateStr(DateAdd(S(p), (long)Conv.ToDouble(n).Value, Conv.ToDate(d))));
        F3(c, "tsql_datediff", (p, a, b) => a == null || b == null ? null : DateDiff(S(p), Conv.ToDate(a), Conv.ToDate(b)));
        F3(c, "tsql_datediff_big", (p, a, b) => a == null || b == null ? null : DateDiff(S(p), Conv.ToDate(a), Conv.ToDate(b)));
        F2(c, "tsql_datepart", (p, d) => d == null ? null : DatePart(S(p), Conv.ToDate(d)));
        F2(c, "tsql_datename", (p, d) =>
        {
            if (d == null) return null; var dt = Conv.ToDate(d); string pp = S(p).ToLowerInvariant();
            return pp is "month" or "mm" or "m" ? dt.ToString("MMMM", Inv) : pp is "weekday" or "dw" ? dt.ToString("dddd", Inv) : Conv.Str(DatePart(pp, dt));
        });
        F1(c, "tsql_upper", a => a == null ? null : S(a).ToUpper(Inv));
        F1(c, "tsql_lower", a => a == null ? null : S(a).ToLower(Inv));
        F1(c, "tsql_ltrim", a => a == null ? null : S(a).TrimStart(' '));
        F1(c, "tsql_rtrim", a => a == null ? null : S(a).TrimEnd(' '));
        F1(c, "tsql_trim", a => a == null ? null : S(a).Trim(' '));
        F1(c, "tsql_len", a => a == null ? null : (long)S(a).TrimEnd(' ').Length);
        F1(c, "tsql_datalength", a => a == null ? null : a is byte[] b ? b.Length : a is string str ? str.Length * 2L : 8L);
        F3(c, "tsql_substring", (a, st, ln) =>
        {
            if (a == null || st == null || ln == null) return null;
            long start = L(st), len = L(ln);
            if (len < 0) throw new SqlErr(537, "Invalid length parameter passed to the LEFT or SUBSTRING function.", 16);
            long end = start + len; if (start < 1) start = 1;
            if (a is byte[] bytes) { if (start > bytes.Length || end <= start) return Array.Empty<byte>(); return bytes[(int)(start - 1)..(int)Math.Min(bytes.Length, end - 1)]; }
            string str = S(a); if (start > str.Length || end <= start) return "";
            return str.Substring((int)start - 1, (int)(Math.Min(str.Length + 1, end) - start));
        });
        F2(c, "tsql_charindex", (f, a) => CharIndex(f, a, null));
        F3(c, "tsql_charindex", CharIndex);
        F2(c, "tsql_patindex", (p, a) =>
        {
            if (p == null || a == null) return null;
            // '%core%' finds core anywhere; without a leading/trailing % the core is tied to that end
            string pat = S(p); bool lead = pat.StartsWith("%"), trail = pat.EndsWith("%") && pat.Length > 1;
            string core = pat.Substring(lead ? 1 : 0, pat.Length - (lead ? 1 : 0) - (trail ? 1 : 0));
            var rx = LikeRegex(core, null, false);
            var body = rx.ToString();
            var full = new Regex((lead ? "" : "^") + body + (trail ? "" : @"\s*$"), rx.Options);
            var m = full.Match(S(a));
            return m.Success ? m.Index + 1L : 0L;
        });
        F3(c, "tsql_replace", (a, f, r) => a == null || f == null || r == null ? null : (S(f).Length == 0 ? S(a) : Regex.Replace(S(a), Regex.Escape(S(f)), S(r).Replace("$", "$$"), RegexOptions.IgnoreCase)));
        FV(c, "tsql_stuff", a =>
        {
            if (a[0] == null || a[1] == null || a[2] == null) return null;
            string str = S(a[0]); int st = (int)L(a[1]), ln = (int)L(a[2]);
            if (st < 1 || st > str.Length || ln < 0) return null;
            return str[..(st - 1)] + (S(a[3]) ?? "") + str[Math.Min(str.Length, st - 1 + ln)..];
        });
        F2(c, "tsql_left", (a, n) => a == null || n == null ? null : S(a)[..(int)Math.Min(Math.Max(0, L(n)), S(a).Length)]);
        F2(c, "tsql_right", (a, n) => { if (a == null || n == null) return null; var str = S(a); int k = (int)Math.Min(Math.Max(0, L(n)), str.Length); return str[(str.Length - k)..]; });
        F1(c, "tsql_reverse", a => a == null ? null : new string(S(a).Reverse().ToArray()));
        F2(c, "tsql_replicate", (a, n) => a == null || n == null ? null : string.Concat(Enumerable.Repeat(S(a), (int)Math.Max(0, L(n)))));
        F1(c, "tsql_space", n => n == null ? null : new string(' ', (int)Math.Max(0, L(n))));
        FV(c, "tsql_str", a =>
        {
            if (a.Length == 1) return S(a[0]);
            if (a[0] == null) return null; int len = a.Length > 1 ? (int)L(a[1]) : 10, dec = a.Length > 2 ? (int)L(a[2]) : 0;
            return Math.Round(Conv.ToDouble(a[0]).Value, dec, MidpointRounding.AwayFromZero).ToString("F" + dec, Inv).PadLeft(len);
        });
        F1(c, "tsql_char", a => a == null ? null : ((char)L(a)).ToString());
        F1(c, "tsql_nchar", a => a == null ? null : ((char)L(a)).ToString());
        F1(c, "tsql_ascii", a => a == null || S(a).Length == 0 ? null : (long)S(a)[0]);
        F1(c, "tsql_unicode", a => a == null || S(a).Length == 0 ? null : (long)S(a)[0]);
        F1(c, "tsql_isnumeric", a => Conv.IsNumericText(a) ? 1L : 0L);
        F1(c, "tsql_isdate", a =>
        {
            if (a == null) return 0L; var str = S(a).Trim();
            if (str.Length == 0 || Regex.IsMatch(str, @"^\d{1,3}$")) return 0L;
            var d = Conv.ParseDate(str); return d != null && d.Value.Year >= 1753 ? 1L : 0L;
        });
        F1(c, "tsql_abs", a => a == null ? null : a is long l ? Math.Abs(l) : Math.Abs(Conv.ToDouble(a).Value));
        F1(c, "tsql_ceiling", a => a == null ? null : a is long ? a : Math.Ceiling(Conv.ToDouble(a).Value));
        F1(c, "tsql_floor", a => a == null ? null : a is long ? a : Math.Floor(Conv.ToDouble(a).Value));
        FV(c, "tsql_round", a => a[0] == null ? null : a[0] is long l && (a.Length < 2 || L(a[1]) >= 0) ? l : Math.Round(Conv.ToDouble(a[0]).Value * Math.Pow(10, L(a[1]))) / Math.Pow(10, L(a[1])));
        F2(c, "tsql_power", (a, b) => a == null || b == null ? null : a is long x && b is long y && y >= 0 ? (long)Math.Pow(x, y) : Math.Pow(Conv.ToDouble(a).Value, Conv.ToDouble(b).Value));
        F1(c, "tsql_sqrt", a => a == null ? null : Math.Sqrt(Conv.ToDouble(a).Value));
        F1(c, "tsql_square", a => a == null ? null : Math.Pow(Conv.ToDouble(a).Value, 2));
        F1(c, "tsql_sign", a => a == null ? null : (long)Math.Sign(Conv.ToDouble(a).Value));
        F1(c, "tsql_log", a => a == null ? null : Math.Log(Conv.ToDouble(a).Value));
        F1(c, "tsql_exp", a => a == null ? null : Math.Exp(Conv.ToDouble(a).Value));
        F0(c, "tsql_pi", () => Math.PI);
        FV(c, "tsql_rand", a => a.Length > 0 && a[0] != null ? new Random((int)L(a[0])).NextDouble() : Random.Shared.NextDouble());
        FV(c, "tsql_quotename", a => a[0] == null ? null : (a.Length > 1 && S(a[1]) == "'" ? "'" + S(a[0]).Replace("'", "''") + "'" : "[" + S(a[0]).Replace("]", "]]") + "]"));
        FV(c, "tsql_eomonth", a => { var d = Conv.ToDate(a[0]); if (a.Length > 1) d = d.AddMonths((int)L(a[1])); return Conv.DateStr(new DateTime(d.Year, d.Month, DateTime.DaysInMonth(d.Year, d.Month))); });
        F3(c, "tsql_datefromparts", (y, m, d) => y == null || m == null || d == null ? null : Conv.DateStr(new DateTime((int)L(y), (int)L(m), (int)L(d))));
        FV(c, "tsql_format", a => a[0] == null ? null : a[0] is string ds && Conv.ParseDate(ds) is DateTime dt ? dt.ToString(S(a[1]), Inv) : Conv.ToDouble(a[0]).Value.ToString(S(a[1]), Inv));
        FV(c, "tsql_choose", a => { var i = L(a[0]); return i >= 1 && i < a.Length ? a[i] : null; });
        // variables, user functions and catalog functions
        F1(c, "tsql_getvar", n => s.CurFrame.Get(S(n))?.Value);
        F2(c, "tsql_setvar", (n, v) => { var var = s.CurFrame.Get(S(n)); var.Value = Conv.To(var.Type, v); return var.Value; });
        FV(c, "tsql_udf", a => s.CallFunction(S(a[0]), a.Skip(1).ToList()));
        FV(c, "tsql_object_id", a => a[0] == null ? null : s.ObjectId(S(a[0])));
        FV(c, "tsql_object_name", a => a[0] == null ? null : s.ObjectName(L(a[0])));
        F2(c, "tsql_objectproperty", (id, p) => id == null || p == null ? null : s.ObjectProperty(L(id), S(p)));
        F1(c, "tsql_serverproperty", p => p == null ? null : Server.Property(S(p), s));
        F2(c, "tsql_databasepropertyex", (d, p) => d == null || p == null ? null : Server.DatabaseProperty(S(d), S(p)));
        F2(c, "tsql_databaseproperty", (d, p) => d == null || p == null ? null : Server.DatabaseProperty(S(d), S(p)));
        F1(c, "tsql_fulltextserviceproperty", p => p == null ? null : Server.FullTextServiceProperty(S(p)));
        F2(c, "tsql_fulltextcatalogproperty", (cat, p) => p == null ? null : S(p).Equals("PopulateStatus", StringComparison.OrdinalIgnoreCase) ? 0L : (object)0L);
        F2(c, "tsql_col_length", (t, col) => t == null || col == null ? null : s.ColLength(S(t), S(col)));
        FV(c, "tsql_is_srvrolemember", a => Server.IsSrvRoleMember(a.Length > 1 && a[1] != null ? S(a[1]) : s.Login, S(a[0])));
        F1(c, "tsql_is_member", r => Server.IsSrvRoleMember(s.Login, "sysadmin") == 1L ? 1L : 0L);
        F1(c, "tsql_has_dbaccess", d => Server.FindDb(S(d)) != null ? 1L : 0L);
        F1(c, "tsql_db_id", d => d == null ? null : Server.FindDb(S(d))?.Id);
        F1(c, "tsql_db_name", d => d == null ? null : Server.DbById(L(d))?.Name);
        F1(c, "tsql_suser_sname", x => x == null ? s.Login : S(x));
        F1(c, "tsql_ident_current", t => t == null ? null : s.IdentCurrent(S(t)));
        F1(c, "tsql_file_id", n => n == null ? null : Server.FindDb(s.Db)?.Files.FindIndex(f => f.Name.Equals(S(n), StringComparison.OrdinalIgnoreCase)) + 1L);
        F1(c, "tsql_file_name", n => n == null ? null : Server.FindDb(s.Db)?.Files.ElementAtOrDefault((int)L(n) - 1)?.Name);
        F2(c, "tsql_col_name", (t, n) => null);
        F1(c, "tsql_type_name", n => null);
    }

    static object Add(object a, object b)
    {
        if (a == null || b == null) return null;
        if (a is byte[] x && b is byte[] y) return x.Concat(y).ToArray();
        if (a is string sa && b is string sb) return sa + sb;
        if (a is long la && b is long lb) return la + lb;
        if (a is string s1 && Conv.ToDouble(s1) is double d1 && b is long l2 && d1 == Math.Floor(d1)) return (long)d1 + l2;
        if (b is string s2 && Conv.ToDouble(s2) is double d2 && a is long l1 && d2 == Math.Floor(d2)) return l1 + (long)d2;
        return Conv.ToDouble(a).Value + Conv.ToDouble(b).Value;
    }

    static object CharIndex(object f, object a, object start)
    {
        if (f == null || a == null) return null;
        string hay = S(a), needle = S(f);
        int st = start == null ? 0 : Math.Max(0, (int)L(start) - 1);
        if (needle.Length == 0) return 0L;
        if (st >= hay.Length) return 0L;
        return (long)hay.IndexOf(needle, st, StringComparison.OrdinalIgnoreCase) + 1;
    }

    static readonly ConcurrentDictionary<string, Regex> likeCache = new();
    public static bool Like(string s, string p, string esc) => LikeRegex(p, esc, true).IsMatch(s);

    static Regex LikeRegex(string p, string esc, bool anchored)
    {
        return likeCache.GetOrAdd((anchored ? "A" : "U") + (esc ?? "") + "\u0001" + p, _ =>
        {
            var sb = new StringBuilder(anchored ? "^" : "");
            char? e = string.IsNullOrEmpty(esc) ? null : esc[0];
            for (int i = 0; i < p.Length; i++)
            {
                char ch = p[i];
                if (e != null && ch == e && i + 1 < p.Length) { sb.Append(Regex.Escape(p[++i].ToString())); continue; }
                switch (ch)
                {
                    case '%': sb.Append(".*"); break;
                    case '_': sb.Append('.'); break;
                    case '[':
                        {
                            int j = p.IndexOf(']', i + 1);
                            if (j < 0) { sb.Append("\\["); break; }
                            string cls = p.Substring(i + 1, j - i - 1);
                            if (cls.StartsWith("^")) sb.Append("[^" + cls[1..].Replace("\\", "\\\\") + "]");
                            else sb.Append("[" + cls.Replace("\\", "\\\\") + "]");
                            i = j; break;
                        }
                    default: sb.Append(Regex.Escape(ch.ToString())); break;
                }
            }
            if (anchored) sb.Append(@"\s*$");
            return new Regex(sb.ToString(), RegexOptions.IgnoreCase | RegexOptions.Singleline | RegexOptions.CultureInvariant);
        });
    }

    static string Part(string p) => p.ToLowerInvariant() switch
    {
        "year" or "yy" or "yyyy" => "year", "quarter" or "qq" or "q" => "quarter", "month" or "mm" or "m" => "month",
        "dayofyear" or "dy" or "y" => "dayofyear", "day" or "dd" or "d" => "day", "week" or "wk" or "ww" => "week",
        "weekday" or "dw" or "w" => "weekday", "hour" or "hh" => "hour", "minute" or "mi" or "n" => "minute",
        "second" or "ss" or "s" => "second", "millisecond" or "ms" => "millisecond",
        var x => throw new SqlErr(155, $"'{x}' is not a recognized datepart option.", 15)
    };

    public static DateTime DateAdd(string p, long n, DateTime d) => Part(p) switch
    {
        "year" => d.AddYears((int)n), "quarter" => d.AddMonths((int)n * 3), "month" => d.AddMonths((int)n),
        "dayofyear" or "day" or "weekday" => d.AddDays(n), "week" => d.AddDays(7 * n), "hour" => d.AddHours(n),
        "minute" => d.AddMinutes(n), "second" => d.AddSeconds(n), _ => d.AddMilliseconds(n)
    };

    public static object DateDiff(string p, DateTime a, DateTime b)
    {
        long r = Part(p) switch
        {
            "year" => b.Year - a.Year,
            "quarter" => (b.Year - a.Year) * 4 + (b.Month - 1) / 3 - (a.Month - 1) / 3,
            "month" => (b.Year - a.Year) * 12 + b.Month - a.Month,
            "dayofyear" or "day" or "weekday" => (long)(b.Date - a.Date).TotalDays,
            "week" => (long)((b.Date.AddDays(-(int)b.DayOfWeek) - a.Date.AddDays(-(int)a.DayOfWeek)).TotalDays / 7),
            "hour" => (long)(Trunc(b, TimeSpan.TicksPerHour) - Trunc(a, TimeSpan.TicksPerHour)) / TimeSpan.TicksPerHour,
            "minute" => (long)(Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute)) / TimeSpan.TicksPerMinute,
            "second" => (long)(Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond)) / TimeSpan.TicksPerSecond,
            _ => (long)(b - a).TotalMilliseconds
        };
        return r;
    }
    static long Trunc(DateTime d, long unit) => d.Ticks - d.Ticks % unit;

    public static object DatePart(string p, DateTime d) => Part(p) switch
    {
        "year" => (long)d.Year, "quarter" => (long)((d.Month - 1) / 3 + 1), "month" => (long)d.Month, "dayofyear" => (long)d.DayOfYear,
        "day" => (long)d.Day, "week" => (long)((d.DayOfYear + (int)new DateTime(d.Year, 1, 1).DayOfWeek - 1) / 7 + 1),
        "weekday" => (long)d.DayOfWeek + 1, "hour" => (long)d.Hour, "minute" => (long)d.Minute, "second" => (long)d.Second, _ => (long)d.Millisecond
    };
}
