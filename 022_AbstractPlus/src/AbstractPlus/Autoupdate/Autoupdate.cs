/*
 * Runs application updates from a dialog. Load first fills shared Common settings from a config
 * file and several Access databases, then lays out the screen for online (method 1) or offline
 * (method 2) updating; only online starts at once after a Yes/No prompt. StartAutoUpdate closes
 * running instances and gets the update info by download or by copying from the chosen folder. It
 * then checks the generic and the custom package in turn, applies each one that is available
 * (asking for other credentials when folders are not writable) and logs the result. Initialize
 * must run before LoadAppConfiguration, because it sets Common.gAccessDatabasePath, and
 * LoadHelpFileInfo needs the HelpFilePath that LoadAppConfiguration reads. Close starts the main
 * executable again and exits.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.IO;
using System.Xml.XPath;
using System.Diagnostics;
using System.Data;
using System.Drawing;


namespace AbstractPlus.Autoupdate
{
    public partial class Autoupdate : Form
    {
        /// <summary>
        /// Holds the online confirmation text built in Load. GenericUpdateUnitTest also passes it
        /// by ref to the availability checks; StartAutoUpdate uses its own local of the same name
        /// instead.
        /// </summary>
        string message = string.Empty;
        /// <summary>
        /// Opens the OleDb connections that are passed straight into each DAO call, so every read
        /// or save gets its own connection.
        /// </summary>
        DBConnnection DBConn = new DBConnnection();
        FileFolder ff = new FileFolder();
        /// <summary>
        /// Set to true as soon as either package applies and never set back to false here, so the
        /// completion note also shows on later runs in the same form instance.
        /// </summary>
        private bool IsSucess;
        public Autoupdate()
        {
            // Until Load reads LogFilePath from the database, logging goes to
            // Logs\System\ApplicationUpdateLog.txt under the folder that holds the running
            // executable.
            string applicationPath = string.Empty;
            InitializeComponent();
            applicationPath = Path.GetDirectoryName(Application.ExecutablePath);
            Common.objLogger.FileNameWithPath = Path.Combine(applicationPath, @"Logs\System\ApplicationUpdateLog.txt");
        }

        /// <summary>
        /// Order matters: Initialize sets the Access database folder and package group,
        /// LoadAppConfiguration then reads settings from that folder, and LoadHelpFileInfo combines
        /// the help path those settings supply. None of their boolean results is checked, so a
        /// failed step only shows its own warning.
        /// </summary>
        private void Autoupdate_Load(object sender, EventArgs e)
        {
            string masterAccessDbFldrPath = string.Empty;
            AppConfigurationDAO objAppConfigurationDAO = new AppConfigurationDAO();
            Initialize();
            LoadAppConfiguration();
            LoadHelpFileInfo();

            ShowHideScreenObject(Common.objAppConfig.AutoupdateMethod);
            txtOfficelineUpdatePackageSourcePath.Text = Common.objAppConfig.OfflineUpdatePackageLocation;
            // Moves the log into the configured LogFilePath, under a System subfolder, for the
            // rest of the session.
            Common.objLogger.FileNameWithPath = Path.Combine(Common.objAppConfig.LogFilePath.Trim(), @"System\ApplicationUpdateLog.txt");
            message = "Automatic software updates require an Internet connection, and may take a few minutes to complete.  Abstract Plus will close and re-open in the process, so be sure to save your work first." + Environment.NewLine + Environment.NewLine + "Update now?";
            //show only for online 
            if (Common.objAppConfig.AutoupdateMethod == 1) //online
            {
                // Only online mode prompts here; in offline mode the dialog waits for the Apply
                // button. Answering No closes the form.
                DialogResult dr = MessageBox.Show(message, "Confirm Auto-update", MessageBoxButtons.YesNo);
                if (dr == DialogResult.Yes)
                {
                    // Load runs before the form is first displayed, so the form is shown
                    // explicitly to let the progress text appear while StartAutoUpdate works.
                    this.Show();
                    StartAutoUpdate(Common.objCustomInfo.PackageGroupName, false);// online - isOfflineAutoupdate = false
                     // StartAutoUpdate catches its own exceptions, so LastUpdateChecked is written
                     // to AbsPlus.mdb even when the update failed or nothing was applied.
                     masterAccessDbFldrPath = Path.Combine(Common.gAccessDatabasePath, "AbsPlus.mdb");
                    objAppConfigurationDAO.SaveAppConfiguration(DBConn.OpenOleDbConnection(masterAccessDbFldrPath), "LastUpdateChecked", DateTime.Now.ToString(), "date");
                }
                else
                {
                    Close();
                }
            }
        }

        /// <summary>
        /// Copies the help file names from the first row of the Master.mdb help table into
        /// Common.objHelpFile. An empty table makes Rows[0] throw, which ends in the catch, shows a
        /// warning and returns false.
        /// </summary>
        public bool LoadHelpFileInfo()
        {
            DataTable tblHelpFile = new DataTable();
            try
            {
                string strMasterAccessDbFldrPath = Path.Combine(Common.gAccessDatabasePath, "Master.mdb");
                HelpFileDAOcs objHelpFileDAO = new HelpFileDAOcs();
                tblHelpFile = objHelpFileDAO.GetHelpFileConfiguration(DBConn.OpenOleDbConnection(strMasterAccessDbFldrPath));

                Common.objHelpFile.ContextSensitiveHelp = tblHelpFile.Rows[0]["ContextSensitiveHelp"].ToString();
                Common.objHelpFile.LocalDataDictionary = tblHelpFile.Rows[0]["LocalDataDictionary"].ToString();
                Common.objHelpFile.MainHelp = tblHelpFile.Rows[0]["MainHelp"].ToString();
                Common.objHelpFile.NAACCRDataDictionary = tblHelpFile.Rows[0]["NAACCRDataDictionary"].ToString();
                Common.objHelpFile.ReportHelp = tblHelpFile.Rows[0]["ReportHelp"].ToString();

                // The help provider namespace set here is what btnHelp_Click opens later.
                Common.ghpContextSensitiveHelpProvider.HelpNamespace = Path.Combine(Common.objAppConfig.HelpFilePath, Common.objHelpFile.ContextSensitiveHelp);
                return true;
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.LoadHelpFileInfo " + exp.Message, true);
                MessageBox.Show("Problem occurred in Autoupdate.LoadHelpFileInfo" + Environment.NewLine + exp.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// Builds a Jet OLE DB connection string from the trimmed file path and
        /// Common.gDatabasePassword, then opens it; the caller receives an open connection it must
        /// close. On failure it logs and rethrows. The calls in this class go through DBConn rather
        /// than this method.
        /// </summary>
        public OleDbConnection OpenOleDbConnection(string fullDatabaseFileName)
        {
            //Open a connection to an Access database (OLE)
            OleDbConnection myConn = new OleDbConnection();
            StringBuilder sb = new StringBuilder();
            try
            {

                sb.Append("Provider=Microsoft.Jet.OLEDB.4.0;");
                sb.Append("Data Source=" + fullDatabaseFileName.Trim() + ";");
                sb.Append("Jet OLEDB:Database Password=" + Common.gDatabasePassword + ";");
                myConn.ConnectionString = sb.ToString();
                myConn.Open();
                return myConn;
            }
            catch (Exception exp)
            {

                Common.objLogger.Write("Problem occurred  in AccessDatabase.OpenOleDbConnection" + Environment.NewLine + exp.Message, true);
                throw exp;
            }
        }

        /// <summary>
        /// Reads the first row of the configuration table in AbsPlus.mdb into Common.objAppConfig.
        /// Any parse error or empty table lands in the catch, which returns false; fields assigned
        /// before the failing line keep their new values and later ones keep their old ones.
        /// </summary>
        public bool LoadAppConfiguration()
        {
            string masterAccessDbFldrPath = Path.Combine(Common.gAccessDatabasePath, "AbsPlus.mdb");
            AppConfigurationDAO objAppConfigurationDAO = new AppConfigurationDAO();
            DataTable dtAppConfig = null;
            try
            {
                dtAppConfig = objAppConfigurationDAO.GetAppConfiguration(DBConn.OpenOleDbConnection(masterAccessDbFldrPath));
                // An empty LastUpdateChecked becomes the current time rather than a parse failure;
                // a non-empty value must parse as a date or the load stops here.
                if (dtAppConfig.Rows[0]["LastUpdateChecked"].ToString().Length > 0)
                {
                    Common.objAppConfig.LastUpdateChecked = DateTime.Parse(dtAppConfig.Rows[0]["LastUpdateChecked"].ToString());
                }
                else
                {
                    Common.objAppConfig.LastUpdateChecked = DateTime.Now;
                }

                Common.objAppConfig.AuditDatabasePath = dtAppConfig.Rows[0]["AuditDatabasePath"].ToString();
                // bool.Parse accepts only "True" or "False" text, ignoring case; anything else,
                // such as "1", throws.
                Common.objAppConfig.EnableAutoApplicationUpdate = bool.Parse(dtAppConfig.Rows[0]["EnableAutoApplicationUpdate"].ToString());
                Common.objAppConfig.AutoupdateCheckInterval = int.Parse(dtAppConfig.Rows[0]["AutoupdateCheckInterval"].ToString());

                Common.objAppConfig.ExportPath = dtAppConfig.Rows[0]["ExportPath"].ToString();
                Common.objAppConfig.ImportPath = dtAppConfig.Rows[0]["ImportPath"].ToString();
                Common.objAppConfig.AuditDatabasePath = dtAppConfig.Rows[0]["AuditDatabasePath"].ToString();
                Common.objAppConfig.ReportTempaltePath = dtAppConfig.Rows[0]["ReportTempaltePath"].ToString();
                Common.objAppConfig.DataBaseBackupPath = dtAppConfig.Rows[0]["DataBaseBackupPath"].ToString();
                Common.objAppConfig.HematopoieticDataBasePath = dtAppConfig.Rows[0]["HematopoieticDataBasePath"].ToString();
                Common.objAppConfig.HelpFilePath = dtAppConfig.Rows[0]["HelpFilePath"].ToString();
                Common.objAppConfig.LogFilePath = dtAppConfig.Rows[0]["LogFilePath"].ToString();
                Common.objAppConfig.ReleaseMode = dtAppConfig.Rows[0]["ReleaseMode"].ToString();
                // This number picks the screen layout and the confirmation text: 1 is online and 2
                // is offline, and other values are only rejected when Browse is clicked.
                Common.objAppConfig.AutoupdateMethod = int.Parse(dtAppConfig.Rows[0]["AutoupdateMethod"].ToString());
                Common.objAppConfig.OfflineUpdatePackageLocation = dtAppConfig.Rows[0]["OfflineUpdatePackageLocation"].ToString();
                return true;

            }

            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.LoadAppConfiguration " + exp.Message, true);
                MessageBox.Show("Problem occurred in Autoupdate.LoadAppConfiguration" + Environment.NewLine + exp.Message, "Auto-update", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

        }

        /// <summary>
        /// Checks the log folder, the application folder and the Access database folder in that
        /// order. With &amp;=, every check still runs after an earlier one fails, and the result is
        /// true only if all three pass; writeErrorMessage keeps whatever the last call wrote.
        /// </summary>
        private bool HasWritableAccess()
        {
            string msg = string.Empty;
            bool result = true;
            string writeErrorMessage = string.Empty;
            try
            {
                result = Common.objFileFolder.IsWritableFolder(Path.GetDirectoryName(Common.objLogger.FileNameWithPath.Trim()), ref writeErrorMessage);
                result &= Common.objFileFolder.IsWritableFolder(Common.gApplicationPath, ref writeErrorMessage);
                result &= Common.objFileFolder.IsWritableFolder(Common.gAccessDatabasePath, ref writeErrorMessage);
                return result;
            }
            catch (Exception exp)
            {
                // On an exception, the message lists the folders being checked so the user can see
                // which locations need write permission.
                msg = "Problem occurred in Autoupdate.HasWritableAccess" + Environment.NewLine + exp.Message;
                msg += Environment.NewLine + Path.GetDirectoryName(Common.objLogger.FileNameWithPath.Trim());
                msg += Environment.NewLine + Common.gApplicationPath;
                msg += Environment.NewLine + Common.gApplicationPath;
                msg += Environment.NewLine + Common.gAccessDatabasePath;
                MessageBox.Show(msg, "Writable Permission Access", MessageBoxButtons.OK);

                Common.objLogger.Write(msg, true);
                return false;
            }


        }

        #region "Private function"
        /// <summary>
        /// Builds the working folder tree under gWritableFolder
        /// (AbstractPlusWorkbench\AutoupdatePackage with Generic and Custom subfolders and
        /// AvailableUpdateInfo.xml), prepares it for download, then loads the Access folder,
        /// package group and update check URL. If preparing the folder fails, it returns false
        /// before any database is read.
        /// </summary>
        private bool Initialize()
        {
            string masterAccessDbFldrPath;
            bool result = true;

            ShowMessageOnUI("Initiating Auto-update...");
            CustomizationInfoDAO objCustomInfoDAO = new CustomizationInfoDAO();
            try
            {
                Common.workbenchDir = Path.Combine(Common.gWritableFolder, "AbstractPlusWorkbench");
                Common.updatePackageDir = Path.Combine(Common.workbenchDir, "AutoupdatePackage");
                Common.gGenericUpdatePackageDir = Path.Combine(Common.updatePackageDir, "Generic");
                Common.gCustomUpdatePackageDir = Path.Combine(Common.updatePackageDir, "Custom");
                Common.gAvailableUpdateInfoFilename = Path.Combine(Common.updatePackageDir, "AvailableUpdateInfo.xml");

                result = ff.PrepareFolderToDownloadUpdate(Common.gWritableFolder);

                if (result)
                {
                    // The config file is the source of gAccessDatabasePath; every later database
                    // path in this class is built from the value set here.
                    Common.objConfig.Initialize(Common.gConfigFilePath);
                    Common.gAccessDatabasePath = Common.objConfig.GetOption("AccessDatabasePath");
                    DataTable dtCustomInfo = new DataTable();
                    masterAccessDbFldrPath = Path.Combine(Common.gAccessDatabasePath, "Custom.mdb");
                    dtCustomInfo = objCustomInfoDAO.GetCustomInfo(DBConn.OpenOleDbConnection(masterAccessDbFldrPath));
                    // The package group read here is the name StartAutoUpdate receives and uses to
                    // pick the applicable custom package. IsCER must be "True" or "False" text.
                    Common.objCustomInfo.PackageGroupName = dtCustomInfo.Rows[0]["PackageGroup"].ToString();
                    Common.objCustomInfo.IsCER = bool.Parse(dtCustomInfo.Rows[0]["IsCER"].ToString());                
                   
                    lblCustomUpdateInfo.Text = "Custom update info for " + Common.objCustomInfo.PackageGroupName;
                  

                    DataTable tblMasterDBInfo = new DataTable();
                    FTPInfoDAO objFtpInfoDAO = new FTPInfoDAO();
                    masterAccessDbFldrPath = Path.Combine(Common.gAccessDatabasePath, "Master.mdb");
                    // The update check URL comes from the first row of the FTP info table in
                    // Master.mdb.
                    tblMasterDBInfo = objFtpInfoDAO.GetFTPInfo(DBConn.OpenOleDbConnection(masterAccessDbFldrPath));
                    Common.objUpdateResourceSource.AutoupdatecheckURL = tblMasterDBInfo.Rows[0]["UpdateCheckURL"].ToString();

                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception exp)
            {
                // Only a fixed line is logged; the exception text goes to the message box. Load
                // continues after a false result.
                Common.objLogger.Write("Problem occurred in Autoupdate.Initialize ", true);
                MessageBox.Show(exp.Message, "Initializing", MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Parses AvailableUpdateInfo.xml from an AbstractPlusUpdateInfo folder under
        /// gWritableFolder and runs both availability checks for the current package group, without
        /// applying anything.
        /// </summary>
        private void GenericUpdateUnitTest()
        {

            Initialize();
            XPathDocument info = new XPathDocument(Path.Combine(Common.gWritableFolder,"AbstractPlusUpdateInfo" ,"AvailableUpdateInfo.xml"));
            XML genUpdateObj = new XML();
            string GenericUpdateInfo = genUpdateObj.GetGenericUpdateInfoByApplicationName("ABSTRACTPLUS", info);
            // The fragment returned for ABSTRACTPLUS is wrapped in a PackageInfo element so it can
            // be parsed as a single XML document.
            genUpdateObj.GetGenericUpdateInfo ("<PackageInfo>" + GenericUpdateInfo + "</PackageInfo>");
            GenericUpdate genObj = new GenericUpdate();
            genObj.IsUpdateAvailable(Common.objCustomInfo.PackageGroupName,ref message);

            CustomUpdate  cusUpdateObj = new CustomUpdate();
            ff.PrepareFolderToDownloadUpdate(Common.gWritableFolder);
            cusUpdateObj.IsUpdateAvailable(Common.objCustomInfo.PackageGroupName,ref message);

        }

        /// <summary>
        /// Source paths come from the text box even in online mode. The generic package is read
        /// from its GenericUpdate subfolder, while the custom package gets the folder itself. Any
        /// exception stops the remaining steps and ends in the catch at the bottom.
        /// </summary>
        public void StartAutoUpdate(string packageGroupName, bool isOfflineAutoupdate)
        {
            string packageFullPath = Path.Combine(txtOfficelineUpdatePackageSourcePath.Text.Trim(), "AvailableUpdateInfo.xml");
            string genericFolderFullPath = Path.Combine(txtOfficelineUpdatePackageSourcePath.Text.Trim(), @"GenericUpdate");

            Update updateObj = new Update();
            AccessDatabase accessDbObj = new AccessDatabase();
            GenericUpdate genericPackageUpdateObj = new GenericUpdate();
            CustomUpdate customPackageUpdateObj = new CustomUpdate();
            bool result = true;
            LoginAS frm = new LoginAS();
            string message = string.Empty;
            Impersonation impersonation = null; ;
            DialogResult dresult;
            string sDomain = string.Empty;
            string lastDateAutoupdated = string.Empty;
            string autoUpdateMethod = string.Empty;
            try
            {
                // Running AbstractPlus instances are closed before any files are replaced.
                ShowMessageOnUI("Trying to close Abstract Plus if it is open");                
                App objApp = new App();
                objApp.CloseOpenedInstances("AbstractPlus");
                ShowMessageOnUI("Checking for update for " + packageGroupName);

             
                //Get the Update Package
                if (isOfflineAutoupdate == true)
                {
                    ShowMessageOnUI("Retriving necessary info for " + packageGroupName);
                    // Offline mode copies AvailableUpdateInfo.xml from the chosen folder into the
                    // package folder that Initialize set up.
                    updateObj.CopyAutoupdateInfo(packageFullPath, Common.updatePackageDir);
                    ShowMessageOnUI(Common.gMessage);
                }

                // This test is the exact opposite of the one above, so exactly one of the two
                // branches runs: copy or download.
                if (isOfflineAutoupdate != true)
                {
                    ShowMessageOnUI("Downloading necessary info for " + packageGroupName);
                    updateObj.DownloadAutoupdateInfo(Common.updatePackageDir);
                    ShowMessageOnUI(Common.gMessage);
                }

                ShowMessageOnUI("Retrieving current application info");
                // Current installed versions are read before the applicable packages are chosen.
                // Both pairs go into Common fields, where the generic and custom update objects
                // can read them.
                Common.objCurrentApplicationGenericInfo = updateObj.GetCurrentGenericPackageVersionInfo();
                Common.objCurrentApplicationCustomInfo = updateObj.GetCurrentCusotmPackageVersionInfo();

                ShowMessageOnUI("Retrieving current application’s update package information");
                Common.ObjNewUpdateGenericPackageInfo = updateObj.GetApplicableGenericUpdatePackage();
                Common.ObjNewUpdateCustomPackageInfo = updateObj.GetApplicableCustomUpdatePackage(Common.objCustomInfo.PackageGroupName);
                if (isOfflineAutoupdate == true)
                {
                    autoUpdateMethod = "From local source";
                }
                else
                {
                    autoUpdateMethod = "Via Internet";
                }
                // The generic info box gets the required NAACCR version, released version, release
                // mode and the method text chosen just above.
                ShowMessageGenericUpdate(Environment.NewLine + "Required NAACCR Version: " + Common.ObjNewUpdateGenericPackageInfo.RequiredNAACCRVersion +
                                                             Environment.NewLine + "Released Generic Package Version: " + Common.ObjNewUpdateGenericPackageInfo.PackageVersion +
                                                             Environment.NewLine + "Released Mode: " + Common.ObjNewUpdateGenericPackageInfo.ReleaseMode +
                                                             Environment.NewLine + "Auto-update Method: " + autoUpdateMethod);

                ShowMessageCustomUpdate(Environment.NewLine + "Current Custom Package version: " + Common.ObjNewUpdateCustomPackageInfo.PackageVersion);

                ShowMessageOnUI("Downloading available update information");
                // Generic and custom packages are handled one after the other and independently:
                // the custom check runs whether the generic one applied, failed or was not needed.
                if (genericPackageUpdateObj.IsUpdateAvailable(packageGroupName, ref message))
                {
                    ShowMessageOnUI("Generic Update Package is available");
                    ShowMessageGenericUpdate("Available  Generic Update Package info: " + Environment.NewLine +
                                               "Package Version:" + Common.ObjNewUpdateGenericPackageInfo.PackageVersion + Environment.NewLine +
                                               "Package Description:" + Environment.NewLine +
                                               Common.ObjNewUpdateGenericPackageInfo.PackageDescription.Trim());
                    ShowMessageOnUI("Applying Generic Update Package");


                    // If the three folders are writable, the package is applied under the current
                    // account; otherwise the user is asked for other credentials.
                    if (HasWritableAccess() == true)
                    {
                        result = genericPackageUpdateObj.ApplyUpdate(isOfflineAutoupdate, genericFolderFullPath);


                        if (result == true)
                        {
                            IsSucess = result;
                            ShowMessageOnUI("Generic update package applied successfully");

                        }
                        ShowMessageOnUI("Recording update information");
                        // The log entry is written whether or not ApplyUpdate returned true; the
                        // false flag marks it as the generic package entry.
                        updateObj.UpdateAutoupdateLog(Common.ObjNewUpdateGenericPackageInfo, false);
                    }
                    else
                    {
                        // Cancelling the login dialog skips this package with no log entry and
                        // moves on to the custom check. The same dialog instance is shown again if
                        // the custom package also needs credentials.
                        dresult = frm.ShowDialog();
                        if (dresult == DialogResult.OK)
                        {
                            impersonation = new Impersonation(frm.txtDomain.Text.Trim(), frm.txtUserID.Text.Trim(), frm.txtPassword.Text.Trim());
                            // The update is applied only if Enter returns true with the entered
                            // domain, user and password; otherwise the user sees a message naming
                            // the Access database folder.
                            if (impersonation.Enter() == true)
                            {
                                result = genericPackageUpdateObj.ApplyUpdate(isOfflineAutoupdate, genericFolderFullPath);


                                if (result == true)
                                {
                                    IsSucess = result;
                                    ShowMessageOnUI("Generic update package applied successfully");
                                }
                                ShowMessageOnUI("Recording update information");
                                updateObj.UpdateAutoupdateLog(Common.ObjNewUpdateGenericPackageInfo, false);
                            }
                            else
                            {
                                MessageBox.Show("Please check User ID and Password " + Environment.NewLine + Environment.NewLine + sDomain + " does not have permission to write in the following folder " + Environment.NewLine + Common.gAccessDatabasePath, "Access Database Location", MessageBoxButtons.OK);
                            }
                        }
                    }
                }
                else
                {
                    Common.gMessage = "Generic package is up-to-date. No update is required this time.";
                    ShowMessageOnUI(Common.gMessage);
                    // When no update is needed, the text IsUpdateAvailable put into message is
                    // written to the log.
                    Common.objLogger.Write(message, true);
                }

                if (customPackageUpdateObj.IsUpdateAvailable(packageGroupName, ref message))
                {
                    ShowMessageOnUI("Custom Update Package is available");
                    ShowMessageGenericUpdate("Available  Custom Update Package info: " + Environment.NewLine +
                    "Package Version:" + Common.ObjNewUpdateGenericPackageInfo.PackageVersion + Environment.NewLine +
                    "Package Description:" + Environment.NewLine +
                    Common.ObjNewUpdateGenericPackageInfo.PackageDescription.Trim());
                    ShowMessageOnUI("Applying Custom Update Package");

                    if (HasWritableAccess() == true)
                    {
                        // The custom package is read from the source folder itself, not from a
                        // subfolder.
                        result = customPackageUpdateObj.ApplyUpdate(isOfflineAutoupdate, txtOfficelineUpdatePackageSourcePath.Text.Trim());
                        if (result == true)
                        {
                            IsSucess = result;
                            ShowMessageOnUI("Custom Update Package applied successfully");
                        }
                        ShowMessageOnUI("Recording update information");
                        // The true flag marks this log entry as the custom package entry.
                        updateObj.UpdateAutoupdateLog(Common.ObjNewUpdateCustomPackageInfo, true);
                    }
                    else
                    {

                        dresult = frm.ShowDialog();
                        if (dresult == DialogResult.OK)
                        {
                            impersonation = new Impersonation(frm.txtDomain.Text.Trim(), frm.txtUserID.Text.Trim(), frm.txtPassword.Text.Trim());
                            if (impersonation.Enter() == true)
                            {
                                result = customPackageUpdateObj.ApplyUpdate(isOfflineAutoupdate  , txtOfficelineUpdatePackageSourcePath.Text.Trim());
                                if (result == true)
                                {
                                    IsSucess = result;
                                    ShowMessageOnUI("Custom Update Package applied successfully");
                                }
                                ShowMessageOnUI("Recording update information");
                                updateObj.UpdateAutoupdateLog(Common.ObjNewUpdateCustomPackageInfo, true);


                            }
                            else
                            {
                                MessageBox.Show("Please check User ID and Password " + Environment.NewLine + Environment.NewLine + sDomain + " does not have permission to write in the following folder " + Environment.NewLine + Common.gAccessDatabasePath, "Access Database Location", MessageBoxButtons.OK);

                            }
                        }


                    }
                }
                else
                {
                    Common.gMessage = "Custom package is up-to-date. No update is required this time.";
                    ShowMessageOnUI(Common.gMessage);
                    Common.objLogger.Write(message, true);
                }

                string abstractplusPath = System.Environment.CurrentDirectory + "\\AbstractPlus.exe";

                // The completion note appears only if some package applied in this form's
                // lifetime; in the up-to-date case the last line is the up-to-date message.
                if (IsSucess == true)
                    ShowMessageOnUI("Task is complete. You can close this dialog box");
            }
            catch (Exception exp)
            {
                // Shows the last Common.gMessage first, so the step that was running when the
                // error occurred is still visible in the progress box.
                ShowMessageOnUI(Common.gMessage);
                ShowMessageOnUI("Auto-update failed");
                Common.objLogger.Write("Problem occurred in Autoupdate.Autoupdate_Load ", true);
                MessageBox.Show("Auto-update failed" + Environment.NewLine + exp.Message, "Abstract Plus Auto-update", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Prepends a timestamped line and a blank line, so the newest entry is on top. After "A"
        /// then "B" the box reads "t2  B", a blank line, then "t1  A". Refresh repaints at once
        /// because the update runs on the UI thread and would otherwise show nothing until it ends.
        /// </summary>
        private void ShowMessageOnUI(string messageString)
        {
            try
            {
                txtUpdateProgress.Text = DateTime.Now + "  " + messageString + Environment.NewLine + Environment.NewLine + txtUpdateProgress.Text;
                this.Refresh();
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.ShowMessageOnUI ", true);
                throw exp;
            }

        }

        private void ShowMessageGenericUpdate(string messageString)
        {
            try
            {
                // Same prepending as ShowMessageOnUI, but each call also appends a newline at the
                // end, so trailing blank lines build up below the oldest entry.
                txtGenericUpdateInfo.Text = DateTime.Now + "  " + messageString + Environment.NewLine + Environment.NewLine + txtGenericUpdateInfo.Text + Environment.NewLine;
                this.Refresh();
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.ShowMessageGenericUpdate ", true);
                throw exp;
            }

        }

        private void ShowMessageCustomUpdate(string messageString)
        {
            try
            {
                // Same pattern for the custom info box, including the trailing newline.
                txtCustomUpdateInfo.Text = DateTime.Now + "  " + messageString + Environment.NewLine + Environment.NewLine + txtCustomUpdateInfo.Text + Environment.NewLine;
                this.Refresh();
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.ShowMessageGenericUpdate ", true);
                throw exp;
            }

        }
        #endregion

        /// <summary>
        /// Relaunches AbstractPlus.exe from the current directory, which can differ from the
        /// executable folder. It waits until the new process is ready for input before exiting this
        /// application; if starting fails, the error is shown and this dialog stays open.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            ProcessStartInfo sinfo = new ProcessStartInfo();
            try
            {
                sinfo.FileName = Path.Combine(System.Environment.CurrentDirectory, "AbstractPlus.exe");
                sinfo.WindowStyle = ProcessWindowStyle.Normal;
                Process p = Process.Start(sinfo);
                p.WaitForInputIdle();
                Application.Exit();
            }
            catch (Exception exp)
            {
                MessageBox.Show(exp.Message, "Starting Abstract Plus", MessageBoxButtons.OK);

            }
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {

            // Opens a fixed topic id in the help file set up by LoadHelpFileInfo; if that failed,
            // the namespace may not point to a valid file.
            Help.ShowHelp(this, Common.ghpContextSensitiveHelpProvider.HelpNamespace, HelpNavigator.TopicId, "213");
        }

        private void btnAppyAutoupdate_Click(object sender, EventArgs e)
        {
            string confirmationMsg = string.Empty;
            string masterAccessDbFldrPath = string.Empty;
            AppConfigurationDAO objAppConfigurationDAO = new AppConfigurationDAO();

            // The confirmation text depends on the method: 1 mentions the Internet, 2 does not,
            // and any other value leaves the text empty.
            if (Common.objAppConfig.AutoupdateMethod == 1) //online
            { confirmationMsg = "Automatic software updates require an Internet connection, and may take a few minutes to complete.  Abstract Plus will close and re-open in the process, so be sure to save your work first." + Environment.NewLine + Environment.NewLine + "Update now?"; }

            if (Common.objAppConfig.AutoupdateMethod == 2) //offline
            { confirmationMsg = "Automatic software updates may take a several minutes to complete.  Abstract Plus will close and re-open in the process, so be sure to save your work first." + Environment.NewLine + Environment.NewLine + "Update now?"; }
            try
            {
                // In offline mode the source path must be at least three characters after
                // trimming: "C:" is rejected and "C:\" is accepted.
                if (Common.objAppConfig.AutoupdateMethod == 2 && txtOfficelineUpdatePackageSourcePath.Text.Trim().Length < 3)
                {
                    MessageBox.Show("Please locate Auto-update package source by clicking on Browse button", "Auto-update souce path", MessageBoxButtons.OK);
                    return;
                }

                DialogResult dr = MessageBox.Show(confirmationMsg, "Confirm Auto-update", MessageBoxButtons.YesNo);

                if (dr == DialogResult.Yes)
                {
                    // Always passes true, so the folder in the text box is the info source
                    // whichever method is configured. LastUpdateChecked is saved afterwards, as in
                    // Load.
                    StartAutoUpdate(Common.objCustomInfo.PackageGroupName , true);
                    masterAccessDbFldrPath = Path.Combine(Common.gAccessDatabasePath, "AbsPlus.mdb");
                    objAppConfigurationDAO.SaveAppConfiguration(DBConn.OpenOleDbConnection(masterAccessDbFldrPath), "LastUpdateChecked", DateTime.Now.ToString(), "date");
                }
            }

            catch (Exception exp)
            {

                throw exp;
            }
        }

        /// <summary>
        /// Opens the folder browser at the current path. On OK it shows the chosen folder and saves
        /// both the method and the folder to AbsPlus.mdb, so the next Load pre-fills the path;
        /// Cancel changes nothing.
        /// </summary>
        private void InitiateAutoupdate(int  autoupdateMethod)
        {
            string masterAccessDbFldrPath = string.Empty;
            AppConfigurationDAO objAppConfigurationDAO = new AppConfigurationDAO();

            try
            {

                folderBrowserDialog1.SelectedPath = txtOfficelineUpdatePackageSourcePath.Text;
                DialogResult result = folderBrowserDialog1.ShowDialog();
                if (result == DialogResult.OK)
                {
                    txtOfficelineUpdatePackageSourcePath.Text = folderBrowserDialog1.SelectedPath;

                    masterAccessDbFldrPath = Path.Combine(Common.gAccessDatabasePath, "AbsPlus.mdb");
                    objAppConfigurationDAO.SaveAppConfiguration(DBConn.OpenOleDbConnection(masterAccessDbFldrPath), "AutoupdateMethod", autoupdateMethod.ToString(), "number");
                    objAppConfigurationDAO.SaveAppConfiguration(DBConn.OpenOleDbConnection(masterAccessDbFldrPath), "OfflineUpdatePackageLocation", txtOfficelineUpdatePackageSourcePath.Text.Trim() , "string");
                }

            }

            catch (Exception exp)
            {
                throw exp;
            }
        }
        private void btnBrowse_Click(object sender, EventArgs e)
        {

            try
            {
                // Only methods 1 and 2 reach the folder browser; any exception from it, including
                // a failed save, is shown here.
                if (Common.objAppConfig.AutoupdateMethod == 1 || Common.objAppConfig.AutoupdateMethod == 2)
                {
                    InitiateAutoupdate(Common.objAppConfig.AutoupdateMethod);
                }
                else
                {
                    MessageBox.Show(" Could not determine Auto-update Method. \n Method must be either Online or Offline.", "Auto-update", MessageBoxButtons.OK );
                }
               
            }
            catch (Exception exp)
            {

                MessageBox.Show(exp.Message, "Auto-update", MessageBoxButtons.OK );
            }
        }

        /// <summary>
        /// Method 1 hides the package source group, moves the progress group up from y 125 to 12
        /// and makes it 95 pixels taller (455 to 550), then moves Close and Help up to y 580.
        /// Method 2 shows the source controls. Any other value keeps the designer layout.
        /// </summary>
        private void ShowHideScreenObject(int action)
        {
            try
            {
                if (action == 1) //online
                {
                    grpPackageSouce.Visible = false;
                    grpAutoupdate.Location = new Point(14, 12);
                    grpAutoupdate.Size = new Size(733, 550) ;

                    btnClose.Location = new Point(670, 580);
                    btnHelp.Location = new Point(16, 580);
                    

                }

                if (action == 2) //offline
                {
                    txtOfficelineUpdatePackageSourcePath.Visible = true;
                    btnBrowse.Visible = true;
                    btnAppyAutoupdate.Visible = true;
                    btnAppyAutoupdate.Location = new Point(594, 46);
                    grpPackageSouce.Location = new Point(14, 12);
                    label5.Visible = true;
                }
            }
            catch (Exception exp)
            {

                throw exp;
            }
        }
          
    }
}
