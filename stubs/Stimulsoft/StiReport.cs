// Stand-in for Stimulsoft Reports.Net (Stimulsoft.Report.StiReport and its dictionary), a
// commercial report engine. A template (.mrt, XML) names its databases (connection strings), its
// data sources (the SQL each runs) and its variables and title; the code repoints the databases.
// Render runs each data source's SQL over its database's connection (OleDb: the Jet stand-in) and
// lays the rows out as pages of text; Show and Print open a plain window with those pages, Design a
// plain window with the template's dictionary.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using Stimulsoft.Report.Dictionary;

namespace Stimulsoft.Report
{
    public enum StiReportLanguageType { CSharp, VB, JS }

    public class StiReport
    {
        public const int RowsPerPage = 50;

        public StiReport()
        {
            Dictionary = new StiDictionary();
            RenderedPages = new List<string>();
        }

        public StiDictionary Dictionary { get; private set; }
        public StiReportLanguageType ScriptLanguage { get; set; }
        public string ReportName { get; set; }
        public string ReportAlias { get; set; }
        public string ReportFile { get; set; }
        public bool IsCompiled { get; private set; }
        public bool IsRendered { get; private set; }

        /// <summary>The pages laid out by the last Render, one string a page.</summary>
        public List<string> RenderedPages { get; private set; }

        /// <summary>Reads a template: title, databases, data sources and variables.</summary>
        public void Load(string path)
        {
            var doc = XDocument.Load(path);
            ReportFile = path;
            Read(doc.Root);
        }

        void Read(XElement root)
        {
            ReportName = (string)root.Attribute("ReportName") ?? (string)root.Element("ReportName") ?? Path.GetFileNameWithoutExtension(ReportFile);
            ReportAlias = (string)root.Element("ReportAlias") ?? ReportName;
            Dictionary = StiDictionary.FromXml(root.Element("Dictionary"));
            IsCompiled = false;
            IsRendered = false;
        }

        XElement ToXml()
        {
            return new XElement("StiSerializer",
                new XAttribute("ReportName", ReportName ?? ""),
                new XElement("ReportAlias", ReportAlias ?? ""),
                Dictionary.ToXml());
        }

        public void Save(string path)
        {
            new XDocument(ToXml()).Save(path);
        }

        /// <summary>The template holds no script here: compiling only marks it ready.</summary>
        public void Compile() { IsCompiled = true; }

        public void Render() { Render(true); }

        /// <summary>Runs every data source's SQL and lays the rows out as pages.</summary>
        public void Render(bool showProgress)
        {
            RenderedPages.Clear();
            var header = new StringBuilder();
            header.AppendLine(ReportAlias ?? ReportName);
            foreach (var v in Dictionary.Variables)
                if (!string.IsNullOrEmpty(Convert.ToString(v.Value)))
                    header.AppendLine(Convert.ToString(v.Value));
            foreach (var ds in Dictionary.DataSources)
            {
                var table = Fill(ds);
                var cols = table.Columns.Cast<DataColumn>()
                    .Where(c => ds.Columns.Count == 0 || ds.Columns.Contains(c.ColumnName, StringComparer.OrdinalIgnoreCase))
                    .OrderBy(c => ds.Columns.Count == 0 ? c.Ordinal : ds.Columns.FindIndex(n => string.Equals(n, c.ColumnName, StringComparison.OrdinalIgnoreCase))).ToList();
                var widths = cols.Select(c => Math.Min(40, Math.Max(c.ColumnName.Length,
                    table.Rows.Cast<DataRow>().Select(r => Convert.ToString(r[c]).Length).DefaultIfEmpty(0).Max()))).ToList();
                // The last column runs to the end of the line, uncut.
                string Line(Func<int, string> cell) => string.Join("  ", cols.Select((c, i) => i == cols.Count - 1 ? cell(i) : Fit(cell(i), widths[i])));
                int pageRows = 0;
                StringBuilder page = null;
                foreach (DataRow r in table.Rows)
                {
                    if (page == null)
                    {
                        page = new StringBuilder(header.ToString());
                        page.AppendLine(ds.Name).AppendLine(Line(i => cols[i].ColumnName));
                    }
                    page.AppendLine(Line(i => Convert.ToString(r[cols[i]])));
                    if (++pageRows == RowsPerPage) { RenderedPages.Add(page.ToString()); page = null; pageRows = 0; }
                }
                if (page != null) RenderedPages.Add(page.ToString());
                if (table.Rows.Count == 0)
                    RenderedPages.Add(header + ds.Name + Environment.NewLine + Line(i => cols[i].ColumnName) + Environment.NewLine);
            }
            if (RenderedPages.Count == 0) RenderedPages.Add(header.ToString());
            IsRendered = true;
        }

