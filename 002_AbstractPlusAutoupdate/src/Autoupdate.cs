/*
 * Runs the update window. When the form loads, a BackgroundWorker runs ApplyUpdate, which loads
 * configuration, fills the info boxes and lays out the form for the configured method. For method
 * 1 it asks for confirmation and hands over to StartAutoUpdate; for method 2 it waits for the
 * Browse and apply buttons, which run ApplyUpdateOffline on a new worker. StartAutoUpdate loops:
 * it fetches update info, asks IsUpdateAvilable which generic and custom packages are pending,
 * applies them through ApplyGenericUpdate and ApplyCustomUpdate, and records the check time, until
 * a pass finds nothing. Worker-side code reaches the controls through SetText, the ShowMessage
 * methods and ShowHideScreenObject, which move the call onto the UI thread. Every worker reports
 * back through bWorker_RunWorkerCompleted.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using AbstractPlus.Autoupdate;
using System.Text;
using System.Security.Principal;

namespace AbstractPlus.Autoupdate
{
    public partial class Autoupdate : Form
    {
        /// <summary>
        /// Full path of the update log under the user's documents folder. Only its directory is
        /// used: it is the first folder that HasWritableAccess tests, and it is listed in that
        /// method's error message.
        /// </summary>
        string defaultLogFullName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AbstractPlus", "Logs", "System", "AbstractPlusUpdateLog.txt");
        /// <summary>
        /// Shared text buffer. OnLoadPrep calls fill it by ref, its text is then copied into
        /// controls, and ApplyUpdate reuses it for the confirmation prompt. Several methods declare
        /// a local msg that hides this field.
        /// </summary>
        private string msg = string.Empty;

        /// <summary>
        /// ApplyUpdate calls this object in a fixed order: Initialize, LoadAppConfiguration,
        /// LoadHelpFileInfo, then LoadCurrentAppInfo.
        /// </summary>
        private OnLoadPreparation OnLoadPrep = new OnLoadPreparation();

        /// <summary>
        /// Opens the AbsPlus.mdb connections used to save the LastUpdateChecked, AutoupdateMethod
        /// and OfflineUpdatePackageLocation settings.
        /// </summary>
        private DBConnnection DBConn = new DBConnnection();
        private Update up = new Update();
        /// <summary>
        /// StartAutoUpdate calls BackupDatabase on a full update, and only while isBackupComplete
        /// is false.
        /// </summary>
        private Backup DBBkup = new Backup();
        private FileFolder ff = new FileFolder();

        /// <summary>
        /// Set to true by ApplyGenericUpdate once a generic package has been applied.
        /// </summary>
        private bool IsSucess = false;
        private bool isFullbackupComplete;
        /// <summary>
        /// Starts false, so a full update started from the apply or check button backs up the
        /// database first. Once ApplyUpdate has set it to true, later full updates in this window
        /// skip the backup.
        /// </summary>
        private bool isBackupComplete;
        /// <summary>
        /// Incremented once for each line that SetText writes on the UI thread.
        /// </summary>
        private int msgCounter;

        /// <summary>
        /// Signature used by SetText and both ShowMessage methods to call themselves again through
        /// Invoke when they run off the UI thread.
        /// </summary>
        private delegate void SetTextCallback(string text);

        public Autoupdate()
        {
            string currDir = string.Empty;

            // Builds and lays out the controls. All loading work is left to the Load handler and
            // its worker.
            InitializeComponent();
            currDir = Path.GetDirectoryName(Application.ExecutablePath);
        }

        /// <summary>
        /// Opens Updator.mdb in the configured database folder and reads the rows returned by
        /// Updater.GetSQLCommand. Each row carries SQL text and a DatabaseName, and the method
        /// opens a connection to that database's file. Exceptions are rethrown to the caller.
        /// </summary>
        public void UpdateUsingSQL()
        {
            Updater updater = new Updater();
            OleDbConnection cn = new OleDbConnection();
            OleDbConnection dbConnection = new OleDbConnection();
            DBConnnection conn = new DBConnnection();
            DataTable dt = new DataTable();
            string sqlString = string.Empty;
            string dbName = string.Empty;

            try
            {
                cn = conn.GetConnectionOLEDB(Path.Combine(Common.objMyConfig.DatabasePath, "Updator.mdb"));
                  
                foreach( DataRow dr in updater.GetSQLCommand(cn).Rows)
                {
                    sqlString = dr["SQL"].ToString();
                    dbName = dr["DatabaseName"].ToString();
                    // DatabaseName is trimmed and given the .mdb extension, so a value of " Main "
                    // opens Main.mdb inside DatabasePath.
                    dbConnection = conn.GetConnectionOLEDB(Path.Combine(Common.objMyConfig.DatabasePath, dbName.Trim() + ".mdb"));
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// The whole load sequence runs on a BackgroundWorker, so the form can appear while
        /// configuration and update info are loading. This try only covers creating and starting
        /// the worker. An exception that escapes ApplyUpdate reaches bWorker_RunWorkerCompleted as
        /// e.Error.
        /// </summary>
        private void Autoupdate_Load(object sender, EventArgs e)
        {
            try
            {

                BackgroundWorker bWorker = new BackgroundWorker();
                bWorker.DoWork += ApplyUpdate;
                bWorker.RunWorkerCompleted += bWorker_RunWorkerCompleted;
                bWorker.RunWorkerAsync();
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in Autoupdate.Autoupdate_Load " + Environment.NewLine + ex.Message, true);

            }

        }

        /// <summary>
        /// Shared completion handler for all three workers. It runs on the thread that started the
        /// worker, which is the UI thread here, so it can touch controls directly. An early return
        /// from a work method, such as the offline method waiting for a folder, also ends up in the
        /// success branch.
        /// </summary>
        private void bWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // first, handle the case where an exception was thrown. 
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.Message);
            }
            else
            {
                SetText("Task Completed.");
                MessageBox.Show("Task Completed");
            }
        }

        /// <summary>
        /// Worker-thread load and update sequence. Configuration must be loaded before
        /// AutoupdateMethod is read further down. Any exception is caught here and reported, so the
        /// worker itself ends without an error.
        /// </summary>
        private void ApplyUpdate(object sender, EventArgs e)
        {
            bool isOfflineUpdate = false;
            
            ProcessStartInfo info = new ProcessStartInfo();
            try
            {
                ff.PrepareFolderToDownloadUpdate(Environment.GetFolderPath(Environment.SpecialFolder.Personal));

                // The logger is reset here and again after the debug flag is applied below, so the
                // second reset uses the configured mode.
                Common.objLogger.Reset();
                SetText("Initiating Auto-update...");
                // Initialize fills msg, which is copied into the custom-info label on the next
                // line.
                OnLoadPrep.Initialize(ref msg);

                // Invoke is needed because this method runs on the worker thread, while the label
                // belongs to the UI thread.
                this.Invoke((MethodInvoker)delegate { lblCustomUpdateInfo.Text = msg; });

                SetText("Loading all application configuration");
                // Runs before any read of Common.objAppConfig further down in this method.
                OnLoadPrep.LoadAppConfiguration();
                SetText("Loading Help file info");
                // A failure to load the help file is only reported, and loading continues.
                if (!OnLoadPrep.LoadHelpFileInfo())
                {
                    SetText("Failed to load help file information");
                }

                SetText("Loading current application information");
                // If this step fails, the worker stops here. The completion handler still runs
                // afterwards.
                if (!OnLoadPrep.LoadCurrentAppInfo(ref msg))
                {
                    MessageBox.Show("Could not load current application information", "Loading current application information", MessageBoxButtons.OK);
                    return;
                }
                this.Invoke((MethodInvoker)delegate { txtCurrAppInfo.Text = msg; });
                SetText("Setting Logger object parameters");
                // The debug flag comes from the user configuration and is set before the logger's
                // second reset.
                Common.objLogger.IsEnableDebugMode = Common.objMyConfig.IsDebugMode;
                Common.objLogger.Reset();
                // Lays out the form for the configured method: 1 hides the package-source group,
                // and 2 shows the folder controls.
                ShowHideScreenObject(Common.objAppConfig.AutoupdateMethod);
                // Fills the path box with the stored offline location. Method 2 clears it again a
                // few lines below.
                this.Invoke((MethodInvoker)delegate { txtOfflineUpdatePackageSourcePath.Text = Common.objAppConfig.OfflineUpdatePackageLocation; });

                // This prompt is used only by method 1, because method 2 returns before the
                // confirmation.
                msg = "Automatic software updates require an Internet connection, and may take a few minutes to complete.  Abstract Plus will close and re-open in the process, so be sure to save your work first." + Environment.NewLine + Environment.NewLine + "Update now?";

                

                if (Common.objAppConfig.AutoupdateMethod == 1)
                {
                    isOfflineUpdate = false;
                }
                if (Common.objAppConfig.AutoupdateMethod == 2)
                {
                    // Emptying the box makes ApplyUpdateOffline's three-character check fail until
                    // the user chooses a folder with Browse.
                    this.Invoke((MethodInvoker)delegate { txtOfflineUpdatePackageSourcePath.Text = string.Empty; });
                    isOfflineUpdate = true;
                    return; //   don't do anything until the update package source directory is chosen
                }

                // Values outside 1 and 2 are reported in the progress box and a message box, and
                // nothing is updated.
                if (Common.objAppConfig.AutoupdateMethod > 2 || Common.objAppConfig.AutoupdateMethod < 1)
                {
                    SetText("Update Method is not defined. Please contact software vendor");
                    MessageBox.Show("Update Method is not defined. Please contact software vendor", "Auto-update", MessageBoxButtons.OK);
                    return;
                }
                // Answering Yes closes the running instances of the main application, so its files
                // are not in use while the update is applied.
                if (MessageBox.Show(msg, "Confirm Auto-update", MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    App applaunch = new App();
                    applaunch.CloseOpenedInstances("AbstractPlus");
                    base.Show();

                    bool isGenUpdateAvailable = false;
                    bool isCustUpdateAvailable = false;
                    bool isFullUpdate = false;

                    UpdatePackage updGen = new UpdatePackage();
                    UpdatePackage updCust = new UpdatePackage();

                    SetText("Retrieving current application info");
                    // Refreshes the current generic and custom package versions in Common before
                    // the availability check below.
                    Common.objCurrentApplicationGenericInfo = up.GetCurrentGenericPackageVersionInfo();
                    Common.objCurrentApplicationCustomInfo = up.GetCurrentCusotmPackageVersionInfo();

                    // Fetches the update description for the package group, by copy or by download
                    // as the flag selects. A false result is reported to the user together with
                    // msg.
                    if (!DownloadUpdateInfo(Common.objCustomInfo.PackageGroupName, isOfflineUpdate, ref msg))
                    {
                        MessageBox.Show("Failed to download Auto-update info. Please try again later" + Environment.NewLine + msg, "Downloading Auto-update Info", MessageBoxButtons.OK);
                        this.Close();
                    }

                    // This check only decides whether to start. StartAutoUpdate repeats the fetch
                    // and the check in its own loop, so the package objects found here are not
                    // passed on.
                    if (IsUpdateAvilable(Common.objCustomInfo.PackageGroupName, ref isGenUpdateAvailable, ref updGen, ref isCustUpdateAvailable, ref updCust, ref isFullUpdate, ref msg))
                    {
                        // Setting this flag makes StartAutoUpdate skip the database backup, even
                        // when the update is a full one.
                        isBackupComplete = true;
                        SetText("Starting update");
                        StartAutoUpdate(isOfflineUpdate);
                        SetText("Task is complete. You can close this dialog box");
                    }
                    else
                    {
                        SetText("Abstract Plus is up-to-date. You may close Auto-update Window");
                        MessageBox.Show("Abstract Plus is up-to-date" + Environment.NewLine + Environment.NewLine + "You may close Auto-update Window", "Abstract Plus Auto-update", MessageBoxButtons.OK);
                    }
                    
                }
                else
                {
                    // Answering No closes the window without updating.
                    this.Close();
                }
            }

            catch (Exception ex)
            {
                // The error is written to the progress box, logged and shown. Because it is not
                // rethrown, the completion handler sees no error.
                SetText(ex.Message);
                Common.objLogger.Write("Problem found in Autoupdate.Autoupdate_Load " + Environment.NewLine + ex.Message, true);
                MessageBox.Show("Problem found in Autoupdate.Autoupdate_Load " + Environment.NewLine + ex.Message, "Auto-update", MessageBoxButtons.OK);
            }

        }

        /// <summary>
        /// Builds a Jet 4.0 connection string from the trimmed file name and the database password
        /// in Common, then returns the connection already open; the caller must close it. For "
        /// C:\db\AbsPlus.mdb ", Data Source becomes C:\db\AbsPlus.mdb. An open failure is logged
        /// and rethrown.
        /// </summary>
        public OleDbConnection OpenOleDbConnection(string fullDatabaseFileName)
        {
            OleDbConnection cn = new OleDbConnection();
            StringBuilder sb = new StringBuilder();

            try
            {
                sb.Append("Provider=Microsoft.Jet.OLEDB.4.0;");
                sb.Append("Data Source=" + fullDatabaseFileName.Trim() + ";");
                sb.Append("Jet OLEDB:Database Password=" + Common.gDatabasePassword + ";");

                cn.ConnectionString = sb.ToString();
                cn.Open();
                return cn;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in AccessDatabase.OpenOleDbConnection" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// A failure in any of the three checks returns false, which sends ApplyGenericUpdate to
        /// the credential prompt. The return value combines all three checks.
        /// </summary>
        private bool HasWritableAccess()
        {
            // This local hides the msg field, so the error text built below does not reach the
            // form's shared buffer.
            string msg = string.Empty;
            string writeErrorMessage = string.Empty;

            try
            {

                // Order: the log folder under My Documents, then the install folder, then the
                // database folder. writeErrorMessage is shared by all three calls.
                bool isLogWritable = Common.objFileFolder.IsWritableFolder(Path.GetDirectoryName(defaultLogFullName), ref writeErrorMessage);
                bool isAppWritable = Common.objFileFolder.IsWritableFolder(Common.gApplicationPath, ref writeErrorMessage);       //App install folder
                // The database folder is tested in the return expression itself, after the other
                // two results are stored. All three calls therefore run, and false from any one of
                // them gives false.
                return Common.objFileFolder.IsWritableFolder(Common.objMyConfig.DatabasePath, ref writeErrorMessage) && isLogWritable && isAppWritable;      //Network Shared Directory windows user  
            }
            catch (Exception ex)
            {
                // An exception from any check is shown and logged together with the folders under
                // test, and is treated as having no write access.
                msg = "Problem occurred in Autoupdate.HasWritableAccess" + Environment.NewLine + ex.Message;
                msg = msg + Environment.NewLine + Path.GetDirectoryName(defaultLogFullName);
                msg = msg + Environment.NewLine + Common.gApplicationPath;
                msg = msg + Environment.NewLine + Common.gApplicationPath;       //App install folder
                msg = msg + Environment.NewLine + Common.objMyConfig.DatabasePath;
                MessageBox.Show(msg, "Writable Permission Access", MessageBoxButtons.OK);
                Common.objLogger.Write(msg, true);
                return false;

            }

        }

        /// <summary>
        /// Applies updates pass by pass until none remain. Each pass refreshes the current
        /// versions, fetches and checks update info, backs up the database for a full update,
        /// applies the generic package and then the custom one, and saves LastUpdateChecked.
        /// Exceptions are logged and rethrown with throw;, which keeps the original stack trace, to
        /// the calling worker method.
        /// </summary>
        public void StartAutoUpdate(bool isOfflineUpdate)
        {
            string msg = string.Empty;
            string dbPath = string.Empty;
            // Starts true so that the loop runs at least once.
            bool isUpdateAvailable = true;
            bool isGenUpdateAvailable = false;
            bool isCustUpdateAvailable = false;
            bool isFullUpdate = false;
            string privateDir = string.Empty;
            string updateInfoLocation = string.Empty;
            UpdatePackage updGen = new UpdatePackage();
            UpdatePackage updCust = new UpdatePackage();

            AppConfigurationDAO appConfig = new AppConfigurationDAO();
            try
            {

                SetText("Trying to close Abstract Plus if it is open");
                App applaunch = new App();
                // Closes open instances again, because this method is also reached from the apply
                // and check buttons, where ApplyUpdate's closing step has not run.
                applaunch.CloseOpenedInstances("AbstractPlus");

                // Example: pass one finds a generic and a custom package and applies both, which
                // clears both flags, so the loop runs again. Pass two finds nothing, and the loop
                // breaks at the availability check.
                while (isUpdateAvailable)
                {

                    SetText("Retrieving current application info");
                    Common.objCurrentApplicationGenericInfo = up.GetCurrentGenericPackageVersionInfo();
                    Common.objCurrentApplicationCustomInfo = up.GetCurrentCusotmPackageVersionInfo();
                    
                    if (!DownloadUpdateInfo(Common.objCustomInfo.PackageGroupName, isOfflineUpdate, ref msg))
                    {
                        MessageBox.Show("Failed to download Auto-update info" + Environment.NewLine + msg, "Downloading Auto-update Info", MessageBoxButtons.OK);
                        isUpdateAvailable = false;
                    }
                    
                    // This result decides whether the pass goes on; its msg goes to the progress
                    // box either way.
                    isUpdateAvailable = IsUpdateAvilable(Common.objCustomInfo.PackageGroupName, ref isGenUpdateAvailable, ref updGen, ref isCustUpdateAvailable, ref updCust, ref isFullUpdate, ref msg);
                    SetText(msg);

                    if (!isUpdateAvailable)
                    {
                        isUpdateAvailable = false;
                        // Leaving the loop here is the normal way the method ends.
                        break;
                    }
                    // isFullUpdate is set when IsUpdateAvilable reports an application upgrade.
                    // The backup runs only while isBackupComplete is false.
                    if (isFullUpdate)
                    {
                        privateDir = AppDomain.CurrentDomain.BaseDirectory;
                        updateInfoLocation = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                        if (!isBackupComplete)
                        {
                            DBBkup.BackupDatabase(ref msg);
                        }
                    }
                    // The generic package is applied before the custom one. A successful apply is
                    // logged and clears its flag, and the last line of the loop reads that flag.
                    if (isGenUpdateAvailable && ApplyGenericUpdate( updGen, isOfflineUpdate, ref msg))
                    {
                        up.UpdateAutoupdateLog(updGen);
                        isGenUpdateAvailable = false;
                    }

                    // The && short-circuits, so ApplyCustomUpdate runs only when a custom package
                    // is pending.
                    if (isCustUpdateAvailable && ApplyCustomUpdate(isOfflineUpdate, updCust, ref msg))
                    {
                        up.UpdateAutoupdateLog(updCust);
                        isCustUpdateAvailable = false;
                    }
                    SetText(msg);

                    dbPath = Path.Combine( Common.objMyConfig.DatabasePath, "AbsPlus.mdb");
                    // The check time is saved after every pass as text of type "date" in
                    // AbsPlus.mdb under DatabasePath.
                    appConfig.SaveAppConfiguration(DBConn.GetConnectionOLEDB(dbPath), "LastUpdateChecked", System.DateTime.Now.ToString(), "date");

                    // Another pass follows only when every package found in this one was applied;
                    // one left unapplied (the credential prompt cancelled) would be found again.
                    // Exceptions leave through the catch below.
                    isUpdateAvailable = !isGenUpdateAvailable && !isCustUpdateAvailable;   //check for next update
                }
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in Autoupdate.StartAutoUpdate " + Environment.NewLine + ex.Message, true);
                throw;
            }
        }

        /// <summary>
        /// Applies the generic package from the GenericUpdate subfolder of the path box. If all
        /// three folders are writable, it applies directly. Otherwise it asks for domain, user ID
        /// and password and applies under impersonation. Cancelling the prompt returns false with
        /// no message. msg is filled by GenericUpdate.ApplyUpdate.
        /// </summary>
        private bool ApplyGenericUpdate(UpdatePackage newGenericUpdatePkg, bool isOfflineAutoupdate,  ref string msg)
        {
            bool isSuccess = false;
            string currWindowsUserName = WindowsIdentity.GetCurrent().Name;

            Update update = new Update();
            
            LoginAS login = new LoginAS();
            GenericUpdate genUpd = new GenericUpdate();
            string privateDir = Path.Combine(txtOfflineUpdatePackageSourcePath.Text.Trim(), "AvailableUpdateInfo.xml");
            // For a path box holding " D:\Pkg ", the package folder becomes D:\Pkg\GenericUpdate.
            string avalableNewUpdate = Path.Combine(txtOfflineUpdatePackageSourcePath.Text.Trim(),  "GenericUpdate");
            
            try
            {
                SetText("Applying Generic Update Package");
                if (HasWritableAccess())
                {
                    isSuccess = genUpd.ApplyUpdate(newGenericUpdatePkg, isOfflineAutoupdate, ref msg, avalableNewUpdate);
                    if (isSuccess)
                    {
                        IsSucess = isSuccess;
                        SetText("Generic update package applied successfully");
                    }
                }
                else
                {
                    // The login dialog is modal, and only OK goes on to impersonation.
                    if (login.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {

                        // The domain, user ID and password are trimmed before the impersonation is
                        // built.
                        Impersonation imp = new Impersonation(login.txtDomain.Text.Trim(), login.txtUserID.Text.Trim(), login.txtPassword.Text.Trim());

                        {
                            // Only a successful Enter leads to the update. On failure, the message
                            // names the current Windows user and the database folder.
                            if (imp.Enter())
                            {
                                isSuccess = genUpd.ApplyUpdate(newGenericUpdatePkg, isOfflineAutoupdate, ref msg, avalableNewUpdate);
                                if (isSuccess)
                                {
                                    IsSucess = isSuccess;
                                    SetText("Generic update package applied successfully");
                                }
                            }
                            else
                            {
                                MessageBox.Show("Please check User ID and Password " + Environment.NewLine + Environment.NewLine + currWindowsUserName + " does not have permission to write in the following folder " + Environment.NewLine + Common.objMyConfig.DatabasePath, "Access Database Location", MessageBoxButtons.OK);
                            }
                        }
                    }
                }
                // Returns false after a cancelled prompt, a failed impersonation or a failed
                // apply.
                return isSuccess;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Applies the custom package from the CustomUpdate subfolder of the path box, with no
        /// write-access check or credential prompt, unlike the generic path. Note the parameter
        /// order: the offline flag comes first here, and the folder comes before msg in the call
        /// below.
        /// </summary>
        private bool ApplyCustomUpdate(bool isOfflineUpdate, UpdatePackage newCustomUpdatePkg, ref string msg)
        {
            Update update = new Update();
            string privateDir = Path.Combine(txtOfflineUpdatePackageSourcePath.Text.Trim(),  "AvailableUpdateInfo.xml");
            string newUpdatePkgDir = Path.Combine(txtOfflineUpdatePackageSourcePath.Text.Trim(), "CustomUpdate");
            CustomUpdate custUpd = new CustomUpdate();
            try
            {
                return custUpd.ApplyUpdate(newCustomUpdatePkg,  isOfflineUpdate, newUpdatePkgDir, ref msg);
            }
            catch (Exception ex)
            {
                throw ex;
            }

        }

        /// <summary>
        /// Places AvailableUpdateInfo.xml in Common.updatePackageDir. The offline method copies it
        /// from the chosen folder, and the online method downloads it. A false download result is
        /// shown in a message box with msg. Exceptions propagate to the caller.
        /// </summary>
        private bool DownloadUpdateInfo(string packageGroupName, bool isOfflineAutoupdate, ref string msg)
        {
            Update update = new Update();
            string privateDir = string.Empty;
            string avalableNewUpdate = Path.Combine(txtOfflineUpdatePackageSourcePath.Text.Trim(), "AvailableUpdateInfo.xml");
            try
            {
                SetText("Checking for update for " + packageGroupName);
                // The two ifs test opposite conditions, so exactly one branch runs.
                if (isOfflineAutoupdate)
                {
                    SetText("Retrieving necessary info for " + packageGroupName);
                    update.CopyAutoupdateInfo(avalableNewUpdate, Common.updatePackageDir);        
                    // CopyAutoupdateInfo does not take msg, so this writes whatever text the
                    // caller passed in.
                    SetText(msg);
                }
                if (!isOfflineAutoupdate)
                {
                    SetText("Downloading necessary info for " + packageGroupName);
                    if( !update.DownloadAutoupdateInfo(Common.updatePackageDir, ref msg) )
                    {
                        MessageBox.Show(msg, "Downloading necessary info for " + packageGroupName, MessageBoxButtons.OK);
                    }
                    SetText(msg);
                }

                return true;

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Does the same copy or download as DownloadUpdateInfo, then refreshes the current
        /// versions. It also writes a summary of the released generic package and the custom
        /// package version into the info boxes, and relabels the generic section with the package
        /// group and category.
        /// </summary>
        private bool DownloadUpdateInfo_V1(string packageGroupName, bool isOfflineAutoupdate, ref string msg)
        {
            Update update = new Update();
            string autoUpdateMethod = string.Empty;
            string avalableNewUpdate = Path.Combine(txtOfflineUpdatePackageSourcePath.Text.Trim(), "AvailableUpdateInfo.xml");
            try
            {
                SetText("Checking for update for " + packageGroupName);
                if (isOfflineAutoupdate)
                {
                    SetText("Retriving necessary info for " + packageGroupName);
                    update.CopyAutoupdateInfo(avalableNewUpdate, Common.updatePackageDir);
                    SetText(msg);
                }
                if (!isOfflineAutoupdate)
                {
                    SetText("Downloading necessary info for " + packageGroupName);
                    if (!update.DownloadAutoupdateInfo(Common.updatePackageDir, ref msg))
                    {
                        MessageBox.Show(msg, "Downloading necessary info for " + packageGroupName, MessageBoxButtons.OK);
                    }
                    SetText(msg);
                }

                
                SetText("Retrieving current application info");
                Common.objCurrentApplicationGenericInfo = update.GetCurrentGenericPackageVersionInfo();
                Common.objCurrentApplicationCustomInfo = update.GetCurrentCusotmPackageVersionInfo();

                if (isOfflineAutoupdate)
                {
                    // This text only labels the method in the generic info summary below.
                    autoUpdateMethod = "From local source";
                }
                else
                {
                    autoUpdateMethod = "Via Internet";

                }
                ShowMessageGenericUpdate(System.Environment.NewLine + "NAACCR Version: " + Common.ObjNewUpdateGenericPackageInfo.RequiredNAACCRVersion + System.Environment.NewLine + "Released Generic Package Version: " + Common.ObjNewUpdateGenericPackageInfo.PackageVersion + System.Environment.NewLine + "Released Mode: " + Common.ObjNewUpdateGenericPackageInfo.ReleaseMode + System.Environment.NewLine + "Auto-update Method: " + autoUpdateMethod);

                ShowMessageCustomUpdate(System.Environment.NewLine + "Current Custom Package version: " + Common.ObjNewUpdateCustomPackageInfo.PackageVersion);

                SetText("Downloading available update information");
                lblGenericInfo.Text = "Generic Update info for " + Common.objCustomInfo.PackageGroupName + " " + Common.objCustomInfo.PackageCategory;
                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Asks GenericUpdate and then CustomUpdate whether a package is pending. Each positive
        /// answer fills its ref package, shows its version and description, and sets its flag. The
        /// flags are only ever set to true, never reset. Returns true when either check is
        /// positive. Both checks write the same msg, so the custom check's text replaces the
        /// generic one.
        /// </summary>
        private bool IsUpdateAvilable(string packageGroupName, ref bool isGenericUpdateAvailable, ref UpdatePackage newGenericPkgInfo, ref bool isCustomUpdateAvailable, ref UpdatePackage newCustomPkgInfo, ref bool isAppUpgrade, ref string msg)
        {
            bool isUpdateAvailable = false;
            bool isSuccess = false;
            bool isCustSuccess = false;

            GenericUpdate genUpd = new GenericUpdate();
            CustomUpdate custUpd = new CustomUpdate();

            try
            {
                // Example: a generic package is pending and no custom one is. The method returns
                // true, isGenericUpdateAvailable becomes true, and isCustomUpdateAvailable keeps
                // the caller's value.
                if (genUpd.IsUpdateAvailable(ref isSuccess, packageGroupName, ref msg, ref newGenericPkgInfo))
                {
                    SetText("Generic Update Package is available");
                    ShowMessageGenericUpdate("Available  Generic Update Package info: " + Environment.NewLine + "Package Version:" + newGenericPkgInfo.PackageVersion + Environment.NewLine + "Package Description:" + Environment.NewLine + newGenericPkgInfo.PackageDescription.Trim());
                    isGenericUpdateAvailable = true;
                    isUpdateAvailable = true;
                }

                if (custUpd.IsUpdateAvailable(ref isCustSuccess, packageGroupName, ref msg, ref newCustomPkgInfo))
                {
                    SetText("Custom Update Package is available");
                    ShowMessageCustomUpdate("Available  Custom Update Package info: " + Environment.NewLine + "Package Version:" + newCustomPkgInfo.PackageVersion + Environment.NewLine + "Package Description:" + Environment.NewLine + newCustomPkgInfo.PackageDescription.Trim());
                    isCustomUpdateAvailable = true;
                    isUpdateAvailable = true;
                }
                
                if (!isUpdateAvailable)
                {
                    // Sets the text the caller writes to progress when nothing is pending.
                    msg = "No further applicable update available";
                }

                // isSuccess is the generic check's out flag. newCustomPkgInfo is read even when
                // the custom check returned false.
                if (isSuccess || newCustomPkgInfo.IsAppUpgrade)
                {
                    isAppUpgrade = true;
                }

                return isUpdateAvailable;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Off the UI thread, it calls itself through Invoke, which blocks until the UI has
        /// updated. On the UI thread, it puts a timestamp and the text, followed by a blank line,
        /// at the top. After writing A and then B, the box starts with B, with A below it.
        /// </summary>
        private void SetText(string text)
        {
            try
            {
                if (this.txtUpdateProgress.InvokeRequired)
                {
                    SetTextCallback stc = new SetTextCallback(SetText);
                    this.Invoke(stc, new object[] { text });
                }
                else
                {
                    msgCounter++;
                    txtUpdateProgress.Text = DateTime.Now + "  " + text + Environment.NewLine + Environment.NewLine + txtUpdateProgress.Text;
                }
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.SetText ", true);
                // A failure is logged and rethrown to the caller, so a display error can end a
                // worker.
                throw ex;
            }
        }

        private void ShowMessageGenericUpdate(string messageString)
        {
            try
            {
                // Called from the worker too: like SetText, it re-enters itself on the UI thread.
                if (this.InvokeRequired) { this.Invoke(new SetTextCallback(ShowMessageGenericUpdate), new object[] { messageString }); return; }
                // Newest entry first, and each write also adds a newline at the end. Refresh
                // repaints the form at once.
                txtGenericUpdateInfo.Text = DateTime.Now + "  " + messageString + Environment.NewLine + Environment.NewLine + txtGenericUpdateInfo.Text+ Environment.NewLine;
                this.Refresh();
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.ShowMessageGenericUpdate ", true);
                throw ex;
            }
        }

        /// <summary>
        /// Same prepend-and-refresh pattern as the generic box, applied to the custom box.
        /// </summary>
        private void ShowMessageCustomUpdate(string messageString)
        {
            try
            {
                if (this.InvokeRequired) { this.Invoke(new SetTextCallback(ShowMessageCustomUpdate), new object[] { messageString }); return; }
                txtCustomUpdateInfo.Text = DateTime.Now + "  " + messageString + Environment.NewLine + Environment.NewLine + txtCustomUpdateInfo.Text + Environment.NewLine;
                this.Refresh();
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.ShowMessageGenericUpdate ", true);
                throw ex;
            }
        }
        
        /// <summary>
        /// Starts AbstractPlus.exe from the process's current working directory, waits until it is
        /// ready for input, and then exits this application. If the start fails, the error is shown
        /// and this window stays open.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            ProcessStartInfo info = new ProcessStartInfo();

            try
            {
                info.FileName = Path.Combine(System.Environment.CurrentDirectory, "AbstractPlus.exe");
                info.WindowStyle = ProcessWindowStyle.Normal;
                Process.Start(info).WaitForInputIdle();
                Application.Exit();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Starting Abstract Plus", MessageBoxButtons.OK);
            }
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            // Opens the help file named by the shared help provider at a fixed topic id.
            Help.ShowHelp(this, Common.ghpContextSensitiveHelpProvider.HelpNamespace, HelpNavigator.TopicId,"213");
            
        }

        /// <summary>
        /// Runs ApplyUpdateOffline on its own worker. Its completion goes to the shared handler.
        /// </summary>
        private void btnAppyAutoupdate_Click(object sender, EventArgs e)
        {
            try
            {
                btnAppyAutoupdate.Enabled = false;
                BackgroundWorker bWorker = new BackgroundWorker();
                bWorker.DoWork += ApplyUpdateOffline;
                bWorker.RunWorkerCompleted += bWorker_RunWorkerCompleted;
                bWorker.RunWorkerAsync();
                btnAppyAutoupdate.Enabled = true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in Autoupdate.Autoupdate_Load " + Environment.NewLine + ex.Message, true);

            }
        }
        
        /// <summary>
        /// Chooses the prompt text from the update method, requires a chosen folder for method 2,
        /// and asks for confirmation. It then runs StartAutoUpdate and saves LastUpdateChecked once
        /// more. Exceptions are logged and rethrown, and they reach bWorker_RunWorkerCompleted as
        /// e.Error.
        /// </summary>
        private void ApplyUpdateOffline(object sender, EventArgs e)
        {
            bool isOfflineAutoupdate = false;

            string dbPath = string.Empty;
            string msg = string.Empty;

            

            AppConfigurationDAO appConfig = new AppConfigurationDAO();

            try
            {
                if (Common.objAppConfig.AutoupdateMethod == 1)
                {
                    isOfflineAutoupdate = false;

                    msg = "Automatic software updates require an Internet connection, and may take a few minutes to complete.  Abstract Plus will close and re-open in the process, so be sure to save your work first." + Environment.NewLine + Environment.NewLine + "Update now?";
                
                }
                if (Common.objAppConfig.AutoupdateMethod == 2)
                {
                    isOfflineAutoupdate = true;
                    msg = "Automatic software updates may take a several minutes to complete.  Abstract Plus will close and re-open in the process, so be sure to save your work first." + Environment.NewLine + Environment.NewLine + "Update now?";

                }
                else
                {
                    SetText("Update Method is not defined. Please contact software vendor");
                    MessageBox.Show("Update Method is not defined. Please contact software vendor", "Auto-update", MessageBoxButtons.OK);
                    return;
                }

                // A path shorter than three characters, such as an empty box, stops here before
                // the confirmation.
                if (Common.objAppConfig.AutoupdateMethod == 2 && txtOfflineUpdatePackageSourcePath.Text.Trim().Length < 3)
                {
                    MessageBox.Show("Please locate Auto-update package source by clicking on Browse button", "Auto-update Source Path", MessageBoxButtons.OK);
                    return;
                }
                if (MessageBox.Show(msg, "Confirm Auto-update", MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    // StartAutoUpdate already saves the check time after each pass, and the save
                    // below writes it once more when the run ends.
                    StartAutoUpdate(isOfflineAutoupdate);
                    dbPath = Path.Combine(Common.objMyConfig.DatabasePath, "AbsPlus.mdb");
                    appConfig.SaveAppConfiguration(DBConn.GetConnectionOLEDB(dbPath), "LastUpdateChecked", System.DateTime.Now.ToString(), "date");
                }

            }

            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in Autoupdate.ApplyUpdateOffline " + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Opens the folder dialog at the current path. On OK, it stores the folder in the box and
        /// saves both the method and the folder to AbsPlus.mdb. The method is saved as text with
        /// type "number". Cancelling changes nothing.
        /// </summary>
        private void InitiateAutoupdate(int autoupdateMethod)
        {
            string dbPath = string.Empty;
            AppConfigurationDAO appConfig = new AppConfigurationDAO();
            try
            {
                folderBrowserDialog1.SelectedPath = txtOfflineUpdatePackageSourcePath.Text;

                if (folderBrowserDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    txtOfflineUpdatePackageSourcePath.Text = folderBrowserDialog1.SelectedPath;
                    dbPath = Path.Combine(Common.objMyConfig.DatabasePath, "AbsPlus.mdb");
                    appConfig.SaveAppConfiguration(DBConn.GetConnectionOLEDB(dbPath), "AutoupdateMethod", autoupdateMethod + "", "number");     //1 = Online Method; 2 = Offline Method
                    // The trimmed path is saved, while the box keeps the dialog's untrimmed value.
                    appConfig.SaveAppConfiguration(DBConn.GetConnectionOLEDB(dbPath), "OfflineUpdatePackageLocation", txtOfflineUpdatePackageSourcePath.Text.Trim(), "string");
                
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
    
        }

        /// <summary>
        /// Only methods 1 and 2 open the folder dialog. Errors from choosing or saving are shown in
        /// a message box.
        /// </summary>
        private void btnBrowse_Click(object sender, EventArgs e)
        {
            try
            {
                if (Common.objAppConfig.AutoupdateMethod == 1 || Common.objAppConfig.AutoupdateMethod == 2)
                {
                    InitiateAutoupdate(Common.objAppConfig.AutoupdateMethod);
                }
                else
                {
                    MessageBox.Show(" Could not determine Auto-update Method. \n Method must be either Online or Offline.", "Auto-update", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Auto-update", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Action 1 resizes the form to 777 by 666, hides the package-source group, moves the
        /// update group to the top, makes it taller and moves the bottom buttons up to y 580.
        /// Action 2 shows the folder controls and puts their group at the top. Any other value
        /// changes nothing.
        /// </summary>
        private void ShowHideScreenObject(int action)
        {
            // Called from the worker: the layout is set on the UI thread, as SetText does.
            if (this.InvokeRequired) { this.Invoke(new Action<int>(ShowHideScreenObject), action); return; }
            if (action == 1)
            {
                this.Width = 777;
                this.Height = 666;

                grpPackageSource.Visible = false;
                grpAutoupdate.Location = new System.Drawing.Point(14, 12);
                grpAutoupdate.Size = new System.Drawing.Size(733, 550);
                
                btnClose.Location = new System.Drawing.Point(670, 580);
                btnHelp.Location= new System.Drawing.Point(16, 580);
                btnCheckForMore.Location = new System.Drawing.Point(70, 580);
            }
            if (action == 2)
            {
                txtOfflineUpdatePackageSourcePath.Visible = true;
                btnBrowse.Visible = true;
                btnAppyAutoupdate.Visible = true;
                
                btnAppyAutoupdate.Location = new System.Drawing.Point(594, 46);
                grpPackageSource.Location = new System.Drawing.Point(14, 12);
                
                label5.Visible = true;
            }
        }

        /// <summary>
        /// Runs CheckForMore on a new worker. Its completion goes to the shared handler.
        /// </summary>
        private void btnCheckForMore_Click(object sender, EventArgs e)
        {
            try
            {


                BackgroundWorker bWorker = new BackgroundWorker();
                bWorker.DoWork += CheckForMore;
                bWorker.RunWorkerCompleted += bWorker_RunWorkerCompleted;
                bWorker.RunWorkerAsync();
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in Autoupdate.Autoupdate_Load " + Environment.NewLine + ex.Message, true);

            }
        }


        /// <summary>
        /// Maps method 1 to online and method 2 to offline, and rejects any other value. It then
        /// runs StartAutoUpdate and saves LastUpdateChecked.
        /// </summary>
        private void CheckForMore(object sender, EventArgs e)
        {
            string dbPath = string.Empty;
            AppConfigurationDAO appConfig = new AppConfigurationDAO();

            int autoupdateMethod = Common.objAppConfig.AutoupdateMethod;
            bool isOfflineUpdate = false;
            txtGenericUpdateInfo.Text = string.Empty;
            txtCustomUpdateInfo.Text = string.Empty;
            txtUpdateProgress.Text = string.Empty;

            
            try
            {
                if (autoupdateMethod == 1)
                {
                    isOfflineUpdate = false;
                }
                if (autoupdateMethod == 2)
                {
                    isOfflineUpdate = true;
                }
                if (autoupdateMethod > 2 || autoupdateMethod < 1)
                {
                    SetText("Update Method is not defined. Please contact software vendor");
                    MessageBox.Show("Update Method is not defined. Please contact software vendor", "Auto-update", MessageBoxButtons.OK);
                    return;
                }
                
                    StartAutoUpdate(isOfflineUpdate);
                    dbPath = Path.Combine(Common.objMyConfig.DatabasePath, "AbsPlus.mdb");
                    appConfig.SaveAppConfiguration(DBConn.GetConnectionOLEDB(dbPath), "LastUpdateChecked", System.DateTime.Now.ToString(), "date");
                
                
            }
            catch (Exception ex)
            {
                // The exception is shown here and not rethrown, so the completion handler still
                // reports the task as completed.
                MessageBox.Show("Problem found while running Auto-update " + Environment.NewLine + ex.Message);
            }
        }


    }
}
