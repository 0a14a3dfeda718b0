/*
 * Builds timestamped zip archives with SharpZipLib. ZipFile packs one file into
 * "<name>_<yyyyMMddHHmmss>.zip", and ZipEntireFolder packs a folder's top-level files into
 * "LorraNo_Backup_<timestamp>.zip", both inside targetPath. Each method copies data through a
 * 4096-byte buffer into a ZipOutputStream, passes any failure to Common.objLogger.Write and then
 * rethrows it.
 */
using ICSharpCode.SharpZipLib.Zip;
using System;
using System.IO;

namespace LorraNo.Updater
{
    public class Zip
    {
        public static void ZipFile(string sourceFileFullName, string targetPath)
        {
            var sourceFileName = Path.GetFileName(sourceFileFullName);
            // The name is precise only to the second, so a second call within the same second
            // gives the same name, and File.Create overwrites the earlier archive.
            var date = DateTime.Now.ToString("yyyyMMddHHmmss");  //格式: yyyyMMddHHmmss

            // The extension is kept before .zip; for example, source C:\Data\app.db gives
            // targetPath\app.db_<timestamp>.zip.
            var zipFileFullName = $@"{targetPath}\{sourceFileName}_" + date + ".zip"; //zip file name.

            ZipEntry entry = null;
            ZipOutputStream stream = null;

            try
            {
                //--- Create source file to zip stream file ---//
                stream = new ZipOutputStream(File.Create(zipFileFullName));

                using (stream)
                {
                    stream.SetLevel(5); //. Set the Zip Level between 0 and 9 (None – Max).

                    // The entry uses only the file name, so no folder path is stored in the
                    // archive.
                    entry = new ZipEntry(Path.GetFileName(sourceFileFullName));
                    entry.DateTime = DateTime.Now;

                    stream.PutNextEntry(entry);

                    var buffer = new byte[4096]; //Create the buffer.

                    using (var fs = File.OpenRead(sourceFileFullName))
                    {
                        int sourceBytes;

                        do
                        {
                            sourceBytes = fs.Read(buffer, 0, buffer.Length);
                            // The final pass reads 0 bytes and writes 0, which ends the loop
                            // without changing the entry.
                            stream.Write(buffer, 0, sourceBytes);
                        }
                        while (sourceBytes > 0);
                    }
                }
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in ZipEntireFolder "
                    + Environment.NewLine + ex.Message);

                throw ex;
            }
            finally
            {
                // If File.Create throws, stream is never assigned and stays null, so both calls
                // are skipped.
                stream?.Finish();
                stream?.Close();
            }
        }

        public static void ZipEntireFolder(string sourcePath, string targetPath)
        {
            var date = DateTime.Now.ToString("yyyyMMddHHmmss");  //格式: yyyyMMddHHmmss

            var zipFileFullName = $@"{targetPath}\LorraNo_Backup_" + date + ".zip"; //zip file name.

            ZipEntry entry = null;

            ZipOutputStream stream = null;

            try
            {
                //--- Create zip file ---//
                stream = new ZipOutputStream(File.Create(zipFileFullName));

                using (stream)
                {
                    //文件
                    var files = Directory.GetFiles(sourcePath);

                    stream.SetLevel(9); //. Set the Zip Level between 0 and 9 (None – Max).

                    // Directory.GetFiles returns only top-level files, so subfolders and their
                    // contents are left out.
                    foreach (var file in files)
                    {
                        entry = new ZipEntry(Path.GetFileName(file));

                        entry.DateTime = DateTime.Now;

                        stream.PutNextEntry(entry);

                        // A new buffer is allocated for each file.
                        var buffer = new byte[4096]; //Create the buffer.

                        using (var fs = File.OpenRead(file))
                        {
                            int sourceBytes;

                            do
                            {
                                // Same copy loop as in ZipFile; the final zero-byte read ends it.
                                sourceBytes = fs.Read(buffer, 0, buffer.Length);
                                stream.Write(buffer, 0, sourceBytes);
                            }
                            while (sourceBytes > 0);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in ZipEntireFolder "
                    + Environment.NewLine + ex.Message);

                throw ex;
            }
            finally
            {
                stream?.Finish();
                stream?.Close();
            }
        }
    }
}
