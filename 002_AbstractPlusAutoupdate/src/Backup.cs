/*
 * Makes backups of the application folder and of the databases in the configured DatabasePath. The
 * two interactive methods ask the user for a destination folder, build names from the current time
 * in MM-dd-yyyy_HHmmss form and write DotNetZip archives there. They return false when the dialog
 * is cancelled and report progress through the ref msg string. CopyDatabase hands a folder copy to
 * FileFolder. BackupIndividualDatabase zips one file with SharpZipLib into a time-stamped archive,
 * with no dialog. Errors are logged and rethrown.
 */
using Ionic.Zip;
using ICSharpCode.SharpZipLib.Zip;
using ZipOutputStream = ICSharpCode.SharpZipLib.Zip.ZipOutputStream;
using System.Windows.Forms;
using System.Globalization;
using System;
using System.IO;
using System.Collections.Generic;

namespace AbstractPlus.Autoupdate
{
    public class Backup
    {
        /// <summary>
        /// Shared helper that does the folder copy and the tree cleanup in
        /// backupEntireApplicationFolder.
        /// </summary>
        FileFolder ff = new FileFolder();

        public bool backupEntireApplicationFolder(string sourceFolder, ref string msg)
        {
            FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
            DateTime dateTime;
            dateTime = new DateTime();
            CultureInfo culture = CultureInfo.InvariantCulture;
            string selectedPath = string.Empty;
            string newAppFolder = string.Empty;
            string newDbFolder = string.Empty;

            try
            {
                dateTime = System.DateTime.Now;
                // The invariant culture keeps the stamp independent of the user's regional
                // settings. Both zip names share this one stamp, so the app and database archives
                // from one run pair up.
                string fncDateField = dateTime.ToString("MM-dd-yyyy_HHmmss", culture);
                string strdbFilenameWithoutExt = "MDBS_" + fncDateField + ".zip";
                string appFilenameWithoutExt = "AbstractPlus_" + fncDateField + ".zip";

                folderBrowserDialog.Description = "Choose a folder to keep backed up database";
                folderBrowserDialog.RootFolder = Environment.SpecialFolder.Personal;

                if (folderBrowserDialog.ShowDialog() == DialogResult.OK)
                {
                    selectedPath = folderBrowserDialog.SelectedPath;
                    // Staging subfolders App and DB are made inside the chosen folder. They are
                    // removed at the end on success, leaving only the zip files.
                    newAppFolder = Path.Combine(selectedPath, "App");
                    newDbFolder = Path.Combine(selectedPath, "DB");
                    if (Directory.Exists(newAppFolder) == false)
                    {
                        Directory.CreateDirectory(newAppFolder);
                    }
                    if (Directory.Exists(newDbFolder) == false)
                    {
                        Directory.CreateDirectory(newDbFolder);
                    }
                    DirectoryInfo srcDir = new DirectoryInfo(sourceFolder);
                    DirectoryInfo tarDir = new DirectoryInfo(newAppFolder);

                    // The whole source folder is copied into App first, and the zip is built from
                    // that copy.
                    if (ff.CopyEntireDir(srcDir, tarDir) == false)
                    {
                        throw new Exception("Could not copy application folder to make backup");
                    }

                    using (Ionic.Zip.ZipFile zip = new Ionic.Zip.ZipFile())
                    {
                        msg = "Backing up entire application folder and database";
                        zip.AddDirectory(newAppFolder, "");
                        zip.Save(Path.Combine(selectedPath, appFilenameWithoutExt));
                        // The staging folder is emptied inside the using block, after Save
                        // finishes writing the zip; the folder itself stays.
                        ff.DeleteTree(newAppFolder);
                    }
                    DirectoryInfo dbSrcDir = new DirectoryInfo(Common.objMyConfig.DatabasePath);
                    DirectoryInfo dbTargetDir = new DirectoryInfo(newDbFolder);
                    // Only files with the .mdb extension, matched ignoring case, are staged.
                    // CopyTo does not overwrite, so a DB folder that already holds a file of the
                    // same name makes this throw.
                    foreach (FileInfo fi in dbSrcDir.GetFiles())
                    {
                        if (string.Compare(fi.Extension, ".mdb", true) == 0)
                        {
                            fi.CopyTo(Path.Combine(dbTargetDir.FullName, fi.Name));
                        }

                    }
                    // When DatabasePath equals this fixed folder (compared ignoring case), the
                    // staged databases are not zipped and are only deleted below, so no MDBS
                    // archive is written.
                    if (string.Compare(Common.objMyConfig.DatabasePath, "C:\\RegPlus\\AbstractPlus\\MDBS", true) != 0)
                    {
                        msg = "Backing up databases";
                        using (Ionic.Zip.ZipFile zip = new Ionic.Zip.ZipFile())
                        {
                            zip.AddDirectory(newDbFolder, "");
                            zip.Save(Path.Combine(selectedPath, strdbFilenameWithoutExt));
                        }
                    }


                    // The app staging folder was emptied above; this removes the folder itself.
                    Directory.Delete(newAppFolder, true);
                    // These deletions run only on success. After a failure the staging folders
                    // stay in the chosen folder.
                    Directory.Delete(newDbFolder, true);

                    return true;
                }
                // False means the user cancelled the dialog and nothing was created.
                return false;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in DataBackup.CopyDatabase" + Environment.NewLine + ex.ToString(), true);
                throw ex;
            }
        }

