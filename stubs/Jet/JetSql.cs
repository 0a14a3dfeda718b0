// Stands in for the Jet SQL dialect: rewrites the Jet/Access SQL the program sends into SQLite's.
// #date# literals, Jet functions (renamed to the jet_* functions JetFunctions registers), TOP n,
// DELETE *, & and string +, True/False, @@IDENTITY, external databases (IN '<file>',
// [MS Access;DATABASE=<file>].[t]) by ATTACH, the Jet DDL types, CREATE INDEX .. WITH PRIMARY,
// ALTER DATABASE PASSWORD (a no-op). ? and @name parameters bind by position, as in Jet.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

internal sealed class JetSql
{
    enum K { Ws, Str, Date, Word, Bracket, Num, Param, Identity, Op }

    sealed class Tok
    {
        public K Kind;
        public string Text;
        public Tok(K kind, string text) { Kind = kind; Text = text; }
        public bool Is(string word) => (Kind == K.Word || Kind == K.Op) && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
    }

    /// <summary>The SQLite text, or null when the statement is a no-op (ALTER DATABASE PASSWORD).</summary>
    public string Sql;
    /// <summary>One entry per placeholder in the SQLite text: the index of the command parameter it takes.</summary>
    public List<int> Slots = new List<int>();

    // Jet function -> SQLite (registered in JetFunctions or built in).
    static readonly Dictionary<string, string> Functions = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
    {
        ["ISNULL"] = "jet_isnull", ["NZ"] = "jet_nz", ["MID"] = "jet_mid", ["LEFT"] = "jet_left", ["RIGHT"] = "jet_right",
        ["LEN"] = "jet_len", ["INSTR"] = "jet_instr", ["FORMAT"] = "jet_format", ["VAL"] = "jet_val",
        ["CSTR"] = "jet_cstr", ["CINT"] = "jet_cint", ["CLNG"] = "jet_clng", ["CDBL"] = "jet_cdbl", ["CSNG"] = "jet_cdbl",
        ["CCUR"] = "jet_cdbl", ["CDATE"] = "jet_cdate", ["CBOOL"] = "jet_cbool", ["INT"] = "jet_int", ["FIX"] = "jet_fix",
        ["NOW"] = "jet_now", ["DATE"] = "jet_date", ["TIME"] = "jet_time", ["YEAR"] = "jet_year", ["MONTH"] = "jet_month",
        ["DAY"] = "jet_day", ["HOUR"] = "jet_hour", ["MINUTE"] = "jet_minute", ["SECOND"] = "jet_second",
        ["WEEKDAY"] = "jet_weekday", ["DATEADD"] = "jet_dateadd", ["DATEDIFF"] = "jet_datediff",
        ["DATEPART"] = "jet_datepart", ["DATEVALUE"] = "jet_datevalue", ["DATESERIAL"] = "jet_dateserial",
        ["SWITCH"] = "jet_switch", ["SPACE"] = "jet_space", ["STR"] = "jet_str", ["UCASE"] = "upper", ["LCASE"] = "lower",
        ["CHR"] = "char", ["ASC"] = "unicode", ["IIF"] = "jet_iif", ["SGN"] = "sign",
    };

    // Functions whose result is text: a + beside them is Jet's string concatenation.
    static readonly HashSet<string> TextFunctions = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
    { "TRIM", "LTRIM", "RTRIM", "MID", "LEFT", "RIGHT", "CSTR", "FORMAT", "UCASE", "LCASE", "NZ", "SPACE", "STR", "CHR", "REPLACE", "IIF" };

    static readonly HashSet<string> TextTypes = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
    { "TEXT", "MEMO", "CHAR", "VARCHAR", "NVARCHAR", "NCHAR", "LONGTEXT", "LONGCHAR", "STRING", "NOTE", "CHARACTER", "NTEXT" };

    List<Tok> t;
    readonly Func<string, string> attach;                 // file -> schema alias
    readonly Func<string, string, List<string>> columns;  // (schema, table) -> column names