        static string Fit(string s, int w) => s.Length > w ? s.Substring(0, w) : s.PadRight(w);

        DataTable Fill(StiDataSource ds)
        {
            var db = Dictionary.Databases.OfType<StiOleDbDatabase>()
                .FirstOrDefault(d => string.Equals(d.Name, ds.NameInSource, StringComparison.OrdinalIgnoreCase))
                ?? Dictionary.Databases.OfType<StiOleDbDatabase>().FirstOrDefault();
            if (db == null) throw new InvalidOperationException("The report names no database for " + ds.Name);
            var table = new DataTable(ds.Name);
            using (var conn = new OleDbConnection(db.ConnectionString))
            using (var cmd = new OleDbCommand(ds.SqlCommand, conn))
            {
                conn.Open();
                using (var reader = cmd.ExecuteReader())
                    table.Load(reader);
            }
            return table;
        }

        public void Show() { Show(false); }

        public void Show(bool dialog)
        {
            if (!IsRendered) Render(false);
            var f = new StiPreviewForm(this);
            if (dialog) f.ShowDialog(); else f.Show();
        }

        public void ShowDialog() { Show(true); }

        /// <summary>No printer is assumed: the rendered pages are shown as they would print.</summary>
        public void Print()
        {
            if (!IsRendered) Render(false);
            new StiPreviewForm(this) { Text = "Print - " + ReportAlias }.Show();
        }

        /// <summary>The plain designer: the template's text, edited and saved back to its file.</summary>
        public void Design()
        {
            var f = new Form { Text = "Report Designer - " + ReportName, Width = 800, Height = 600 };
            var text = new TextBox
            {
                Multiline = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Both, WordWrap = false, AcceptsReturn = true,
                Font = new System.Drawing.Font(FontFamilyName, 9f), Text = ToXml().ToString().Replace("\n", "\r\n").Replace("\r\r", "\r")
            };
            var bar = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 32 };
            var save = new Button { Text = "Save" };
            var close = new Button { Text = "Close" };
            save.Click += (s, e) =>
            {
                try
                {
                    var root = XDocument.Parse(text.Text).Root;
                    if (ReportFile == null)
                        using (var dlg = new SaveFileDialog { Filter = "Report files (*.mrt)|*.mrt", InitialDirectory = StiOptions.Designer.DefaultTemplatesPath })
                        {
                            if (dlg.ShowDialog(f) != DialogResult.OK) return;
                            ReportFile = dlg.FileName;
                        }
                    Read(root);
                    Save(ReportFile);
                }
                catch (Exception ex) { MessageBox.Show(ex.Message, f.Text); }
            };
            close.Click += (s, e) => f.Close();
            bar.Controls.AddRange(new Control[] { save, close });
            f.Controls.Add(text);
            f.Controls.Add(bar);
            f.Shown += (s, e) => text.Select(0, 0);
            f.ShowDialog();
        }

        internal const string FontFamilyName = "Courier New";
    }

    /// <summary>The plain page viewer: one page at a time, Previous/Next.</summary>
    public class StiPreviewForm : Form
    {
        readonly StiReport report;
        readonly TextBox page = new TextBox();
        readonly Label pageNo = new Label();
        int index;

        public StiPreviewForm(StiReport report)
        {
            this.report = report;
            Text = report.ReportAlias ?? report.ReportName;
            Width = 900; Height = 700;
            page.Multiline = true; page.ReadOnly = true; page.ScrollBars = ScrollBars.Both; page.WordWrap = false;
            page.Dock = DockStyle.Fill; page.Font = new System.Drawing.Font(StiReport.FontFamilyName, 9f);
            var bar = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 32 };
            var prev = new Button { Text = "<" };
            var next = new Button { Text = ">" };
            var close = new Button { Text = "Close" };
            prev.Click += (s, e) => Go(index - 1);
            next.Click += (s, e) => Go(index + 1);
            close.Click += (s, e) => Close();
            CancelButton = close;
            pageNo.AutoSize = true;
            bar.Controls.AddRange(new Control[] { prev, next, close, pageNo });
            Shown += (s, e) => page.Select(0, 0);
            Controls.Add(page);
            Controls.Add(bar);
            Go(0);
        }

        void Go(int i)
        {
            if (i < 0 || i >= report.RenderedPages.Count) return;
            index = i;
            page.Text = report.RenderedPages[i].Replace("\r\n", "\n").Replace("\n", "\r\n");
            pageNo.Text = string.Format("Page {0} of {1}", i + 1, report.RenderedPages.Count);
        }
    }

    /// <summary>Shared options of the designer.</summary>
    public static class StiOptions
    {
        public static class Designer
        {
            public static bool CodeTabVisible { get; set; } = true;
            public static string DefaultTemplatesPath { get; set; }
            public static bool HtmlPreviewReportVisible { get; set; } = true;
        }
    }

    public static class StiConfig
    {
        public static Design.StiServiceContainer Services { get; } = new Design.StiServiceContainer();
    }
}

