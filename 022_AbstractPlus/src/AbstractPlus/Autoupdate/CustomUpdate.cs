/*
 * Decides whether a custom package should be applied, then applies it. IsValidUpdate compares the
 * release mode and the package versions held in Common (the installed package against the new
 * package info) and reports through Common.gMessage and the logger. ApplyUpdate fetches the
 * package from an offline folder or by download into Common.gCustomUpdatePackageDir, then extracts
 * it with PreparieUpdateSouceFile. It then runs the application update and, when Update.mdb is
 * present in that directory, the database update. GetCustomInfo is a separate read of the
 * CUSTOMIZATIONINFO table.
 */
using System;
using System.Data.OleDb;
using System.Data;
using System.IO;
using System.Windows.Forms;
using AbstractPlus.Utility;
using System.Net.NetworkInformation;

namespace AbstractPlus.Autoupdate
{
    public class CustomUpdate : Update
    {
        /// <summary>
        /// Used only by the online branch of ApplyUpdate to download the package.
        /// </summary>
        UpdateResource updateResource = new UpdateResource();

        public CustomUpdate()
        {
            // The single Filename column must exist before PreparieUpdateSouceFile adds its
            // one-value rows to this table.
            donotMoveFilelistDT.Columns.Add("Filename");
        }

        public DataTable GetCustomInfo(OleDbConnection cn)
        {
            OleDbDataAdapter objDataAdapter = new OleDbDataAdapter();
            OleDbCommand objCommand = new OleDbCommand();
            DataTable objDataTable = new DataTable();

            try
            {
                // Opens cn only if it is not already open, then returns every row of
                // CUSTOMIZATIONINFO in a new table. The finally block closes cn even if it was
                // open on entry, so callers must reopen it for further work.
                if (cn.State != ConnectionState.Open)
                {
                    cn.Open();
                }
                objCommand.Connection = cn;
                objCommand.CommandText = @"SELECT * FROM CUSTOMIZATIONINFO";
                objDataAdapter.SelectCommand = objCommand;
                objDataAdapter.Fill(objDataTable);
                return objDataTable;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in CustomUpdate.GetCustomInfo" + System.Environment.NewLine + ex.Message , true);
                throw ex;
            }
            finally
            {
                cn.Close();
                objDataAdapter.Dispose();
            }
        }

        /// <summary>
        /// This method will check for valid modules to provide an update
        /// <remarks>
        /// Check for (1) Current Module version, (2) New update version, (3) Valid update mode </remarks>
        /// </summary>
        /// <param name="packageGroupName"></param>
        /// <param name="message"></param>
        /// <returns></returns>
        public bool IsUpdateAvailable(string packageGroupName , ref string message)
        {
            bool returnValue = false;

            try
            {
                    // Neither parameter is used here. The result comes entirely from IsValidUpdate
                    // and the Common state it reads, and any exception is logged and rethrown.
                    returnValue = IsValidUpdate();
                    return returnValue;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.IsUpdateAvailable " + System.Environment.NewLine + ex.Message , true);
                throw ex;
            }
        }

