/*
 * Decides whether a newer generic update package fits the running application and, if it does,
 * fetches, unpacks and installs it. IsValidUpdate checks four things in order: release mode,
 * package version, prerequisite version and required NAACCR version. It compares the current
 * application info with the new package info, both held on Common, and writes and logs a status
 * text in Common.gMessage at each step. ApplyUpdate then downloads or copies the package into
 * Common.gGenericUpdatePackageDir and has PrepareUpdatePackage extract its Generic*.ZIP archives
 * there. Next it calls ApplyApplicationUpdate on that folder, and ApplyDatabaseUpdate when an
 * update.mdb is present.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Windows.Forms;
using Ionic.Zip;

namespace AbstractPlus.Autoupdate
{

    #region public class GenericUpdate : Update
    public class GenericUpdate : Update
    {
        /// <summary>
        /// Used only when the configured AutoupdateMethod is 1, to download the package instead of
        /// copying it from local media.
        /// </summary>
        private UpdateResource updateResource = new UpdateResource();

        public GenericUpdate()
        {
            // Gives donotMoveFilelistDT its single Filename column, which must exist before
            // PrepareUpdatePackage adds a row for each archive it extracts.
            donotMoveFilelistDT.Columns.Add("Filename");
        }

        /// <summary>
        /// The result is exactly IsValidUpdate's verdict; any exception is logged under this
        /// method's name and rethrown to the caller.
        /// </summary>
        public bool IsUpdateAvailable(string packageGroupName, ref string message)
        {
            bool validUpdate = false;
            try
            {
                validUpdate = IsValidUpdate();
                return validUpdate;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.IsUpdateAvailable " + System.Environment.NewLine + e.Message, true);
                throw e;
            }
        }

        public bool IsValidUpdate()
        {
            string appReleaseMode = string.Empty;
            string packageReleaseMode = string.Empty;
            string genericAppNAACCRVersion = string.Empty;
            string genericUpdatePackageNAACCRVersion = string.Empty;
            int genericPackageVersion = 0;
            int updatePackageVersion = 0;
            int genericUpdatePackagePrereqVer = -1;
            int compareResult = -1;
            bool isGenericModeValid = false;
            bool isValidUpdate = true;
            try
            {
                appReleaseMode = Common.objAppConfig.ReleaseMode;
                packageReleaseMode = Common.ObjNewUpdateGenericPackageInfo.ReleaseMode;

                genericPackageVersion = Common.objCurrentApplicationGenericInfo.PackageVersion;
                updatePackageVersion = Common.ObjNewUpdateGenericPackageInfo.PackageVersion;
                genericUpdatePackagePrereqVer = Common.ObjNewUpdateGenericPackageInfo.PrereqPackageVersion;
                genericAppNAACCRVersion = Common.objCurrentApplicationGenericInfo.RequiredNAACCRVersion;
                genericUpdatePackageNAACCRVersion = Common.ObjNewUpdateGenericPackageInfo.RequiredNAACCRVersion;

                

                // A blank or whitespace-only release mode on either side is treated as an error,
                // not as "no update"; the exception is caught below, logged and rethrown.
                if (appReleaseMode.Trim().Length == 0 || packageReleaseMode.Trim().Length == 0)
                {
                    throw new Exception("Release mode cannot be emptry" + System.Environment.NewLine + " Release Mode " + packageReleaseMode + 
                                        " Applicaiton Mode " + appReleaseMode);
                }

                // The comparison ignores case, so "Beta" and "beta" match; a mismatch returns
                // false at once, without setting gMessage or logging.
                if (string.Compare(appReleaseMode, packageReleaseMode, true) == 0)
                {
                    isGenericModeValid = true;
                }
                else
                {
                    return false;
                }


                // 1 verify package version number
                if (updatePackageVersion == genericPackageVersion)
                {
                    // isGenericModeValid is always true from here on, because a mode mismatch has
                    // already returned false.
                    if (isGenericModeValid)
                    {
                        Common.gMessage = "Generic package is up-to-date. No update is required this time.";
                        Common.objLogger.Write(Common.gMessage);
                        isValidUpdate = false;
                    }
                }

                if (isValidUpdate)
                {
                    if (isGenericModeValid)
                    {
                        // Worked example with current version 5: a package version of 7 logs
                        // "Found..." and stays valid. A package version of 3 first logs the
                        // tracking problem as an error, then also falls into the else branch
                        // below, so "No new Generic Update Package to apply" is what remains in
                        // gMessage.
                        if (updatePackageVersion < genericPackageVersion)
                        {
                            Common.gMessage = "Problem found in Generic Package version tracking in centralized server. Please report issue to software distributer. ";
                            Common.objLogger.Write(Common.gMessage, true);
                            isValidUpdate = false;
                        }
                        if (updatePackageVersion > genericPackageVersion)
                        {
                            Common.gMessage = "Found Generic Update Package to apply";
                            Common.objLogger.Write(Common.gMessage);
                            isValidUpdate = true;
                        }
                        else
                        {
                            Common.gMessage = "No new Generic Update Package to apply";
                            Common.objLogger.Write(Common.gMessage);
                            isValidUpdate = false;
                        }
                    }
                }

                // 2 verify prerequisite package version number
                if (isValidUpdate)
                {
                    if (isGenericModeValid)
                    {
                        // This text is not logged and is replaced by either branch below.
                        Common.gMessage = "Verifying for prerequisite version for Generic Package";

                        // The prerequisite must equal the installed version exactly, so updates
                        // cannot skip a step. With version 5 installed, a package 7 needing 5
                        // passes, while a package 7 needing 6 is rejected.
                        if (genericUpdatePackagePrereqVer == genericPackageVersion)
                        {

                            isValidUpdate = true;
                            Common.gMessage = "Prerequisite version verified";
                            Common.objLogger.Write(Common.gMessage);
                        }
                        else if (genericUpdatePackagePrereqVer != genericPackageVersion)
                        {
                            Common.gMessage = "New Generic Package Version  " + updatePackageVersion + " requires "
                                + genericUpdatePackagePrereqVer + ". Failed to apply update";
                            Common.objLogger.Write(Common.gMessage);
                            isValidUpdate = false;
                        }

                    }
                }

                // 3 verify prerequisite NAACCR version number
                if (isValidUpdate)
                {
                    if ((isGenericModeValid))
                    {
                        Common.gMessage = "Verifying for prerequisite NAACCR Version";
                        // Only an exact match (result 0) passes; string.Compare is case-sensitive
                        // here, so an application on a newer NAACCR version is rejected just like
                        // an older one.
                        compareResult = string.Compare(genericUpdatePackageNAACCRVersion, genericAppNAACCRVersion);
                        if (compareResult == 0)
                        {
                            Common.gMessage = "Found Generic Update Package to apply";
                            Common.objLogger.Write(Common.gMessage);
                            isValidUpdate = true;
                        }
                        else
                        {
                            Common.gMessage = "Current NAACCR version and required version do not match. Cannot apply update";
                            Common.objLogger.Write(Common.gMessage);
                            return false;
                        }
                    }
                }
                // True only when the modes match, the package version is higher than the current
                // one, its prerequisite equals the current version and the NAACCR versions are
                // equal.
                return isValidUpdate;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.IsUpdateAvailable " + System.Environment.NewLine + e.Message, true);
                throw e;
            }

        }

        public bool ApplyUpdate(bool isOffline, string offlineUpatePackagePath = "")
        {
            FileFolder ff = new FileFolder();
            bool status = false;
            string databasePath = string.Empty;
            string targetPath = string.Empty;
            string updatePackageFilePath = string.Empty;
            string assemblyToTerminateFullPath = string.Empty;
            string offlinePackageFilename = string.Empty;

            try
            {
                updatePackageFilePath = Common.ObjNewUpdateGenericPackageInfo.PackageDownloadPath;
                // The download path must be an absolute URI or this constructor throws. Its last
                // path segment names the offline file: an offline folder D:\media and a URI ending
                // in Generic_7.zip give D:\media\Generic_7.zip.
                Uri updatePackageFileUri = new Uri(updatePackageFilePath);
                offlinePackageFilename = Path.Combine(offlineUpatePackagePath,
                    Path.GetFileName(updatePackageFileUri.LocalPath));
                targetPath = Common.gGenericUpdatePackageDir;
                databasePath = Common.gAccessDatabasePath;

                // The same package folder is the download target, the extraction target and the
                // source for the application update.
                DirectoryInfo souceDirInfo = new DirectoryInfo(targetPath);

                // The source is chosen by the configured AutoupdateMethod: 1 downloads from the
                // package URI, and any other value copies the file from the offline folder,
                // overwriting an existing copy.
                if (Common.objAppConfig.AutoupdateMethod == 1)
                {
                    status = updateResource.DownloadFile(updatePackageFilePath,
                                    Common.gGenericUpdatePackageDir);
                }
                else
                {
                    status = ff.CopyFile(offlinePackageFilename, Common.gGenericUpdatePackageDir, true);
                }

                if (status)
                {
                    status = this.PrepareUpdatePackage(Common.gGenericUpdatePackageDir, Common.gGenericUpdatePackageDir);
                }
                else
                {
                    // A failed download or copy becomes an exception, which is caught below,
                    // logged and rethrown rather than returned as false.
                    throw new Exception("Failed to prepare update package");
                }

                // PrepareUpdatePackage either returns true or throws, so this branch runs whenever
                // the method gets this far.
                if (status)
                {
                    if (ApplyApplicationUpdate(souceDirInfo))
                    {
                        Common.gMessage = "Applied generic application update successfully";
                    }
                    else
                    {
                        // A failed application update sets status to false, but the database step
                        // below still runs.
                        Common.gMessage = "Failed to appy generic application update";
                        status = false;
                    }


                    updatePackageFilePath = Path.Combine(Common.gGenericUpdatePackageDir, "update.mdb");
                    // The database step runs only when the extracted package contains update.mdb;
                    // a missing file is not an error.
                    if (ffu.IsFileOrFolderExists(updatePackageFilePath))
                    {

                        if (ApplyDatabaseUpdate(updatePackageFilePath))
                        {
                            Common.gMessage = "Applied generic database update successfully";
                        }
                        else
                        {
                            Common.gMessage = "failed to apply generic database update";
                            status = false;
                        }
                    }
                }
                // True when the application update succeeded and, if update.mdb was present, the
                // database update succeeded too.
                return status;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.ApplyUpdate " + System.Environment.NewLine + e.Message, true);
                throw e;
            }
        }

        /// <summary>
        /// Extracts every file in sourceFolder whose name matches Generic*.ZIP into targetFolder.
        /// With no matching archive it still returns true, having extracted nothing. Any failure is
        /// logged and rethrown.
        /// </summary>
        public bool PrepareUpdatePackage(string sourceFolder, string targetFolder)
        {
            try
            {

                string targetPath = Path.GetDirectoryName(sourceFolder);
                DirectoryInfo downloadedPackageDirInfo = new DirectoryInfo(sourceFolder);
                foreach (FileInfo fi in downloadedPackageDirInfo.GetFiles("Generic*.ZIP"))
                {
                    // Each archive is recorded in donotMoveFilelistDT before extraction, using the
                    // Filename column created in the constructor.
                    this.donotMoveFilelistDT.Rows.Add(fi);
                    ffu.UncompressFIle(fi.FullName, targetFolder);
                }

                return true;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.PrepareUpdatePackage " + System.Environment.NewLine + e.Message, true);
                throw e;
            }
        }

    }
    #endregion public class GenericUpdate : Update

    #region public class UpdateResourceSource : AccessDatabase
    /// <summary>
    /// Adds only a settable URL string on top of AccessDatabase.
    /// </summary>
    public class UpdateResourceSource : AccessDatabase
    {
        private string autoupdatecheckURL;
        public string AutoupdatecheckURL
        {
            get { return autoupdatecheckURL; }
            set { autoupdatecheckURL = value; }
        }
    }
    #endregion public class UpdateResourceSource : AccessDatabase
}
