using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Windows.Forms;
using Ionic.Zip;

namespace AbstractPlus.Autoupdate
{
    #region public class Update : AccessDatabase
    public class Update : AccessDatabase
    {
        #region variables, properties and values
        public string message = string.Empty;

        private UpdateResource updateResource = new UpdateResource();
        protected string UpdatecheckDownloadURL = Common.objUpdateResourceSource.AutoupdatecheckURL;

        private DBConnnection DBConn = new DBConnnection();
        protected XML xml = new XML();
        protected FileFolder ffu = new FileFolder();

        protected DataTable donotMoveFilelistDT = new DataTable("Filelist");

        #endregion variables, properties and values



       
        #region General Methods
        
        // General methods

        public int AutoupdateMethod()
        {
            try
            {
                return Common.objAppConfig.AutoupdateMethod;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        public bool DownloadAutoupdateInfo(string localDestinationPath)
        {
            string statusMessage = "";
            bool isSuccess = false;
            string downloadURL = Common.objUpdateResourceSource.AutoupdatecheckURL;
            try
            {
                Common.gMessage = "Downloading update info from " + downloadURL;
                Common.objLogger.Write("Downloading update info from " + downloadURL);
                if (updateResource.IsURLOnline(Common.objUpdateResourceSource.AutoupdatecheckURL, ref statusMessage))
                {
                    Common.objLogger.Write("Server is online");
                    Common.gMessage = "Server is online";
                    isSuccess = true;
                }
                else
                {

                    Common.gMessage = "Failed to communicate Webserver. Please try again later";
                    Common.objLogger.Write(message);
                    isSuccess = false;
                }
                if (!isSuccess)
                {
                    return isSuccess;
                }
                if (isSuccess)
                {
                    if (updateResource.DownloadFile(downloadURL, localDestinationPath))
                    {
                        Common.gMessage = "Necessary info downloaded successfully";
                        Common.objLogger.Write(Common.gMessage, true);
                        isSuccess = true;
                    }
                    else
                    {
                        Common.gMessage = "Failed to check for updates. Please try again later." + System.Environment.NewLine + message;
                        Common.objLogger.Write(Common.gMessage, true);
                        isSuccess = false;
                    }
                }
                return isSuccess;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.DownloadUpdateInfoFromFTP " + System.Environment.NewLine
                    + e.Message, true);
                throw e;
            }
        }

        public bool DownloadAutoupdateInfo(string localDestinationPath, ref string msg)
        {
            bool isSuccess = DownloadAutoupdateInfo(localDestinationPath);
            msg = Common.gMessage;
            return isSuccess;
        }

        public bool CopyAutoupdateInfo(string sourcePath, string localDestinationPath)
        {
            FileFolder ff = new FileFolder();
            try
            {
                ff.CopyFile(sourcePath, localDestinationPath, true);
                return true;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        protected bool DownloadUpdatePackage(string localDestinationPath)
        {
            string statusMessage = string.Empty;
            try
            {
                Common.objLogger.Write("Downloading update package from " + UpdatecheckDownloadURL);
                bool isSuccess = false;
                if (updateResource.IsURLOnline(UpdatecheckDownloadURL, ref statusMessage))
                {
                    Common.objLogger.Write("Server is online");
                    Common.gMessage = "Server is online";
                    isSuccess = true;
                }
                else
                {
                    Common.gMessage = "Could not connect to FTP. Please try again";
                    Common.objLogger.Write(message);
                    isSuccess = false;
                }
                if (!isSuccess)
                {
                    return isSuccess;
                }
                if (updateResource.DownloadFile(UpdatecheckDownloadURL, Common.updatePackageDir))
                {
                    Common.objLogger.Write("Package is downloaded successfully");
                    Common.gMessage = "Package is downloaded successfully";
                }
                else
                {
                    Common.objLogger.Write("Failed to check for updates. Please try again later." + System.Environment.NewLine + message);
                    isSuccess = false;
                }

                Common.objLogger.Write(message);
                return isSuccess;

            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.DownloadUpdatePackageFromFTP " + System.Environment.NewLine
                    + e.Message, true);
                throw e;
            }
        }

        public bool GetAvailableUpdateInfo(string packageGroupName)
        {
            string availableInfoFilename = Common.gAvailableUpdateInfoFilename;
            string updatesAccessDBTag = string.Empty;
            string updatesAccesCSTag = string.Empty;
            DataTable availableUpdatePackageInfoDT = null;
            XML xmlObj = new XML();
            try
            {


                updatesAccessDBTag = xmlObj.GetXMLSegment(availableInfoFilename, true);
                updatesAccesCSTag = xmlObj.GetXMLSegment(availableInfoFilename, false);
                availableUpdatePackageInfoDT = xmlObj.GetAvailableUpdateInfo(updatesAccessDBTag, updatesAccesCSTag);

                foreach (DataRow availableUpatePackageInfoDR in availableUpdatePackageInfoDT.Rows)
                {
                    Common.ObjNewUpdateGenericPackageInfo.RequiredNAACCRVersion = availableUpatePackageInfoDR["RequiredNAACCRVersion"].ToString();
                    Common.ObjNewUpdateGenericPackageInfo.PackageVersion = int.Parse(availableUpatePackageInfoDR["GPackageVersion"].ToString());
                    Common.ObjNewUpdateGenericPackageInfo.PrereqPackageVersion = int.Parse(availableUpatePackageInfoDR["GPrerequisitePackageVersion"].ToString());
                    Common.ObjNewUpdateGenericPackageInfo.PackageDownloadPath = availableUpatePackageInfoDR["GPackageDownloadPath"].ToString();
                    Common.ObjNewUpdateGenericPackageInfo.PackageDescription = availableUpatePackageInfoDR["GPackageDescription"].ToString();
                    Common.ObjNewUpdateGenericPackageInfo.ReleaseMode = availableUpatePackageInfoDR["GReleaseMode"].ToString();
                }


                availableUpdatePackageInfoDT = xmlObj.GetAvailableUpdateInfo(updatesAccessDBTag, updatesAccesCSTag);

                foreach (DataRow availableUpatePackageInfoDR in availableUpdatePackageInfoDT.Rows)
                {
                    Common.ObjNewUpdateCustomPackageInfo.PackageVersion = int.Parse(availableUpatePackageInfoDR["CPackageVersion"].ToString());
                    Common.ObjNewUpdateCustomPackageInfo.PrereqPackageVersion = int.Parse(availableUpatePackageInfoDR["CPrerequisitePackageVersion"].ToString());
                    Common.ObjNewUpdateCustomPackageInfo.PackageDownloadPath = availableUpatePackageInfoDR["CPackageDownloadPath"].ToString();
                    Common.ObjNewUpdateCustomPackageInfo.PackageDescription = availableUpatePackageInfoDR["CPackageDescription"].ToString();
                    Common.ObjNewUpdateCustomPackageInfo.ReleaseMode = availableUpatePackageInfoDR["CReleaseMode"].ToString();
                }

                Common.objLogger.Write("Available Package Version info checked successfully. Version: " + availableUpdatePackageInfoDT, false);

                return true;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.GetAvailableUpdateInfo " + System.Environment.NewLine + e.Message, true);
                throw e;

            }
        }

        public UpdatePackage GetCurrentGenericPackageVersionInfo()
        {
            UpdatePackage updatePackage = new UpdatePackage();
            UpdatePackageDAO updatePackageDAO = new UpdatePackageDAO();
            OleDbConnection oleDBConn = new OleDbConnection();
            DataTable currentUpdatePackageVersion = null;
            try
            {
                oleDBConn = OpenOleDbConnection(Path.Combine(Common.objMyConfig.DatabasePath, "Absplus.mdb"));
                currentUpdatePackageVersion = updatePackageDAO.GetCurrentUpdatePackageVersionInfo(false, oleDBConn);
                if (currentUpdatePackageVersion.Rows.Count > 0)
                {
                    updatePackage.UniqueID = int.Parse(currentUpdatePackageVersion.Rows[0]["ID"].ToString());
                    updatePackage.RequiredNAACCRVersion = currentUpdatePackageVersion.Rows[0]["RequiredNAACCRVersion"].ToString();
                    updatePackage.PackageVersion = int.Parse(currentUpdatePackageVersion.Rows[0]["PackageVersion"].ToString());
                    updatePackage.PrereqPackageVersion = int.Parse(currentUpdatePackageVersion.Rows[0]["PrereqPackageVersion"].ToString());
                    updatePackage.PackageDownloadPath = currentUpdatePackageVersion.Rows[0]["PackageDownloadPath"].ToString();
                    updatePackage.PackageDescription = currentUpdatePackageVersion.Rows[0]["PackageDescription"].ToString();
                    updatePackage.UpdatedOn = DateTime.Parse(currentUpdatePackageVersion.Rows[0]["UpdatedOn"].ToString());
                    updatePackage.IsCustomPackage = bool.Parse(currentUpdatePackageVersion.Rows[0]["IsCustomPackage"].ToString());
                    updatePackage.ReleaseMode = currentUpdatePackageVersion.Rows[0]["ReleaseMode"].ToString();
                }

                return updatePackage;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.GetCurrentGenericPackageVersionInfo " + System.Environment.NewLine + e.Message, true);
                throw e;
            }

        }

        public UpdatePackage GetCurrentCusotmPackageVersionInfo()
        {
            UpdatePackage updatePackage = new UpdatePackage();
            UpdatePackageDAO updatePackageDAO = new UpdatePackageDAO();
            OleDbConnection oleDBConn = new OleDbConnection();
            DataTable currentUpdatePackageVersion = null;
            try
            {
                oleDBConn = OpenOleDbConnection(Path.Combine(Common.objMyConfig.DatabasePath, "Absplus.mdb"));
                currentUpdatePackageVersion = updatePackageDAO.GetCurrentUpdatePackageVersionInfo(true, oleDBConn);
                if (currentUpdatePackageVersion.Rows.Count > 0)
                {
                    updatePackage.UniqueID = int.Parse(currentUpdatePackageVersion.Rows[0]["ID"].ToString());
                    updatePackage.RequiredNAACCRVersion = currentUpdatePackageVersion.Rows[0]["RequiredNAACCRVersion"].ToString();
                    updatePackage.PackageVersion = int.Parse(currentUpdatePackageVersion.Rows[0]["PackageVersion"].ToString());
                    updatePackage.PrereqPackageVersion = int.Parse(currentUpdatePackageVersion.Rows[0]["PrereqPackageVersion"].ToString());
                    updatePackage.PackageDownloadPath = currentUpdatePackageVersion.Rows[0]["PackageDownloadPath"].ToString();
                    updatePackage.PackageDescription = currentUpdatePackageVersion.Rows[0]["PackageDescription"].ToString();
                    updatePackage.IsCustomPackage = bool.Parse(currentUpdatePackageVersion.Rows[0]["IsCustomPackage"].ToString());
                    updatePackage.UpdatedOn = DateTime.Parse(currentUpdatePackageVersion.Rows[0]["UpdatedOn"].ToString());
                    updatePackage.ReleaseMode = currentUpdatePackageVersion.Rows[0]["ReleaseMode"].ToString();
                }

                return updatePackage;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.GetCurrentCusotmPackageVersionInfo " + System.Environment.NewLine + e.Message, true);
                throw e;
            }
        }

        public UpdatePackage GetApplicableGenericUpdatePackage()
        {
            XML xmlObj = new XML();
            UpdatePackage genericUpdatePackage = new UpdatePackage();
            int nextGenericUpdatePackageVersion = 0;
            DataTable updatePackageDT = new DataTable();
            DataTable dtGenericUpdatePackageList = new DataTable();
            int currentGenericAppVersion = 0;
            try
            {
                currentGenericAppVersion = Common.objCurrentApplicationGenericInfo.PackageVersion;
                nextGenericUpdatePackageVersion = currentGenericAppVersion + 1;

                updatePackageDT = xmlObj.GetGenericUpdatePackageInfo(Common.gAvailableUpdateInfoFilename);
                DataRow[] filteredRows = updatePackageDT.Select("Version =" + nextGenericUpdatePackageVersion);
                if (filteredRows.Length == 0)
                {
                    genericUpdatePackage = Common.objCurrentApplicationGenericInfo;
                }
                else
                {
                    foreach (DataRow pkgDR in filteredRows)
                    {
                        genericUpdatePackage.PackageVersion = int.Parse(pkgDR["Version"].ToString());
                        genericUpdatePackage.PrereqPackageVersion = int.Parse(pkgDR["PrerequisitePackageVersion"].ToString());
                        genericUpdatePackage.PackageDescription = pkgDR["PackageDescription"].ToString();
                        genericUpdatePackage.RequiredNAACCRVersion = pkgDR["RequiredNAACCRVersion"].ToString();
                        genericUpdatePackage.PackageDownloadPath = pkgDR["DownloadPath"].ToString();
                        genericUpdatePackage.IsCustomPackage = bool.Parse(pkgDR["IsCustomPackage"].ToString());
                        genericUpdatePackage.ReleaseMode = pkgDR["ReleaseMode"].ToString();
                    }
                }

                return genericUpdatePackage;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.GetApplicableUpdatePackage " + System.Environment.NewLine + e.Message, true);
                throw e;
            }

        }

        public UpdatePackage GetApplicableCustomUpdatePackage(string packageName)
        {
            XML xmlObj = new XML();
            UpdatePackage customUpdatePackage = new UpdatePackage();
            int nextGenericUpdatePackageVersion = 0;
            DataTable updatePackageDT = new DataTable();
            int currentGenericAppVersion = 0;
            try
            {
                currentGenericAppVersion = Common.objCurrentApplicationCustomInfo.PackageVersion;
                nextGenericUpdatePackageVersion = currentGenericAppVersion + 1;

                updatePackageDT = xmlObj.GetCustomUpdatePackageInfo(packageName, Common.gAvailableUpdateInfoFilename);
                DataRow[] filteredRows = updatePackageDT.Select("Version =" + nextGenericUpdatePackageVersion);
                if (filteredRows.Length == 0)
                {
                    customUpdatePackage = Common.objCurrentApplicationCustomInfo;
                }
                foreach (DataRow pkgDR in filteredRows)
                {
                    customUpdatePackage.PackageVersion = int.Parse(pkgDR["Version"].ToString());
                    customUpdatePackage.PrereqPackageVersion = int.Parse(pkgDR["PrerequisitePackageVersion"].ToString());
                    customUpdatePackage.PackageDescription = pkgDR["PackageDescription"].ToString();
                    customUpdatePackage.RequiredNAACCRVersion = pkgDR["RequiredNAACCRVersion"].ToString();
                    customUpdatePackage.PackageDownloadPath = pkgDR["DownloadPath"].ToString();
                    customUpdatePackage.IsCustomPackage = bool.Parse(pkgDR["IsCustomPackage"].ToString());
                    customUpdatePackage.ReleaseMode = pkgDR["ReleaseMode"].ToString();
                }

                return customUpdatePackage;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.GetApplicableUpdatePackage " + System.Environment.NewLine + e.Message, true);
                throw e;
            }

        }

        public bool ApplyApplicationUpdate(DirectoryInfo souceDirInfo)
        {
            DirectoryInfo targetDirInfo = new DirectoryInfo(Common.gApplicationPath);
            try
            {
                ffu.XMove(souceDirInfo, targetDirInfo, donotMoveFilelistDT);
                return true;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.ApplyApplicationUpdate " + System.Environment.NewLine + e.Message, true);
                throw e;
            }
        }

        public bool ApplyDatabaseUpdate(string sourceDatabaseFilename)
        {
            string targetFullDatabaseFileName = string.Empty;
            string databaseDirectory = Common.objMyConfig.DatabasePath;
            AccessDatabase accessdbObj = new AccessDatabase();
            DataTable tableList = new DataTable();
            // Get Tables List 
            try
            {
                tableList = accessdbObj.GetTables(accessdbObj.OpenOleDbConnection(sourceDatabaseFilename));
                tableList.DefaultView.Sort = "DatabaseName";
                foreach (DataRow filenameRow in tableList.Rows)
                {
                    // Create path
                    targetFullDatabaseFileName = Path.Combine(databaseDirectory, filenameRow["DatabaseName"].ToString());
                    if (string.Compare(targetFullDatabaseFileName, "", true) != 0)
                    {
                        string targetDatabaseFilename = filenameRow["DatabaseName"].ToString();
                        // Copy Table
                        this.CopyUpdatedDatabaseTable(filenameRow["TableName"].ToString(),
                            sourceDatabaseFilename, targetFullDatabaseFileName);
                    }
                    else
                    {
                        Common.objLogger.Write("Database category is not defined for " + filenameRow["TableName"].ToString());
                    }
                }

                return true;

            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.ApplyDatabaseUpdate " + System.Environment.NewLine + e.Message, true);
                throw e;
            }
        }

        public void CopyUpdatedDatabaseTable(string tableName, string fullSourceDatabaseFilename,
            string fullTargetDatabaseFilename)
        {
            string updateTableName = string.Empty;
            FileFolder ff = new FileFolder();
            AccessDatabase accessdb = new AccessDatabase();
            try
            {
                if (!ff.IsFileOrFolderExists(fullTargetDatabaseFilename))
                {
                    Common.objLogger.Write(Path.GetFileName(fullTargetDatabaseFilename) +
                                           " not found in " +
                                           Path.GetDirectoryName(fullTargetDatabaseFilename));
                    throw new Exception(Path.GetFileName(fullTargetDatabaseFilename) + " not found in " +
                                           Path.GetDirectoryName(fullTargetDatabaseFilename));
                }

                else
                {
                    if (accessdb.IsTableExists(tableName, fullTargetDatabaseFilename))
                    {
                        accessdb.DropTable(tableName, fullTargetDatabaseFilename);
                    }
                }

                updateTableName = Path.GetFileName(fullTargetDatabaseFilename);
                tableName = updateTableName.Replace(".mdb", "_" + tableName);
                bool tableCreated = accessdb.CopyTableSchema(tableName, fullSourceDatabaseFilename, fullTargetDatabaseFilename);
                if (tableCreated)
                {
                    OleDbConnection sourceConnection = accessdb.OpenOleDbConnection(fullSourceDatabaseFilename);
                    OleDbConnection targetConnection = accessdb.OpenOleDbConnection(fullTargetDatabaseFilename);
                    accessdb.CopyData(tableName, sourceConnection, targetConnection);
                }
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.CopyUpdatedDatabaseTable " + System.Environment.NewLine + e.Message, true);
                throw e;
            }
        }

        public bool UpdateAutoupdateLog(UpdatePackage updatePackageInfo)
        {
            return UpdateAutoupdateLog(updatePackageInfo, updatePackageInfo.IsCustomPackage);
        }

        public bool UpdateAutoupdateLog(UpdatePackage updatePackageInfo, bool IsCustomPackage)
        {
            UpdatePackageDAO updatePackageDAO = new UpdatePackageDAO();

            string fullTargetFilename = Path.Combine(Common.objMyConfig.DatabasePath, "Absplus.mdb");
            OleDbConnection targetConnection = new OleDbConnection();
            targetConnection = DBConn.OpenOleDbConnection(fullTargetFilename);
            try
            {
                updatePackageDAO.SaveUpdatePackageInfo(updatePackageInfo, IsCustomPackage, targetConnection);
                return true;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in Update.UpdateAutoupdateLog " + System.Environment.NewLine + e.Message, true);
                throw e;
            }
        }


        #endregion General Methods
    }
    #endregion public class Update : AccessDatabase
}
