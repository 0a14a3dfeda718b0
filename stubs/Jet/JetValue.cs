// Stands in for Jet's value handling: how dates, booleans and numbers are kept in the SQLite file
// and how the declared (Jet) column types come back as .NET types.
using System;
using System.Globalization;

internal static class JetValue
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    const string Stored = "yyyy-MM-dd HH:mm:ss";
    static readonly string[] Formats =
    {
        "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF",
        "yyyy-MM-dd HH:mm", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "yyyyMMdd",
        "M/d/yyyy", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "M/d/yyyy H:mm", "M/d/yyyy h:mm tt", "M-d-yyyy", "M/d/yy", "HH:mm:ss", "H:mm", "h:mm tt",
    };

    /// <summary>Dates are stored as text 'yyyy-MM-dd HH:mm:ss' (sorts and compares as text).</summary>
    public static string DateText(DateTime d) => d.ToString(Stored, Inv);

    public static DateTime ToDate(object v)
    {
        if (v is DateTime d) return d;
        if (v is long || v is int || v is double || v is decimal)
        {
            double n = Convert.ToDouble(v, Inv);
            // A yyyymmdd number kept in a date column (SQLite's numeric affinity) is that day.
            if (n >= 10000101 && n <= 99991231 && n == Math.Floor(n) &&
                DateTime.TryParseExact(((long)n).ToString(Inv), "yyyyMMdd", Inv, DateTimeStyles.None, out d)) return d;
            return DateTime.FromOADate(n);
        }
        string s = Convert.ToString(v, Inv).Trim();
        if (DateTime.TryParseExact(s, Formats, Inv, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
        if (DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
        if (DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
        throw new FormatException("Data type mismatch in criteria expression: '" + s + "' is not a date.");
    }

    public static bool TryDate(object v, out DateTime d)
    {
        try { d = ToDate(v); return true; }
        catch (FormatException) { d = default(DateTime); return false; }
    }

    static readonly System.Text.RegularExpressions.Regex DateLike = new System.Text.RegularExpressions.Regex(
        @"^\s*\d{1,2}/\d{1,2}/\d{4}( \d{1,2}:\d{2}(:\d{2})?( ?[AaPp][Mm])?)?\s*$");

    /// <summary>A date written out as text (DateTime.Now &amp; "") is kept like a date, as Jet converts it.</summary>
    public static string NormalDate(string text) => DateLike.IsMatch(text) && TryDate(text, out var d) ? DateText(d) : text;

    /// <summary>Jet's True is -1.</summary>
    public static bool ToBool(object v)
    {
        if (v is bool b) return b;
        if (v is string s)
        {
            if (bool.TryParse(s, out b)) return b;
            if (s.Equals("Yes", StringComparison.OrdinalIgnoreCase) || s.Equals("On", StringComparison.OrdinalIgnoreCase)) return true;
            if (s.Equals("No", StringComparison.OrdinalIgnoreCase) || s.Equals("Off", StringComparison.OrdinalIgnoreCase) || s.Length == 0) return false;
            return double.Parse(s, Inv) != 0;
        }
        return Convert.ToDouble(v, Inv) != 0;
    }

    /// <summary>A .NET value as SQLite stores it: dates as text, booleans as -1/0, decimals as doubles.</summary>
    public static object ToSqlite(object v, OleDbType type)
    {
        if (v == null || v is DBNull) return type == OleDbType.Boolean ? (object)0L : DBNull.Value;   // a Yes/No field holds No for Null
        switch (type)
        {
            case OleDbType.Date:
            case OleDbType.DBDate:
            case OleDbType.DBTimeStamp:
            case OleDbType.DBTime:
                if (!(v is DateTime) && JetValue.TryDate(v, out var pd)) v = pd;
                break;
            case OleDbType.Boolean:
                if (!(v is bool) && !(v is string s0 && s0.Length == 0)) v = ToBool(v);
                break;
        }
        if (v is string text) v = NormalDate(text);
        switch (v)
        {
            case DateTime d: return DateText(d);
            case bool b: return b ? -1L : 0L;
            case decimal m: return (double)m;
            case float f: return (double)f;
            case char c: return c.ToString();
            case Guid g: return g.ToString("B");
            case Enum e: return Convert.ToInt64(e, Inv);
            case TimeSpan ts: return DateText(new DateTime(1899, 12, 30).Add(ts));
        }
        return v;
    }

    /// <summary>The .NET type Jet gives a column of this declared type; null when the type names none.</summary>
    public static Type TypeOf(string declared)
    {
        if (string.IsNullOrEmpty(declared)) return null;
        string d = declared.ToUpperInvariant();
        int cut = d.IndexOfAny(new[] { '(', ' ' });
        if (cut > 0) d = d.Substring(0, cut);
        switch (d)
        {
            case "BIT": case "YESNO": case "BOOLEAN": case "BOOL": case "LOGICAL": case "LOGICAL1":
                return typeof(bool);
            case "DATETIME": case "DATE": case "TIME": case "TIMESTAMP": case "SMALLDATETIME":
                return typeof(DateTime);
            case "COUNTER": case "AUTOINCREMENT": case "AUTONUMBER": case "IDENTITY": case "INTEGER": case "INT": case "LONG": case "INT4": case "MEDIUMINT":
                return typeof(int);
            case "SMALLINT": case "SHORT": case "INT2":
                return typeof(short);
            case "BYTE": case "TINYINT": case "INTEGER1":
                return typeof(byte);
            case "BIGINT": case "INT8":
                return typeof(long);
            case "DOUBLE": case "FLOAT": case "FLOAT8": case "NUMBER": case "IEEEDOUBLE":
                return typeof(double);
            case "SINGLE": case "REAL": case "FLOAT4": case "IEEESINGLE":
                return typeof(float);
            case "CURRENCY": case "MONEY": case "DECIMAL": case "NUMERIC": case "DEC":
                return typeof(decimal);
            case "TEXT": case "MEMO": case "CHAR": case "VARCHAR": case "NVARCHAR": case "NCHAR": case "LONGTEXT": case "LONGCHAR":
            case "STRING": case "NOTE": case "CHARACTER": case "NTEXT": case "ALPHANUMERIC": case "GUID": case "UNIQUEIDENTIFIER":
                return typeof(string);
            case "BLOB": case "BINARY": case "VARBINARY": case "OLEOBJECT": case "LONGBINARY": case "IMAGE": case "GENERAL":
                return typeof(byte[]);
        }
        return null;
    }

    /// <summary>A value read from SQLite as the .NET type of its column (DBNull when it cannot be one).</summary>
    public static object FromSqlite(object v, Type type)
    {
        if (v == null || v is DBNull) return DBNull.Value;
        if (type == null || type == v.GetType()) return v;
        try
        {
            if (type == typeof(string))
            {
                if (v is DateTime d) return d.ToString("M/d/yyyy H:mm:ss", Inv);
                if (v is bool b) return b ? "True" : "False";
                if (v is byte[] bytes) return System.Text.Encoding.UTF8.GetString(bytes);
                return Convert.ToString(v, Inv);
            }
            if (v is string s && s.Trim().Length == 0) return DBNull.Value;
            if (type == typeof(DateTime)) return ToDate(v);
            if (type == typeof(bool)) return ToBool(v);
            if (type == typeof(byte[])) return v is string s2 ? System.Text.Encoding.UTF8.GetBytes(s2) : v;
            if (v is bool vb) v = vb ? -1 : 0;
            if (v is DateTime vd) v = vd.ToOADate();
            if (type == typeof(int) || type == typeof(short) || type == typeof(byte) || type == typeof(long))
            {
                if (v is string vs) v = double.Parse(vs, NumberStyles.Float, Inv);
                if (v is double || v is decimal || v is float)
                    v = Math.Round(Convert.ToDecimal(v, Inv));
            }
            return Convert.ChangeType(v, type, Inv);
        }
        catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException || ex is ArgumentException)
        {
            return DBNull.Value;
        }
    }
}
