using System;
using System.Data;
using System.Linq;
using System.IO;
using Ionic.Zip;
using Microsoft.Win32;

namespace AbstractPlus.Autoupdate
{
    public class FileFolder
    {
        #region Methods
        #region simple method: sefault method
        /// <summary>
        /// this method will create a unique id based on date
        /// </summary>
        /// <returns> a string id </returns>
        public String UniqueName()
        {
            return DateTime.Now.Month.ToString() + DateTime.Now.Day.ToString() + DateTime.Now.Year.ToString()
                + DateTime.Now.Hour.ToString() + DateTime.Now.Minute.ToString() + DateTime.Now.Second.ToString()
                + DateTime.Now.Millisecond.ToString();
        }
        /// <summary>
        /// Method to check file or Folder existence in computer
        /// </summary>
        /// <param name="fullPath"></param>
        /// <returns></returns>
        public bool IsFileOrFolderExists(string fullPath)
        {
            try
            {
                //check for file
                if (File.Exists(fullPath))
                {
                    return true;
                }

                //else check for folder
                if (Directory.Exists(fullPath))
                {
                    return true;
                }
                return false;

            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.IsFileOrFolderExists" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Method to delete oldfile or to delete any file
        /// </summary>
        /// <param name="filenameWithPath"></param>
        /// <returns></returns>
        public bool DeleteFile(string filenameWithPath)
        {
            try
            {
                //check for file
                if (File.Exists(filenameWithPath))
                {
                    File.Delete(filenameWithPath);
                }
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.DeleteFile" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Method to rename a file
        /// </summary>
        /// <param name="oldFilenameWithPath"></param>
        /// <param name="newFilenameWithPath"></param>
        /// <returns></returns>
        public bool RenameFile(string oldFilenameWithPath, string newFilenameWithPath)
        {
            try
            {
                File.Move(oldFilenameWithPath, newFilenameWithPath);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.RenameFile" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }
        /// <summary>
        /// Method to prepare file system to download file.
        /// We will delete files in these folder after completion of upgrade.
        /// </summary>
        /// <param name="writableFolder"></param>
        /// <returns></returns>
        public bool PrepareFolderToDownloadUpdate(string writableFolder)
        {
            //CREATE ALL FOLDER NEEDED
            string destinationFolder = Path.Combine(writableFolder, "AbstractPlusWorkbench");
            string autoupdatepackageFolder = Path.Combine(destinationFolder, "AutoupdatePackage");
            string genericFolder = Path.Combine(autoupdatepackageFolder, "Generic");
            string customFolder = Path.Combine(autoupdatepackageFolder, "Custom");
            string logFolder = Path.Combine(destinationFolder, "Logs");
            string systemLogFolder = Path.Combine(logFolder, "System");
            string reviewableLogFolder = Path.Combine(logFolder, "Reviewable");

            DirectoryInfo dir = new DirectoryInfo(autoupdatepackageFolder);
            DirectoryInfo genericDir = new DirectoryInfo(genericFolder);
            DirectoryInfo customDir = new DirectoryInfo(customFolder);

            try
            {
                //create workbench folder
                if (!System.IO.Directory.Exists(destinationFolder))
                {
                    System.IO.Directory.CreateDirectory(destinationFolder);
                }

                //create log folder
                if (!System.IO.Directory.Exists(logFolder))
                {
                    System.IO.Directory.CreateDirectory(logFolder);
                }

                //create systemLog folder folder
                if (!System.IO.Directory.Exists(systemLogFolder))
                {
                    System.IO.Directory.CreateDirectory(systemLogFolder);
                }

                //create reviewable log folder
                if (!System.IO.Directory.Exists(reviewableLogFolder))
                {
                    System.IO.Directory.CreateDirectory(reviewableLogFolder);
                }

                //create Autoupdate master folder folder
                if (!System.IO.Directory.Exists(autoupdatepackageFolder))
                {
                    System.IO.Directory.CreateDirectory(autoupdatepackageFolder);
                }

                if (System.IO.Directory.Exists(genericFolder))
                {
                    DeleteTree(genericFolder);
                }

                //create generic folder
                System.IO.Directory.CreateDirectory(genericFolder);


                if (System.IO.Directory.Exists(customFolder))
                {
                    DeleteTree(customFolder);
                }
                //create custom folder
                System.IO.Directory.CreateDirectory(customFolder);

                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Method to delete all directory recursively to ensure the folder is empty 
        /// </summary>
        /// <param name="FolderName"></param>
        private void DeleteTree(string FolderName)
        {
            try
            {
                DirectoryInfo dir = new DirectoryInfo(FolderName);
                foreach (FileInfo fi in dir.GetFiles("*.scc", SearchOption.AllDirectories))
                {
                    fi.Attributes = FileAttributes.Normal;
                    fi.Delete();
                }

                foreach (FileInfo fi in dir.GetFiles())
                {
                    fi.Delete();
                }
                foreach (DirectoryInfo di in dir.GetDirectories())
                {
                    DeleteTree(di.FullName);
                    di.Delete();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// This method will check if folder is writable or not, like if user is has admin rights ot not, or if folder is protected.
        /// </summary>
        /// <param name="folderPath"></param>
        /// <param name="message"></param>
        /// <returns></returns>
        public bool IsWritableFolder(string folderPath, ref string message)
        {
            try
            {
                System.Security.Permissions.FileIOPermission f = new System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.Write, folderPath);
                System.Security.PermissionSet fs = new System.Security.PermissionSet(System.Security.Permissions.PermissionState.None);
                fs.AddPermission(f);
                if (fs.IsSubsetOf(AppDomain.CurrentDomain.PermissionSet))
                {
                    using (File.Create(Path.Combine(folderPath, Path.GetRandomFileName()), 1, FileOptions.DeleteOnClose)) { }
                    return true;
                }
                return false;
            }
            catch (UnauthorizedAccessException ex)
            {
                message = ex.Message;
                Common.objLogger.Write("Error occurred in FileFolder.RenameFile" + Environment.NewLine + ex.Message, true);
                return false;
            }
            catch (Exception ex)
            {
                throw ex;
            }

        }

        /// <summary>
        /// Method to copy file from one folder to other
        /// 
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="fName"></param>
        /// <param name="destinationDir"></param>
        /// <param name="dfName"></param>
        /// <param name="overwrite"></param>
        /// <returns></returns>
        public bool CopyFile(string sourceDir, string fName, string destinationDir, string dfName, bool overwrite)
        {
            try
            {
                System.IO.File.Copy(Path.Combine(sourceDir, fName), Path.Combine(destinationDir, dfName), overwrite);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyFile" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Method to copy file from one folder to other, overloaded method that keeps the source file name since we passing only target folder  
        /// </summary>
        /// <param name="sourceFullpath"></param>
        /// <param name="targetFullpath"></param>
        /// <param name="overwrite"></param>
        /// <returns></returns>
        public bool CopyFile(string sourceFullpath, string targetFullpath, bool overwrite)
        {
            targetFullpath = Path.Combine(targetFullpath, Path.GetFileName(sourceFullpath));
            try
            {
                System.IO.File.Copy(sourceFullpath.Trim(), targetFullpath.Trim(), overwrite);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyFile" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Method to move all files and folders from one directory to other.  Let us keep updatemdb as excludefile by default. This is used while moving new files to working folder.
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="targetDir"></param>
        /// <param name="fileToExclude"></param>
        /// <returns></returns>
        public void XMove(DirectoryInfo sourceDir, DirectoryInfo targetDir, DataTable fileToExclude)
        {
            string targetFileName = string.Empty;
            string extension = string.Empty;
            string targetPath = string.Empty;
            DataRow[] dr = null;
            string toBeDeletedfile = string.Empty;

            //type casting datatableto rows so we can add new rows, we don't need to update or select so just pass it as datarow collection
            DataRowCollection rows = fileToExclude.Rows;

            //add vssver2.scc,actual exe file and update.mdb,   these files be taken care by another process
            rows.Add("vssver2.scc");
            rows.Add("AbstractPlus.Autoupdate.exe");
            rows.Add("Update.mdb");

            try
            {
                //if directory doesn't exists in target folder then create it.
                if (!Directory.Exists(targetDir.FullName))
                {
                    Directory.CreateDirectory(targetDir.FullName);
                    Common.objLogger.Write("Creating directory " + targetDir.FullName, false);
                }

                //move all files from this directory to target directory, we might have to ignore vssver2
                foreach (FileInfo fiToBeMoved in sourceDir.GetFiles())
                {
                    //This file name is good for display as well in update history table
                    toBeDeletedfile = Path.Combine(targetDir.ToString(), fiToBeMoved.Name);

                    if (fileToExclude != null)
                    {
                        //Logic:  if data is null then add file from source directory
                        if (fileToExclude.Rows.Count > 0)
                        {
                            dr = fileToExclude.Select("FileName ='" + fiToBeMoved.Name.Trim().Replace("'", "''") + "'");
                        }
                    }

                    //if any of these file extension then only add to target folder.
                    if (fiToBeMoved.Extension.ToUpper() != ".ZIP" && fiToBeMoved.Name.ToUpper() != "UPDATE.MDB" && dr.Length == 0)
                    {
                        Common.objLogger.Write("Copying " + toBeDeletedfile, false);
                        targetFileName = Path.Combine(targetDir.ToString(), fiToBeMoved.Name);
                        if (File.Exists(targetFileName))
                        {
                            if (Path.GetFileName(targetFileName) != "vssver2.scc")
                            {
                                File.Delete(Path.Combine(targetDir.ToString(), fiToBeMoved.Name));
                            }
                        }

                        if (Path.GetFileName(targetFileName) != "vssver2.scc")
                        {
                            if (fiToBeMoved.Extension.ToUpper() != ".ZIP" && fiToBeMoved.Name.ToUpper() != "UPDATE.MDB")
                            {
                                fiToBeMoved.MoveTo(Path.Combine(targetDir.ToString(), fiToBeMoved.Name));
                            }
                        }
                    }
                }
                // Copy each subdirectory using recursion.
                foreach (DirectoryInfo diSourceSubDir in sourceDir.GetDirectories())
                {
                    DirectoryInfo nextTargetSubDir =
                        targetDir.CreateSubdirectory(diSourceSubDir.Name);
                    XMove(diSourceSubDir, nextTargetSubDir, fileToExclude);
                }
            }
            catch (IOException ie)
            {
                Common.objLogger.Write("Problem occurred in FileFolder.XMove " + Environment.NewLine + ie.Message, true);
                throw ie;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FileFolder.XMove " + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }
        /// <summary>
        /// Method to copy all files from one directory to other. By default we will assume we need to overwrite all files
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="destinationDir"></param>
        /// <param name="fileFilter"></param>
        /// <param name="excludefile"></param>
        /// <param name="overwrite"></param>
        /// <returns></returns>
        public bool CopyAllFilesFromFolder(string sourceDir, string destinationDir, string fileFilter = "*.*", string excludefile = "update.mdb", bool overwrite = false)
        {
            try
            {


                string fname;

                //get all files in the directory
                string[] files = this.GetFileinfoFromFolder(sourceDir, fileFilter);

                //loop through the string array and move each file to new location
                foreach (string sourcePath in files)
                {
                    //after installation we don't have to copy update.mbd file, as well as that vssver2.scc file
                    fname = Path.GetFileName(sourcePath);

                    if (string.Compare(fname, excludefile, true) == 0
                        || fname.ToUpper() == "VSSVER2.SCC"
                        || fname.ToUpper() == "UPDATE.MDB"
                        || Path.GetExtension(sourcePath).ToUpper() == ".ZIP"
                        ) { continue; }

                    File.Copy(sourcePath, Path.Combine(destinationDir, fname), overwrite);
                }
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyAllFilesFromFolder" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Method to move all files from one directory to other.  Let us keep updatemdb as excludefile by default. This is used while moving new files to working folder.
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="destinationDir"></param>
        /// <param name="fileFilter"></param>
        /// <param name="fileToExclude"></param>
        /// <param name="overwrite"></param>
        /// <returns></returns>
        public bool MoveAllFilesFromFolder(string sourceDir, string destinationDir, string fileFilter, DataTable fileToExclude, bool overwrite = false)
        {
            string fname, targetFile;
            DataRow[] dr = new DataRow[0];

            try
            {
                //get all files in the directory
                string[] files = this.GetFileinfoFromFolder(sourceDir, fileFilter);


                //loop through the string array and move each file to new location
                foreach (string sourcePath in files)
                {
                    fname = Path.GetFileName(sourcePath);
                    //Logic  if data is null then add file from source directory
                    if (fileToExclude != null)
                    {
                        if (fileToExclude.Rows.Count > 0)
                        {
                            dr = fileToExclude.Select("FileName ='" + fname.Trim().Replace("'", "''") + "'");
                        }
                    }

                    if (dr != null)
                    {
                        if (dr.Length == 0)
                        {
                            targetFile = Path.Combine(destinationDir, fname);
                            if (File.Exists(targetFile) && fname.IndexOf(".zip") == -1)
                            {
                                File.Delete(targetFile);
                            }
                            if (fname.IndexOf(".zip") == -1)
                            {
                                File.Move(sourcePath, targetFile);
                            }
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.MoveAllFilesFromFolder" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Method to get all files from a directory
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="fileExtension"></param>
        /// <returns></returns>
        public string[] GetFileinfoFromFolder(string sourceDir, string fileExtension = "*")
        {
            try
            {
                DataTable dt = new DataTable();
                return Directory.GetFiles(sourceDir, fileExtension.StartsWith("*") ? fileExtension : "*." + fileExtension);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.GetFileinfoFromFolder" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        ///  Method Name: UncompressFIle
        /// Description: This method will unzip file and keep it in another specified folder
        /// ReturnType: none
        /// Pass Paramters: Unzip File Name, Folder Path String
        /// </summary>
        public void UncompressFIle(string fileToUnzip, string folderToDumpUnzippedFile)
        {
            try
            {
                Common.objLogger.Write("Zip File souce" + fileToUnzip + "  Target " + folderToDumpUnzippedFile, true);
                string baseFolder = Path.GetFullPath(string.IsNullOrEmpty(folderToDumpUnzippedFile) ? "." : folderToDumpUnzippedFile);
                if (!baseFolder.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    baseFolder += Path.DirectorySeparatorChar;
                }
                using (ZipFile zip1 = Ionic.Zip.ZipFile.Read(fileToUnzip))
                {
                    foreach (ZipEntry e in zip1)
                    {
                        Common.objLogger.Write("Souce " + e.Source + "FIle Name " + e.FileName, true);
                        string entryPath = Path.GetFullPath(Path.Combine(baseFolder, e.FileName));
                        if (!entryPath.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase))
                        {
                            throw new IOException("Zip entry " + e.FileName + " lies outside " + folderToDumpUnzippedFile);
                        }
                        e.Extract(folderToDumpUnzippedFile, ExtractExistingFileAction.OverwriteSilently);
                    }
                }
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.UncompressFIle" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }
        #endregion
        #endregion

    }
}