    JetSql(Func<string, string> attach, Func<string, string, List<string>> columns)
    {
        this.attach = attach;
        this.columns = columns;
    }

    /// <summary>Rewrites one Jet statement. parameterNames are the command's parameters, in order.</summary>
    public static JetSql Rewrite(string jet, IList<string> parameterNames, Func<string, string> attach, Func<string, string, List<string>> columns)
    {
        var r = new JetSql(attach, columns);
        r.t = Tokenize(jet);
        r.Run(parameterNames);
        return r;
    }

    void Run(IList<string> parameterNames)
    {
        int first = Next(-1);
        if (first < 0) { Sql = ""; return; }
        if (t[first].Is("ALTER") && Next(first) > 0 && t[Next(first)].Is("DATABASE")) { Sql = null; return; }
        if (t[first].Is("CREATE") || t[first].Is("DROP") || t[first].Is("ALTER")) Ddl(first);
        if (t[first].Is("DELETE") && Next(first) > 0 && t[Next(first)].Is("*")) t.RemoveAt(Next(first));
        External();
        InsertSelectStar(first);
        if (t[first].Is("SELECT")) AliasReferences(first);
        Expressions();
        Top();
        Parameters(parameterNames);
        if (t[first].Is("SELECT") || t[first].Is("UPDATE") || t[first].Is("DELETE") || t[first].Is("INSERT")) NoCase();
        var sb = new StringBuilder();
        foreach (var k in t) sb.Append(Emit(k));
        Sql = sb.ToString();
    }

    // ---- tokens ----

    static List<Tok> Tokenize(string s)
    {
        var l = new List<Tok>();
        int i = 0, n = s.Length;
        while (i < n)
        {
            char c = s[i];
            int j = i + 1;
            if (char.IsWhiteSpace(c))
            {
                while (j < n && char.IsWhiteSpace(s[j])) j++;
                l.Add(new Tok(K.Ws, s.Substring(i, j - i)));
            }
            else if (c == '\'' || c == '"')
            {
                var sb = new StringBuilder();
                while (j < n)
                {
                    if (s[j] == c) { if (j + 1 < n && s[j + 1] == c) { sb.Append(c); j += 2; continue; } j++; break; }
                    sb.Append(s[j++]);
                }
                l.Add(new Tok(K.Str, sb.ToString()));
            }
            else if (c == '#')
            {
                while (j < n && s[j] != '#') j++;
                l.Add(new Tok(K.Date, s.Substring(i + 1, j - i - 1)));
                j = Math.Min(j + 1, n);
            }
            else if (c == '[')
            {
                while (j < n && s[j] != ']') j++;
                l.Add(new Tok(K.Bracket, s.Substring(i + 1, j - i - 1)));
                j = Math.Min(j + 1, n);
            }
            else if (char.IsLetter(c) || c == '_')
            {
                while (j < n && (char.IsLetterOrDigit(s[j]) || s[j] == '_')) j++;
                if (j < n && s[j] == '$') j++;   // Mid$, Trim$ ...: the text forms of the functions
                l.Add(new Tok(K.Word, s.Substring(i, j - i)));
            }
            else if (char.IsDigit(c) || (c == '.' && j < n && char.IsDigit(s[j])))
            {
                while (j < n && (char.IsDigit(s[j]) || s[j] == '.')) j++;
                if (j < n && (s[j] == 'e' || s[j] == 'E') && j + 1 < n && (char.IsDigit(s[j + 1]) || s[j + 1] == '-' || s[j + 1] == '+'))
                {
                    j += 2;
                    while (j < n && char.IsDigit(s[j])) j++;
                }
                l.Add(new Tok(K.Num, s.Substring(i, j - i)));
            }
            else if (c == '?')
                l.Add(new Tok(K.Param, "?"));
            else if (c == '@')
            {
                if (j < n && s[j] == '@')
                {
                    j++;
                    while (j < n && (char.IsLetterOrDigit(s[j]) || s[j] == '_')) j++;
                    l.Add(new Tok(K.Identity, s.Substring(i, j - i)));
                }
                else
                {
                    while (j < n && (char.IsLetterOrDigit(s[j]) || s[j] == '_')) j++;
                    l.Add(new Tok(K.Param, s.Substring(i, j - i)));
                }
            }
            else
            {
                string two = j < n ? s.Substring(i, 2) : "";
                if (two == "<>" || two == "<=" || two == ">=" || two == "!=" || two == "||") j++;
                l.Add(new Tok(K.Op, s.Substring(i, j - i)));
            }
            i = j;
        }
        return l;
    }

