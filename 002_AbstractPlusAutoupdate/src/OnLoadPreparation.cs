/*
 * Loads startup state from a config file and three Access databases into static Common fields.
 * Initialize must run first: it builds the update folder paths and sets
 * Common.objMyConfig.DatabasePath, which every other loader uses to locate AbsPlus.mdb, Custom.mdb
 * or Master.mdb. LoadHelpFileInfo also needs the HelpFilePath that LoadAppConfiguration sets. Each
 * loader reads only the first row of its table. Failures are logged and rethrown, except in
 * LoadHelpFileInfo, which returns false.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using System.IO;
using System.Reflection;
using System.Diagnostics;
namespace AbstractPlus.Autoupdate
{
 public   class OnLoadPreparation
    {
        FileFolder ff = new FileFolder(); 
        /// <summary>
        /// One helper supplies the OLE DB connections for all four loaders.
        /// </summary>
        DBConnnection DBConn = new DBConnnection();
        public bool LoadAppConfiguration()
        {
    
            string sDestPath = Path.Combine(AbstractPlus.Autoupdate.Common.objMyConfig.DatabasePath, @"AbsPlus.mdb");
            AppConfigurationDAO objAppDAO = new AppConfigurationDAO();
            DataTable dtRawAppConfig = null;


            try
            {
               
                dtRawAppConfig = objAppDAO.GetAppConfiguration(DBConn.GetConnectionOLEDB( sDestPath));


                // An empty LastUpdateChecked falls back to the current time.
                if (dtRawAppConfig.Rows[0]["LastUpdateChecked"].ToString().Length > 0)
                {
                    Common.objAppConfig.LastUpdateChecked = DateTime.Parse(dtRawAppConfig.Rows[0]["LastUpdateChecked"].ToString());
                }
                else
                {
                    Common.objAppConfig.LastUpdateChecked = DateTime.Now;
                }
                Common.objAppConfig.AuditDatabasePath = dtRawAppConfig.Rows[0]["AuditDatabasePath"].ToString();
                // bool.Parse accepts only "True" or "False", ignoring case. An empty value throws
                // and aborts the whole load.
                Common.objAppConfig.EnableAutoApplicationUpdate = bool.Parse( dtRawAppConfig.Rows[0]["EnableAutoApplicationUpdate"].ToString());
                Common.objAppConfig.AutoupdateCheckInterval = int.Parse(dtRawAppConfig.Rows[0]["AutoupdateCheckInterval"].ToString());
                Common.objAppConfig.ExportPath = dtRawAppConfig.Rows[0]["ExportPath"].ToString();
                Common.objAppConfig.ImportPath = dtRawAppConfig.Rows[0]["ImportPath"].ToString();
                Common.objAppConfig.AuditDatabasePath = dtRawAppConfig.Rows[0]["AuditDatabasePath"].ToString();
                Common.objAppConfig.ReportTempaltePath = dtRawAppConfig.Rows[0]["ReportTempaltePath"].ToString();
                Common.objAppConfig.DataBaseBackupPath = dtRawAppConfig.Rows[0]["DataBaseBackupPath"].ToString();
                Common.objAppConfig.HematopoieticDataBasePath = dtRawAppConfig.Rows[0]["HematopoieticDataBasePath"].ToString();
                Common.objAppConfig.HelpFilePath = dtRawAppConfig.Rows[0]["HelpFilePath"].ToString();
                Common.objAppConfig.LogFilePath = dtRawAppConfig.Rows[0]["LogFilePath"].ToString();
                // GenericUpdate compares this value, ignoring case, with each package's release
                // mode. An empty value makes that validation throw.
                Common.objAppConfig.ReleaseMode = dtRawAppConfig.Rows[0]["ReleaseMode"].ToString();
                // A value of 1 selects online download in GenericUpdate.ApplyUpdate. Any other
                // value copies the package from OfflineUpdatePackageLocation.
                Common.objAppConfig.AutoupdateMethod = int .Parse( dtRawAppConfig.Rows[0]["AutoupdateMethod"].ToString());
                Common.objAppConfig.OfflineUpdatePackageLocation = dtRawAppConfig.Rows[0]["OfflineUpdatePackageLocation"].ToString();

                return true;

            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.LoadAppConfiguration " + exp.Message, true);
                throw exp;


            }

        }
        public bool LoadCurrentAppInfo(ref string msg)
        {

            string productVersionAssm = "";
         
            string sDBTarget = Path.Combine(AbstractPlus.Autoupdate.Common.objMyConfig.DatabasePath, @"Custom.mdb");
            AppConfigurationDAO appConf = new AppConfigurationDAO();

            try
            {
                // AbstractPlus.exe is resolved against the current working directory, and a
                // missing file throws.
                AssemblyName an = AssemblyName.GetAssemblyName("AbstractPlus.exe");
                productVersionAssm = an.Version.ToString();

                FileVersionInfo INFO = FileVersionInfo.GetVersionInfo("AbstractPlus.exe");

                // The NAACCR version comes from the first row of the NAACCR parameters in
                // Custom.mdb, and an empty table throws.
                Common.gCurrentNAACCRVersion = appConf.GetNAACCRParametersInfo(DBConn.GetConnectionOLEDB(sDBTarget)).Rows[0]["NAACCRVersion"].ToString();
              
                 msg = "Abstract Plus " + productVersionAssm + Environment.NewLine + "NAACCR Version " + Common.gCurrentNAACCRVersion;


                 return true;
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem found while finding current Application Info" + Environment.NewLine + exp.Message, true);

                throw exp;

            }



        }
        public bool LoadHelpFileInfo()
        {

            DataTable HelpFilelistDT = new DataTable();

            try
            {
                string sDBTarget = Path.Combine(AbstractPlus.Autoupdate.Common.objMyConfig.DatabasePath, @"Master.mdb");
                HelpFileDAOcs helpDAO = new HelpFileDAOcs();
                HelpFilelistDT = helpDAO.GetHelpFileConfiguration(DBConn.GetConnectionOLEDB(sDBTarget));


                Common.objHelpFile.ContextSensitiveHelp = HelpFilelistDT.Rows[0]["ContextSensitiveHelp"].ToString();
                Common.objHelpFile.LocalDataDictionary = HelpFilelistDT.Rows[0]["LocalDataDictionary"].ToString();
                Common.objHelpFile.MainHelp = HelpFilelistDT.Rows[0]["MainHelp"].ToString();
                Common.objHelpFile.NAACCRDataDictionary = HelpFilelistDT.Rows[0]["NAACCRDataDictionary"].ToString();
                Common.objHelpFile.ReportHelp = HelpFilelistDT.Rows[0]["ReportHelp"].ToString();


                // The help provider points at HelpFilePath joined with the context help file name,
                // so LoadAppConfiguration must already have run.
                Common.ghpContextSensitiveHelpProvider.HelpNamespace = Path.Combine(Common.objAppConfig.HelpFilePath, Common.objHelpFile.ContextSensitiveHelp);

                return true;
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in Autoupdate.LoadHelpFileInfo " + exp.Message, true);


                // Unlike the other loaders, a failure here is reported only through the log and
                // the false result.
                return false;

            }
        }


        public bool Initialize(ref string msg)
        {
            string sDBTarget = string.Empty;

            CustomizationInfoDAO objCustomInfoDAO = new CustomizationInfoDAO();
            Configuration objConfig = new Configuration();
            try
            {
                // Resulting layout: gWritableFolder\AbstractPlus\Autoupdate, holding the
                // GenericUpdate and CustomUpdate folders and AvailableUpdateInfo.xml.
                Common.workbenchDir = Path.Combine(Common.gWritableFolder, "AbstractPlus");
                Common.updatePackageDir = Path.Combine(Common.workbenchDir, "Autoupdate");
                Common.gGenericUpdatePackageDir = Path.Combine(Common.updatePackageDir, "GenericUpdate");
                Common.gCustomUpdatePackageDir = Path.Combine(Common.updatePackageDir, "CustomUpdate");
                Common.gAvailableUpdateInfoFilename = Path.Combine(Common.updatePackageDir, "AvailableUpdateInfo.xml");


                // If the folder cannot be prepared, the method returns false without reading the
                // config file, and DatabasePath stays unset for the other loaders.
                if (ff.PrepareFolderToDownloadUpdate(Common.gWritableFolder))
                {
                    objConfig.Initialize(Common.gConfigFilePath);
                    // read the MDB path from config file.
                    // this is access database located in local file system where application has read/write rights
                    if (objConfig.GetOption("AccessDatabasePath").Trim().Length != 0)
                    {
                        Common.objMyConfig.DatabasePath = objConfig.GetOption("AccessDatabasePath");
                    }
                    else
                    {
                        // Without a configured path, the databases are expected under the user's
                        // Documents folder in AbstractPlus\MDBS.
                        Common.objMyConfig.DatabasePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AbstractPlus", "MDBS");
                    }

                    // IsDebugMode must be present and read as "True" or "False", or bool.Parse
                    // throws.
                    Common.objMyConfig.IsDebugMode = bool.Parse(objConfig.GetOption("IsDebugMode"));
                    Common.objMyConfig.SQLServerConnString = objConfig.GetOption("SQLServerConnectionString");
                    DataTable dtRawCustInfo = new DataTable();

                    sDBTarget = Path.Combine(Common.objMyConfig.DatabasePath, @"Custom.mdb");
                    // GetCustomInfo derives PackageCategory when the table lacks it, which lets
                    // the next lines read that column. GetCustomInfo also disposes the connection
                    // it is given.
                    dtRawCustInfo = objCustomInfoDAO.GetCustomInfo(DBConn.GetConnectionOLEDB(sDBTarget));
                    Common.objCustomInfo.PackageGroupName = dtRawCustInfo.Rows[0]["PackageGroup"].ToString();
                    Common.objCustomInfo.PackageCategory = dtRawCustInfo.Rows[0]["PackageCategory"].ToString();
                    msg = "Custom update info for " + Common.objCustomInfo.PackageGroupName;

                    DataTable dtRawFTPInfo = new DataTable();
                    FTPInfoDAO objFTPInfoDAO = new FTPInfoDAO();


                    sDBTarget = Path.Combine(Common.objMyConfig.DatabasePath, @"Master.mdb");
                    dtRawFTPInfo = objFTPInfoDAO.GetFTPInfo(DBConn.GetConnectionOLEDB(sDBTarget));

                    // This URL is the one held in Common.objUpdateResourceSource for checking for
                    // updates.
                    Common.objUpdateResourceSource.AutoupdatecheckURL = dtRawFTPInfo.Rows[0]["UpdateCheckURL"].ToString();





                    return true;


                }
                else
                {
                    return false;
                }


            }
            catch (Exception exp)
            {
                // Only the location is logged here; the exception text is not included.
                Common.objLogger.Write("Problem occurred in Autoupdate.Initialize ", true);
                throw exp;

            }

        }
    }
}
