// Stands in for the VBA functions the Jet engine evaluates inside SQL (IsNull, Nz, Mid, Format,
// Val, CInt, Now, DateAdd, Switch ...): registered on every SQLite connection as jet_* functions,
// which JetSql renames the Jet calls to.
using System;
using System.Globalization;
using System.Text;
using Mono.Data.Sqlite;

internal static class JetFunctions
{
    static bool registered;

    public static void Register()
    {
        if (registered) return;
        registered = true;
        foreach (var type in typeof(JetFunctions).GetNestedTypes(System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public))
            if (type.IsSubclassOf(typeof(SqliteFunction))) SqliteFunction.RegisterFunction(type);
    }

    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    static bool Null(object v) => v == null || v is DBNull;
    static string Str(object v) => v is DateTime d ? d.ToString("M/d/yyyy H:mm:ss", Inv) : Convert.ToString(v, Inv);
    static long Int(object v) => Convert.ToInt64(Math.Floor(Convert.ToDouble(v, Inv)));
    static object Date(DateTime d) => JetValue.DateText(d);
    static DateTime ToDate(object v) => JetValue.ToDate(v);

    [SqliteFunction(Name = "jet_isnull", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class IsNullF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? -1L : 0L; }

    [SqliteFunction(Name = "jet_nz", Arguments = -1, FuncType = FunctionType.Scalar)]
    public sealed class NzF : SqliteFunction { public override object Invoke(object[] a) => !Null(a[0]) ? a[0] : a.Length > 1 ? a[1] : ""; }

    [SqliteFunction(Name = "jet_mid", Arguments = -1, FuncType = FunctionType.Scalar)]
    public sealed class MidF : SqliteFunction
    {
        public override object Invoke(object[] a)
        {
            if (Null(a[0])) return DBNull.Value;
            string s = Str(a[0]);
            int start = (int)Int(a[1]) - 1;
            if (start >= s.Length) return "";
            int len = a.Length > 2 && !Null(a[2]) ? (int)Int(a[2]) : s.Length - start;
            return s.Substring(start, Math.Min(len, s.Length - start));
        }
    }

    [SqliteFunction(Name = "jet_left", Arguments = 2, FuncType = FunctionType.Scalar)]
    public sealed class LeftF : SqliteFunction
    {
        public override object Invoke(object[] a) { if (Null(a[0])) return DBNull.Value; string s = Str(a[0]); return s.Substring(0, (int)Math.Min(Int(a[1]), s.Length)); }
    }

    [SqliteFunction(Name = "jet_right", Arguments = 2, FuncType = FunctionType.Scalar)]
    public sealed class RightF : SqliteFunction
    {
        public override object Invoke(object[] a) { if (Null(a[0])) return DBNull.Value; string s = Str(a[0]); int n = (int)Math.Min(Int(a[1]), s.Length); return s.Substring(s.Length - n); }
    }

    [SqliteFunction(Name = "jet_len", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class LenF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)Str(a[0]).Length; }

    [SqliteFunction(Name = "jet_space", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class SpaceF : SqliteFunction { public override object Invoke(object[] a) => new string(' ', (int)Int(a[0])); }

    [SqliteFunction(Name = "jet_str", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class StrF : SqliteFunction
    {
        public override object Invoke(object[] a) { if (Null(a[0])) return DBNull.Value; double d = Convert.ToDouble(a[0], Inv); return (d >= 0 ? " " : "") + d.ToString(Inv); }
    }

    [SqliteFunction(Name = "jet_instr", Arguments = -1, FuncType = FunctionType.Scalar)]
    public sealed class InStrF : SqliteFunction
    {
        public override object Invoke(object[] a)
        {
            int start = 1, i = 0;
            if (a.Length > 2) { start = (int)Int(a[0]); i = 1; }
            if (Null(a[i]) || Null(a[i + 1])) return DBNull.Value;
            string s = Str(a[i]), f = Str(a[i + 1]);
            if (start > s.Length + 1) return 0L;
            return (long)(s.IndexOf(f, start - 1, StringComparison.OrdinalIgnoreCase) + 1);
        }
    }

    [SqliteFunction(Name = "jet_val", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class ValF : SqliteFunction
    {
        public override object Invoke(object[] a)
        {
            if (Null(a[0])) return DBNull.Value;
            if (a[0] is long || a[0] is double) return a[0];
            var sb = new StringBuilder();
            foreach (char c in Str(a[0]))
            {
                if (c == ' ' || c == '\t') continue;
                if (char.IsDigit(c) || (c == '.' && !sb.ToString().Contains(".")) || ((c == '-' || c == '+') && sb.Length == 0)) sb.Append(c);
                else break;
            }
            double d;
            return double.TryParse(sb.ToString(), NumberStyles.Float, Inv, out d) ? d : 0.0;
        }
    }

    [SqliteFunction(Name = "jet_cstr", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class CStrF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : Str(a[0]); }

    [SqliteFunction(Name = "jet_cint", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class CIntF : SqliteFunction
    {
        public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)Math.Round(Convert.ToDouble(a[0] is string s ? s.Trim() : a[0], Inv), MidpointRounding.ToEven);
    }

    [SqliteFunction(Name = "jet_clng", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class CLngF : SqliteFunction
    {
        public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)Math.Round(Convert.ToDouble(a[0] is string s ? s.Trim() : a[0], Inv), MidpointRounding.ToEven);
    }

    [SqliteFunction(Name = "jet_cdbl", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class CDblF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : Convert.ToDouble(a[0], Inv); }

    [SqliteFunction(Name = "jet_cbool", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class CBoolF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : JetValue.ToBool(a[0]) ? -1L : 0L; }

    [SqliteFunction(Name = "jet_cdate", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class CDateF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? DBNull.Value : Date(ToDate(a[0])); }

    [SqliteFunction(Name = "jet_datevalue", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class DateValueF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? DBNull.Value : Date(ToDate(a[0]).Date); }

    [SqliteFunction(Name = "jet_int", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class IntF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : Int(a[0]); }

    [SqliteFunction(Name = "jet_fix", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class FixF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)Math.Truncate(Convert.ToDouble(a[0], Inv)); }

    [SqliteFunction(Name = "jet_now", Arguments = 0, FuncType = FunctionType.Scalar)]
    public sealed class NowF : SqliteFunction { public override object Invoke(object[] a) => Date(DateTime.Now); }

    [SqliteFunction(Name = "jet_date", Arguments = 0, FuncType = FunctionType.Scalar)]
    public sealed class DateF : SqliteFunction { public override object Invoke(object[] a) => Date(DateTime.Today); }

    [SqliteFunction(Name = "jet_time", Arguments = 0, FuncType = FunctionType.Scalar)]
    public sealed class TimeF : SqliteFunction { public override object Invoke(object[] a) => Date(new DateTime(1899, 12, 30) + DateTime.Now.TimeOfDay); }

    [SqliteFunction(Name = "jet_year", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class YearF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)ToDate(a[0]).Year; }

    [SqliteFunction(Name = "jet_month", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class MonthF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)ToDate(a[0]).Month; }

    [SqliteFunction(Name = "jet_day", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class DayF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)ToDate(a[0]).Day; }

    [SqliteFunction(Name = "jet_hour", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class HourF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)ToDate(a[0]).Hour; }

    [SqliteFunction(Name = "jet_minute", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class MinuteF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)ToDate(a[0]).Minute; }

    [SqliteFunction(Name = "jet_second", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class SecondF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)ToDate(a[0]).Second; }

    [SqliteFunction(Name = "jet_weekday", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class WeekdayF : SqliteFunction { public override object Invoke(object[] a) => Null(a[0]) ? (object)DBNull.Value : (long)ToDate(a[0]).DayOfWeek + 1; }

    [SqliteFunction(Name = "jet_dateserial", Arguments = 3, FuncType = FunctionType.Scalar)]
    public sealed class DateSerialF : SqliteFunction
    {
        public override object Invoke(object[] a) => Date(new DateTime((int)Int(a[0]), 1, 1).AddMonths((int)Int(a[1]) - 1).AddDays(Int(a[2]) - 1));
    }

    static DateTime Add(string interval, long n, DateTime d)
    {
        switch (interval.ToLowerInvariant())
        {
            case "yyyy": return d.AddYears((int)n);
            case "q": return d.AddMonths(3 * (int)n);
            case "m": return d.AddMonths((int)n);
            case "y": case "d": case "w": return d.AddDays(n);
            case "ww": return d.AddDays(7 * n);
            case "h": return d.AddHours(n);
            case "n": return d.AddMinutes(n);
            case "s": return d.AddSeconds(n);
        }
        throw new ArgumentException("Invalid procedure call: interval '" + interval + "'.");
    }

    [SqliteFunction(Name = "jet_dateadd", Arguments = 3, FuncType = FunctionType.Scalar)]
    public sealed class DateAddF : SqliteFunction
    {
        public override object Invoke(object[] a) => Null(a[2]) ? DBNull.Value : Date(Add(Str(a[0]), Int(a[1]), ToDate(a[2])));
    }

    [SqliteFunction(Name = "jet_datediff", Arguments = -1, FuncType = FunctionType.Scalar)]
    public sealed class DateDiffF : SqliteFunction
    {
        public override object Invoke(object[] a)
        {
            if (Null(a[1]) || Null(a[2])) return DBNull.Value;
            DateTime x = ToDate(a[1]), y = ToDate(a[2]);
            switch (Str(a[0]).ToLowerInvariant())
            {
                case "yyyy": return (long)(y.Year - x.Year);
                case "q": return (long)((y.Year * 4 + (y.Month - 1) / 3) - (x.Year * 4 + (x.Month - 1) / 3));
                case "m": return (long)((y.Year * 12 + y.Month) - (x.Year * 12 + x.Month));
                case "y": case "d": return (long)(y.Date - x.Date).TotalDays;
                case "w": case "ww": return (long)((y.Date - x.Date).TotalDays / 7);
                case "h": return (long)(new DateTime(y.Year, y.Month, y.Day, y.Hour, 0, 0) - new DateTime(x.Year, x.Month, x.Day, x.Hour, 0, 0)).TotalHours;
                case "n": return (long)(y.AddSeconds(-y.Second) - x.AddSeconds(-x.Second)).TotalMinutes;
                case "s": return (long)(y - x).TotalSeconds;
            }
            throw new ArgumentException("Invalid procedure call: interval '" + Str(a[0]) + "'.");
        }
    }

    [SqliteFunction(Name = "jet_datepart", Arguments = -1, FuncType = FunctionType.Scalar)]
    public sealed class DatePartF : SqliteFunction
    {
        public override object Invoke(object[] a)
        {
            if (Null(a[1])) return DBNull.Value;
            DateTime d = ToDate(a[1]);
            switch (Str(a[0]).ToLowerInvariant())
            {
                case "yyyy": return (long)d.Year;
                case "q": return (long)((d.Month - 1) / 3 + 1);
                case "m": return (long)d.Month;
                case "y": return (long)d.DayOfYear;
                case "d": return (long)d.Day;
                case "w": return (long)d.DayOfWeek + 1;
                case "ww": return (long)CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday);
                case "h": return (long)d.Hour;
                case "n": return (long)d.Minute;
                case "s": return (long)d.Second;
            }
            throw new ArgumentException("Invalid procedure call: interval '" + Str(a[0]) + "'.");
        }
    }

    // Jet's IIf may leave out its false part (then Null), which SQLite's own iif does not take.
    [SqliteFunction(Name = "jet_iif", Arguments = -1, FuncType = FunctionType.Scalar)]
    public sealed class IifF : SqliteFunction
    {
        public override object Invoke(object[] a) => !Null(a[0]) && JetValue.ToBool(a[0]) ? a[1] : a.Length > 2 ? a[2] : DBNull.Value;
    }

    [SqliteFunction(Name = "jet_switch", Arguments = -1, FuncType = FunctionType.Scalar)]
    public sealed class SwitchF : SqliteFunction
    {
        public override object Invoke(object[] a)
        {
            for (int i = 0; i + 1 < a.Length; i += 2)
                if (!Null(a[i]) && JetValue.ToBool(a[i])) return a[i + 1];
            return DBNull.Value;
        }
    }

    [SqliteFunction(Name = "jet_format", Arguments = -1, FuncType = FunctionType.Scalar)]
    public sealed class FormatF : SqliteFunction
    {
        public override object Invoke(object[] a)
        {
            if (Null(a[0])) return DBNull.Value;
            string f = a.Length > 1 && !Null(a[1]) ? Str(a[1]) : "";
            object v = a[0];
            if (v is string s && !double.TryParse(s, NumberStyles.Float, Inv, out _) && JetValue.TryDate(s, out var sd)) v = sd;
            if (v is DateTime d) return FormatDate(d, f);
            if (f.Length == 0) return Str(v);
            double n = Convert.ToDouble(v, Inv);
            switch (f.ToLowerInvariant())
            {
                case "general number": return n.ToString(Inv);
                case "currency": return n.ToString("C", CultureInfo.CurrentCulture);
                case "fixed": return n.ToString("0.00", Inv);
                case "standard": return n.ToString("#,##0.00", Inv);
                case "percent": return (n * 100).ToString("0.00", Inv) + "%";
            }
            return n.ToString(f, Inv);
        }

        static string FormatDate(DateTime d, string f)
        {
            switch (f.ToLowerInvariant())
            {
                case "": case "general date": return d.TimeOfDay == TimeSpan.Zero ? d.ToString("M/d/yyyy", Inv) : d.ToString("M/d/yyyy h:mm:ss tt", Inv);
                case "short date": return d.ToString("M/d/yyyy", Inv);
                case "long date": return d.ToString("dddd, MMMM d, yyyy", Inv);
                case "medium date": return d.ToString("dd-MMM-yy", Inv);
                case "short time": return d.ToString("HH:mm", Inv);
                case "medium time": return d.ToString("hh:mm tt", Inv);
                case "long time": return d.ToString("h:mm:ss tt", Inv);
            }
            // VBA date codes: y/yy/yyyy, m/mm/mmm/mmmm, d/dd/ddd/dddd, h/hh, n/nn (minutes), s/ss, AM/PM.
            var sb = new StringBuilder();
            int i = 0;
            bool afterHour = false;
            while (i < f.Length)
            {
                char c = char.ToLowerInvariant(f[i]);
                int j = i;
                while (j < f.Length && char.ToLowerInvariant(f[j]) == c) j++;
                int n = j - i;
                switch (c)
                {
                    case 'y': sb.Append(n >= 3 ? d.ToString("yyyy", Inv) : n == 2 ? d.ToString("yy", Inv) : d.DayOfYear.ToString(Inv)); break;
                    case 'm':
                        if (afterHour && n <= 2) sb.Append(d.Minute.ToString(n == 2 ? "00" : "0", Inv));
                        else sb.Append(d.ToString(n == 1 ? "%M" : n == 2 ? "MM" : n == 3 ? "MMM" : "MMMM", Inv));
                        break;
                    case 'd': sb.Append(d.ToString(n == 1 ? "%d" : n == 2 ? "dd" : n == 3 ? "ddd" : "dddd", Inv)); break;
                    case 'h': sb.Append(d.ToString(n == 1 ? "%H" : "HH", Inv)); afterHour = true; i = j; continue;
                    case 'n': sb.Append(d.Minute.ToString(n == 1 ? "0" : "00", Inv)); break;
                    case 's': sb.Append(d.Second.ToString(n == 1 ? "0" : "00", Inv)); break;
                    default:
                        if (f.Substring(i).StartsWith("AM/PM", StringComparison.OrdinalIgnoreCase)) { sb.Append(d.ToString("tt", Inv)); j = i + 5; }
                        else sb.Append(f, i, n);
                        break;
                }
                if (c != ':' && c != ' ') afterHour = false;
                i = j;
            }
            return sb.ToString();
        }
    }
}
