/*
 * Provides the file-system steps of an update: building and emptying the download folders,
 * unzipping a package, then moving, copying and deleting its files into place. Many methods log a
 * failure through Common.objLogger and rethrow it, so callers see the original exception type,
 * while IsWritableFolder returns false for expected I/O failures. XMove and MoveAllFilesFromFolder
 * take an exclusion table keyed by a FileName column, and both leave zip files where they are.
 * XMove sends database files to Common.objMyConfig.DatabasePath, so MyConfig must be loaded before
 * it runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using System.Security;
using System.Security.Permissions;
using Ionic.Zip;
using System.Data;

namespace AbstractPlus.Autoupdate
{
    public class FileFolder
    {
        /// <summary>
        /// Generate a name for the file from the current date and time
        /// </summary>
        /// <returns></returns>
        public string UniqueName()
        {
            // Concatenates month, day, year, hour, minute, second and millisecond with no padding
            // or separators, so the length of the result varies with the current time.
            return (DateTime.Now.Month.ToString() + DateTime.Now.Day.ToString() + DateTime.Now.Year.ToString() + DateTime.Now.Hour.ToString() + DateTime.Now.Minute.ToString() + DateTime.Now.Second.ToString() + DateTime.Now.Millisecond.ToString());
        }

        /// <summary>
        /// Check if the file or folder exists
        /// </summary>
        /// <param name="fullPath"></param>
        /// <returns></returns>
        public bool IsFileOrFolderExists(string fullPath)
        {
            try
            {
                // Returns true when the path names an existing file or folder. A missing or
                // inaccessible path gives false, because File.Exists and Directory.Exists do not
                // throw.
                if (System.IO.File.Exists(fullPath))
                    return true;
                if (System.IO.Directory.Exists(fullPath))
                    return true;
                return false;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.IsFileOrFolderExists" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Delete a file by providing the full path with its name.
        /// </summary>
        /// <param name="filenameWithPath"></param>
        /// <returns></returns>
        public bool DeleteFile(string filenameWithPath)
        {
            try
            {
                if (System.IO.File.Exists(filenameWithPath)) //Check to see if file exists or not
                    System.IO.File.Delete(filenameWithPath);

                // A missing file counts as success, so callers can use this before writing a
                // replacement.
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.DeleteFile" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Rename/move a file, with error logging and handling.
        /// </summary>
        /// <param name="oldFilenameWithPath"></param>
        /// <param name="newFilenameWithPath"></param>
        /// <returns></returns>
        public bool RenameFile(string oldFilenameWithPath, string newFilenameWithPath)
        {
            try
            {
                // File.Move throws if the target already exists or the source is missing, and both
                // cases are logged and rethrown.
                System.IO.File.Move(oldFilenameWithPath, newFilenameWithPath);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.RenameFile" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Checks for Rootfolder exists or not if not then it creates required folder to download latest update
        /// </summary>
        /// <param name="RootFolder"></param>
        /// <returns></returns>
        public bool PrepareFolderToDownloadUpdate(string RootFolder)
        {
            // All paths hang off RootFolder\AbstractPlus: Autoupdate with GenericUpdate and
            // CustomUpdate below it, and Logs with System and Reviewable below it.
            string strAbstractPlusfolder = Path.Combine(RootFolder, "AbstractPlus");
            string strAutoUpdateFolder = Path.Combine(strAbstractPlusfolder, "Autoupdate");
            string strForGenericUpdateFolder = Path.Combine(strAutoUpdateFolder, "GenericUpdate");
            string strForCustomUpdateFolder = Path.Combine(strAutoUpdateFolder, "CustomUpdate");
            string strLogFolder = Path.Combine(strAbstractPlusfolder, "Logs");
            string strLogSystemFolder = Path.Combine(strLogFolder, "System");
            string strLogReviewableFolder = Path.Combine(strLogFolder, "Reviewable");

            DirectoryInfo autoUpdateDir = new DirectoryInfo(strAutoUpdateFolder);
            DirectoryInfo forGenericUpdateDir = new DirectoryInfo(strForGenericUpdateFolder);
            DirectoryInfo forCustomUpdateDir = new DirectoryInfo(strForCustomUpdateFolder);
            try
            {
                //Check if folder exists
                if (Directory.Exists(strAbstractPlusfolder) == false) //Check to see if folder exists or not
                    Directory.CreateDirectory(strAbstractPlusfolder);
                if (Directory.Exists(strLogFolder) == false) //Check to see if folder exists or not
                    Directory.CreateDirectory(strLogFolder);
                if (Directory.Exists(strLogSystemFolder) == false) //Check to see if folder exists or not
                    Directory.CreateDirectory(strLogSystemFolder);
                if (Directory.Exists(strLogReviewableFolder) == false) //Check to see if folder exists or not
                    Directory.CreateDirectory(strLogReviewableFolder);
                if (Directory.Exists(strAutoUpdateFolder) == false) //Check to see if folder exists or not
                    Directory.CreateDirectory(strAutoUpdateFolder);
                // The two update folders are emptied through DeleteTree and then recreated, so
                // every download starts in empty folders. CreateDirectory on the surviving folder
                // does nothing.
                if (Directory.Exists(strForGenericUpdateFolder) == true) //Check to see if folder exists or not
                    DeleteTree(strForGenericUpdateFolder);
                Directory.CreateDirectory(strForGenericUpdateFolder);

                if (Directory.Exists(strForCustomUpdateFolder) == true) //Check to see if folder exists or not
                    DeleteTree(strForCustomUpdateFolder);
                Directory.CreateDirectory(strForCustomUpdateFolder);

                return true;
            }
            catch (Exception ex)
            {
                // Failures are rethrown without logging.
                throw ex;
            }
        }

        /// <summary>
        /// Recursively delete folder content
        /// </summary>
        /// <param name="FolderName"></param>
        public void DeleteTree(string FolderName)
        {
            // Empties FolderName but keeps the folder itself: files at this level are deleted,
            // then each subfolder is emptied recursively and removed.
            try
            {
                DirectoryInfo di = new DirectoryInfo(FolderName);

                // Source-control .scc files anywhere below are first set to Normal attributes,
                // which clears read-only so Delete accepts them. Only these files get the
                // attribute reset.
                foreach (FileInfo fi in di.GetFiles("*.scc", SearchOption.AllDirectories))
                {
                    fi.Attributes = FileAttributes.Normal;
                    fi.Delete();
                }

                foreach (FileInfo file in di.GetFiles())
                {
                    file.Delete();
                }
                foreach (DirectoryInfo dirB in di.GetDirectories())
                {
                    DeleteTree(dirB.FullName);
                    // DirectoryInfo.Delete without recursion needs an empty folder, which the
                    // recursive call has just produced.
                    dirB.Delete();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Check if the strDirectory is writable or not.
        /// </summary>
        /// <param name="folderPath"></param>
        /// <param name="message"></param>
        /// <returns></returns>
        public bool IsWritableFolder(string folderPath, ref string message)
        {
            try
            {
                // The permission takes an absolute path; MyConfig.cfg may name the database folder
                // relative to the working directory.
                var writeAllow = new FileIOPermission(FileIOPermissionAccess.Write, Path.GetFullPath(folderPath));
                var permSetAllow = new PermissionSet(PermissionState.None);
                permSetAllow.AddPermission(writeAllow);
                // The code-access check compares against the AppDomain grant. In a full-trust
                // domain it passes, so the effective test is the file creation below.
                if (permSetAllow.IsSubsetOf(AppDomain.CurrentDomain.PermissionSet) == true)
                {
                    string testFile = Path.Combine(folderPath, Path.GetRandomFileName());
                    // A random name avoids clashing with existing files, and DeleteOnClose removes
                    // the probe file as soon as the using block ends.
                    using (FileStream fs = File.Create(testFile, 1, FileOptions.DeleteOnClose)) { }
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch(UnauthorizedAccessException uex)
            {
                // Access denied sets message and logs it. An IOException sets message without
                // logging, and any other exception is rethrown.
                message = uex.Message;
                Common.objLogger.Write("Error occurred in FileFolder.RenameFile" + System.Environment.NewLine + uex.Message, true);
                return false;
            }
            catch (IOException ioex)
            {
                message = ioex.Message;
                return false;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
                                                        /// <summary>
                                                        /// Copy a file to destination folder with overwrite or not
                                                        /// </summary>
                                                        /// <param name="sourceDir"></param>
                                                        /// <param name="fName"></param>
                                                        /// <param name="destinationDir"></param>
                                                        /// <param name="dfName"></param>
                                                        /// <param name="overwrite"></param>
                                                        /// <returns></returns>
        public bool CopyFile(string sourceDir, string fName, string destinationDir, string dfName, bool overwrite)
        {
            // Source and target are each built from a folder plus a file name, so the copy can
            // also rename. With overwrite false, an existing target throws IOException, which is
            // logged and rethrown.
            try
            {
                File.Copy(Path.Combine(sourceDir, fName), Path.Combine(destinationDir, dfName), overwrite);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyFile" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }
        public bool CopyFile(string sourceFullpath, string targetFullpath, bool overwrite)
        {
            // Here targetFullpath is a folder, and the source file name is appended: C:\src\a.dll
            // with D:\app gives D:\app\a.dll. Trimming happens after the combine, so only outer
            // spaces are removed.
            targetFullpath = Path.Combine(targetFullpath, Path.GetFileName(sourceFullpath));
            try
            {
                File.Copy(sourceFullpath.Trim(), targetFullpath.Trim(), overwrite);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyFile" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Moves the update file into the target folder
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="targetDir"></param>
        /// <param name="fileToExclude"></param>
        public void XMove(DirectoryInfo sourceDir, DirectoryInfo targetDir, DataTable fileToExclude)
        {
            // fileToExclude must not be null and must have a FileName column, since two rows are
            // added before any check. The rows go into the caller's table, and each recursive call
            // adds the same two again.
            string targetFileName = string.Empty;
            DataRow[] arrResult = null;
            string fn = string.Empty;
            fileToExclude.Rows.Add("vssver2.scc"); //by default, exclude vss file
            fileToExclude.Rows.Add("Update.mdb"); //by default, exclude update.mdb

            try
            {
                if (!Directory.Exists(targetDir.FullName))
                {
                    Directory.CreateDirectory(targetDir.FullName);
                    Common.objLogger.Write("Creating directory " + targetDir.FullName, false);
                }

                foreach (FileInfo fi in sourceDir.GetFiles())
                {
                    fn = Path.Combine(targetDir.ToString(), fi.Name);
                    if (fileToExclude != null && fileToExclude.Rows.Count > 0)
                        arrResult = fileToExclude.Select("FileName ='" + fi.Name.Trim().Replace("'", "''") + "'");
                    // A file moves only when it is not a zip, not UPDATE.MDB in any case, and not
                    // listed in the exclusion table. The table always holds at least the two
                    // default rows, so arrResult is set before this test.
                    if (fi.Extension.ToUpper() != ".ZIP" && fi.Name.ToUpper() != "UPDATE.MDB" && arrResult.Length == 0)
                    {
                        Common.objLogger.Write("Copying " + fn, false);
                        targetFileName = Path.Combine(targetDir.ToString(), fi.Name);
                        // Any existing file of that name in the target is deleted first, because
                        // MoveTo throws when the destination exists. This also runs for .mdb files
                        // that end up elsewhere.
                        if (File.Exists(targetFileName) && Path.GetFileName(targetFileName) != "vssver2.scc")
                            File.Delete(Path.Combine(targetDir.ToString(), fi.Name));
                        if (fi.Name != "vssver2.scc" && fi.Extension.ToUpper() != ".ZIP" && fi.Name.ToUpper() != "UPDATE.MDB")
                        {
                            string strDBInRootFolder = string.Empty;
                            strDBInRootFolder = Path.Combine(Common.objMyConfig.DatabasePath, fi.Name);
                            // Names containing lower-case .mdb after the first character go to the
                            // database folder from MyConfig, replacing a file of the same name
                            // there. All other files go to targetDir.
                            if (fi.Name.IndexOf(".mdb") > 0)
                            {
                                if (File.Exists(strDBInRootFolder))
                                    File.Delete(strDBInRootFolder);
                                fi.MoveTo(Path.Combine(Common.objMyConfig.DatabasePath, fi.Name));
                            }
                            else
                                fi.MoveTo(Path.Combine(targetDir.ToString(), fi.Name));
                        }
                    }
                }

                foreach (DirectoryInfo diSourceSubDir in sourceDir.GetDirectories())
                {
                    // CreateSubdirectory returns the existing folder if there is one, so a rerun
                    // merges into the current tree.
                    DirectoryInfo dir = targetDir.CreateSubdirectory(diSourceSubDir.Name);
                    XMove(diSourceSubDir, dir, fileToExclude);
                }
            }
            catch (IOException ioex)
            {
                Common.objLogger.Write("Problem occurred in FileFolder.XMove " + Environment.NewLine + ioex.Message, true);
                throw ioex;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FileFolder.XMove " + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Recursively copy files from source to target with same folder structure
        /// </summary>
        /// <param name="source"></param>
        /// <param name="target"></param>
        public bool CopyEntireDir(DirectoryInfo source, DirectoryInfo target)
        {
            // Copies every file with overwrite on, creating target folders as needed, and recurses
            // into each subfolder. Progress lines go to the console, and any failure is rethrown
            // unlogged.
            try
            {
                if (!System.IO.Directory.Exists(target.FullName))
                    System.IO.Directory.CreateDirectory(target.FullName);

                // Copy each file into it's new directory.
                foreach (System.IO.FileInfo fi in source.GetFiles())
                {
                    Console.WriteLine(@"Copying {0}\{1}", target.FullName, fi.Name);
                    fi.CopyTo(Path.Combine(target.ToString(), fi.Name), true);
                }
                //Copy subfolder
                foreach (System.IO.DirectoryInfo diSourceSubDir in source.GetDirectories())
                {
                    System.IO.DirectoryInfo nextTargetSubDir =
                        target.CreateSubdirectory(diSourceSubDir.Name);
                    CopyEntireDir(diSourceSubDir, nextTargetSubDir);
                }
                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Copies all the file from source to destination folder, excluding "Update.mdb" database, source control and zip files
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
                string[] files = GetFileinfoFromFolder(sourceDir, fileFilter);
                string fName;
                foreach (string f in files)
                {
                    fName = Path.GetFileName(f);
                    // Only the top level of sourceDir is copied. A name is skipped when it matches
                    // excludefile ignoring case, or when it is vssver2.scc, update.mdb or a .zip
                    // in any case. With overwrite false, an existing target throws after earlier
                    // files were already copied.
                    if (String.Compare(fName, excludefile, true) != 0 && fName.ToUpper() != "VSSVER2.SCC" && fName.ToUpper() != "UPDATE.MDB" && Path.GetExtension(f).ToUpper() != ".ZIP")
                        File.Copy(f, Path.Combine(destinationDir, fName), overwrite);
                }
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyAllFilesFromFolder" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }
        /// <summary>
        /// Moves all the file from source to destination folder, excluding the listed files and zip files
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="destinationDir"></param>
        /// <param name="fileFilter"></param>
        /// <param name="fileToExclude"></param>
        /// <param name="overwrite"></param>
        /// <returns></returns>
        public bool MoveAllFilesFromFolder(string sourceDir, string destinationDir, string fileFilter, DataTable fileToExclude, bool overwrite = false)
        {
            string fName;
            string filename;
            DataRow[] arrResult = null;
            try
            {
                // Like the copy, this is non-recursive. fileFilter passes through
                // GetFileinfoFromFolder, so a bare extension such as dll works.
                string[] files = GetFileinfoFromFolder(sourceDir, fileFilter);
                foreach (string f in files)
                {
                    fName = Path.GetFileName(f);
                    if (fileToExclude != null && fileToExclude.Rows.Count > 0)
                        arrResult = fileToExclude.Select("FileName ='" + fName.Trim().Replace("'", "''") + "'");
                    if (arrResult == null || arrResult.Length == 0)
                    {
                        filename = Path.Combine(destinationDir, fName);
                        // The .zip check is case-sensitive, so only names with lower-case .zip
                        // stay behind.
                        if (fName.IndexOf(".zip") == -1)
                        {
                            // With overwrite true, an existing target is removed first. With
                            // overwrite false, File.Move throws on it, and files moved before that
                            // stay moved.
                            if (File.Exists(filename) && overwrite)
                                File.Delete(filename);
                            File.Move(f, filename);
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.MoveAllFilesFromFolder" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }
        /// <summary>
        /// Gets all the file information from the folder and return it in a string array
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="fileExtension"></param>
        /// <returns></returns>
        public string[] GetFileinfoFromFolder(string sourceDir, string fileExtension = "*")
        {
            try
            {
                DataTable dtFiletoExclude = new DataTable();
                // A pattern starting with * is used as given, and any other value is treated as an
                // extension, so txt becomes *.txt. This overload of Directory.GetFiles searches
                // only the top folder.
                return Directory.GetFiles(sourceDir, fileExtension.StartsWith("*") ? fileExtension : "*." + fileExtension);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.GetFileinfoFromFolder" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Uncompress zip file
        /// </summary>
        /// <param name="fileToUnzip"></param>
        /// <param name="folderToDumpUnzippedFile"></param>
        public void UncompressFIle(string fileToUnzip, string folderToDumpUnzippedFile)
        {
            try
            {
                // The source and target are logged on every call, and so is each entry name,
                // before that entry is checked.
                Common.objLogger.Write("Zip File Source " + fileToUnzip + "  Target " + folderToDumpUnzippedFile, true);
                // An empty target falls back to the current directory. The base path always ends
                // in a separator, so a sibling folder such as dump2 cannot pass the prefix test
                // for dump.
                string baseFullPath = Path.GetFullPath(string.IsNullOrEmpty(folderToDumpUnzippedFile) ? "." : folderToDumpUnzippedFile);
                if (!baseFullPath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                    baseFullPath += Path.DirectorySeparatorChar;
                // ZipFile.Read opens the archive, and the using block closes it even when an entry
                // fails.
                using (ZipFile zip = ZipFile.Read(fileToUnzip))
                {
                    foreach (ZipEntry zipEntry in zip)
                    {
                        Common.objLogger.Write("Source " + zipEntry.Source + "FIle Name " + zipEntry.FileName, true);
                        // Each entry path is resolved against the base. For base C:\dump\, an
                        // entry ..\x.dll resolves to C:\x.dll, fails the prefix check, and is
                        // logged and skipped rather than written.
                        string entryFullPath = Path.GetFullPath(Path.Combine(baseFullPath, zipEntry.FileName));
                        if (!entryFullPath.StartsWith(baseFullPath, StringComparison.OrdinalIgnoreCase))
                        {
                            Common.objLogger.Write("Skipping zip entry outside target folder: " + zipEntry.FileName, true);
                            continue;
                        }
                        // Files already present are overwritten without prompting.
                        zipEntry.Extract(folderToDumpUnzippedFile, ExtractExistingFileAction.OverwriteSilently);
                    }
                }
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.UncompressFIle" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }
    }
}
