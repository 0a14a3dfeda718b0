using System;
using System.Diagnostics;
using System.IO;

namespace AbstractPlus.Tests
{
    /// <summary>
    /// Makes a temporary folder holding the program's databases (AbsPlus.mdb, Custom.mdb,
    /// Master.mdb, Local.mdb, Audit.mdb), each written with the sqlite3 tool from the script that
    /// ships in 001_AbstractPlus/src/Databases, and a MyConfig.cfg naming that folder.
    /// </summary>
    public static class TestDatabases
    {
        public static readonly string[] Names = { "AbsPlus", "Custom", "Master", "Local", "Audit" };

        /// <summary>The folder of the shipped scripts, found upward from the test assembly.</summary>
        public static string ScriptFolder
        {
            get
            {
                var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                while (dir != null && !Directory.Exists(Path.Combine(dir.FullName, "001_AbstractPlus", "src", "Databases")))
                    dir = dir.Parent;
                if (dir == null) throw new DirectoryNotFoundException("001_AbstractPlus/src/Databases");
                return Path.Combine(dir.FullName, "001_AbstractPlus", "src", "Databases");
            }
        }

        /// <summary>A new folder with every database and MyConfig.cfg; returns its path.</summary>
        public static string Create()
        {
            string folder = Path.Combine(Path.GetTempPath(), "AbstractPlusDb_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            foreach (string name in Names)
                Make(Path.Combine(ScriptFolder, name + ".sql"), Path.Combine(folder, name + ".mdb"));
            WriteConfig(Path.Combine(folder, "MyConfig.cfg"), folder);
            return folder;
        }

        /// <summary>Writes database file from an SQL script with the sqlite3 tool.</summary>
        public static void Make(string script, string file)
        {
            var info = new ProcessStartInfo("sqlite3", "-bail \"" + file + "\" \".read '" + script.Replace("'", "''") + "'\"")
            {
                UseShellExecute = false,
                RedirectStandardError = true,
                RedirectStandardOutput = true
            };
            using (var p = Process.Start(info))
            {
                string err = p.StandardError.ReadToEnd();
                p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                if (p.ExitCode != 0) throw new InvalidOperationException("sqlite3 " + script + ": " + err);
            }
        }

        /// <summary>A MyConfig.cfg (DataSet ConfigOpt, table ConfigValues) whose database path is folder.</summary>
        public static void WriteConfig(string configFile, string folder)
        {
            string text = File.ReadAllText(Path.Combine(ScriptFolder, "..", "MyConfig.cfg"));
            text = text.Replace("<OptionValue>Data</OptionValue>", "<OptionValue>" + folder + "</OptionValue>");
            File.WriteAllText(configFile, text);
        }

        /// <summary>The Jet connection string the program builds for one of the databases.</summary>
        public static string ConnectionString(string folder, string name)
        {
            return "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + Path.Combine(folder, name + ".mdb") + "; Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;";
        }
    }
}