        /// <summary>
        /// This method will check for verson for Valid modules like Test , alpha etc...
        /// </summary>
        /// <returns></returns>
        public bool IsValidUpdate()
        {
            string modulesMode = string.Empty;
            string newUpdateReleaseMode = string.Empty;
            string requiredNAACCRVersion = string.Empty;
            string currentNAACCRVersion = string.Empty;
            bool isSucess = true;
            bool isValidMode = false;
            int newPackageVersion = 0;
            int currentPackageVersion = 0;
            int prereqPackgeVersion = -1;

            try
            {
                modulesMode = Common.objAppConfig.ReleaseMode;
                newUpdateReleaseMode = Common.ObjNewUpdateCustomPackageInfo.ReleaseMode;
                currentPackageVersion = Common.objCurrentApplicationCustomInfo.PackageVersion;
                newPackageVersion = Common.ObjNewUpdateCustomPackageInfo.PackageVersion;
                prereqPackgeVersion = Common.ObjNewUpdateCustomPackageInfo.PrereqPackageVersion;
                requiredNAACCRVersion = Common.ObjNewUpdateCustomPackageInfo.RequiredNAACCRVersion;
                currentNAACCRVersion = Common.objCurrentApplicationCustomInfo.RequiredNAACCRVersion;
                // Release modes are compared ignoring case, so "Test" and "test" match. When they
                // differ, isValidMode stays false and the method returns false whatever the
                // versions are.
                if (string.Compare(modulesMode, newUpdateReleaseMode , true) == 0)
                {
                    isValidMode = true;
                }
                // An equal version ends the check only when the modes match. On a mode mismatch
                // the final else branch already forces false.
                if (newPackageVersion == currentPackageVersion)
                {
                    if (isValidMode)
                    {
                        Common.gMessage = "Custom Package is up-to-date. No update is required this time.";
                        Common.objLogger.Write(Common.gMessage , false );
                        isSucess = false;
                    }
                }
                if (isSucess)
                {
                    if (isValidMode)
                    {
                        if (newPackageVersion < currentPackageVersion)
                        {
                            Common.objLogger.Write("Problem found in Custom package version tracking system in centralized server. Please report this issue to software distributor." , false);
                            isSucess = false;
                        }
                        // The new package must name the installed version as its prerequisite.
                        // With installed 5, new 6 and prerequisite 5, the check passes. With
                        // prerequisite 4, it fails and gMessage says the package "requires 4".
                        if (prereqPackgeVersion != currentPackageVersion)
                        {
                            Common.gMessage = "New Custom Package Version  " + newPackageVersion + " requires " + prereqPackgeVersion + ". Failed to apply update";
                            isSucess = false;
                        }
                    }
                }
                
                if (isSucess && isValidMode != false)
                {
                    Common.gMessage = "Verifying for prerequisite version for Generic Package";
                    // Only a strictly higher new version returns true, for example installed 5 and
                    // new 6. Once the earlier checks pass, an equal or lower version ends here as
                    // false.
                    if (newPackageVersion > currentPackageVersion )
                    {
                        Common.gMessage = "Found Generic Update Package to apply";
                        Common.objLogger.Write(Common.gMessage , false );
                        isSucess = true;
                    }
                    else
                    {
                        Common.gMessage = "There is no new Generic Update Package to apply";
                        Common.objLogger.Write(Common.gMessage , false );
                        isSucess = false;
                    }
                }
                else
                {
                    // Reached on a mode mismatch or on any failed check above. On a mode mismatch
                    // this method sets no gMessage, so the log line shows whatever gMessage held
                    // before the call.
                    isSucess = false;
                    Common.objLogger.Write("Message " + Common.gMessage + " isSucess " + isSucess + " isValidMode " + isValidMode , false );
                }
                return isSucess;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.IsUpdateAvailable " + System.Environment.NewLine + ex.Message , true);
                throw ex;
            }
        }

