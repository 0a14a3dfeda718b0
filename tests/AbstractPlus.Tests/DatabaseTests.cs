using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Data;
using AbstractPlus.Common;
using AbstractPlus.NAACCRLayout;
using Xunit;

namespace AbstractPlus.Tests
{
    /// <summary>The shipped database scripts: they load, hold the rows the start reads, and the
    /// NAACCR layout agrees with the abstract tables the program saves into.</summary>
    public class DatabaseTests
    {
        static readonly string Folder = TestDatabases.Create();

        static string[] Query(string name, string sql)
        {
            var info = new ProcessStartInfo("sqlite3", "-bail -separator \"|\" \"" + Path.Combine(Folder, name + ".mdb") + "\" \"" + sql.Replace("\"", "\\\"") + "\"")
            { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            using (var p = Process.Start(info))
            {
                string output = p.StandardOutput.ReadToEnd();
                string err = p.StandardError.ReadToEnd();
                p.WaitForExit();
                Assert.True(p.ExitCode == 0, err);
                return output.Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);
            }
        }

        [Fact]
        public void EveryScriptLoadsWithTheRowsTheStartReads()
        {
            foreach (string name in TestDatabases.Names)
                Assert.True(File.Exists(Path.Combine(Folder, name + ".mdb")), name);
            Assert.Equal(new[] { "Generic|0" }, Query("Custom", "SELECT PackageGroup, IsCER FROM CUSTOMIZATIONINFO"));
            Assert.Equal(new[] { "NCCRV210|210", "NCCRV180|180" }, Query("Custom", "SELECT ControlTableName, iNAACCRVersion FROM NAACCRParameters ORDER BY [current]"));
            Assert.Single(Query("Custom", "SELECT * FROM DBOption"));
            Assert.Equal(new[] { "1" }, Query("Custom", "SELECT displayid FROM Preferences WHERE APDefault=-1 AND DisplayType = 1"));
            Assert.Single(Query("AbsPlus", "SELECT * FROM AppConfiguration"));
            Assert.Single(Query("AbsPlus", "SELECT UpdatedOn FROM AutoupdateLog"));
            Assert.Empty(Query("AbsPlus", "SELECT * FROM Users"));
            Assert.Single(Query("Master", "SELECT NorthConVersion, CSVersion, EDITS_Version FROM Database_Version"));
            Assert.Equal(new[] { "http://127.0.0.1:8765/AvailableUpdateInfo.xml" }, Query("Master", "SELECT UpdateCheckURL FROM AutoupdateSource"));
        }

        [Fact]
        public void AYesNoColumnKeepsJetsTrueWhateverIsWritten()
        {
            string folder = TestDatabases.Create();
            var info = new ProcessStartInfo("sqlite3", "\"" + Path.Combine(folder, "Custom.mdb") + "\" \"UPDATE PREFERENCES SET APdefault = 1 WHERE DisplayID = 1; UPDATE DBOption SET CopyDx = 'False'\"")
            { UseShellExecute = false };
            using (var p = Process.Start(info)) p.WaitForExit();
            string db = Path.Combine(folder, "Custom.mdb");
            var q = new ProcessStartInfo("sqlite3", "\"" + db + "\" \"SELECT APdefault FROM Preferences WHERE DisplayID = 1; SELECT CopyDx FROM DBOption\"")
            { UseShellExecute = false, RedirectStandardOutput = true };
            using (var p = Process.Start(q))
            {
                string output = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                Assert.Equal(new[] { "-1", "0" }, output.Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries));
            }
        }

        [Fact]
        public void EveryLayoutItemHasItsColumnAndNoColumnsOverlap()
        {
            foreach (string layout in new[] { "NCCRV210", "NCCRV180" })
            {
                var items = Query("Custom", "SELECT FieldName, APAbsTable, ColumnStart, FieldLength, ColumnStop FROM " + layout + " WHERE ColumnStart > 0 ORDER BY ColumnStart")
                    .Select(r => r.Split('|')).ToList();
                Assert.NotEmpty(items);
                for (int i = 0; i < items.Count; i++)
                {
                    int start = int.Parse(items[i][2]), length = int.Parse(items[i][3]);
                    Assert.Equal(start + length - 1, int.Parse(items[i][4]));
                    Assert.True(start + length - 1 <= 24194, items[i][0]);
                    if (i > 0) Assert.True(int.Parse(items[i - 1][2]) + int.Parse(items[i - 1][3]) <= start, items[i - 1][0] + " overlaps " + items[i][0]);
                    string table = new[] { "Abstracts", "Abstracts_2", "Abstracts_3", "Abstracts_4", "Abstracts_5", "Abstracts_6" }[(int)Math.Log(int.Parse(items[i][1]), 2)];
                    Assert.True(Query("AbsPlus", "SELECT COUNT(*) FROM pragma_table_info('" + table + "') WHERE name = '" + items[i][0] + "' COLLATE NOCASE")[0] == "1", items[i][0] + " not in " + table);
                }
            }
        }

        [Fact]
        public void TheStartReadsItsConfigurationThroughTheProgramsClasses()
        {
            MyConfig.Initialize(Path.Combine(Folder, "MyConfig.cfg"));
            MyConfig.SetOption("AccessDatabasePath", Folder);
            AppConfiguration.LoadAppConfig();
            Assert.True(AppConfiguration.IsGenericVersion);
            Assert.Equal("Production", AppConfiguration.ReleaseMode);
            Assert.Equal(1, AppConfiguration.AutoupdateMethod);
            Assert.Equal(2021, AppConfiguration.LastUpdateChecked.Year);
            Assert.False(AppConfiguration.EnableAutoApplicationUpdate);
            Assert.Equal(1, Preference.GetDefaultDisplayID());
        }

        [Fact]
        public void TheLayoutManagerReadsTheShippedControlTableWithItsColumnTypes()
        {
            var control = new DataTable();
            var messages = new DataTable();
            new OleDbDataAdapter("SELECT * FROM NCCRV210", new OleDbConnection(TestDatabases.ConnectionString(Folder, "Custom"))).Fill(control);
            new OleDbDataAdapter("SELECT MsgID, Message FROM FieldMessages", new OleDbConnection(TestDatabases.ConnectionString(Folder, "Master"))).Fill(messages);
            var manager = new LayoutManager(control, messages);
            Assert.Equal(554, manager.Layout[400].ItemStart);
            Assert.Equal(4, manager.Layout[400].ItemLength);
            Assert.Equal(605, manager.Layout[10000].ItemStart);
            Assert.True(manager.Layout[50].ItemProtected);
            Assert.Equal(4, manager.AbstractTables);
            Assert.Equal(control.Select("ctl_array_crs <> 0 AND ColumnStart > 0").Length + 2, manager.Layout.Count); // and the absrefid and medrefid keys
        }
    }
}