    static string Emit(Tok k)
    {
        switch (k.Kind)
        {
            case K.Str: return "'" + k.Text.Replace("'", "''") + "'";
            case K.Bracket: return "[" + k.Text + "]";
            case K.Date: return "'" + JetValue.DateText(JetValue.ToDate(k.Text)) + "'";
            default: return k.Text;
        }
    }

    int Next(int i)
    {
        for (int j = i + 1; j < t.Count; j++) if (t[j].Kind != K.Ws) return j;
        return -1;
    }

    int Prev(int i)
    {
        for (int j = i - 1; j >= 0; j--) if (t[j].Kind != K.Ws) return j;
        return -1;
    }

    bool NextIs(int i, string word) { int j = Next(i); return j >= 0 && t[j].Is(word); }

    /// <summary>Index of the ")" that closes the "(" at open.</summary>
    int Close(int open)
    {
        int depth = 0;
        for (int j = open; j < t.Count; j++)
        {
            if (t[j].Is("(")) depth++;
            else if (t[j].Is(")") && --depth == 0) return j;
        }
        return t.Count - 1;
    }

    static string Name(Tok k) => k.Text;

    // ---- DDL ----

    void Ddl(int first)
    {
        int second = Next(first);
        if (second < 0) return;
        if (t[first].Is("CREATE") && t[second].Is("TABLE")) CreateTable(second);
        else if (t[first].Is("ALTER") && t[second].Is("TABLE"))
        {
            for (int j = second; j >= 0 && j < t.Count; j = Next(j))
                if (t[j].Is("ADD"))
                {
                    int col = Next(j);
                    if (col >= 0 && t[col].Is("COLUMN")) col = Next(col);
                    if (col >= 0 && !t[col].Is("CONSTRAINT")) ColumnType(Next(col), false);
                    break;
                }
        }
        else if (t[first].Is("CREATE") && (t[second].Is("INDEX") || t[second].Is("UNIQUE"))) CreateIndex(first);
        else if (t[first].Is("DROP") && t[second].Is("INDEX"))
        {
            // DROP INDEX name ON table -> DROP INDEX table_name
            int name = Next(second), on = Next(name), table = Next(on);
            if (name > 0 && on > 0 && table > 0 && t[on].Is("ON"))
            {
                t[name] = new Tok(K.Bracket, IndexName(Name(t[table]), Name(t[name])));
                t.RemoveRange(name + 1, t.Count - name - 1);
            }
        }
    }

    /// <summary>SQLite index names are per database, Jet's per table.</summary>
    internal static string IndexName(string table, string index) => table + "_" + index;

    void CreateIndex(int first)
    {
        int idx = Next(first);
        bool unique = t[idx].Is("UNIQUE");
        if (unique) idx = Next(idx);
        int name = Next(idx), on = Next(name), table = Next(on);
        if (name < 0 || on < 0 || table < 0 || !t[on].Is("ON")) return;
        int open = Next(table);
        if (open < 0 || !t[open].Is("(")) return;
        int close = Close(open);
        bool primary = false;
        for (int j = close + 1; j < t.Count; j++) if (t[j].Is("PRIMARY")) primary = true;
        t.RemoveRange(close + 1, t.Count - close - 1);   // WITH PRIMARY | DISALLOW NULL | IGNORE NULL
        t[name] = new Tok(K.Bracket, IndexName(Name(t[table]), Name(t[name])));
        if (primary && !unique) t.Insert(idx, new Tok(K.Word, "UNIQUE "));
    }