        //This method is used to zip the database files and store it to the user specified location.
        public bool BackupDatabase(ref string msg)
        {
            string sSelectedPath = null;
            FolderBrowserDialog objfolderBrowserDialog = new FolderBrowserDialog();

            DateTime dtime;
            dtime = new DateTime();
            CultureInfo culture = CultureInfo.InvariantCulture;

            try
            {
                dtime = System.DateTime.Now;
                string sFncDateField = dtime.ToString("MM-dd-yyyy_HHmmss", culture);
                string spFilenameWithoutExtension = "MDBS_" + sFncDateField + ".zip";

                objfolderBrowserDialog.Description = "Choose a folder to keep Database backup set";
                objfolderBrowserDialog.RootFolder = Environment.SpecialFolder.Personal;

                if (objfolderBrowserDialog.ShowDialog() == DialogResult.OK)
                {
                    sSelectedPath = objfolderBrowserDialog.SelectedPath;
                    msg = "Backing up databases";
                    string dbFolder = Common.objMyConfig.DatabasePath;

                    using (Ionic.Zip.ZipFile zip = new Ionic.Zip.ZipFile())
                    {
                        // Every file in the top level of DatabasePath goes in, not only .mdb
                        // files. The empty archive path puts them all at the root of the zip.
                        string[] filenames = Directory.GetFiles(dbFolder);
                        zip.AddFiles(filenames, "");
                        zip.Save(Path.Combine(sSelectedPath, spFilenameWithoutExtension));
                    }
                    // On success msg ends up holding the full path of the written zip.
                    msg = "Databased backed-up into " + Path.Combine(sSelectedPath, spFilenameWithoutExtension);
                    return true;
                }
                return false;

            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in DataBackup.BackupDatabase " + Environment.NewLine + ex.Message, true);
                throw ex;
            }

        }

        //This method is used to copy the database files.
        public bool CopyDatabase(string DatabaseSourcePath, string DatabaseTargetPath)
        {
            // Returns the result of FileFolder.CopyAllFilesFromFolder unchanged. Failures are
            // logged with the full exception text and rethrown.
            FileFolder ff = new FileFolder();

            try
            {
                //Copy all database files 
                return ff.CopyAllFilesFromFolder(DatabaseSourcePath, DatabaseTargetPath, ".mdb", "none", true);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in DataBackup.CopyDatabase" + Environment.NewLine + ex.ToString(), true);
                throw ex;
            }

        }

