/*
 * Supplies file and folder helpers for an updater: existence checks, deletes, renames, single-file
 * and whole-folder copies, moves and time-stamped names. Most methods wrap a System.IO call, write
 * the exception message through Common.objLogger and rethrow, so callers still see the failure
 * after it is logged. XCopy and MoveAllFilesFromFolder take a DataTable whose FileName column
 * lists names to skip. XCopy sends files whose source path contains "MDBS" into the folder held in
 * DBLocation, so that property must be set before such files are copied. DeleteTree,
 * RemoveReadOnlyFlag, XCopy and CopyEntireDir descend into subfolders by calling themselves.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Globalization;

namespace LorraNo.Updater
{
    public class FileFolder
    {

        /// <summary>
        /// Target folder for XCopy's "MDBS" files. It stays null until DBLocation is set, and
        /// Path.Combine throws ArgumentNullException when given a null path.
        /// </summary>
        private string dbLocation;

        public string DBLocation
        {
            get { return dbLocation; }
            set { dbLocation = value; }
        }

        public string UniqueName()
        {
            // Parts are appended unpadded, so the string's length varies: hour 9 and minute 5 add
            // "95", while hour 19 and minute 45 add "1945".
            return System.DateTime.Now.Month.ToString() + System.DateTime.Now.Day +
            System.DateTime.Now.Year + System.DateTime.Now.Hour + System.DateTime.Now.Minute + System.DateTime.Now.Second + System.DateTime.Now.Millisecond;
        }

        /// <summary>
        /// Check file existence or folder existence in given path
        /// </summary>
        /// <param name="fullPath"></param>
        /// <returns></returns>
        public bool IsFileOrFolderExists(string fullPath)
        {
            try
            {
                // File.Exists is false for a directory path, so folders fall through to
                // Directory.Exists. Both return false rather than throw for null, empty or
                // inaccessible paths, so the catch is reached only by unexpected errors.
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
        /// Delete file from a given directory
        /// </summary>
        /// <param name="filenameWithPath"></param>
        /// <returns></returns>
        public bool DeleteFile(string filenameWithPath)
        {
            try
            {


                // A missing file is not an error: the method returns true whether or not anything
                // was deleted.
                if (File.Exists(filenameWithPath))
                {
                    // Resetting attributes first lets a read-only file be deleted; File.Delete
                    // refuses read-only files.
                    File.SetAttributes(filenameWithPath, FileAttributes.Normal);
                    File.Delete(filenameWithPath);
                }

                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.DeleteFile" + Environment.NewLine +
                ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Rename file name
        /// </summary>
        /// <param name="oldFilenameWithPath"></param>
        /// <param name="newFilenameWithPath"></param>
        /// <returns></returns>
        public bool RenameFile(string oldFilenameWithPath, string newFilenameWithPath)
        {
            try
            {
                // File.Move fails if the new name already exists. The method returns true only on
                // success; a failure comes back as the rethrown exception, never as false.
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
        /// Delete all files and sub folders of a given directory
        /// </summary>
        /// <param name="FolderName"></param>
        public void DeleteTree(string FolderName)
        {
            try
            {
                // FolderName is emptied but left in place; only its contents and subfolders are
                // removed.
                DirectoryInfo Folder = new DirectoryInfo(FolderName);
                // All *.scc files anywhere below the folder are deleted first, with their
                // attributes cleared, before the per-level pass.
                foreach (FileInfo SccFile in Folder.GetFiles("*.scc", SearchOption.AllDirectories))
                {
                    SccFile.Attributes = FileAttributes.Normal;
                    SccFile.Delete();
                }
                // Only the files directly in this folder; deeper files are handled by the
                // recursive call below.
                foreach (FileInfo File in Folder.GetFiles())
                {
                    System.IO.File.SetAttributes(File.FullName, FileAttributes.Normal);
                    File.Delete();
                  
                }
                foreach (DirectoryInfo SubFolder in Folder.GetDirectories())
                {
                    // Each subfolder is emptied by recursion before Delete, because
                    // DirectoryInfo.Delete() without the recursive flag throws on a non-empty
                    // folder.
                    DeleteTree(SubFolder.FullName);
                    System.IO.File.SetAttributes(SubFolder.FullName, FileAttributes.Normal); 
                    SubFolder.Delete();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Remove read-only flag from a file or folder and everything below it
        /// </summary>
        /// <param name="fileSystemInfo"></param>
        public void RemoveReadOnlyFlag(FileSystemInfo fileSystemInfo)
        {
            try
            {
                // Normal clears every attribute, not just ReadOnly, so hidden, system and archive
                // flags are removed as well.
                fileSystemInfo.Attributes = FileAttributes.Normal;
                // Only a DirectoryInfo has children; for a FileInfo the cast gives null and the
                // recursion stops here.
                DirectoryInfo directoryInfo = fileSystemInfo as DirectoryInfo;
                if (directoryInfo != null)
                {
                    // GetFileSystemInfos returns both files and subfolders, so each entry is reset
                    // and each folder is descended in turn.
                    foreach (FileSystemInfo childInfo in directoryInfo.GetFileSystemInfos())
                        RemoveReadOnlyFlag(childInfo);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Check write permission on a file or folder
        /// </summary>
        /// <param name="folderPath"></param>
        /// <returns></returns>
        public bool IsWritableFolder(string folderPath, ref string message)
        {
            try
            {
                // Builds a permission set that holds only write access to folderPath, so it can be
                // compared with the set granted to the AppDomain.
                System.Security.Permissions.FileIOPermission f = 
                    new System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.Write, folderPath);
                System.Security.PermissionSet fs = 
                    new System.Security.PermissionSet(System.Security.Permissions.PermissionState.None);
                fs.AddPermission(f);
                // This checks code-access permission granted to the AppDomain. For an existing
                // folder a temporary file is also created and removed, so the folder's access
                // control list is honoured too.
                if (fs.IsSubsetOf(AppDomain.CurrentDomain.PermissionSet))
                {
                    if (Directory.Exists(folderPath))
                    {
                        // The random name avoids clashing with existing files, and DeleteOnClose
                        // removes the probe when the empty using block disposes the stream. A
                        // folder that does not exist skips the probe and is reported writable once
                        // the permission check passes.
                        using (FileStream probe = File.Create(Path.Combine(folderPath, Path.GetRandomFileName()), 1, FileOptions.DeleteOnClose)) { }
                    }
                    return true;
                }
                return false;
            }
            catch (UnauthorizedAccessException ex)
            {
                // A denied create lands here. The message is handed back through the ref parameter
                // and false is returned instead of throwing.
                message = ex.Message;
                Common.objLogger.Write("Error occurred in FileFolder.RenameFile" + Environment.NewLine + ex.Message, true);
                return false;
            }
            catch (Exception ex)
            {
                // Any other exception, including one raised for an invalid path argument,
                // propagates to the caller.
                throw ex;
            }
        }


        /// <summary>
        /// Copy file from one directory to other directory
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
                // The target name may differ from the source name. With overwrite false, an
                // existing target raises IOException, which is logged and rethrown.
                File.Copy(Path.Combine(sourceDir, fName), Path.Combine(destinationDir, dfName), overwrite);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyFile" + Environment.NewLine +
                ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Copy file from one directory to other directory
        /// </summary>
        /// <param name="sourceFullpath"></param>
        /// <param name="targetFullpath"></param>
        /// <param name="overwrite"></param>
        /// <returns></returns>
        public bool CopyFile(string sourceFullpath, string targetFullpath, bool overwrite)
        {
            // targetFullpath is treated as a folder and the source's file name is appended, so
            // copying C:\a\x.dll to D:\b writes D:\b\x.dll. This runs outside the try, so a
            // failure here is not logged.
            targetFullpath = Path.Combine(targetFullpath, Path.GetFileName(sourceFullpath));
            try
            {
                // Trim runs after the paths are joined, so it strips spaces only from the ends of
                // the full paths.
                File.Copy(sourceFullpath.Trim(), targetFullpath.Trim(), overwrite);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyFile" + Environment.NewLine +
                ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Copy file and its sub directories
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="targetDir"></param>
        public void XCopy(System.IO.DirectoryInfo sourceDir, System.IO.DirectoryInfo targetDir, DataTable fileToExclude)
        {
            string FullName = "";
            DataRow[] dr = null;
            string fileName = string.Empty;
            try
            {
                // Creates the top target folder if needed. Deeper targets come from
                // CreateSubdirectory, which also accepts folders that already exist.
                if (!Directory.Exists(targetDir.FullName))
                {
                    Directory.CreateDirectory(targetDir.FullName);
                    Common.objLogger.Write("Creating directory " + targetDir.FullName, false);
                }

                foreach (System.IO.FileInfo fi in sourceDir.GetFiles())
                {
                  
                    // fileName is used only in the log line below.
                    fileName = Path.Combine(targetDir.ToString(), fi.Name);

                    if (fileToExclude != null)
                    {
                        if (fileToExclude.Rows.Count > 0)
                        {
                            // Single quotes are doubled for the filter expression, so the name
                            // a'b.txt is matched as 'a''b.txt'. With a null or empty table, dr
                            // stays null and no file is excluded.
                            dr = fileToExclude.Select("FileName" +
                            "='" + fi.Name.Trim().Replace("'", "''") + "'");
                        }
                    }

                    // .cfg files are never copied, whatever the exclusion table holds. ToLower
                    // makes the test case-insensitive.
                    if (fi.Extension.ToLower() != ".cfg")
                    {
                        if (dr == null || dr.Length <= 0)
                        {
                            Common.objLogger.Write("Copying " + fileName, false);
                            // A source path that contains "MDBS" after its first character sends
                            // the file to dbLocation instead of the mirrored folder. The match is
                            // case-sensitive.
                            if (fi.FullName.IndexOf("MDBS") > 0)
                            {
                                FullName = Path.Combine(dbLocation, fi.Name);
                            }
                            else
                            {
                                FullName = Path.Combine(targetDir.ToString(), fi.Name);
                            }
                            System.Diagnostics.Debug.WriteLine(FullName);

                            // An existing target has its attributes cleared. It is then deleted
                            // unless it is absplus.mdb or updatelog.mdb, which stay in place.
                            if (System.IO.File.Exists(FullName))
                            {
                                File.SetAttributes(FullName, FileAttributes.Normal);

                                if (fi.Name.ToLower() != "absplus.mdb" && fi.Name.ToLower() != "updatelog.mdb")
                                {
                                    File.Delete(FullName);
                                }
                            }

                            // updatelog.mdb is copied only when no copy exists yet, and
                            // absplus.mdb is never copied, so existing databases keep their
                            // contents. Every other file was deleted above, so CopyTo without
                            // overwrite succeeds.
                            if (fi.Name.ToLower() == "updatelog.mdb")
                            {
                                if (!File.Exists(FullName))
                                {
                                    fi.CopyTo(FullName);
                                }
                            }
                            else if (fi.Name.ToLower() != "absplus.mdb")
                            {
                                fi.CopyTo(FullName);
                            }
                            Common.objLogger.Write(Environment.NewLine + "Source Directory " + sourceDir.FullName + "\\" + fi.Name
                            + Environment.NewLine + "Target Directory " + targetDir.ToString(), true);
                        }
                    }
                }
                // The same exclusion table is passed down, so names are matched at any depth by
                // file name alone, not by relative path.
                foreach (DirectoryInfo diSourceSubDir in sourceDir.GetDirectories())
                {
                    DirectoryInfo nextTargetSubDir =
                    targetDir.CreateSubdirectory(diSourceSubDir.Name);
                    XCopy(diSourceSubDir, nextTargetSubDir, fileToExclude);
                }
            }
            catch (IOException iox)
            {
                Common.objLogger.Write("Problem occurred in FileFolder.XCopy " + Environment.NewLine +
                 iox.Message, true);
                throw iox;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in FileFolder.XCopy " + Environment.NewLine +
                ex.Message, true);
                throw ex;
            }
        }
        
        /// <summary>
        /// Copy entire dir and its folders recursively
        /// </summary>
        /// <param name="source"></param>
        /// <param name="target"></param>
        /// <returns></returns>
        public bool CopyEntireDir(DirectoryInfo source, DirectoryInfo target)
        {
            try
            {
                // Unlike XCopy, every file is copied with overwrite true, with no exclusions and
                // no database handling. Progress goes to the console, not the logger.
                if (!Directory.Exists(target.FullName))
                {
                    Directory.CreateDirectory(target.FullName);
                }
                foreach (FileInfo fi in source.GetFiles())
                {
                    Console.WriteLine(@"Copying {0}\{1}", target.FullName, fi.Name);
                    fi.CopyTo(Path.Combine(target.ToString(), fi.Name), true);
                }
                foreach (DirectoryInfo diSourceSubDir in source.GetDirectories())
                {
                    DirectoryInfo nextTargetSubDir = target.CreateSubdirectory(diSourceSubDir.Name);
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
        /// Copy all files from a given directory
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
                string sfile;
                // Only files directly in sourceDir are listed; subfolders are not copied.
                string[] mfileInfo = GetFileinfoFromFolder(sourceDir, fileFilter);
        
                foreach (string fileInfo in mfileInfo)
                {
                    sfile = Path.GetFileName(fileInfo);
                    // Case-insensitive match against excludefile. The default "update.mdb" is also
                    // skipped by the fixed check below, so passing another name excludes both
                    // files.
                    if (string.Compare(sfile, excludefile, true) != 0)
                    {
                        // VSSVER2.SCC, UPDATE.MDB and any .zip file are always skipped. With
                        // overwrite false, an existing destination file makes File.Copy throw,
                        // which ends the loop after the earlier files were already copied.
                        if (sfile.ToUpper() != "VSSVER2.SCC" && sfile.ToUpper() != "UPDATE.MDB" && Path.GetExtension(fileInfo).ToUpper() != ".ZIP")
                        {
                            File.Copy(fileInfo, Path.Combine(destinationDir, sfile), overwrite);
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.CopyAllFilesFromFolder" + Environment.NewLine +
                 ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Move all files from a given folder to given new directory
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="destinationDir"></param>
        /// <param name="fileFilter"></param>
        /// <param name="overwrite"></param>
        /// <returns></returns>
        public bool MoveAllFilesFromFolder(string sourceDir, string destinationDir, string fileFilter,
            DataTable fileToExclude, bool overwrite = false)
        {
            string sfile, destFullpath;
            DataRow[] dr = new DataRow[0];
            try
            {
                // Only files directly in sourceDir are moved; subfolders and their files stay
                // where they are.
                string[] mfileInfo = GetFileinfoFromFolder(sourceDir, fileFilter);
        
                foreach (string fileInfo in mfileInfo)
                {

                    sfile = Path.GetFileName(fileInfo);
                    if (fileToExclude != null)
                    {
                        if (fileToExclude.Rows.Count > 0)
                        {
                            dr = fileToExclude.Select("FileName" +
                            "='" + sfile.Trim().Replace("'", "''") + "'");
                        }
                    }
                    // dr is only set when fileToExclude has rows. With a null or empty table
                    // every file is moved, as in XCopy. dr also carries over from
                    // one file to the next.
                    if (dr != null)
                    {
                        // An empty match means no FileName row named this file, so it is moved.
                        if (dr.Length <= 0)
                        {
                            destFullpath = Path.Combine(destinationDir, sfile);
                            // The existing destination is deleted first because File.Move will not
                            // overwrite. A .zip name is skipped in both steps, so a zip already at
                            // the destination is left untouched.
                            if (File.Exists(destFullpath) && sfile.IndexOf(".zip") == -1)
                            {
                                File.Delete(destFullpath);
                            }
                            // The test is case-sensitive, so a name with ".ZIP" is still moved.
                            if (sfile.IndexOf(".zip") == -1)
                            {
                                File.Move(fileInfo, destFullpath);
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
        /// Get list of files from a folder
        /// </summary>
        /// <param name="sourceDir"></param>
        /// <param name="fileExtension"></param>
        /// <returns></returns>
        public string[] GetFileinfoFromFolder(string sourceDir, string fileExtension = "*")
        {
            // With the default "*", every file directly in sourceDir is returned.
            try
            {
                // sourceDir itself is listed. A filter starting with "*" is used as it is; any
                // other is an extension, so "mdb" becomes "*.mdb".
                return Directory.GetFiles(sourceDir, fileExtension.StartsWith("*") ? fileExtension : "*." + fileExtension);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Error occurred in FileFolder.GetFileinfoFromFolder" + Environment.NewLine +
                ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Build a file name with a MM-dd-yyyy_HHmmss time stamp appended to the file name
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public string GetUniqueName(string fileName)
        {
            string lfileName = string.Empty;
            string lfileExt = string.Empty;
            string lfileNewName = string.Empty;
            string lfileTime = string.Empty;
            try
            {
                // Only the file's own name is kept and any folder part is dropped, so
                // C:\logs\run.txt becomes run_<stamp>.txt with no folder.
                lfileName = Path.GetFileNameWithoutExtension(fileName);
                lfileExt = Path.GetExtension(fileName);
                DateTime time = new DateTime();
                time = DateTime.Now;
                CultureInfo ci = CultureInfo.InvariantCulture;
                // InvariantCulture keeps the digits and dashes the same on every locale, and HH is
                // 24-hour, so 2 pm gives 14. The stamp resolves only to seconds, so two calls
                // within one second return the same name.
                lfileTime = time.ToString("MM-dd-yyyy_HHmmss", ci);
                lfileNewName = lfileName + "_" + lfileTime + lfileExt;
                return lfileNewName;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in GetUniqueName " + Environment.NewLine + ex.Message, true);
                throw ex;
            }

        }
    }
}
