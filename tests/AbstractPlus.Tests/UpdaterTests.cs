using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AbstractPlus.Autoupdate;
using AbstractPlus.DatabaseUtility;
using Xunit;

namespace AbstractPlus.Tests
{
    /// <summary>
    /// The Autoupdate program (002): finding a package in the update source, applying it, and its
    /// database-update tables; the database utility (006): restoring AbsPlus.mdb from a backup zip.
    /// Databases come from the shipped scripts; the update source is tests/data/autoupdate, read
    /// as the offline folder.
    /// </summary>
    public class UpdaterTests : IDisposable
    {
        readonly string folder = TestDatabases.Create();
        readonly string appFolder, home, workingDirectory = Environment.CurrentDirectory;

        public UpdaterTests()
        {
            // The program folder: the updater reads the installed AbstractPlus.exe's version
            // (21.0.0.0, as the packages of the test source require) from the working directory.
            appFolder = Directory.CreateDirectory(Path.Combine(folder, "App")).FullName;
            home = Path.Combine(folder, "Documents");
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "AbstractPlus.exe"), Path.Combine(appFolder, "AbstractPlus.exe"));
            Environment.CurrentDirectory = appFolder;
            // The updater's log folder, which its start prepares under My Documents.
            Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AbstractPlus", "Logs", "System"));

