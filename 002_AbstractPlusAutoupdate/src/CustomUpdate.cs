/*
 * Decides whether a custom update package listed in an XML file fits the running application and,
 * if so, stages and applies it. getValidCustomPackage reads the candidate rows for the current
 * package group and keeps those whose required app version equals the version of AbstractPlus.exe.
 * It passes each one to IsValidUpdatePackage, which compares it against the currently applied
 * package; IsUpdateAvailable simply delegates to getValidCustomPackage. ApplyUpdate then copies
 * (offline) or downloads (online) the package into Common.gCustomUpdatePackageDir, expands its
 * Custom*.ZIP files through PreparieUpdateSourceFile, and applies the application part and, when
 * Update.mdb is present, the database part. GetCustomInfo separately reads customization details
 * from an OLE DB database, and errors throughout are logged and rethrown.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using System.IO;
using System.Reflection;

using System.Net.Sockets;
using System.Security.Cryptography;

namespace AbstractPlus.Autoupdate
{
    /// <summary>
    /// Builds on Update, whose donotMoveFilelistDT, ffu, ApplyApplicationUpdate and
    /// ApplyDatabaseUpdate members are used below; every PreparieUpdateSourceFile call appends more
    /// rows to that shared list table.
    /// </summary>
    public class CustomUpdate : Update
    {
       
        /// <summary>
        /// Used only on the online path of ApplyUpdate, to download the package into the staging
        /// folder.
        /// </summary>
        private UpdateResource updateResource = new UpdateResource();
        public CustomUpdate()
        {
          
            // The list table needs this single column before PreparieUpdateSourceFile adds
            // one-value rows; DataRowCollection.Add throws when the value array is longer than the
            // column count.
            donotMoveFilelistDT.Columns.Add("Filename");
        }

        #region Get Custom Info
        /// <summary>
        /// Returns the CUSTOMIZATIONINFO table with its first row's PackageCategory replaced by the
        /// value from PACKAGEINFO. It needs at least one CUSTOMIZATIONINFO row with a
        /// PackageCategory column and a PACKAGEINFO row; otherwise Rows[0], the column lookup or
        /// ToString on a null scalar throws, and that is logged and rethrown.
        /// </summary>
        public DataTable GetCustomInfo(OleDbConnection cn)
        {
            string packageCategory = "NonCER";
            DataTable customizationInfo = new DataTable();
            OleDbDataAdapter adapter = new OleDbDataAdapter();
            OleDbCommand cmdSelect = new OleDbCommand();
            try
            {
                // The connection is opened only if needed, but the finally block closes it on
                // every exit, so a caller that passed an open connection gets it back closed.
                if (cn.State != ConnectionState.Open) cn.Open();
                cmdSelect.Connection = cn;
                cmdSelect.CommandText = "SELECT * FROM CUSTOMIZATIONINFO";
                adapter.SelectCommand = cmdSelect;
                adapter.Fill(customizationInfo);
                // Reuses the same command and open connection; ExecuteScalar returns the first
                // column of the first row, so only the first PACKAGEINFO row counts.
                cmdSelect.CommandText = "SELECT PackageCategory FROM PACKAGEINFO";
                packageCategory = cmdSelect.ExecuteScalar().ToString();
                customizationInfo.Rows[0]["PackageCategory"] = packageCategory;
                return customizationInfo;
            }
            catch (Exception errRtn)
            {
                Common.objLogger.Write("Problem occurred  in CustomUpdate.GetCustomInfo" + Environment.NewLine + errRtn.Message, true);
                throw errRtn;
            }
            finally
            {
                cn.Close();
                adapter.Dispose();
            }
        }
        #endregion

        #region IsUpdateAvailable
        /// <summary>
        /// Delegates to getValidCustomPackage with the XML file named by
        /// Common.gAvailableUpdateInfoFilename; the chosen package and the reason text come back
        /// through newCustomPkgInfo and message.
        /// </summary>
        public bool IsUpdateAvailable(ref bool isAppUpgrade, string packageGroupName, ref string message, ref UpdatePackage newCustomPkgInfo)
        {
            try
            {
                return this.getValidCustomPackage(Common.gAvailableUpdateInfoFilename, ref newCustomPkgInfo, ref message);
            }
            catch (Exception errRtn)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.IsUpdateAvailable " + Environment.NewLine + errRtn.Message, true);
                throw errRtn;
            }
        }
        /// <summary>
        /// Returns true when a row of xmlFile for the current package group matches the running app
        /// version and passes IsValidUpdatePackage. One UpdatePackage object is refilled for each
        /// row. On success newCustomPkgInfo holds the first valid row. On failure it holds the last
        /// row examined, or an empty package when no row matched, and msg holds the last rejection
        /// reason.
        /// </summary>
        public bool getValidCustomPackage(string xmlFile, ref UpdatePackage newCustomPkgInfo, ref string msg)
        {

            bool isValidUpdate = false;
            DataTable CustomUpdatePackageInfo = new DataTable();
            XML p_xml = new XML();
            CustomUpdatePackageInfo = p_xml.GetCustomUpdatePackageInfo(xmlFile, Common.objCustomInfo.PackageGroupName.ToString());
            UpdatePackage objNewUpdateCustomPackageInfo = new UpdatePackage();
            string rAppV =string.Empty;
            try
            {
                rAppV = AssemblyName.GetAssemblyName("AbstractPlus.exe").Version.ToString();
                foreach (DataRow r in CustomUpdatePackageInfo.Select("RequiredAppVersion='" + rAppV + "'"))
                {
                    // int.Parse, bool.Parse and DateTime.Parse throw on blank or malformed cells;
                    // the exception is logged and rethrown instead of the row being skipped.
                    objNewUpdateCustomPackageInfo.PackageVersion = int.Parse(r["Version"].ToString());
                    objNewUpdateCustomPackageInfo.PrereqPackageVersion = int.Parse(r["PrerequisitePackageVersion"].ToString());
                    objNewUpdateCustomPackageInfo.IsAppUpgrade = bool.Parse(r["IsAppUpgrade"].ToString());
                    objNewUpdateCustomPackageInfo.PackageCategory = r["PackageCategory"].ToString();
                    objNewUpdateCustomPackageInfo.ReleaseMode = r["ReleaseMode"].ToString();
                    objNewUpdateCustomPackageInfo.RequiredAppVersion = r["RequiredAppVersion"].ToString();
                    objNewUpdateCustomPackageInfo.RequiredNAACCRVersion = r["RequiredNAACCRVersion"].ToString();
                    objNewUpdateCustomPackageInfo.PackageDownloadPath = r["DownloadPath"].ToString();
                    objNewUpdateCustomPackageInfo.ReleaseDate = DateTime.Parse(r["ReleaseDate"].ToString());
                    objNewUpdateCustomPackageInfo.PackageDescription = r["PackageDescription"].ToString();
                    objNewUpdateCustomPackageInfo.IsCustomPackage = true;

                    // Stops at the first valid candidate, taking rows in the order
                    // DataTable.Select returns them.
                    isValidUpdate = this.IsValidUpdatePackage(objNewUpdateCustomPackageInfo, Common.objCurrentApplicationCustomInfo, ref msg);
                    if (isValidUpdate)
                        break;
                }

                newCustomPkgInfo = objNewUpdateCustomPackageInfo;
                return isValidUpdate;
            }
            catch (Exception errRtn)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.IsUpdateAvailable " + Environment.NewLine + errRtn.Message, true);
                throw errRtn;
            }
        }
        /// <summary>
        /// Runs the checks in a fixed order, and each failing check returns false with its reason
        /// in msg. The order is: release mode (case-insensitive), app version (exact text), NAACCR
        /// version with dots removed so that 16.0 and 160 compare equal, then package version.
        /// Packages marked as app upgrades skip the package-version comparison.
        /// </summary>
        public bool IsValidUpdatePackage(UpdatePackage newCustomPkgUpdateInfo, UpdatePackage appliedCustomPkgInfo, ref string msg)
        {
            string curAppUpdateMode = string.Empty;
            string reqAppUpdateMode = string.Empty;
            string curNACCRVersion = string.Empty;
            string reqNACCRVersion = string.Empty;
            int reqPkgVersion = 0;
            int curPkgVersion = 0;
            int reqPrereqPkgVersion = -1;
            string reqAppVersion = string.Empty;
            string curAppVersion = string.Empty;
            try
            {
                curAppUpdateMode = appliedCustomPkgInfo.ReleaseMode;
                reqAppUpdateMode = newCustomPkgUpdateInfo.ReleaseMode;
                curPkgVersion = appliedCustomPkgInfo.PackageVersion;
                reqPkgVersion = newCustomPkgUpdateInfo.PackageVersion;
                reqPrereqPkgVersion = newCustomPkgUpdateInfo.PrereqPackageVersion;
                reqNACCRVersion = newCustomPkgUpdateInfo.RequiredNAACCRVersion.Replace(".", string.Empty);
                curNACCRVersion = appliedCustomPkgInfo.RequiredNAACCRVersion.Replace(".", string.Empty);
                reqAppVersion = newCustomPkgUpdateInfo.RequiredAppVersion ;
                // Read again from the executable instead of taken from appliedCustomPkgInfo, so
                // the check uses the installed binary's own version.
                curAppVersion = AssemblyName.GetAssemblyName("AbstractPlus.exe").Version.ToString();

                Common.objLogger.Write("Custom Auto-update package" + Environment.NewLine +
                    "=======================================================================" + Environment.NewLine +
                    "Verifying against available update package" + Environment.NewLine +
                    "Release Mode \t\t\t\t " + reqAppUpdateMode + "\t\t Current App Mode\t\t\t" + curAppUpdateMode + Environment.NewLine +
                    "Package Version \t\t\t\t" + reqPkgVersion + "\t\t Current Package Version\t" + curPkgVersion + Environment.NewLine +
                    "Prerequisite Package Version\t" + reqPrereqPkgVersion + Environment.NewLine +
                    "Prerequisite NAACCR  Version\t" + reqNACCRVersion + "\t\t Current NAACCR Version\t\t" + curNACCRVersion + Environment.NewLine +
                    "Prerequisite App Version\t\t" + reqAppVersion + "\t Current App Version\t\t" + curAppVersion + Environment.NewLine, false);
                if (string.Compare(curAppUpdateMode, reqAppUpdateMode, true) == 0)
                {
                    msg = "Current Application-Update-Mode and required update-mode matched";
                }
                else
                {
                    msg = "Current Application-Update-Mode and required update-mode does NOT match";
                    return false;
                }

                if (string.Compare(reqAppVersion, curAppVersion, true) == 0)
                {
                    msg = "Prerequisite App version and current App version matched.";
                }
                else
                {
                    msg = "Prerequisite App version and current App version does NOT match.";
                    Common.objLogger.Write(msg, false);
                    return false;
                }

                // Unlike the two checks above, this comparison is case-sensitive, which matters
                // only if the version text holds letters.
                if (string.Compare(reqNACCRVersion, curNACCRVersion) == 0)
                {
                    msg = "Matched current NAACCR version and required version ";
                }
                else
                {
                    msg = "Current NAACCR version and required version do not match. Cannot apply update";
                    return false;
                }               

                // if its not an App upgrade need to verify the database package version
                if (!newCustomPkgUpdateInfo.IsAppUpgrade)
                {
                    // Example: with applied version 5, an offered 5 is up to date and an offered 4
                    // is older, and both are rejected; an offered 6 falls through to return true,
                    // leaving msg at the NAACCR-match text.
                    if (reqPkgVersion == curPkgVersion)
                    {
                        msg = "Custom Package is up-to-date. ";
                        return false;
                    }
                    else if (reqPkgVersion < curPkgVersion)
                    {
                        msg = "Currently applied update package is newer than avilable custom update package";
                        return false;
                    }
                    else if (reqPkgVersion > curPkgVersion)
                    {
                        Common.objLogger.Write(msg, false);
                    }
                }

                return true;
            }
            catch (Exception errRtn)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.IsUpdateAvailable " + Environment.NewLine + errRtn.Message, true);
                throw errRtn;
            }
        }
  
        #endregion

        #region Apply Udpate
        /// <summary>
        /// Stages the package in Common.gCustomUpdatePackageDir, copied from a local folder when
        /// offline or downloaded from PackageDownloadPath when online. It then applies the
        /// application part and, if the staging folder holds Update.mdb, the database part. Returns
        /// false when staging or either apply step fails; msg ends with the last step's outcome,
        /// and exceptions are logged and rethrown.
        /// </summary>
        public bool ApplyUpdate(UpdatePackage customNewPackage, bool isOfflineUpdate, string offlinePackageSourcePath, ref string msg)
        {
            string strURL = customNewPackage.PackageDownloadPath.Trim();
            FileFolder fileFolder = new FileFolder();
            bool downloadSuccess = true;
            string destinDir = Common.gCustomUpdatePackageDir;
            string requestFileName = string.Empty;
            string updateSourceDirPath = Common.gCustomUpdatePackageDir;
            string updateSourceDBFullFilename = Path.Combine(updateSourceDirPath, "Update.mdb");
            try
            {
                // Takes the last URL segment, for example Custom1.zip from .../pkg/Custom1.zip;
                // Path.GetFileName splits on '/' as well as the backslash.
                requestFileName = Path.GetFileName(strURL.Trim());
                if (isOfflineUpdate)
                {
                    Uri baseUri = new Uri(strURL);

                    string absPath = baseUri.AbsolutePath;
                    // Skips past the 12 characters of CustomUpdate. Example: AbsolutePath
                    // /CustomUpdate/pkg/Custom1.zip gives index 1 + 12 = 13. The rest,
                    // /pkg/Custom1.zip, becomes \pkg\Custom1.zip and is appended to
                    // offlinePackageSourcePath, so that path should not end in a backslash.
                    // AbsolutePath keeps percent-escapes such as %20, and if the marker is absent
                    // IndexOf returns -1, so the cut starts at index 11.
                    int startingIndex = absPath.IndexOf("CustomUpdate") + 12;
                    int len = absPath.Trim().Length - startingIndex;
                    string partialFilePath = absPath.Substring(startingIndex, len).Replace("/", "\\");

                    string offlineSourceFileFullPath = offlinePackageSourcePath + partialFilePath;

                    downloadSuccess = fileFolder.CopyFile(offlineSourceFileFullPath, Common.gCustomUpdatePackageDir, true);
                }
                else
                {
                    // Online path: download, then expand the ZIPs; a false result from the
                    // download skips expansion and the apply steps.
                    downloadSuccess = this.updateResource.DownloadFile(customNewPackage.PackageDownloadPath, Common.gCustomUpdatePackageDir);

                    if (downloadSuccess)
                    {
                        downloadSuccess = PreparieUpdateSourceFile(destinDir, requestFileName);
                        if (!downloadSuccess) throw new Exception("Failed to prepare necessary folder for Auto-update in My Document");
                    }
                }
                if (downloadSuccess)
                {
                    DirectoryInfo updateAppSourceDirInfo = new DirectoryInfo(destinDir);
                    DirectoryInfo curApplicationDirInfo = new DirectoryInfo(Common.objMyConfig.DatabasePath);

                    // Expands the staged Custom*.ZIP files before anything is applied; the offline
                    // path reaches expansion only here.
                    downloadSuccess = PreparieUpdateSourceFile(destinDir, requestFileName);
                    if (!downloadSuccess) throw new Exception("Failed to prepare necessary folder for Auto-update in My Document");
                        
                    // The application step runs first, and its failure does not stop the database
                    // step; either failure makes the method return false.
                    if (this.ApplyApplicationUpdate(updateAppSourceDirInfo))
                    {
                        msg = "Applied custom application update successfully";
                        Common.objLogger.Write(msg, false);
                    }
                    else
                    {
                        msg = "Failed to apply custom application update";
                        downloadSuccess = false;
                        Common.objLogger.Write(msg, false);
                    }
                    // Update.mdb is looked for in the staging folder after expansion; when it is
                    // absent the database step is skipped and the result depends on the
                    // application step alone.
                    if (ffu.IsFileOrFolderExists(updateSourceDBFullFilename))
                    {
                        if (this.ApplyDatabaseUpdate(updateSourceDBFullFilename))
                        {
                            msg = "Applied custom database update successfully";
                            Common.objLogger.Write(msg, false);
                        }
                        else
                        {
                            msg = "failed to apply custom database update";
                            downloadSuccess = false;
                            Common.objLogger.Write(msg, false);
                        }
                    }
                }
                return downloadSuccess;
            }
            catch (Exception errRtn)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.ApplyUpdate " + Environment.NewLine + errRtn.Message, true);
                throw errRtn;
            }
        }


        /// <summary>
        /// Records Update.mdb and every Custom*.ZIP found in tempDumpLocation in
        /// donotMoveFilelistDT, then uncompresses each ZIP into that same folder. It returns true
        /// once done; any failure is logged and rethrown rather than returned as false.
        /// </summary>
        public bool PreparieUpdateSourceFile(string tempDumpLocation, string filename)
        {
            try
            {
                donotMoveFilelistDT.Rows.Add(new object[] { "Update.mdb" });
                DirectoryInfo curAppSourceDirInfo = new DirectoryInfo(tempDumpLocation);
                foreach (FileInfo f in curAppSourceDirInfo.GetFiles("Custom*.ZIP"))
                {
                    donotMoveFilelistDT.Rows.Add(new object[] { f });
                    if (f.FullName != "AbstractPlus.Utility.DLL")// donot uncompress when you come across AbstractPlus.Utility.DLL
                    {
                        ffu.UncompressFIle(f.FullName, tempDumpLocation);
                    }
                }
                return true;
            }
            catch (Exception errRtn)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.PreparingUpdatedFiles " + Environment.NewLine + errRtn.Message, true);
                throw errRtn;
            }
        }
        #endregion
    }
}