    void CreateTable(int tableWord)
    {
        int open = -1;
        for (int j = tableWord; j < t.Count; j++) if (t[j].Is("(")) { open = j; break; }
        if (open < 0) return;
        // The table-level primary key, if any: CONSTRAINT name PRIMARY KEY (cols) or PRIMARY KEY (cols).
        var pkCols = new List<string>();
        Tuple<int, int> pkItem = null;
        bool inlinePk = false;
        var items = Items(open, Close(open));
        foreach (var item in items)
        {
            int a = item.Item1;
            int b = a;
            if (t[a].Is("CONSTRAINT")) b = Next(Next(a));
            if (b > 0 && t[b].Is("PRIMARY"))
            {
                int o = Next(Next(b));
                int c = Close(o);
                for (int j = o + 1; j < c; j++) if (t[j].Kind == K.Word || t[j].Kind == K.Bracket) pkCols.Add(Name(t[j]));
                pkItem = item;
            }
            else
                for (int j = a; j <= item.Item2; j++) if (t[j].Is("PRIMARY")) inlinePk = true;
        }
        // A counter that is the whole key becomes INTEGER PRIMARY KEY AUTOINCREMENT: drop the table-level key.
        if (pkCols.Count == 1 && items.Any(item => string.Equals(Name(t[item.Item1]), pkCols[0], StringComparison.OrdinalIgnoreCase) && IsCounter(Next(item.Item1))))
        {
            int from = Prev(pkItem.Item1);   // the comma before it
            t.RemoveRange(from, pkItem.Item2 - from + 1);
            pkCols.Clear();
            items = Items(open, Close(open));
        }
        // Column types, last to first so that the indexes stay valid.
        for (int n = items.Count - 1; n >= 0; n--)
        {
            int a = items[n].Item1;
            if (t[a].Is("CONSTRAINT") || t[a].Is("PRIMARY") || t[a].Is("UNIQUE") || t[a].Is("FOREIGN")) continue;
            ColumnType(Next(a), pkCols.Count == 0 && !inlinePk);
        }
    }

    bool IsCounter(int i) => i >= 0 && (t[i].Is("COUNTER") || t[i].Is("AUTOINCREMENT") || t[i].Is("IDENTITY"));

    /// <summary>The comma-separated items between open and close: (first token, last token).</summary>
    List<Tuple<int, int>> Items(int open, int close)
    {
        var l = new List<Tuple<int, int>>();
        int depth = 0, start = Next(open), last = start;
        for (int j = open + 1; j < close; j++)
        {
            if (t[j].Is("(")) depth++;
            else if (t[j].Is(")")) depth--;
            else if (depth == 0 && t[j].Is(","))
            {
                if (start >= 0 && start < j) l.Add(Tuple.Create(start, last));
                start = Next(j);
                continue;
            }
            if (t[j].Kind != K.Ws) last = j;
        }
        if (start >= 0 && start < close) l.Add(Tuple.Create(start, last));
        return l;
    }