        //This method is used to back up databases individually in datafix.
        public bool BackupIndividualDatabase(string DatabaseSourcePath, string DatabaseTargetPath, string DatabaseFileName)
        {
            DateTime dtime;
            dtime = new DateTime();
            CultureInfo culture = CultureInfo.InvariantCulture;

            dtime = System.DateTime.Now;
            string fncDateField = dtime.ToString("MM-dd-yyyy_HHmmss", culture);
            // For DatabaseFileName "Abstract.mdb" the archive is Abstract_<stamp>.zip in
            // DatabaseTargetPath, and a temporary copy named Abstract_<stamp>.mdb is made beside
            // it.
            string strdbFilenameWithoutExt = Path.GetFileNameWithoutExtension(DatabaseFileName) + "_" + fncDateField + ".zip";

            ZipOutputStream objZipOutputStream = null;
            string sDbFileName = string.Empty;
            string sNewDbFileName = string.Empty;
            ICSharpCode.SharpZipLib.Zip.ZipEntry objZipEntry = null;
            FileStream objFileStream = null;

            try
            {
                //Create backup in a zip file format
                objZipOutputStream = new ZipOutputStream(File.Create(Path.Combine(DatabaseTargetPath, strdbFilenameWithoutExt)));
                sDbFileName = Path.Combine(DatabaseSourcePath, DatabaseFileName);
                sNewDbFileName = Path.Combine(DatabaseTargetPath, Path.GetFileNameWithoutExtension(DatabaseFileName) + "_" + fncDateField + Path.GetExtension(DatabaseFileName));

                if (string.IsNullOrEmpty(Path.GetDirectoryName(sNewDbFileName)) == false)
                { 
                    // Any leftover copy with the same name is deleted first because File.Copy
                    // below does not overwrite. File.Delete does nothing if the file is absent.
                    File.Delete(sNewDbFileName);
                }
 
                // Level 5 is a middle setting on SharpZipLib's 0 to 9 compression scale.
                objZipOutputStream.SetLevel(5);

                // The entry takes the original file name, so unzipping gives Abstract.mdb rather
                // than the stamped copy name.
                objZipEntry = new ICSharpCode.SharpZipLib.Zip.ZipEntry(Path.GetFileName(sDbFileName));
                File.Copy(sDbFileName, sNewDbFileName);
                // The stamped copy, not the source file, is read, and it is held whole in one
                // array sized from its length.
                objFileStream = File.OpenRead(sNewDbFileName);
                byte[] buffer = new byte[objFileStream.Length];
                int offset = 0;
                // Read may return fewer bytes than asked for, so the loop runs until the buffer is
                // full. A return of 0 before then means the file ended early, and it throws.
                while (offset < buffer.Length)
                {
                    int bytesRead = objFileStream.Read(buffer, offset, buffer.Length - offset);
                    if (bytesRead == 0)
                    {
                        throw new EndOfStreamException();
                    }
                    offset += bytesRead;
                }
                objZipEntry.DateTime = DateTime.Now;
                objZipEntry.Size = objFileStream.Length;
                objZipOutputStream.PutNextEntry(objZipEntry);
                objZipOutputStream.Write(buffer, 0, buffer.Length);
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in DataBackup.BackupIndividualDatabase" + Environment.NewLine + ex.ToString(), true);
                // throw; rethrows with the original stack trace intact.
                throw;
            }
            finally
            {
                if (objFileStream != null)
                {
                    objFileStream.Close();
                }
                if (objZipOutputStream != null)
                {
                    // Finish writes the end of the archive before the underlying stream is closed.
                    objZipOutputStream.Finish();
                    objZipOutputStream.Close();
                }
                // The temporary copy is deleted after success or failure, so after a successful
                // run only the zip remains in the target folder.
                if (string.IsNullOrEmpty(sNewDbFileName) == false)
                {
                    File.Delete(sNewDbFileName);
                }
            }
        }


    }
}
