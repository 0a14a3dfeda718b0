/*
 * Restores the main Access database from a zip backup and compacts it in place, all from one
 * Windows Forms window. On load it reads MyConfig.cfg into AppConfiguration and resolves the
 * database folder. It then checks that the required .mdb files are there, builds Jet connection
 * strings and points the shared Log at a file. Restore renames the live AbsPlus.mdb to a
 * timestamped copy, extracts the chosen zip over the database folder, and copies the renamed file
 * back if any step fails. Compact writes a compacted temporary copy through JRO and copies it over
 * the original, and Close launches AbstractPlus.exe before exiting.
 */
using Ionic.Zip;
using JRO;
using AbstractPlus.Common;
using AbstractPlus.Logger;
using System;
using System.Data.OleDb;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AbstractPlus.DatabaseUtility
{
    public class RestoreDatabase : System.Windows.Forms.Form
    {
        //Variables
        bool isDebugMode;
        /// <summary>
        /// Captured when the form object is built; only the relative-path branch of
        /// PrepareConnectionStrings reads it, while other methods read Environment.CurrentDirectory
        /// directly.
        /// </summary>
        string applicationPath = Environment.CurrentDirectory.ToString();
        /// <summary>
        /// Base name for both the live file (AbsPlus.mdb) and the timestamped backup names built in
        /// btnRestore_Click.
        /// </summary>
        string dbName = "AbsPlus";
        /// <summary>
        /// Goes into the Jet OLEDB:Database Password part of every connection string that
        /// PrepareConnectionStrings builds.
        /// </summary>
        string databasePassword = "<database-password>";
        /// <summary>
        /// The Jet 4.0 OLE DB provider prefix shared by all five connection strings.
        /// </summary>
        string provider = "Provider=Microsoft.Jet.OLEDB.4.0";
        /// <summary>
        /// The five connection strings stay empty until PrepareConnectionStrings reaches its end
        /// without exiting early.
        /// </summary>
        string absPlusConnString = "";
        string customConnString = "";
        string masterConnString = "";
        string localConnString = "";
        string auditConnString = "";
        /// <summary>
        /// instance is the restore timestamp in yyyyMMdd_HHmmss form, and backUpFileName is
        /// "AbsPlus_" followed by that timestamp.
        /// </summary>
        string instance, backUpFileName;
        /// <summary>
        /// Set only when the TempFolderPath option is non-blank.
        /// </summary>
        string tempFolderPath;
        /// <summary>
        /// Documents\AbstractPlus\MDBS, used by PrepareConnectionStrings when the configured path
        /// is null or shorter than four characters.
        /// </summary>
        string myDocDatabasePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AbstractPlus", "MDBS");
        /// <summary>
        /// Set by LoadAppConfigurationFromMyConfig, always ending in a "System" folder, and read by
        /// PrepareLogFile; the Load handler calls them in that order.
        /// </summary>
        string logFilePath;

        //Controls
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox groupBox1;
        internal System.Windows.Forms.GroupBox GroupBox4;
        internal System.Windows.Forms.TextBox txtPassword;
        internal System.Windows.Forms.GroupBox groupBox2;
        internal System.Windows.Forms.TextBox txtRestoreFile;
        internal System.Windows.Forms.Button btnSearch;
        internal System.Windows.Forms.Label lblMsg;
        internal System.Windows.Forms.Button btnClose;
        internal System.Windows.Forms.Button btnRestore;
        internal System.Windows.Forms.OpenFileDialog OpenFileDialog;
        private System.Windows.Forms.Button btnCompactDatabase;

        // Form initialzation
        private void RestoreDatabase_Load(object sender, System.EventArgs e)
        {
            //Read configuration from MyConfig.cfg file
            MyConfig.Initialize(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MyConfig.cfg"));

            //Load global config settings in memory AppConfiguration
            AppConfiguration.LoadAppConfig();

            //Load more application configuraation properties in memory from MyConfig file. 
            LoadAppConfigurationFromMyConfig();

            //Prepare connection strings
            PrepareConnectionStrings();

            //Temp Folder 
            PrepareTempFolder();

            //Log File for the application which includes technical logging
            PrepareLogFile();
        }

        /// <summary>
        /// Finalizes AppConfiguration.DatabasePath and builds the connection strings, so
        /// LoadAppConfigurationFromMyConfig must run first. Only a missing AbsPlus.mdb makes it
        /// return false. For Master.mdb or Custom.mdb, Application.Exit only asks the message loop
        /// to end, so this method goes on to build the strings and returns true.
        /// </summary>
        private bool PrepareConnectionStrings()
        {
            try
            {
                if (AppConfiguration.DatabasePath == null)
                {
                    AppConfiguration.DatabasePath = myDocDatabasePath;
                }
                else if (AppConfiguration.DatabasePath.Trim().Length < 4)
                {
                    // A trimmed length under 4 is taken as unusable: "C:\" is 3 characters, so it
                    // falls back to the Documents folder.
                    AppConfiguration.DatabasePath = myDocDatabasePath;
                }
                // A folder named relative to the working directory ("MDBS", or "Data" as shipped)
                // is made absolute: the paths below join it with '\', which Mono's path mapping
                // reads as a folder only in a path that also holds a '/'.
                else if (!Path.IsPathRooted(AppConfiguration.DatabasePath))
                {
                    // Example: applicationPath C:\App with "MDBS" becomes C:\App\MDBS.
                    AppConfiguration.DatabasePath = Path.Combine(applicationPath, AppConfiguration.DatabasePath);
                }

                bool IsDatabaseExists = System.IO.File.Exists(Path.Combine(AppConfiguration.DatabasePath, "AbsPlus.mdb"));
                if (!IsDatabaseExists)
                {
                    System.Windows.Forms.MessageBox.Show("AbsPlus.mdb not found in the following location. Please correct database path in MyConfig.cfg file " + Environment.NewLine + Environment.NewLine + AppConfiguration.DatabasePath, "Database Location", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    System.Windows.Forms.Application.Exit();
                    // Stops here so no connection string points at a folder without the main
                    // database.
                    return false;
                }

                bool IsMasterDatabaseExists = System.IO.File.Exists(Path.Combine(AppConfiguration.DatabasePath, "Master.mdb"));
                if (!IsMasterDatabaseExists)
                {
                    System.Windows.Forms.MessageBox.Show("Master.mdb not found in the following location. Please specify database path in MyConfig.cfg file " + Environment.NewLine + Environment.NewLine + AppConfiguration.DatabasePath, "Database Location", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    System.Windows.Forms.Application.Exit();
                }
                bool IsCustomDatabaseExists = System.IO.File.Exists(Path.Combine(AppConfiguration.DatabasePath, "Custom.mdb"));
                if (!IsCustomDatabaseExists)
                {
                    System.Windows.Forms.MessageBox.Show("Custom.mdb not found in the following location. Please specify database path in MyConfig.cfg file " + Environment.NewLine + Environment.NewLine + AppConfiguration.DatabasePath, "Database Location", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    System.Windows.Forms.Application.Exit();
                }

                Log.Write("AbstractPlus.DatabaseUtility\\RestoreDatabase", "Access Database Path " + AppConfiguration.DatabasePath, true);
                absPlusConnString = provider + "; Data Source=" + AppConfiguration.DatabasePath + "\\Absplus.mdb; Jet OLEDB:Database Password=" + databasePassword + ";";
                customConnString = provider + "; Data Source=" + AppConfiguration.DatabasePath + "\\Custom.mdb; Jet OLEDB:Database Password=" + databasePassword + ";";
                masterConnString = provider + "; Data Source=" + AppConfiguration.DatabasePath + "\\Master.mdb; Jet OLEDB:Database Password=" + databasePassword + ";";
                localConnString = provider + "; Data Source=" + AppConfiguration.DatabasePath + "\\Local.mdb; Jet OLEDB:Database Password=" + databasePassword + ";";
                auditConnString = provider + "; Data Source=" + AppConfiguration.DatabasePath + "\\Audit.mdb; Jet OLEDB:Database Password=" + databasePassword + ";";
                return true;
            }
            catch (System.Exception ex)
            {
                Log.Write("AbstractPlus.DatabaseUtility\\RestoreDatabase.PrepareConnectionStrings", ex.Message, true);
                // Logged, then passed on to RestoreDatabase_Load, which has no catch of its own.
                throw ex;
            }
        }
        /// <summary>
        /// For each of the LogFilePath and TempFolderPath options, a blank value hands the current
        /// directory to CriticalFolder, and a non-blank value is stored unchanged. Errors go to a
        /// message box rather than Log, because PrepareLogFile has not yet set the log path when
        /// this runs.
        /// </summary>
        private void PrepareTempFolder()
        {
            try
            {

                if (MyConfig.GetOption("LogFilePath").Trim().Length == 0)
                {
                    CriticalFolder.CreateLogFolder(System.Environment.CurrentDirectory);
                }
                else
                {
                    AppConfiguration.LogFilePath = MyConfig.GetOption("LogFilePath");
                }

                //Temp Folder
                if (MyConfig.GetOption("TempFolderPath").Trim().Length == 0)
                {
                    CriticalFolder.CreateTempFolder(System.Environment.CurrentDirectory);
                }
                else
                {
                    tempFolderPath = MyConfig.GetOption("TempFolderPath");
                }
            }
            catch (System.Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("AbstractPlus.DatabaseUtility\\RestoreDatabase.PrepareTempFolder" + Environment.NewLine + ex.Message, "Preparing Temp Folder", MessageBoxButtons.OK);
            }

        }
        /// <summary>
        /// Points the static Log at the utility's own file, calls Reset, then writes a first entry.
        /// </summary>
        private void PrepareLogFile()
        {
            string logFileName;
            string strFileName = "AbstractPlus.DatabaseRestore.txt";
            try
            {
                if (logFilePath.Trim() == "")
                {
                    // With a blank logFilePath this yields the relative path
                    // System\AbstractPlus.DatabaseRestore.txt under the working directory.
                    logFileName = Path.Combine(logFilePath, "System", strFileName);
                }
                else
                {
                    // Example: D:\Logs\System gives
                    // D:\Logs\System\AbstractPlus.DatabaseRestore.txt.
                    logFileName = Path.Combine(logFilePath.Trim(), strFileName);
                }

                Log.LogFilePath = logFileName;
                Log.Reset();
                Log.Write("AbstractPlus.DatabaseUtility/RestoreDatabase.PrepareLogFile", "Abstract Plus Configuration is loaded", true);

            }
            catch (System.Exception)
            {
                // Shows only the method label; the exception text is not displayed.
                System.Windows.Forms.MessageBox.Show("AbstractPlus.DatabaseUtility/RestoreDatabase.PrepareLogFile", "Preparing Log file", MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// Copies the database path, debug flag and log folder from MyConfig, so
        /// MyConfig.Initialize must have run. On an exception it logs, shows the message and
        /// returns false, but the Load handler ignores the result and continues.
        /// </summary>
        public bool LoadAppConfigurationFromMyConfig()
        {
            try
            {
                AppConfiguration.DatabasePath = MyConfig.GetOption("AccessDatabasePath");
                // TryParse leaves isDebugMode false unless the option reads "true" in any letter
                // case.
                Boolean.TryParse(MyConfig.GetOption("IsDebugMode").ToString(), out isDebugMode);
                if (MyConfig.GetOption("LogFilePath").ToString().Trim() != "")
                {
                    // Example: option D:\Logs gives D:\Logs\System.
                    logFilePath = Path.Combine(MyConfig.GetOption("LogFilePath"), "System"); ;
                }
                else
                {
                    logFilePath = Path.Combine(Environment.CurrentDirectory, "Logs", "System"); ;
                }

                // Because this runs before PrepareConnectionStrings, a null option ends as
                // <working dir>\MDBS here. The Documents fallback there then applies only to
                // values shorter than four characters.
                if (AppConfiguration.DatabasePath == null)
                {
                    AppConfiguration.DatabasePath = Path.Combine(Environment.CurrentDirectory, "MDBS");
                }

                return true;
            }
            catch (System.Exception ex)
            {
                Log.Write("AbstractPlus.DatabaseUtility/RestoreDatabase.LoadAppConfigurationFromMyConfig ", ex.Message, true);
                MessageBox.Show(ex.Message);
                return false;
            }
        }
        /// <summary>
        /// Builds only the controls; configuration is read in the Load handler, so the fields the
        /// buttons use are ready only after the form is shown.
        /// </summary>
        public RestoreDatabase()
        {
            InitializeComponent();
        }

        //Button Clcik
        private void btnRestore_Click(object sender, EventArgs e)
        {
            // Holds the path of the live AbsPlus.mdb, which the zip is expected to recreate.
            string absPlusZIPFile = "";
            string absPlusBackupName = "";
            // Lets the catch put the original back only when the move actually happened.
            bool isRenamed = false;
            try
            {
                Log.Write("AbstractPlus.DatabaseUtility\\RestoreDatabase", "Access Database Path " + AppConfiguration.DatabasePath, true);

                if (txtRestoreFile.Text.Length == 0)
                {
                    MessageBox.Show("Please select the file to restore", "Restoring Database", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                // The process name has no .exe suffix and the comparison is exact, so only a
                // process named "AbstractPlus" blocks the restore.
                if (IsProcessOpen("AbstractPlus"))
                {
                    MessageBox.Show("Please close Abstract Plus first", "Restoring Abstracts Plus Database", MessageBoxButtons.OK);
                    return;
                }


                // The timestamp keeps backup names unique to the second; File.Move throws
                // IOException if the target name already exists.
                instance = DateTime.Now.ToString("yyyyMMdd_HHmmss");
                backUpFileName = dbName + "_" + instance;

                // Example: C:\App\MDBS gives C:\App\MDBS\AbsPlus.mdb and
                // C:\App\MDBS\AbsPlus_<timestamp>.mdb.
                absPlusZIPFile = String.Format("{0}\\{1}.mdb", AppConfiguration.DatabasePath, dbName);
                absPlusBackupName = String.Format("{0}\\{1}.mdb", AppConfiguration.DatabasePath, backUpFileName);

                //Rename existing AbsPlus
                File.Move(absPlusZIPFile, absPlusBackupName);
                // Set after the move succeeds; if AbsPlus.mdb was missing, Move throws first and
                // the catch copies nothing.
                isRenamed = true;
                String absPlusFromZIP = String.Format("{0}\\{1}.mdb",
                                      AppConfiguration.DatabasePath, dbName);
                //Restore zip file
                using (ZipFile zip = ZipFile.Read(txtRestoreFile.Text.Trim()))
                {

                    // An empty box leaves the archive password unset, so unencrypted zips extract
                    // normally.
                    if (txtPassword.Text.Length > 0)
                    {
                        zip.Password = txtPassword.Text;
                    }
                    // Every entry lands in the database folder with its relative folder path kept,
                    // replacing any same-named file there.
                    zip.ExtractAll(AppConfiguration.DatabasePath, ExtractExistingFileAction.OverwriteSilently);
                }
                // The archive must hold AbsPlus.mdb at its top level; otherwise this throws so the
                // catch restores the renamed copy.
                if (!File.Exists(absPlusZIPFile))
                {
                    throw new FileNotFoundException("AbsPlus.mdb was not found in the selected backup file.", absPlusZIPFile);
                }

                MessageBox.Show("Database restored successfully." + Environment.NewLine + Environment.NewLine +
                                "Existing Database is named to " + Path.GetFileName(absPlusBackupName), "Database Restore", MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                // Copy with overwrite replaces any partly extracted AbsPlus.mdb and still leaves
                // the timestamped backup on disk.
                if (isRenamed && File.Exists(absPlusBackupName))
                {
                    File.Copy(absPlusBackupName, absPlusZIPFile, true);
                }
                string strMessage = "Restoring Abstract Plus Database";
                // A wrong or missing zip password is recognized by the default message text of
                // BadPasswordException rather than by its type.
                if (ex.Message == "Exception of type 'Ionic.Zip.BadPasswordException' was thrown.")
                {
                    Log.Write("AbstractPlus.DatabaseUtility\\RestoreDatabase", "Backed-up Database is password protected.", true);
                    MessageBox.Show("Backed-up Database is password protected." + Environment.NewLine + "Please Enter Password", strMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                else
                {
                    MessageBox.Show(ex.Message, strMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    Log.Write("AbstractPlus.DatabaseUtility\\RestoreDatabase.btnRestore_Click", ex.Message, true);
                }
            }

        }
        /// <summary>
        /// The box is first set to the configured backup path and then replaced by the chosen file
        /// only when the dialog returns OK; on Cancel it keeps the backup path.
        /// </summary>
        private void btnSearch_Click(object sender, EventArgs e)
        {
            try
            {
                DialogResult result = OpenFileDialog.ShowDialog();
                txtRestoreFile.Text = AppConfiguration.DataBaseBackupPath;

                if (result == DialogResult.OK)
                {
                    txtRestoreFile.Text = OpenFileDialog.FileName;
                }
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        /// <summary>
        /// Scans every running process and returns true at the first whose name equals appName
        /// exactly (case-sensitive), false when none matches.
        /// </summary>
        private bool IsProcessOpen(string appName)
        {
            Process[] proc = Process.GetProcesses();
            foreach (Process p in proc)
            {
                // Mono reads a process's name only when asked, and one that has exited since the
                // list was taken has none (Windows takes the names with the list): it is skipped.
                try
                {
                    if (p.ProcessName == appName)
                    {
                        return true;
                    }
                }
                catch (InvalidOperationException) { }
            }
            return false;
        }
        private void btnCompactDatabase_Click(object sender, EventArgs e)
        {
            // Always targets AbsPlus.mdb in the configured folder, not the file named in the
            // restore box.
            String strDatabasePath = Path.Combine(AppConfiguration.DatabasePath.Trim(), "AbsPlus.mdb");

            try
            {
                if ((CompactAndRepair(strDatabasePath)))
                {
                    MessageBox.Show("Successfully Compacted/Repaired" + Environment.NewLine + Environment.NewLine + strDatabasePath,
                        "Database Compatct/Repair", MessageBoxButtons.OK);
                }
                else
                {
                    MessageBox.Show("Problem occurred in btnCompactDatabase_Click", "", MessageBoxButtons.OK);
                }
            }
            catch (System.Exception ex)
            {
                Log.Write("AbstractPlus.DatabaseUtility/RestoreDatabase.btnCompactDatabase_Click", ex.Message, true);
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Compacts into a new file and then copies it over the original, because JRO's
        /// CompactDatabase writes to a separate destination that must not already exist. Returns
        /// false after logging and showing the error when any step throws.
        /// </summary>
        private bool CompactAndRepair(string accessFile)
        {
            string TempFile;
            try
            {
                // GetRandomFileName returns an eight-character name with a three-character
                // extension, so the result is e.g. C:\App\MDBS\<random>.<ext>.mdb. It sits in the
                // same folder as the source, so the later copy stays on one drive.
                TempFile = Path.Combine(Path.GetDirectoryName(accessFile), Path.GetRandomFileName() + Path.GetExtension(accessFile));

                var originalSource = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + accessFile + " ;Jet OLEDB:Database Password='<database-password>'";
                // The destination carries the same password, so the compacted copy stays protected
                // with it.
                var destinationSource = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + TempFile + "; Jet OLEDB:Database " + " Password='<database-password>'";

                // Creates the JRO JetEngine.
                JetEngine jro = new JetEngine();
                jro.CompactDatabase(originalSource, destinationSource);
                FileInfo fi = new FileInfo(TempFile);

                // Overwrites the original; this throws if another process holds AbsPlus.mdb open,
                // and the method then returns false.
                fi.CopyTo(accessFile, true);

                fi.Delete();
                return true;
            }
            catch (System.Exception ex)
            {
                Log.Write("AbstractPlus.DatabaseUtility/RestoreDatabase.CompactAndRepair", ex.Message, true);
                MessageBox.Show(ex.Message);
                return false;
            }

        }
        private void btnClose_Click(object sender, EventArgs e)
        {

            // Runs AbstractPlus.exe from the current working directory. If starting it throws, the
            // message is shown and this utility stays open.
            ProcessStartInfo startInfo = new ProcessStartInfo();
            try
            {
                startInfo.FileName = Path.Combine(Environment.CurrentDirectory, "AbstractPlus.exe");
                startInfo.WindowStyle = ProcessWindowStyle.Normal;

                // Waits until the new process's main window accepts input before this utility
                // exits.
                Process.Start(startInfo).WaitForInputIdle();

                Application.Exit();
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message, "Starting Abstract Plus", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Disposes the components container when it exists, then lets the base form dispose its
        /// child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: every control sits inside groupBox1, and anchors keep the three buttons
        /// on the bottom edge when the form resizes. The Click handlers and the Load handler are
        /// wired here. txtPassword.MaxLength of 10 caps a typed zip password at ten characters.
        /// </summary>
        private void InitializeComponent()
        {
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.btnCompactDatabase = new System.Windows.Forms.Button();
            this.GroupBox4 = new System.Windows.Forms.GroupBox();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.txtRestoreFile = new System.Windows.Forms.TextBox();
            this.btnSearch = new System.Windows.Forms.Button();
            this.lblMsg = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnRestore = new System.Windows.Forms.Button();
            this.OpenFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.groupBox1.SuspendLayout();
            this.GroupBox4.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.btnCompactDatabase);
            this.groupBox1.Controls.Add(this.GroupBox4);
            this.groupBox1.Controls.Add(this.groupBox2);
            this.groupBox1.Controls.Add(this.lblMsg);
            this.groupBox1.Controls.Add(this.btnClose);
            this.groupBox1.Controls.Add(this.btnRestore);
            this.groupBox1.Location = new System.Drawing.Point(13, 13);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(573, 265);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            // 
            // btnCompactDatabase
            // 
            this.btnCompactDatabase.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCompactDatabase.Location = new System.Drawing.Point(225, 214);
            this.btnCompactDatabase.Name = "btnCompactDatabase";
            this.btnCompactDatabase.Size = new System.Drawing.Size(115, 30);
            this.btnCompactDatabase.TabIndex = 54;
            this.btnCompactDatabase.Text = "Compact Database";
            this.btnCompactDatabase.UseVisualStyleBackColor = true;
            this.btnCompactDatabase.Click += new System.EventHandler(this.btnCompactDatabase_Click);
            // 
            // GroupBox4
            // 
            this.GroupBox4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.GroupBox4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.GroupBox4.Controls.Add(this.txtPassword);
            this.GroupBox4.Location = new System.Drawing.Point(20, 129);
            this.GroupBox4.Name = "GroupBox4";
            this.GroupBox4.Size = new System.Drawing.Size(532, 67);
            this.GroupBox4.TabIndex = 13;
            this.GroupBox4.TabStop = false;
            this.GroupBox4.Text = "If the zip file was encrypted - Please enter in the Password below:";
            // 
            // txtPassword
            // 
            this.txtPassword.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtPassword.Location = new System.Drawing.Point(6, 31);
            this.txtPassword.MaxLength = 10;
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(481, 20);
            this.txtPassword.TabIndex = 2;
            // 
            // groupBox2
            // 
            this.groupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox2.Controls.Add(this.txtRestoreFile);
            this.groupBox2.Controls.Add(this.btnSearch);
            this.groupBox2.Location = new System.Drawing.Point(20, 54);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(532, 56);
            this.groupBox2.TabIndex = 12;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Select the file to restore.";
            // 
            // txtRestoreFile
            // 
            this.txtRestoreFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtRestoreFile.Location = new System.Drawing.Point(4, 20);
            this.txtRestoreFile.Name = "txtRestoreFile";
            this.txtRestoreFile.Size = new System.Drawing.Size(483, 20);
            this.txtRestoreFile.TabIndex = 0;
            // 
            // btnSearch
            // 
            this.btnSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSearch.Image = global::AbstractPlus.DatabaseUtility.Properties.Resources.folder_explore;
            this.btnSearch.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.btnSearch.Location = new System.Drawing.Point(493, 14);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(30, 30);
            this.btnSearch.TabIndex = 1;
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // lblMsg
            // 
            this.lblMsg.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold);
            this.lblMsg.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblMsg.Location = new System.Drawing.Point(17, 23);
            this.lblMsg.Name = "lblMsg";
            this.lblMsg.Size = new System.Drawing.Size(535, 28);
            this.lblMsg.TabIndex = 14;
            this.lblMsg.Text = "Existing AbsPlus.mdb file will be renamed as AbsPlus.001";
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Image = global::AbstractPlus.DatabaseUtility.Properties.Resources.folder_explore;
            this.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.btnClose.Location = new System.Drawing.Point(462, 214);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(90, 30);
            this.btnClose.TabIndex = 10;
            this.btnClose.Text = "&Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnRestore
            // 
            this.btnRestore.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnRestore.Image = global::AbstractPlus.DatabaseUtility.Properties.Resources.folder_explore;
            this.btnRestore.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnRestore.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.btnRestore.Location = new System.Drawing.Point(20, 214);
            this.btnRestore.Name = "btnRestore";
            this.btnRestore.Size = new System.Drawing.Size(90, 30);
            this.btnRestore.TabIndex = 9;
            this.btnRestore.Text = "&Restore";
            this.btnRestore.UseVisualStyleBackColor = true;
            this.btnRestore.Click += new System.EventHandler(this.btnRestore_Click);
            // 
            // OpenFileDialog
            // 
            this.OpenFileDialog.FileName = "OpenFileDialog1";
            // 
            // RestoreDatabase
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(602, 290);
            this.Controls.Add(this.groupBox1);
            this.Name = "RestoreDatabase";
            this.Text = "Restore Abstract Plus Database";
            this.Load += new System.EventHandler(this.RestoreDatabase_Load);
            this.groupBox1.ResumeLayout(false);
            this.GroupBox4.ResumeLayout(false);
            this.GroupBox4.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
