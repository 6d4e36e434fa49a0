// Stands in for SQL Server: the T-SQL data types and the conversions between them.
// Values inside the engine are SQLite values: long, double, string, byte[] or null.
// datetime/date values are strings "yyyy-MM-dd HH:mm:ss.fff" (so they compare and sort as text),
// uniqueidentifier values are upper-case strings, bit is 0/1, decimal/money are doubles.
using System.Globalization;
using System.Text;

namespace SqlServerStandIn;

public enum SqlT { Int, BigInt, SmallInt, TinyInt, Bit, Float, Real, Decimal, Money, DateTime, Date, Time, NVarChar, VarChar, NChar, Char, Text, NText, VarBinary, Binary, Image, Guid, Xml, Variant }

public sealed class TypeInfo
{
    public SqlT T; public int Len; public byte Prec = 18, Scale;   // Len -1 = max
    public TypeInfo(SqlT t, int len = 0, byte prec = 18, byte scale = 0) { T = t; Len = len; Prec = prec; Scale = scale; }
    public bool IsString => T is SqlT.NVarChar or SqlT.VarChar or SqlT.NChar or SqlT.Char or SqlT.Text or SqlT.NText or SqlT.Xml;
    public bool IsNumeric => T is SqlT.Int or SqlT.BigInt or SqlT.SmallInt or SqlT.TinyInt or SqlT.Bit or SqlT.Float or SqlT.Real or SqlT.Decimal or SqlT.Money;
    public bool IsDate => T is SqlT.DateTime or SqlT.Date;
    public bool IsBinary => T is SqlT.VarBinary or SqlT.Binary or SqlT.Image;
    public static readonly TypeInfo Int = new(SqlT.Int), BigInt = new(SqlT.BigInt), Float = new(SqlT.Float), Bit = new(SqlT.Bit),
        DateTime = new(SqlT.DateTime), NVarCharMax = new(SqlT.NVarChar, -1), NVarChar = new(SqlT.NVarChar, 4000), Guid = new(SqlT.Guid),
        VarBinaryMax = new(SqlT.VarBinary, -1), Date = new(SqlT.Date), Decimal = new(SqlT.Decimal, 0, 38, 10);

    public override string ToString() => T switch
    {
        SqlT.NVarChar or SqlT.VarChar or SqlT.NChar or SqlT.Char or SqlT.VarBinary or SqlT.Binary => $"{T.ToString().ToUpperInvariant()}({Len})",
        SqlT.Decimal => $"DECIMAL({Prec},{Scale})",
        SqlT.Guid => "UNIQUEIDENTIFIER",
        _ => T.ToString().ToUpperInvariant()
    };

    /// <summary>Parses a declared type text such as "NVARCHAR(50)", "decimal(18, 2)", "INT".</summary>
    public static TypeInfo Parse(string decl)
    {
        if (string.IsNullOrWhiteSpace(decl)) return null;
        string s = decl.Trim().ToUpperInvariant().Replace("[", "").Replace("]", "");
        if (s.StartsWith("SYS.")) s = s[4..];
        string name = s, args = null;
        int p = s.IndexOf('(');
        if (p >= 0) { name = s[..p].Trim(); int q = s.IndexOf(')', p); args = s.Substring(p + 1, (q < 0 ? s.Length : q) - p - 1); }
        else { int sp = s.IndexOf(' '); if (sp > 0) name = s[..sp]; }
        int a0 = 0, a1 = 0; bool max = false;
        if (args != null)
        {
            var parts = args.Split(',');
            if (parts[0].Trim() == "MAX") max = true; else int.TryParse(parts[0].Trim(), out a0);
            if (parts.Length > 1) int.TryParse(parts[1].Trim(), out a1);
        }
        int len = max ? -1 : (args == null ? 1 : a0);
        return name switch
        {
            "INT" or "INTEGER" => new TypeInfo(SqlT.Int),
            "BIGINT" => new TypeInfo(SqlT.BigInt),
            "SMALLINT" => new TypeInfo(SqlT.SmallInt),
            "TINYINT" => new TypeInfo(SqlT.TinyInt),
            "BIT" => new TypeInfo(SqlT.Bit),
            "FLOAT" or "DOUBLE" => new TypeInfo(SqlT.Float),
            "REAL" => new TypeInfo(SqlT.Real),
            "DECIMAL" or "NUMERIC" => new TypeInfo(SqlT.Decimal, 0, (byte)(args == null ? 18 : a0), (byte)a1),
            "MONEY" or "SMALLMONEY" => new TypeInfo(SqlT.Money),
            "DATETIME" or "SMALLDATETIME" or "DATETIME2" or "DATETIMEOFFSET" => new TypeInfo(SqlT.DateTime),
            "DATE" => new TypeInfo(SqlT.Date),
            "TIME" => new TypeInfo(SqlT.Time),
            "NVARCHAR" or "SYSNAME" => new TypeInfo(SqlT.NVarChar, name == "SYSNAME" ? 128 : len),
            "VARCHAR" => new TypeInfo(SqlT.VarChar, len),
            "NCHAR" => new TypeInfo(SqlT.NChar, len),
            "CHAR" or "CHARACTER" => new TypeInfo(SqlT.Char, len),
            "TEXT" => new TypeInfo(SqlT.Text, -1),
            "NTEXT" => new TypeInfo(SqlT.NText, -1),
            "XML" => new TypeInfo(SqlT.Xml, -1),
            "VARBINARY" => new TypeInfo(SqlT.VarBinary, len),
            "BINARY" or "TIMESTAMP" or "ROWVERSION" => new TypeInfo(SqlT.Binary, name == "BINARY" ? len : 8),
            "IMAGE" => new TypeInfo(SqlT.Image, -1),
            "UNIQUEIDENTIFIER" => new TypeInfo(SqlT.Guid),
            "SQL_VARIANT" => new TypeInfo(SqlT.Variant),
            _ => null
        };
    }