        /// <summary>
        /// This method will update application
        /// </summary>
        /// <returns></returns>
        public bool ApplyUpdate(bool isOfflineUpdate, string offlinePackageSourcePath)
        {
            FileFolder fileFolder = new FileFolder();
            bool returnValue = true;
            // The dump directory is both the extraction target and the source folder for the
            // application update.
            string tempDumpLocation = Common.gCustomUpdatePackageDir;
            string TempUpdateFilename = string.Empty;
            string dumpPackgeDirectoryPath = Common.gCustomUpdatePackageDir;
            string dumpCustomAccessDbPath = Path.Combine(dumpPackgeDirectoryPath, @"Update.mdb");
            string SrcFile = Common.ObjNewUpdateCustomPackageInfo.PackageDownloadPath;

            try
            {

                if(isOfflineUpdate)
                {
                    Uri customURI=new Uri(SrcFile);

                    // The offline package is found by the file name taken from the download URL.
                    // For a URL ending in /CustomPkg.zip, offline root D:\Pkg and group G, the
                    // path is D:\Pkg\CustomUpdate\G\CustomPkg.zip, which is copied into the dump
                    // directory.
                    String AbsoluteFilePath=Path.Combine(offlinePackageSourcePath,@"CustomUpdate",Common.objCustomInfo.PackageGroupName,Path.GetFileName(customURI.LocalPath));
                    returnValue=fileFolder.CopyFile(AbsoluteFilePath, Common.gCustomUpdatePackageDir, true);
                    if (returnValue)
                    {
                        returnValue = PreparieUpdateSouceFile(dumpPackgeDirectoryPath, Path.GetFileName(AbsoluteFilePath));
                    }
                }
                else
                {
                    TempUpdateFilename = Path.GetFileName(Common.ObjNewUpdateCustomPackageInfo.PackageDownloadPath);
                
                    // In online mode the package URL is downloaded into the dump directory, and it
                    // is extracted by name only if the download succeeds.
                    returnValue = updateResource.DownloadFile(SrcFile, Common.gCustomUpdatePackageDir);

                    if (returnValue)
                    {
                        //----------------------------
                        // Prepare only updated file
                        //----------------------------
                        returnValue = PreparieUpdateSouceFile(dumpPackgeDirectoryPath, TempUpdateFilename);

                        if (!returnValue)
                        {
                            throw new Exception("Failed to prepare necessary folder for Auto-update in My Document");
                        }

                    }
                }
                if (returnValue)
                {
                    //-----------------------------
                    // Apply application update
                    //-----------------------------
                    DirectoryInfo curApplicationDir = new DirectoryInfo(tempDumpLocation);
                    DirectoryInfo curAccessDatabaseDir = new DirectoryInfo(Common.gAccessDatabasePath);
                    // The application update runs first. If it fails, the result becomes false,
                    // but the database step still runs, and gMessage ends up describing whichever
                    // step ran last.
                    if (ApplyApplicationUpdate(curApplicationDir))
                    {
                        Common.gMessage = "Applied custom application update successfully";
                    }
                    else
                    {
                        Common.gMessage = "Failed to appy custom application update";
                        returnValue = false;
                    }

                    //-----------------------------
                    // Apply database update.
                    //-----------------------------
                    if (ffu.IsFileOrFolderExists(dumpCustomAccessDbPath))
                    {
                        if (ApplyDatabaseUpdate(dumpCustomAccessDbPath))
                        {
                            Common.gMessage = "Applied custom database update successfully";
                        }
                        else
                        {
                            Common.gMessage = "failed to apply custom database update";
                            returnValue = false;
                        }
                    }
                }
                return returnValue;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.ApplyUpdate " + System.Environment.NewLine + ex.Message , true);
                throw ex;
            }
        }

        /// <summary>
        /// This method will extract the custom packages in the dump package directory.
        /// </summary>
        /// <param name="tempDumpLocation"></param>
        /// <param name="filename"></param>
        public bool PreparieUpdateSouceFile(string tempDumpLocation, string filename)
        {
            DirectoryInfo directory;

            try
            {
                // Each call appends Update.mdb and every matching archive to donotMoveFilelistDT,
                // so repeated calls leave repeated rows.
                donotMoveFilelistDT.Rows.Add("Update.mdb");
                
                directory = new DirectoryInfo(tempDumpLocation);
                // Each archive matching Custom*.ZIP is recorded and then unpacked into the same
                // directory it sits in.
                foreach (FileInfo file in directory.GetFiles("Custom*.ZIP"))
                {
                    donotMoveFilelistDT.Rows.Add(file);
                    if (file.FullName != "AbstractPlus.Utility.DLL")
                    {
                        ffu.UncompressFIle(file.FullName, tempDumpLocation);
                    }
                }
                // Returns true once all archives are processed, including when none match. Any
                // failure is logged and rethrown instead of returning false.
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in CustomUpdate.PreparingUpdatedFiles " + System.Environment.NewLine + ex.Message , true);
                throw ex;
            }
        }

    }
}
