/*
 * Creates the Temp and Logs folder trees under a given root and records their paths in
 * FileFolderPath for the rest of the program. Both methods return false without changes when the
 * root does not exist. Otherwise they create whatever folders are missing and return true.
 * _RootLogFolder reads MyConfig during static initialization, so MyConfig.Initialize must come
 * before this class is first used.
 */
using AbstractPlus.Logger;
using System;
using System.IO;

namespace AbstractPlus.Common
{
    public static class CriticalFolder
    {
        static string _WritableFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
        static string _WorkbenchDir = string.Empty;
        static string _UpdatePackageDir = string.Empty;
        static string _GenericUpdatePackageDir = string.Empty;
        static string _CustomUpdatePackageDir = string.Empty;
        static string _MyDoc = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
        static string _MyDocAbstractPlus = Path.Combine(_MyDoc, "AbstractPlus");
        /// <summary>
        /// An empty LogFilePath option leaves the root empty, so the three combined paths below
        /// become relative, such as Logs.
        /// </summary>
        static string _RootLogFolder = MyConfig.GetOption("LogFilePath");
        static string _MyDocRootLogFolder = Path.Combine(_RootLogFolder, "Logs");
        static string _MyDocSystemLogFolder = Path.Combine(_RootLogFolder, "System");
        static string _MyDocReviewableLogFolder = Path.Combine(_RootLogFolder, "Reviewable");
        public static bool CreateTempFolder(string rootPath)
        {
            try
            {
                if (Directory.Exists(rootPath))
                {
                    string _tempPath = Path.Combine(rootPath, "Temp");
                    if (!Directory.Exists(_tempPath))
                    {
                        Directory.CreateDirectory(_tempPath);
                    }
                    // Set only on success; when false is returned, the previous TempFolderPath
                    // stays in place.
                    FileFolderPath.TempFolderPath = _tempPath;
                    return true;
                }
                return false;
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Common\\CriticalFolder.CreateTempFolder ", exp.Message, true);
                throw exp;
            }
        }

        public static bool CreateLogFolder(string rootPath)
        {
            try
            {
                if (Directory.Exists(rootPath))
                {
                    string _LogPath = Path.Combine(rootPath, "Logs");
                    if (!Directory.Exists(_LogPath))
                    {
                        Directory.CreateDirectory(_LogPath);
                    }
                    // LogFolderPath and LogFilePath both point at the Logs folder, not at a
                    // subfolder. AbstractFile.GetXMLAbstractInfo writes its report into the System
                    // folder created below.
                    FileFolderPath.LogFolderPath = FileFolderPath.LogFilePath = _LogPath;

                    // Existing folders are left as they are, so repeated calls only fill in
                    // missing subfolders.
                    string _systemLogPath = Path.Combine(rootPath, "Logs", "System");
                    if (!Directory.Exists(_systemLogPath))
                    {
                        Directory.CreateDirectory(_systemLogPath);
                    }

                    string _importLogPath = Path.Combine(rootPath, "Logs", "Imports");
                    if (!Directory.Exists(_importLogPath))
                    {
                        Directory.CreateDirectory(_importLogPath);
                    }

                    string _reviewLogPath = Path.Combine(rootPath, "Logs", "Reviewable");
                    if (!Directory.Exists(_reviewLogPath))
                    {
                        Directory.CreateDirectory(_reviewLogPath);
                    }
                    return true;
                }
                return false;
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Common\\CriticalFolder.CreateTempFolder ", exp.Message, true);
                throw exp;
            }
        }
    }
}