    /// <summary>The type SQL Server would give a plain value.</summary>
    public static TypeInfo OfValue(object v) => v switch
    {
        null => null,
        long l => l is >= int.MinValue and <= int.MaxValue ? Int : BigInt,
        int => Int,
        double => Float,
        byte[] => VarBinaryMax,
        _ => NVarChar
    };
}

public static class Conv
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    public const string DateFmt = "yyyy-MM-dd HH:mm:ss.fff";
    public static readonly DateTime Base1900 = new(1900, 1, 1);

    public static string DateStr(DateTime d) => d.ToString(DateFmt, Inv);

    public static string Str(object v) => v switch
    {
        null => null,
        string s => s,
        long l => l.ToString(Inv),
        double d => FloatStr(d),
        byte[] b => Encoding.Unicode.GetString(b),
        _ => Convert.ToString(v, Inv)
    };

    static string FloatStr(double d)
    {
        if (d == Math.Floor(d) && Math.Abs(d) < 1e15) return d.ToString("0", Inv);
        return d.ToString("R", Inv);
    }

    public static bool IsNumericValue(object v) => v is long or double or int;

    public static double? ToDouble(object v)
    {
        switch (v)
        {
            case null: return null;
            case long l: return l;
            case double d: return d;
            case string s:
                s = s.Trim();
                if (s.Length == 0) return 0;
                if (double.TryParse(s, NumberStyles.Float, Inv, out var r)) return r;
                throw new SqlErr(8114, $"Error converting data type varchar to numeric.", 16);
            default: return Convert.ToDouble(v, Inv);
        }
    }

    public static long? ToLong(object v, string typeName = "int")
    {
        switch (v)
        {
            case null: return null;
            case long l: return l;
            case double d: return (long)Math.Truncate(d);
            case string s:
                s = s.Trim();
                if (s.Length == 0) return 0;
                if (long.TryParse(s, NumberStyles.Integer, Inv, out var r)) return r;
                if (double.TryParse(s, NumberStyles.Float, Inv, out var dd) && s.Contains('.')) throw new SqlErr(245, $"Conversion failed when converting the varchar value '{s}' to data type {typeName}.", 16);
                throw new SqlErr(245, $"Conversion failed when converting the nvarchar value '{s}' to data type {typeName}.", 16);
            default: return Convert.ToInt64(v, Inv);
        }
    }

    /// <summary>Parses a date the way SQL Server does with us_english (mdy) settings; also the client's other cultures.</summary>
    public static DateTime? ParseDate(string s, int style = 0)
    {
        if (s == null) return null;
        s = s.Trim();
        if (s.Length == 0) return Base1900;
        string[] iso = { "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss",
            "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.FFF", "yyyyMMdd HH:mm", "yyyy-MM-ddTHH:mm", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "yyyy.MM.dd" };
        if (DateTime.TryParseExact(s, iso, Inv, DateTimeStyles.AllowWhiteSpaces, out var d)) return d;
        string[] mdy = { "M/d/yyyy", "M/d/yyyy h:mm:ss tt", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm tt", "M/d/yyyy H:mm", "M/d/yyyy HH:mm:ss.FFF",
            "M-d-yyyy", "M-d-yyyy H:mm:ss", "M-d-yyyy h:mm:ss tt", "M.d.yyyy", "M.d.yyyy H:mm:ss", "M/d/yy", "M-d-yy" };
        string[] dmy = { "d/M/yyyy", "d/M/yyyy H:mm:ss", "d/M/yyyy h:mm:ss tt", "d-M-yyyy", "d-M-yyyy H:mm:ss", "d.M.yyyy", "d.M.yyyy H:mm:ss", "d.M.yyyy HH:mm", "d/M/yy", "d.M.yy" };
        bool dmyFirst = style is 103 or 104 or 105 or 3 or 4 or 5;
        foreach (var set in dmyFirst ? new[] { dmy, mdy } : new[] { mdy, dmy })
            if (DateTime.TryParseExact(s, set, Inv, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
        if (DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
        if (DateTime.TryParse(s, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.AllowWhiteSpaces, out d)) return d;
        return null;
    }

    public static DateTime ToDate(object v)
    {
        switch (v)
        {
            case long l: return Base1900.AddDays(l);
            case double dd: return Base1900.AddDays(dd);
            case string s:
                var d = ParseDate(s);
                if (d == null) throw new SqlErr(241, "Conversion failed when converting date and/or time from character string.", 16);
                return d.Value;
            default: throw new SqlErr(241, "Conversion failed when converting date and/or time from character string.", 16);
        }
    }

    public static string FormatDate(DateTime d, int style)
    {
        string[] mon = { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" };
        string M3 = mon[d.Month - 1];
        string ampm = d.ToString("h:mmtt", Inv);
        return style switch
        {
            1 => d.ToString("MM/dd/yy", Inv), 101 => d.ToString("MM/dd/yyyy", Inv),
            2 => d.ToString("yy.MM.dd", Inv), 102 => d.ToString("yyyy.MM.dd", Inv),
            3 => d.ToString("dd/MM/yy", Inv), 103 => d.ToString("dd/MM/yyyy", Inv),
            4 => d.ToString("dd.MM.yy", Inv), 104 => d.ToString("dd.MM.yyyy", Inv),
            5 => d.ToString("dd-MM-yy", Inv), 105 => d.ToString("dd-MM-yyyy", Inv),
            6 => d.ToString("dd ", Inv) + M3 + d.ToString(" yy", Inv), 106 => d.ToString("dd ", Inv) + M3 + d.ToString(" yyyy", Inv),
            7 => M3 + d.ToString(" dd, yy", Inv), 107 => M3 + d.ToString(" dd, yyyy", Inv),
            8 or 108 => d.ToString("HH:mm:ss", Inv),
            10 => d.ToString("MM-dd-yy", Inv), 110 => d.ToString("MM-dd-yyyy", Inv),
            11 => d.ToString("yy/MM/dd", Inv), 111 => d.ToString("yyyy/MM/dd", Inv),
            12 => d.ToString("yyMMdd", Inv), 112 => d.ToString("yyyyMMdd", Inv),
            13 or 113 => d.ToString("dd ", Inv) + M3 + d.ToString(" yyyy HH:mm:ss:fff", Inv),
            14 or 114 => d.ToString("HH:mm:ss:fff", Inv),
            20 or 120 => d.ToString("yyyy-MM-dd HH:mm:ss", Inv),
            21 or 121 or 25 => d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv),
            126 or 127 => d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv),
            9 or 109 => M3 + " " + d.Day.ToString(Inv).PadLeft(2) + d.ToString(" yyyy h:mm:ss:ffftt", Inv),
            _ => M3 + " " + d.Day.ToString(Inv).PadLeft(2) + " " + d.Year + " " + ampm.PadLeft(7),
        };
    }

    public static bool IsNumericText(object v)
    {
        if (v == null) return false;
        if (v is long or double) return true;
        string s = Str(v).Trim();
        if (s.Length == 0) return false;
        if (s is "+" or "-" or "$") return true;
        return double.TryParse(s, NumberStyles.Float | NumberStyles.AllowThousands | NumberStyles.AllowCurrencySymbol, Inv, out _)
            || double.TryParse(s.TrimStart('$'), NumberStyles.Float | NumberStyles.AllowThousands, Inv, out _);
    }

    /// <summary>Converts an engine value to the given T-SQL type (assignment, CAST and CONVERT).</summary>
    public static object To(TypeInfo t, object v, int style = -1)
    {
        if (v == null || t == null) return v;
        switch (t.T)
        {
            case SqlT.Int: case SqlT.BigInt: case SqlT.SmallInt: case SqlT.TinyInt:
                if (v is string s0 && s0.Trim().Length > 0 && !long.TryParse(s0.Trim(), NumberStyles.Integer, Inv, out _))
                    throw new SqlErr(245, $"Conversion failed when converting the varchar value '{s0}' to data type {t.T.ToString().ToLowerInvariant()}.", 16);
                if (v is byte[] bb) { long r = 0; foreach (var x in bb) r = (r << 8) | x; return r; }
                return ToLong(v, t.T.ToString().ToLowerInvariant());
            case SqlT.Bit:
                if (v is string sb)
                {
                    sb = sb.Trim();
                    if (sb.Equals("TRUE", StringComparison.OrdinalIgnoreCase)) return 1L;
                    if (sb.Equals("FALSE", StringComparison.OrdinalIgnoreCase)) return 0L;
                }
                return ToDouble(v) != 0 ? 1L : 0L;
            case SqlT.Float: case SqlT.Real: return ToDouble(v);
            case SqlT.Decimal: case SqlT.Money:
                {
                    var d = ToDouble(v).Value;
                    return Math.Round(d, t.T == SqlT.Money ? 4 : t.Scale, MidpointRounding.AwayFromZero);
                }
            case SqlT.DateTime:
                if (v is string sd && sd.Length == 23 && sd[4] == '-' && sd[10] == ' ') return sd;
                return DateStr(ToDateStyled(v, style));
            case SqlT.Date:
                return DateStr(ToDateStyled(v, style).Date);
            case SqlT.Time:
                return ToDateStyled(v, style).ToString("HH:mm:ss.fff", Inv);
            case SqlT.Guid:
                {
                    if (v is byte[] gb && gb.Length == 16) return new Guid(gb).ToString("D").ToUpperInvariant();
                    var gs = Str(v).Trim();
                    if (!Guid.TryParse(gs, out var g)) throw new SqlErr(8169, "Conversion failed when converting from a character string to uniqueidentifier.", 16);
                    return g.ToString("D").ToUpperInvariant();
                }
            case SqlT.VarBinary: case SqlT.Binary: case SqlT.Image:
                if (v is byte[]) return v;
                if (v is string sbin) return Encoding.Unicode.GetBytes(sbin);
                if (v is long lb) { var b = BitConverter.GetBytes((int)lb); Array.Reverse(b); return b; }
                return v;
            default:
                if (t.IsString)
                {
                    string r;
                    if (v is string str && style >= 0 && (str.Length == 23 && str[4] == '-' && str[10] == ' ') && ParseDate(str) is DateTime dt0) r = FormatDate(dt0, style);
                    else if (v is double dv && t.IsString) r = FloatStr(dv);
                    else r = Str(v);
                    if (t.Len > 0 && r.Length > t.Len) r = r[..t.Len];
                    return r;
                }
                return v;
        }
    }

    static DateTime ToDateStyled(object v, int style)
    {
        if (v is string s && style >= 0)
        {
            var d = ParseDate(s, style);
            if (d == null) throw new SqlErr(241, "Conversion failed when converting date and/or time from character string.", 16);
            return d.Value;
        }
        return ToDate(v);
    }

    /// <summary>Converts a value to the .NET value sent to the client for that type.</summary>
    public static object ToClient(TypeInfo t, object v)
    {
        if (v == null) return null;
        switch (t.T)
        {
            case SqlT.Int: case SqlT.BigInt: case SqlT.SmallInt: case SqlT.TinyInt: return ToLong(v).Value;
            case SqlT.Bit: return To(t, v) is long b && b != 0;
            case SqlT.Float: case SqlT.Real: return ToDouble(v).Value;
            case SqlT.Decimal: case SqlT.Money: return v is string ds ? decimal.Parse(ds, NumberStyles.Float, Inv) : Convert.ToDecimal(ToDouble(v).Value);
            case SqlT.DateTime: case SqlT.Date: return ToDate(v);
            case SqlT.Time: return ToDate(v).TimeOfDay;
            case SqlT.Guid: return v is byte[] gb ? new Guid(gb) : Guid.Parse(Str(v));
            case SqlT.VarBinary: case SqlT.Binary: case SqlT.Image: return v is byte[] bb ? bb : (byte[])To(t, v);
            default: return Str(v);
        }
    }

    /// <summary>Converts a .NET value coming from the client (RPC parameter) to an engine value.</summary>
    public static object FromClient(object v) => v switch
    {
        null => null,
        DBNull => null,
        bool b => b ? 1L : 0L,
        byte or short or int or long or sbyte or ushort or uint => Convert.ToInt64(v),
        float or double => Convert.ToDouble(v),
        decimal m => (double)m,
        DateTime d => DateStr(d),
        TimeSpan ts => ts.ToString(),
        Guid g => g.ToString("D").ToUpperInvariant(),
        _ => v
    };
}

public sealed class SqlErr : Exception
{
    public int Number; public byte Class; public byte State = 1; public bool AbortBatch;
    public SqlErr(int number, string msg, byte cls = 16, byte state = 1) : base(msg) { Number = number; Class = cls; State = state; }
}
