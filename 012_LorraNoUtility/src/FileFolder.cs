/*
 * FileFolder gathers file-system helpers for downloading and applying updates: building the
 * AbstractPlus folder layout, deleting, copying and moving files and whole trees, checking write
 * access and unzipping packages. XMove and CopyAllFilesFromFolder skip .zip archives, update.mdb
 * and vssver2.scc, while MoveAllFilesFromFolder skips any file with .zip in its name. XMove and
 * MoveAllFilesFromFolder also skip names listed in a caller's exclusion table, matched on its
 * FileName column with DataTable.Select. XMove sends database files to
 * Common.objMyConfig.DatabasePath instead of the target tree. Most methods log the error in forced
 * mode through Common.objLogger and rethrow, and the Boolean copy, move, delete and rename methods
 * either return true or throw.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Data.SqlClient;
using Ionic.Zip;

namespace AbstractPlus.Utility
{
    public class FileFolder
    {
        /// <summary>
        /// Joins the parts of the current time without padding or separators, each read from
        /// DateTime.Now separately, so the length varies: hour 9, minute 7, second 8 and
        /// millisecond 45 end the string as "97845".
        /// </summary>
        public string UniqueName()
        {
            return System.DateTime.Now.Month.ToString() + System.DateTime.Now.Day.ToString() + System.DateTime.Now.Year.ToString() + System.DateTime.Now.Hour.ToString() + System.DateTime.Now.Minute.ToString() + System.DateTime.Now.Second.ToString() + System.DateTime.Now.Millisecond.ToString();
        }

        /// <summary>
        /// True for an existing file or directory. File.Exists and Directory.Exists return false
        /// for an invalid path instead of throwing.
        /// </summary>
        public Boolean IsFileOrFolderExists(string fullPath)
        {
            try
            {
                if (File.Exists(fullPath))
                {
                    return true;
                }
                else if (Directory.Exists(fullPath))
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
        /// Returns true whether or not the file existed; only a failed delete, such as on a locked
        /// file, throws.
        /// </summary>
        public Boolean DeleteFile(string filenameWithPath)
        {
            try
            {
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
        /// File.Move throws when the new name already exists or the old file is missing; the error
        /// is logged and rethrown.
        /// </summary>
        public Boolean RenameFile(string oldFilenameWithPath, string newFilenameWithPath)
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
        /// Builds RootFolder\AbstractPlus with AutoUpdate\GenericUpdate, AutoUpdate\CustomUpdate,
        /// Logs\System and Logs\Reviewable beneath it. Existing folders are kept, except the two
        /// update folders, which are emptied on every call.
        /// </summary>
        public Boolean PrepareFolderToDownloadUpdate(string RootFolder)
        {
            string sMainPath, sAutoUpdate, sGenericUpdate, sCustomUpdate, sLogs, sSystemLogs, sPendingReviewLogs;

            DirectoryInfo di1, di2, di3;

            sMainPath = Path.Combine(RootFolder, "AbstractPlus");
            sAutoUpdate = Path.Combine(sMainPath, "AutoUpdate");
            sGenericUpdate = Path.Combine(sAutoUpdate, "GenericUpdate");
            sCustomUpdate = Path.Combine(sAutoUpdate, "CustomUpdate");
            sLogs = Path.Combine(sMainPath, "Logs");
            sSystemLogs = Path.Combine(sLogs, "System");
            sPendingReviewLogs = Path.Combine(sLogs, "Reviewable");

            di1 = new DirectoryInfo(sAutoUpdate);
            di2 = new DirectoryInfo(sGenericUpdate);
            di3 = new DirectoryInfo(sCustomUpdate);


            try
            {
                if (!Directory.Exists(sMainPath))
                {
                    Directory.CreateDirectory(sMainPath);
                }

                if (!Directory.Exists(sAutoUpdate))
                {
                    Directory.CreateDirectory(sAutoUpdate);
                }

                if (!Directory.Exists(sLogs))
                {
                    Directory.CreateDirectory(sLogs);
                }

                if (!Directory.Exists(sSystemLogs))
                {
                    Directory.CreateDirectory(sSystemLogs);
                }

                if (!Directory.Exists(sPendingReviewLogs))
                {
                    Directory.CreateDirectory(sPendingReviewLogs);
                }

                // DeleteTree empties GenericUpdate but keeps the folder itself, so the next
                // CreateDirectory only makes sure it exists; files from an earlier download are
                // removed.
                if (Directory.Exists(sGenericUpdate))
                {
                    DeleteTree(sGenericUpdate);
                }

                Directory.CreateDirectory(sGenericUpdate);

                if (Directory.Exists(sCustomUpdate))
                {
                    DeleteTree(sCustomUpdate);
                }

                Directory.CreateDirectory(sCustomUpdate);

                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Recusively delete all subsequently folders and files included in the parent folder
        /// </summary>
        /// <param name="FolderName">Full folder name</param>
        public void DeleteTree(string FolderName)
        {
            try
            {
                DirectoryInfo dir = new DirectoryInfo(FolderName);

                // The first pass finds .scc files in all subfolders and sets their attributes to
                // Normal before deleting, so a read-only flag on them does not make Delete throw.
                foreach (FileInfo fi in dir.GetFiles("*.scc", SearchOption.AllDirectories))
                {
                    fi.Attributes = FileAttributes.Normal;
                    fi.Delete();
                }

                // Next the folder's own files are deleted, then each subfolder is emptied by
                // recursion and removed; the folder passed in is kept.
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
        /// Checks the AppDomain's code-access permission set, then creates and removes a temporary
        /// file in the folder, so the folder's own rights count too.
        /// </summary>
        public Boolean IsWritableFolder(string folderPath, ref string message)
        {
            try
            {
                System.Security.Permissions.FileIOPermission f = new System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.Write, folderPath);
                System.Security.PermissionSet fs = new System.Security.PermissionSet(System.Security.Permissions.PermissionState.None);
                fs.AddPermission(f);
                // The probe file is made only when the permission check passes; a failed check
                // returns false and leaves message unchanged.
                if (fs.IsSubsetOf(AppDomain.CurrentDomain.PermissionSet))
                {
                    // A random name avoids clashing with existing files, and DeleteOnClose removes
                    // the probe as soon as the using block disposes the stream.
                    using (FileStream probe = File.Create(Path.Combine(folderPath, Path.GetRandomFileName()), 1, FileOptions.DeleteOnClose)) { }
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (System.UnauthorizedAccessException e)
            {
                // Only an access-denied failure fills message and returns false; a missing folder
                // or any other IO error is rethrown.
                message = e.Message;
                Common.objLogger.Write("Error occurred in FileFolder.RenameFile" + Environment.NewLine + e.Message, true);
                return false;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Folder and name are joined on both sides, so the copy may get a new name. With overwrite
        /// false, an existing target makes File.Copy throw.
        /// </summary>
        public Boolean CopyFile(string sourceDir, string fName, string destinationDir, string dfName, bool overwrite)
        {
            try
            {
                //Copy single file from source directory to destination folder
                File.Copy(Path.Combine(sourceDir, fName), Path.Combine(destinationDir, dfName), overwrite);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyFile" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// targetFullpath is treated as a folder and the source file name is appended to it: source
        /// C:\in\a.txt with target D:\out gives D:\out\a.txt. Both paths are trimmed after being
        /// combined.
        /// </summary>
        public Boolean CopyFile(string sourceFullpath, string targetFullpath, bool overwrite)
        {
            //Copy single file from source directory to destination folder
            targetFullpath = Path.Combine(targetFullpath, Path.GetFileName(sourceFullpath));

            try
            {
                File.Copy(sourceFullpath.Trim(), targetFullpath.Trim(), overwrite);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyFile" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Moves the tree under sourceDir into targetDir and recurses into subfolders, but moves
        /// any file whose name contains .mdb after its first character to the database folder
        /// instead. Files are moved, not copied, so skipped files stay in the source.
        /// </summary>
        public void XMove(System.IO.DirectoryInfo sourceDir, System.IO.DirectoryInfo targetDir, System.Data.DataTable fileToExclude)
        {
            string targetFile = null;
            DataRow[] dr = null;
            string fileCopied = string.Empty;

            //Add two system files to the list of files to be excluded
            fileToExclude.Rows.Add("vssver2.scc");
            // Rows.Add with one value fills the table's first column, which must be FileName for
            // the Select below to match. The caller's table is changed, and every call, recursive
            // ones included, appends these two rows again.
            fileToExclude.Rows.Add("Update.mdb");

            try
            {
                if (!System.IO.Directory.Exists(targetDir.FullName))
                {
                    System.IO.Directory.CreateDirectory(targetDir.FullName);

                    Common.objLogger.Write("Creating directory " + targetDir.FullName, false);
                }

                foreach (System.IO.FileInfo fi in sourceDir.GetFiles())
                {
                    fileCopied = Path.Combine(targetDir.ToString(), fi.Name);

                    if (fileToExclude != null && fileToExclude.Rows.Count > 0)
                    {
                        // Apostrophes are doubled for the filter expression: O'Neil.txt becomes
                        // FileName ='O''Neil.txt'. Since rows were just added above, this Select
                        // runs for every file.
                        dr = fileToExclude.Select("FileName ='" + fi.Name.Trim().Replace("'", "''") + "'");
                    }

                    //When File Name does not meet the below criterias
                    if (fi.Extension.ToUpper() != ".ZIP" && fi.Name.ToUpper() != "UPDATE.MDB" && dr.Length == 0)
                    {
                        Common.objLogger.Write("Copying " + fileCopied, false);

                        targetFile = System.IO.Path.Combine(targetDir.ToString(), fi.Name);
                        // An existing file at the target is deleted first, since MoveTo throws
                        // when the destination exists.
                        if (File.Exists(targetFile) && Path.GetFileName(targetFile) != "vssver2.scc")
                        {
                            // Delete files
                            System.IO.File.Delete(System.IO.Path.Combine(targetDir.ToString(), fi.Name));
                        }

                        if (fi.Name != "vssver2.scc" && fi.Extension.ToUpper() != ".ZIP" && fi.Name.ToUpper() != "UPDATE.MDB")
                        {
                            //If the fi is database, save file to the database folder
                            string destinationFullpath = Path.Combine(Common.objMyConfig.DatabasePath, fi.Name);

                            // A match needs IndexOf above zero: Data.mdb (index 4) goes to the
                            // database folder and replaces any file of that name there, and so
                            // does a name such as Data.mdb.bak.
                            if (fi.Name.IndexOf(".mdb", StringComparison.CurrentCultureIgnoreCase) > 0)
                            {
                                if (File.Exists(destinationFullpath))
                                {
                                    File.Delete(destinationFullpath);
                                }

                                fi.MoveTo(Path.Combine(Common.objMyConfig.DatabasePath, fi.Name));
                            }
                            else
                            {
                                fi.MoveTo(Path.Combine(targetDir.ToString(), fi.Name));
                            }
                        }
                    }
                }

                foreach (System.IO.DirectoryInfo diSourceSubDir in sourceDir.GetDirectories())
                {
                    // CreateSubdirectory returns the folder whether or not it already exists, so
                    // repeated runs merge into the existing tree.
                    System.IO.DirectoryInfo nextTargetSubDir = targetDir.CreateSubdirectory(diSourceSubDir.Name);
                    XMove(diSourceSubDir, nextTargetSubDir, fileToExclude);
                }
            }

            catch (System.IO.IOException ioe)
            {
                Common.objLogger.Write("Problem occurred in FileFolder.XMove " + Environment.NewLine + ioe.Message, true);
                throw ioe;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FileFolder.XMove " + Environment.NewLine + ex.Message, true);
                throw ex;
            }

        }

        /// <summary>
        /// Copies the contents of input directories to a destination directory
        /// </summary>
        /// <param name="source">Copies the contents of input directories to a destination directory</param>
        /// <param name="target">Destination directory</param>
        /// <returns>Boolean</returns>
        public Boolean CopyEntireDir(System.IO.DirectoryInfo source, System.IO.DirectoryInfo target)
        {
            try
            {
                if (!System.IO.Directory.Exists(target.FullName))
                {
                    System.IO.Directory.CreateDirectory(target.FullName);
                }

                // Files are copied with overwrite true, so existing target files are replaced and
                // the source is left untouched; progress goes to the console, not to the log.
                foreach (System.IO.FileInfo fi in source.GetFiles())
                {
                    Console.WriteLine(@"Copying {0}\{1}", target.FullName, fi.Name);
                    fi.CopyTo(Path.Combine(target.ToString(), fi.Name), true);
                }


                foreach (System.IO.DirectoryInfo diSourceSubDir in source.GetDirectories())
                {
                    System.IO.DirectoryInfo nextTargetSubDir = target.CreateSubdirectory(diSourceSubDir.Name);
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
        /// Copies all files from a source directory to a destination directory
        /// </summary>
        /// <param name="sourceDir">Source directory</param>
        /// <param name="destinationDir">Destination directory</param>
        /// <param name="fileFilter">Filter of only copyies those specified file type</param>
        /// <param name="excludefile">A file name to be excluded </param>
        /// <param name="overwrite">True or Fault for overriding the existing file in the destination directory</param>
        /// <returns>Boolean</returns>
        public Boolean CopyAllFilesFromFolder(string sourceDir, string destinationDir, string fileFilter = "*.*", string excludefile = "update.mdb", bool overwrite = false)
        {
            string fullPathFilename;

            try
            {
                // Only files directly in sourceDir are listed, and the filter goes through
                // GetFileinfoFromFolder, so "mdb" becomes "*.mdb".
                string[] AllFiles = GetFileinfoFromFolder(sourceDir, fileFilter);

                // With overwrite false, the first existing target makes File.Copy throw and stops
                // the loop; files copied before it stay copied.
                foreach (string sf in AllFiles)
                {
                    fullPathFilename = Path.GetFileName(sf);
                    // excludefile is compared case-insensitively, and update.mdb, vssver2.scc and
                    // .zip files are skipped even when excludefile names another file.
                    if (string.Compare(fullPathFilename, excludefile, true) != 0 && fullPathFilename.ToUpper() != "VSSVER2.SCC" && fullPathFilename.ToUpper() != "UPDATE.MDB" && Path.GetExtension(sf).ToUpper() != ".ZIP")
                    {
                        //Copy single file from source directory to destination folder
                        File.Copy(sf, Path.Combine(destinationDir, fullPathFilename), overwrite);
                    }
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
        /// Moves all files from a source directory to a destination directory
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="destinationDir"></param>
        /// <param name="fileFilter">Defines the file within the source directory will be moved to the destination folder</param>
        /// <param name="fileToExclude">Defines the file within the source directory will not bem moved to the destination folder</param>
        /// <param name="overwrite">Defines whether to overwrite the file within the source directory will be moved to the destination folder</param>
        /// <returns></returns>
        public Boolean MoveAllFilesFromFolder(string sourceDir, string destinationDir, string fileFilter, System.Data.DataTable fileToExclude, bool overwrite = false)
        {
            string fileMoved, targetFullPath;
            DataRow[] drFileToExclude = null;

            try
            {
                // Only files directly in sourceDir are listed; subfolders are not searched.
                string[] listFullPathFilename = GetFileinfoFromFolder(sourceDir, fileFilter);

                foreach (string fullPathFilename in listFullPathFilename)
                {
                    fileMoved = Path.GetFileName(fullPathFilename);

                    //Get the file to be excluded from the table
                    if (fileToExclude != null && fileToExclude.Rows.Count > 0)
                    {
                        drFileToExclude = fileToExclude.Select("FileName ='" + fileMoved.Trim().Replace("'", "''") + "'");
                    }

                    //Move file for the matched criteria only
                    if (drFileToExclude == null || drFileToExclude.Length == 0)
                    {
                        // An existing target is deleted before the move, since File.Move throws
                        // when the destination exists. A name containing .zip anywhere, such as
                        // a.zip.part, is neither deleted at the target nor moved.
                        string fName = Path.GetFileName(fullPathFilename);

                        targetFullPath = Path.Combine(destinationDir, fName);

                        // Delete file if  it already exists in the folder
                        if (File.Exists(targetFullPath) && fName.IndexOf(".zip", StringComparison.CurrentCultureIgnoreCase) == -1)
                        {
                            File.Delete(targetFullPath);
                        }

                        //Do not move zip files
                        if (fName.IndexOf(".zip", StringComparison.CurrentCultureIgnoreCase) == -1)
                        {
                            File.Move(fullPathFilename, targetFullPath);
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
        /// This functions returns the full paths of the files with the given extension in the folder of the source path
        /// </summary>
        /// <param name="sourceDir">Folder path to search</param>
        /// <param name="fileExtension">SinglefileExtension type an input like mdb; defgroup, param, log, xml</param>
        /// <returns>Array of full file paths</returns>
        public string[] GetFileinfoFromFolder(string sourceDir, string fileExtension = "*")
        {
            try
            {
                DataTable dt = new DataTable();

                // sourceDir is searched if it is a folder, otherwise its folder part; subfolders are
                // not searched. A filter starting with "*" is used as it is. The DataTable above is
                // unused.
                return Directory.GetFiles(Directory.Exists(sourceDir) ? sourceDir : Path.GetDirectoryName(sourceDir), fileExtension.StartsWith("*") ? fileExtension : "*." + fileExtension);
            }

            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.GetFileinfoFromFolder" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        public void UncompressFIle(string fileToUnzip,  string folderToDumpUnzippedFile)
        {

            try
            {
                // Logged in forced mode, so these entries appear even when debug mode is off.
                Common.objLogger.Write("Zip File Source " + fileToUnzip + "  Target " + folderToDumpUnzippedFile, true);

                using (ZipFile zip = ZipFile.Read(fileToUnzip))
                {
                    foreach (ZipEntry f in zip)
                    {
                        Common.objLogger.Write("Source " + f.Source + "FIle Name " + f.FileName, true);

                        // Each entry's resolved path is checked before extraction. The first entry
                        // that would land outside the target folder stops the loop, and the
                        // entries extracted before it stay on disk; existing files are overwritten
                        // without prompting.
                        if (!IsEntryInsideFolder(folderToDumpUnzippedFile, f.FileName))
                        {
                            throw new IOException("Zip entry " + f.FileName + " resolves outside of the folder " + folderToDumpUnzippedFile);
                        }

                        f.Extract(folderToDumpUnzippedFile, ExtractExistingFileAction.OverwriteSilently);
                    }
                }
            }

            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.UncompressFIle" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Resolves both paths to absolute form and accepts the entry only if its path starts with
        /// the base folder's path, compared without regard to case.
        /// </summary>
        private static bool IsEntryInsideFolder(string baseFolder, string entryName)
        {
            // A null or empty base folder falls back to the current directory.
            string root = Path.GetFullPath(string.IsNullOrEmpty(baseFolder) ? "." : baseFolder);
            // The trailing separator stops a sibling with a longer name from passing:
            // C:\output\x.txt does not start with root C:\out\.
            if (!root.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                root += Path.DirectorySeparatorChar;
            }

            // An entry such as ..\x.txt resolves above root and fails. For a rooted entry name,
            // Path.Combine returns that name unchanged, so it fails unless it lies under root.
            string target = Path.GetFullPath(Path.Combine(root, entryName));
            return target.StartsWith(root, StringComparison.OrdinalIgnoreCase);
        }
    }
}