            SetCommon("gConfigFilePath", Path.Combine(folder, "MyConfig.cfg"));
            SetCommon("gWritableFolder", home);
            SetCommon("gApplicationPath", appFolder);
            string msg = string.Empty;
            var prep = new OnLoadPreparation();
            Assert.True(prep.Initialize(ref msg));
            prep.LoadAppConfiguration();
        }

        public void Dispose()
        {
            Environment.CurrentDirectory = workingDirectory;
            try { Directory.Delete(folder, true); } catch (IOException) { }
        }

        static string Source
        {
            get { return Path.Combine(TestDatabases.ScriptFolder, "..", "..", "..", "tests", "data", "autoupdate"); }
        }

        // Common (the updater's shared state) is internal to the program.
        static readonly Type Common = typeof(GenericUpdate).Assembly.GetType("AbstractPlus.Autoupdate.Common");
        static void SetCommon(string field, object value) { Common.GetField(field, BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, value); }
        static object GetCommon(string field) { return Common.GetField(field, BindingFlags.Static | BindingFlags.NonPublic).GetValue(null); }

        /// <summary>Takes the update info from the source folder, as the offline method does, and
        /// reads the installed generic package from AutoupdateLog, as each pass of the loop does.</summary>
        UpdatePackage FindGenericPackage(out bool found)
        {
            new Update().CopyAutoupdateInfo(Path.Combine(Source, "AvailableUpdateInfo.xml"), (string)GetCommon("updatePackageDir"));
            SetCommon("objCurrentApplicationGenericInfo", new Update().GetCurrentGenericPackageVersionInfo());
            bool isAppUpgrade = false;
            string msg = string.Empty;
            var package = new UpdatePackage();
            found = new GenericUpdate().IsUpdateAvailable(ref isAppUpgrade, "Generic", ref msg, ref package);
            return package;
        }

        List<string> Query(string db, string sql)
        {
            var rows = new List<string>();
            using (var cn = new OleDbConnection(TestDatabases.ConnectionString(folder, db)))
            {
                cn.Open();
                using (var r = new OleDbCommand(sql, cn).ExecuteReader())
                    while (r.Read())
                    {
                        var values = new object[r.FieldCount];
                        r.GetValues(values);
                        rows.Add(string.Join("|", values));
                    }
            }
            return rows;
        }

        [Fact]
        public void APackageNewerThanTheInstalledOneIsFoundAndNoOlderOne()
        {
            bool found;
            UpdatePackage package = FindGenericPackage(out found);
            Assert.True(found);
            Assert.Equal(2, package.PackageVersion);   // version 1 (the installed one) is passed over
            Assert.Equal(0, new Update().GetCurrentCusotmPackageVersionInfo().PackageVersion);   // no custom package yet

            new Update().UpdateAutoupdateLog(package);
            FindGenericPackage(out found);
            Assert.False(found);                        // 2 installed: neither 1 nor 2 is newer
        }

        [Fact]
        public void APackageForAnotherModeProgramNaaccrVersionOrPrerequisiteIsNotTaken()
        {
            bool found;
            UpdatePackage package = FindGenericPackage(out found);
            var installed = (UpdatePackage)GetCommon("objCurrentApplicationGenericInfo");
            var gen = new GenericUpdate();
            string msg = string.Empty;
            Assert.True(gen.IsValidUpdatePackage(package, installed, ref msg));

            package.ReleaseMode = "Beta";
            Assert.False(gen.IsValidUpdatePackage(package, installed, ref msg));
            Assert.Equal("Applicaton mode does not match. Cannot proceed further", msg);
            package.ReleaseMode = "Production";
            package.RequiredAppVersion = "22.0.0.0";
            Assert.False(gen.IsValidUpdatePackage(package, installed, ref msg));
            package.RequiredAppVersion = "21.0.0.0";
            package.RequiredNAACCRVersion = "18.0";
            Assert.False(gen.IsValidUpdatePackage(package, installed, ref msg));
            package.RequiredNAACCRVersion = "21.0";
            package.PackageVersion = 3;
            package.PrereqPackageVersion = 0;           // built on a version older than the installed one
            Assert.False(gen.IsValidUpdatePackage(package, installed, ref msg));

            package.ReleaseMode = "";
            Assert.Throws<Exception>(() => gen.IsValidUpdatePackage(package, installed, ref msg));

            package.ReleaseMode = "Production";
            package.PrereqPackageVersion = 2;           // built on a version not installed yet
            Assert.False(gen.IsValidUpdatePackage(package, installed, ref msg));
        }

        [Fact]
        public void ACustomPackageForThisProgramIsTakenAndOneForAnotherNaaccrVersionIsNot()
        {
            bool found;
            UpdatePackage package = FindGenericPackage(out found);   // its fields serve for a custom package
            package.IsCustomPackage = true;
            new Update().UpdateAutoupdateLog(package);                // custom package 2 installed
            UpdatePackage installed = new Update().GetCurrentCusotmPackageVersionInfo();
            var cust = new CustomUpdate();
            string msg = string.Empty;

            package.PackageVersion = 3;
            Assert.True(cust.IsValidUpdatePackage(package, installed, ref msg));   // requires the installed program, 21.0.0.0
            package.RequiredNAACCRVersion = "18.0";
            Assert.False(cust.IsValidUpdatePackage(package, installed, ref msg));
        }

        [Fact]
        public void ApplyingAPackageCopiesItsFilesUpdatesItsTablesAndIsLogged()
        {
            ((AbstractPlus.Autoupdate.AppConfiguration)GetCommon("objAppConfig")).AutoupdateMethod = 2;   // from a folder
            bool found;
            UpdatePackage package = FindGenericPackage(out found);
            string msg = string.Empty;

            Assert.True(new GenericUpdate().ApplyUpdate(package, true, ref msg, Path.Combine(Source, "GenericUpdate")));
            new Update().UpdateAutoupdateLog(package);

            Assert.True(File.Exists(Path.Combine(appFolder, "ReleaseNotes_2.txt")));
            Assert.False(File.Exists(Path.Combine(appFolder, "update.mdb")));
            Assert.Equal(new[] { "Reports21.chm" }, Query("Master", "SELECT ReportHelp FROM HelpFile"));
            Assert.Equal(new[] { "1|False", "2|False" }, Query("AbsPlus", "SELECT PackageVersion, IsCustomPackage FROM AutoupdateLog ORDER BY ID"));
        }

        /// <summary>Serves the test source on 127.0.0.1 (a free port, written into the update info
        /// in place of 8765) while the action runs; Master.mdb's AutoupdateSource names it.</summary>
        void WithUpdateServer(Action<int> action)
        {
            var probe = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            probe.Start();
            int port = ((System.Net.IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            var listener = new System.Net.HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            var serving = new System.Threading.Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        var context = listener.GetContext();
                        string file = Path.Combine(Source, context.Request.Url.AbsolutePath.TrimStart('/'));
                        byte[] body = File.Exists(file) ? File.ReadAllBytes(file) : null;
                        if (body != null && file.EndsWith(".xml"))
                            body = System.Text.Encoding.UTF8.GetBytes(File.ReadAllText(file).Replace(":8765/", ":" + port + "/"));
                        context.Response.StatusCode = body == null ? 404 : 200;
                        if (body != null) context.Response.OutputStream.Write(body, 0, body.Length);
                        context.Response.Close();
                    }
                }
                catch (Exception) { }   // the listener was stopped
            }) { IsBackground = true };
            serving.Start();
            try
            {
                using (var cn = new OleDbConnection(TestDatabases.ConnectionString(folder, "Master")))
                {
                    cn.Open();
                    var cmd = new OleDbCommand("UPDATE AutoupdateSource SET UpdateCheckURL = ?", cn);
                    cmd.Parameters.AddWithValue("?", "http://127.0.0.1:" + port + "/AvailableUpdateInfo.xml");
                    cmd.ExecuteNonQuery();
                }
                string msg = string.Empty;
                new OnLoadPreparation().Initialize(ref msg);
                action(port);
            }
            finally
            {
                listener.Stop();
                serving.Join(5000);
            }
        }

        [Fact]
        public void APackageIsDownloadedFromTheUpdateServerAndApplied()
        {
            WithUpdateServer(port =>
            {
                string msg = string.Empty;
                Assert.True(new Update().DownloadAutoupdateInfo((string)GetCommon("updatePackageDir"), ref msg));
                SetCommon("objCurrentApplicationGenericInfo", new Update().GetCurrentGenericPackageVersionInfo());
                bool isAppUpgrade = false;
                var package = new UpdatePackage();
                Assert.True(new GenericUpdate().IsUpdateAvailable(ref isAppUpgrade, "Generic", ref msg, ref package));
                Assert.Equal("http://127.0.0.1:" + port + "/GenericUpdate/Generic2.ZIP", package.PackageDownloadPath);

                Assert.True(new GenericUpdate().ApplyUpdate(package, false, ref msg));   // method 1: online
                Assert.True(File.Exists(Path.Combine(appFolder, "ReleaseNotes_2.txt")));
                Assert.Equal(new[] { "Reports21.chm" }, Query("Master", "SELECT ReportHelp FROM HelpFile"));

                // A package the server does not have stops the update.
                package.PackageDownloadPath = "http://127.0.0.1:" + port + "/GenericUpdate/Generic3.ZIP";
                Assert.ThrowsAny<Exception>(() => new GenericUpdate().ApplyUpdate(package, false, ref msg));
            });
        }

        [Fact]
        public void ADatabaseUpdateTableReplacesItsTargetTable()
        {
            string script = Path.Combine(folder, "update.sql"), update = Path.Combine(folder, "update.mdb");
            File.WriteAllText(script,
                "CREATE TABLE [Master_AutoupdateSource] ([ID] INTEGER PRIMARY KEY, [UpdateCheckURL] TEXT(255), [Note] TEXT(50));\n" +
                "INSERT INTO [Master_AutoupdateSource] VALUES (7, 'http://127.0.0.1:9999/AvailableUpdateInfo.xml', 'mirror');\n" +
                "INSERT INTO [Master_AutoupdateSource] VALUES (8, 'http://127.0.0.1:9998/AvailableUpdateInfo.xml', 'second');\n");
            TestDatabases.Make(script, update);

            Assert.True(new Update().ApplyDatabaseUpdate(update));

            Assert.Equal(new[] { "7|http://127.0.0.1:9999/AvailableUpdateInfo.xml|mirror", "8|http://127.0.0.1:9998/AvailableUpdateInfo.xml|second" },
                Query("Master", "SELECT ID, UpdateCheckURL, Note FROM AutoupdateSource ORDER BY ID"));
            Assert.Single(Query("Master", "SELECT * FROM HelpFile"));   // the other tables stay

            // A table for a database that is not there stops the update.
            File.WriteAllText(script, "CREATE TABLE [Nowhere_Codes] ([Code] TEXT(5));\n");
            File.Delete(update);
            TestDatabases.Make(script, update);
            Exception e = Assert.Throws<Exception>(() => new Update().ApplyDatabaseUpdate(update));
            Assert.Contains("Nowhere.mdb not found", e.Message);

            // A table whose primary key spans two columns keeps that key: rows sharing the first
            // key column are all copied.
            File.WriteAllText(script,
                "CREATE TABLE [Master_SiteCodes] ([Site] TEXT(4), [Code] TEXT(4), [Note] TEXT(20), PRIMARY KEY ([Site], [Code]));\n" +
                "INSERT INTO [Master_SiteCodes] VALUES ('C50', '1', 'first');\n" +
                "INSERT INTO [Master_SiteCodes] VALUES ('C50', '2', 'second');\n");
            File.Delete(update);
            TestDatabases.Make(script, update);
            Assert.True(new Update().ApplyDatabaseUpdate(update));
            Assert.Equal(new[] { "C50|1|first", "C50|2|second" }, Query("Master", "SELECT Site, Code, Note FROM SiteCodes ORDER BY Code"));
        }

        /// <summary>Presses the restore button of the utility; closes the message boxes it shows
        /// (modal, on this thread) and returns their captions.</summary>
        List<string> Restore(string zipFile)
        {
            // What the form's Load reads: MyConfig.cfg (naming the database folder) and the log.
            AbstractPlus.Common.MyConfig.Initialize(Path.Combine(folder, "MyConfig.cfg"));
            AbstractPlus.Common.AppConfiguration.DatabasePath = folder;
            AbstractPlus.Logger.Log.LogFilePath = Path.Combine(folder, "Restore.txt");
            var captions = new List<string>();
            using (var form = new RestoreDatabase())
            using (var timer = new Timer { Interval = 100 })
            {
                ((TextBox)typeof(RestoreDatabase).GetField("txtRestoreFile", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form)).Text = zipFile;
                timer.Tick += (s, e) =>
                {
                    foreach (Form f in new List<Form>(Application.OpenForms.Cast<Form>()))
                        if (f.GetType().Name == "MessageBoxForm") { captions.Add(f.Text); f.Close(); }
                };
                timer.Start();
                typeof(RestoreDatabase).GetMethod("btnRestore_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { form, EventArgs.Empty });
            }
            return captions;
        }

        [Fact]
        public void ARestoreFromAZipPutsAbsPlusBack()
        {
            string backup = Path.Combine(folder, "Backup");
            Directory.CreateDirectory(backup);
            File.Copy(Path.Combine(folder, "AbsPlus.mdb"), Path.Combine(backup, "AbsPlus.mdb"));
            using (var cn = new OleDbConnection(TestDatabases.ConnectionString(backup, "AbsPlus")))
            {
                cn.Open();
                new OleDbCommand("UPDATE AppConfiguration SET ExportPath = 'FromBackup'", cn).ExecuteNonQuery();
            }
            string zipFile = Path.Combine(folder, "MDBS_backup.zip");
            using (var zip = new Ionic.Zip.ZipFile())
            {
                zip.AddFile(Path.Combine(backup, "AbsPlus.mdb"), "");
                zip.Save(zipFile);
            }

            Assert.Equal(new[] { "Database Restore" }, Restore(zipFile));

            Assert.Equal(new[] { "FromBackup" }, Query("AbsPlus", "SELECT ExportPath FROM AppConfiguration"));
            string[] kept = Directory.GetFiles(folder, "AbsPlus_*.mdb");
            Assert.Single(kept);
            Assert.Equal(new[] { "" }, Query(Path.GetFileNameWithoutExtension(kept[0]), "SELECT ExportPath FROM AppConfiguration"));
        }

        [Fact]
        public void ARestoreFromABadZipLeavesAbsPlusAsItWas()
        {
            string zipFile = Path.Combine(folder, "MDBS_broken.zip");
            File.WriteAllText(zipFile, "not a zip archive");

            Assert.Equal(new[] { "Restoring Abstract Plus Database" }, Restore(zipFile));

            Assert.Equal(new[] { "" }, Query("AbsPlus", "SELECT ExportPath FROM AppConfiguration"));
        }

        [Fact]
        public void ARestoreFromAZipWithoutAbsPlusLeavesAbsPlusAsItWas()
        {
            string zipFile = Path.Combine(folder, "MDBS_custom.zip");
            using (var zip = new Ionic.Zip.ZipFile())
            {
                zip.AddFile(Path.Combine(folder, "Custom.mdb"), "");
                zip.Save(zipFile);
            }

            Assert.Equal(new[] { "Restoring Abstract Plus Database" }, Restore(zipFile));

            Assert.Equal(new[] { "" }, Query("AbsPlus", "SELECT ExportPath FROM AppConfiguration"));
        }
    }
}