    /// <summary>Rewrites the Jet type at i. counterKey: a counter becomes the table's key.</summary>
    void ColumnType(int i, bool counterKey)
    {
        if (i < 0 || t[i].Kind != K.Word) return;
        string type = t[i].Text.ToUpperInvariant();
        int after = i;
        if (NextIs(i, "(")) after = Close(Next(i));
        if (type == "COUNTER" || type == "AUTOINCREMENT" || type == "IDENTITY")
        {
            if (after != i) t.RemoveRange(i + 1, after - i);   // the (seed, increment)
            bool hasInlineKey = NextIs(i, "PRIMARY") || NextIs(i, "CONSTRAINT");
            if (hasInlineKey)
            {
                t[i] = new Tok(K.Word, "INTEGER");
                for (int j = i; j < t.Count && j >= 0; j = Next(j))
                    if (t[j].Is("KEY")) { t.Insert(j + 1, new Tok(K.Word, " AUTOINCREMENT")); break; }
                return;
            }
            t[i] = new Tok(K.Word, counterKey ? "INTEGER PRIMARY KEY AUTOINCREMENT" : "INTEGER");
            return;
        }
        if (TextTypes.Contains(type))
        {
            int w = Next(after);
            if (w >= 0 && t[w].Is("WITH"))
            {
                int c = Next(w);   // WITH COMPRESSION / WITH COMP
                t.RemoveRange(after + 1, c - after);
            }
            if (!NextIs(after, "COLLATE")) t.Insert(after + 1, new Tok(K.Word, " COLLATE NOCASE"));
        }
    }

    // ---- external databases ----