namespace Stimulsoft.Report.Dictionary
{
    public class StiDatabase
    {
        public string Name { get; set; }
    }

    public class StiOleDbDatabase : StiDatabase
    {
        public StiOleDbDatabase() { }
        public StiOleDbDatabase(string name, string connectionString) { Name = name; ConnectionString = connectionString; }
        public string ConnectionString { get; set; }
    }

    public class StiDataSource
    {
        public string Name { get; set; }
        /// <summary>The name of the database the SQL runs on.</summary>
        public string NameInSource { get; set; }
        public string SqlCommand { get; set; }
        /// <summary>The columns the template places on its pages, in order; none named: every column.</summary>
        public List<string> Columns { get; } = new List<string>();
    }

    public class StiOleDbSource : StiDataSource
    {
        public StiOleDbSource() { }
        public StiOleDbSource(string nameInSource, string name, string sqlCommand) { NameInSource = nameInSource; Name = name; SqlCommand = sqlCommand; }
    }

    public class StiDatabaseCollection : List<StiDatabase> { }
    public class StiDataSourcesCollection : List<StiDataSource>
    {
        public StiDataSource this[string name] => this.FirstOrDefault(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase));
    }

    public class StiVariablesCollection : List<StiVariable>
    {
        public StiVariable this[string name] => this.FirstOrDefault(v => string.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase));
    }

    public class StiVariable
    {
        public StiVariable() { }
        public StiVariable(string name, object value) { Name = name; Value = value; }
        public string Name { get; set; }
        public object Value { get; set; }
    }

    public class StiDictionary
    {
        public StiDatabaseCollection Databases { get; } = new StiDatabaseCollection();
        public StiDataSourcesCollection DataSources { get; } = new StiDataSourcesCollection();
        public StiVariablesCollection Variables { get; } = new StiVariablesCollection();

        /// <summary>Sets a variable the template names; one it does not name has no place on its pages.</summary>
        public object this[string variable]
        {
            get { return Variables[variable]?.Value; }
            set { var v = Variables[variable]; if (v != null) v.Value = value; }
        }

        /// <summary>The stand-in keeps no column cache, so there is nothing to bring in step.</summary>
        public void Synchronize() { }

        internal static StiDictionary FromXml(XElement e)
        {
            var d = new StiDictionary();
            if (e == null) return d;
            foreach (var x in e.Element("Databases")?.Elements() ?? Enumerable.Empty<XElement>())
                d.Databases.Add(new StiOleDbDatabase((string)x.Attribute("Name"), (string)x.Attribute("ConnectionString")));
            foreach (var x in e.Element("DataSources")?.Elements() ?? Enumerable.Empty<XElement>())
            {
                var ds = new StiOleDbSource((string)x.Attribute("NameInSource"), (string)x.Attribute("Name"), (string)x.Attribute("SqlCommand") ?? x.Value);
                ds.Columns.AddRange(((string)x.Attribute("Columns") ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(c => c.Trim()));
                d.DataSources.Add(ds);
            }
            foreach (var x in e.Element("Variables")?.Elements() ?? Enumerable.Empty<XElement>())
                d.Variables.Add(new StiVariable((string)x.Attribute("Name"), (string)x.Attribute("Value")));
            return d;
        }

        internal XElement ToXml()
        {
            return new XElement("Dictionary",
                new XElement("Databases", Databases.OfType<StiOleDbDatabase>().Select(x =>
                    new XElement("StiOleDbDatabase", new XAttribute("Name", x.Name ?? ""), new XAttribute("ConnectionString", x.ConnectionString ?? "")))),
                new XElement("DataSources", DataSources.Select(x =>
                    new XElement("StiOleDbSource", new XAttribute("Name", x.Name ?? ""), new XAttribute("NameInSource", x.NameInSource ?? ""), new XAttribute("SqlCommand", x.SqlCommand ?? ""), new XAttribute("Columns", string.Join(",", x.Columns))))),
                new XElement("Variables", Variables.Select(x =>
                    new XElement("StiVariable", new XAttribute("Name", x.Name ?? ""), new XAttribute("Value", Convert.ToString(x.Value) ?? "")))));
        }
    }
}
