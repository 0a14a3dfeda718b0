/*
 * Holds application settings in memory as plain get/set properties: the update source, method and
 * check interval, the last update times, folder paths for reports, backups, databases, imports,
 * exports, help and logs, and the release mode. No property validates or converts its value, and
 * the class reads and writes nothing itself.
 */
using System;

namespace AbstractPlus.Autoupdate
{
    public class AppConfiguration
    {
        /// <summary>
        /// Starts as null, so UpdateSource reads null until it is set.
        /// </summary>
        private string updateSource = null;
        /// <summary>
        /// An unset DateTime, here and in LastUpdateChecked, reads as DateTime.MinValue.
        /// </summary>
        private DateTime lastUpdatedOn;
        private bool enableAutoApplicationUpdate;
        /// <summary>
        /// No unit or range is enforced, so 0 and negative values are stored as given.
        /// </summary>
        private int autoupdateCheckInterval;
        private string reportTempaltePath;
        private string dataBaseBackupPath;
        private string auditDatabasePath;
        private string hematopoieticDataBasePath;
        private string importPath;
        private string exportPath;
        private string helpFilePath;
        private string releaseMode;

        public string UpdateSource
        {
            get { return updateSource; }
            set { updateSource = value; }
        }

        public DateTime LastUpdatedOn
        {
            set { lastUpdatedOn = value; }
            get { return lastUpdatedOn; }
        }

        public bool EnableAutoApplicationUpdate
        {
            get { return enableAutoApplicationUpdate; }
            set { enableAutoApplicationUpdate = value; }
        }

        public int AutoupdateCheckInterval
        {
            get { return autoupdateCheckInterval; }
            set { autoupdateCheckInterval = value; }
        }

        public DateTime LastUpdateChecked {get; set;}

        public string ReportTempaltePath
        {
            get { return reportTempaltePath; }
            set { reportTempaltePath = value; }
        }

        public string DataBaseBackupPath
        {
            get { return dataBaseBackupPath; }
            set { dataBaseBackupPath = value; }
        }

        public string AuditDatabasePath
        {
            get { return auditDatabasePath; }
            set { auditDatabasePath = value; }
        }

        public string HematopoieticDataBasePath
        {
            get { return hematopoieticDataBasePath; }
            set { hematopoieticDataBasePath = value; }
        }

        public string LogFilePath { get; set; }

        /// <summary>
        /// A plain int with no checking, so it reads 0 until it is set.
        /// </summary>
        public int AutoupdateMethod { get; set; }

        public string OfflineUpdatePackageLocation { get; set; }

        public string ImportPath
        {
            get { return importPath; }
            set { importPath = value; }
        }

        public string ExportPath
        {
            get { return exportPath; }
            set { exportPath = value; }
        }

        public string HelpFilePath
        {
            get { return helpFilePath; }
            set { helpFilePath = value; }
        }

        public string ReleaseMode
        {
            get { return releaseMode; }
            set { releaseMode = value; }
        }

    }
}
