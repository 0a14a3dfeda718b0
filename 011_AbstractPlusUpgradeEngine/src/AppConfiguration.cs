/*
 * Holds application settings in memory as plain read-write properties, with no validation,
 * conversion or storage of its own. A shared instance lives in Common.objAppConfig.
 */
using System;

namespace AbstractPlus.UpgradeEngine
{
    public class AppConfiguration
    {
        /// <summary>
        /// Each field backs the property of the same name. Until set, strings are null, the flag is
        /// false, the interval is zero and the date is DateTime.MinValue.
        /// </summary>
        private string updateSource, reportTempaltePath, dataBaseBackupPath, auditDatabasePath, hematopoieticDataBasePath, importPath, exportPath, helpFilePath, releaseMode;
        private DateTime lastUpdatedOn;
        private bool enableAutoApplicationUpdate;
        private int autoupdateCheckInterval;

        #region properties
        public string UpdateSource
        {
            get { return updateSource; }
            set { updateSource = value; }
        }

        /// <summary>
        /// LastUpdatedOn and LastUpdateChecked are separate values, and nothing here keeps them in
        /// step.
        /// </summary>
        public DateTime LastUpdatedOn
        {
            get { return lastUpdatedOn; }
            set { lastUpdatedOn = value; }
        }

        public bool EnableAutoApplicationUpdate
        {
            get { return enableAutoApplicationUpdate; }
            set { enableAutoApplicationUpdate = value; }
        }

        /// <summary>
        /// The interval is stored as given; no unit or range is enforced here.
        /// </summary>
        public int AutoupdateCheckInterval
        {
            get { return autoupdateCheckInterval; }
            set { autoupdateCheckInterval = value; }
        }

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



        #region AdditionalProperties

        /// <summary>
        /// LastUpdateChecked, LogFilePath, AutoupdateMethod and OfflineUpdatePackageLocation are
        /// auto-properties, so none of the fields declared above backs them.
        /// </summary>
        public DateTime LastUpdateChecked { get; set; }

        public string LogFilePath { get; set; }

        public string HelpFilePath
        {
            get { return helpFilePath; }
            set { helpFilePath = value; }
        }






        #endregion AdditionalProperties

        public string ReleaseMode
        {
            get { return releaseMode; }
            set { releaseMode = value; }
        }

        /// <summary>
        /// A bare int; no named values are defined for it here.
        /// </summary>
        public int AutoupdateMethod { get; set; }

        public string OfflineUpdatePackageLocation { get; set; }

        #endregion properties




    }
}