    void External()
    {
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            // [MS Access;DATABASE=<file>;PWD=..].[table]  or  [;DATABASE=<file>].[table]
            if (k.Kind == K.Bracket && NextIs(i, ".") && DatabaseOf(k.Text) != null)
            {
                t[i] = new Tok(K.Word, attach(DatabaseOf(k.Text)));
                continue;
            }
            // <table> IN '<file>'  or  <table> IN ''[MS Access;DATABASE=<file>]
            if (k.Is("IN"))
            {
                int s = Next(i);
                if (s < 0 || t[s].Kind != K.Str) continue;
                string file = t[s].Text;
                int end = s;
                int b = Next(s);
                if (file.Length == 0 && b > 0 && t[b].Kind == K.Bracket) { file = DatabaseOf(t[b].Text); end = b; }
                if (string.IsNullOrEmpty(file)) continue;
                int table = Prev(i);
                string alias = attach(file);
                t.RemoveRange(i, end - i + 1);
                t.Insert(table, new Tok(K.Op, "."));
                t.Insert(table, new Tok(K.Word, alias));
            }
        }
    }

    static string DatabaseOf(string connect)
    {
        var m = Regex.Match(connect, @"^[^;]*;.*?\bDATABASE\s*=\s*([^;]*)", RegexOptions.IgnoreCase);
        return m.Success ? m.Groups[1].Value.Trim() : null;
    }

    /// <summary>INSERT INTO t SELECT * FROM s: Jet matches the columns by name; SQLite by position.</summary>
    void InsertSelectStar(int first)
    {
        if (!t[first].Is("INSERT") || !NextIs(first, "INTO")) return;
        int into = Next(first);
        int table = Next(into);
        string schema = null;
        int sel = Next(table);
        if (sel > 0 && t[sel].Is(".")) { schema = Name(t[table]); table = Next(sel); sel = Next(table); }
        if (sel < 0 || !t[sel].Is("SELECT") || !NextIs(sel, "*")) return;
        int star = Next(sel), from = Next(star);
        if (from < 0 || !t[from].Is("FROM")) return;
        int src = Next(from);
        string srcSchema = null;
        int srcTable = src;
        if (NextIs(src, ".")) { srcSchema = Name(t[src]); srcTable = Next(Next(src)); }
        if (srcTable < 0) return;
        var to = columns(schema, Name(t[table]));
        var fromCols = columns(srcSchema, Name(t[srcTable]));
        if (to.Count == 0 || fromCols.Count == 0) return;
        var both = fromCols.Where(c => to.Contains(c, StringComparer.OrdinalIgnoreCase)).Select(c => "[" + c + "]").ToList();
        string list = string.Join(", ", both);
        t[star] = new Tok(K.Word, list);
        t.Insert(table + 1, new Tok(K.Word, " (" + list + ")"));
    }

    /// <summary>Jet lets a select item use the alias of an earlier one: (Reported/GrandTotal) As Percentage.</summary>
    void AliasReferences(int select)
    {
        // The items of the select list, up to FROM.
        var items = new List<Tuple<int, int>>();
        int depth = 0, start = Next(select), end = -1;
        for (int j = start; j >= 0 && j < t.Count; j++)
        {
            if (t[j].Is("(")) depth++;
            else if (t[j].Is(")")) depth--;
            else if (depth == 0 && (t[j].Is(",") || t[j].Is("FROM")))
            {
                items.Add(Tuple.Create(start, Prev(j)));
                start = Next(j);
                if (t[j].Is("FROM")) { end = j; break; }
            }
        }
        if (end < 0 || items.Count < 2) return;
        int table = Next(end);
        List<string> tableColumns = null;
        List<string> TableColumns() => tableColumns ?? (tableColumns = table >= 0 && (t[table].Kind == K.Word || t[table].Kind == K.Bracket) && !NextIs(table, ".") ? columns(null, Name(t[table])) : new List<string>());
        var aliases = new Dictionary<string, List<Tok>>(StringComparer.OrdinalIgnoreCase);
        var replace = new List<Tuple<int, List<Tok>>>();
        foreach (var item in items)
        {
            int last = item.Item2, @as = Prev(last);
            for (int j = item.Item1; j >= 0 && j <= (@as >= 0 && t[@as].Is("AS") ? @as : last); j++)
            {
                if ((t[j].Kind != K.Word && t[j].Kind != K.Bracket) || !aliases.TryGetValue(Name(t[j]), out var expr)) continue;
                int p = Prev(j);
                if ((p >= 0 && t[p].Is(".")) || NextIs(j, "(") || NextIs(j, ".") || TableColumns().Contains(Name(t[j]), StringComparer.OrdinalIgnoreCase)) continue;
                replace.Add(Tuple.Create(j, expr));
            }
            if (@as >= 0 && t[@as].Is("AS") && (t[last].Kind == K.Word || t[last].Kind == K.Bracket))
                aliases[Name(t[last])] = t.GetRange(item.Item1, Prev(@as) - item.Item1 + 1);
        }
        for (int n = replace.Count - 1; n >= 0; n--)
        {
            int j = replace[n].Item1;
            t.RemoveAt(j);
            t.InsertRange(j, new[] { new Tok(K.Op, "(") }.Concat(replace[n].Item2).Concat(new[] { new Tok(K.Op, ")") }));
        }
    }

    // ---- expressions ----

    void Expressions()
    {
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            if (k.Kind == K.Date) { t[i] = new Tok(K.Str, JetValue.DateText(JetValue.ToDate(k.Text))); continue; }
            if (k.Kind == K.Str) { t[i] = new Tok(K.Str, JetValue.NormalDate(k.Text)); continue; }
            if (k.Kind == K.Identity) { t[i] = new Tok(K.Word, "last_insert_rowid()"); continue; }
            if (k.Kind == K.Word)
            {
                int p = Prev(i);
                bool member = p >= 0 && t[p].Is(".");
                if (!member && NextIs(i, "(") && k.Text.EndsWith("$")) k = t[i] = new Tok(K.Word, k.Text.TrimEnd('$'));
                if (!member && NextIs(i, "(") && Functions.TryGetValue(k.Text, out var f)) t[i] = new Tok(K.Word, f);
                else if (!member && !NextIs(i, ".") && (k.Is("TRUE") || k.Is("YES"))) t[i] = new Tok(K.Num, "-1");
                else if (!member && !NextIs(i, ".") && (k.Is("FALSE") || k.Is("NO"))) t[i] = new Tok(K.Num, "0");
                else if (k.Is("MOD")) t[i] = new Tok(K.Op, "%");
                continue;
            }
            if (k.Kind != K.Op) continue;
            if (k.Text == "&") t[i] = new Tok(K.Op, "||");
            else if (k.Text == "/") t[i] = new Tok(K.Op, "* 1.0 /");   // Jet's / divides in floating point
            else if (k.Text == "\\") t[i] = new Tok(K.Op, "/");
            else if (k.Text == "+" && (TextBefore(i) || TextAfter(i))) t[i] = new Tok(K.Op, "||");
        }
    }

    bool TextBefore(int i)
    {
        int p = Prev(i);
        if (p < 0) return false;
        if (t[p].Kind == K.Str) return true;
        if (!t[p].Is(")")) return false;
        int depth = 0;
        for (int j = p; j >= 0; j--)
        {
            if (t[j].Is(")")) depth++;
            else if (t[j].Is("(") && --depth == 0)
            {
                int f = Prev(j);
                return f >= 0 && t[f].Kind == K.Word && IsTextFunction(t[f].Text);
            }
        }
        return false;
    }

    bool TextAfter(int i)
    {
        int n = Next(i);
        if (n < 0) return false;
        if (t[n].Kind == K.Str) return true;
        return t[n].Kind == K.Word && NextIs(n, "(") && IsTextFunction(t[n].Text);
    }

    static bool IsTextFunction(string name)
    {
        name = name.TrimEnd('$');
        if (name.StartsWith("jet_")) name = name.Substring(4);
        return TextFunctions.Contains(name) || name == "upper" || name == "lower";
    }

    /// <summary>SELECT TOP n ... -> SELECT ... LIMIT n (at the end of the select it belongs to).</summary>
    void Top()
    {
        for (int i = 0; i < t.Count; i++)
        {
            if (!t[i].Is("TOP")) continue;
            int p = Prev(i);
            if (p < 0 || !(t[p].Is("SELECT") || t[p].Is("DISTINCT") || t[p].Is("DISTINCTROW"))) continue;
            int n = Next(i);
            if (n < 0 || t[n].Kind != K.Num) continue;
            string count = t[n].Text;
            int depth = 0, end = t.Count;
            for (int j = n + 1; j < t.Count; j++)
            {
                if (t[j].Is("(")) depth++;
                else if (t[j].Is(")") && --depth < 0) { end = j; break; }
            }
            while (end > 0 && (t[end - 1].Kind == K.Ws || t[end - 1].Is(";"))) end--;
            t.Insert(end, new Tok(K.Word, " LIMIT " + count));
            t.RemoveRange(i, n - i + 1);
        }
        for (int i = 0; i < t.Count; i++) if (t[i].Is("DISTINCTROW")) t[i] = new Tok(K.Word, "DISTINCT");
    }

    void Parameters(IList<string> names)
    {
        var seen = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
        int next = 0;
        for (int i = 0; i < t.Count; i++)
        {
            if (t[i].Kind != K.Param) continue;
            int slot;
            if (t[i].Text == "?" || !seen.TryGetValue(t[i].Text, out slot))
            {
                slot = next++;
                if (t[i].Text != "?") seen[t[i].Text] = slot;
            }
            Slots.Add(slot);
            t[i] = new Tok(K.Param, "?");
        }
    }

    /// <summary>Jet compares text without case: literals and parameters compare NOCASE (columns are declared so).</summary>
    void NoCase()
    {
        for (int i = t.Count - 1; i >= 0; i--)
            if (t[i].Kind == K.Str || t[i].Kind == K.Param)
                t.Insert(i + 1, new Tok(K.Word, " COLLATE NOCASE "));   // Jet reads '2026'AND: the word after stays apart
    }

    /// <summary>The single table a SELECT reads (for the command builder), or null.</summary>
    internal static string SelectTable(string jet)
    {
        var l = Tokenize(jet).Where(k => k.Kind != K.Ws).ToList();
        int from = l.FindIndex(k => k.Is("FROM"));
        if (from < 0 || from + 1 >= l.Count) return null;
        var k2 = l[from + 1];
        if (k2.Kind != K.Word && k2.Kind != K.Bracket) return null;
        if (from + 2 < l.Count && (l[from + 2].Is(",") || l[from + 2].Is("JOIN") || l[from + 2].Is("INNER") || l[from + 2].Is("LEFT"))) return null;
        return k2.Text;
    }
}
