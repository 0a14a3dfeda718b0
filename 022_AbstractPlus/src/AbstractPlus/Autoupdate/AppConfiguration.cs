using System;
using System.Linq;

namespace AbstractPlus.Autoupdate
{
    public class AppConfiguration
    {
        #region "field variables"
        private string updateSource;
        private DateTime lastUpdatedOn;
        private bool enableAutoApplicationUpdate;
        private int autoupdateCheckInterval;
        private string reportTempaltePath;
        private string dataBaseBackupPath;
        private string auditDatabasePath;
        private string hematopoieticDataBasePath;
        private string importPath;
        private string exportPath;
        private string helpFilePath;
        private string releaseMode;

        #endregion

        #region "Property Variables"
        /// <summary>
        /// The address from where we check the update, it could be path on local drive, URL on server or another difference source
        /// </summary>
        public string UpdateSource
        {
            get { return updateSource; }
            set { updateSource = value; }
        }

        /// <summary>
        /// When last time we updated , this is to help the auto update
        /// </summary>
        public DateTime LastUpdatedOn
        {
            get { return lastUpdatedOn; }
            set { lastUpdatedOn = value; }
        }

        /// <summary>
        /// Auto update, if user select true then user will not be prompted if there is available update or not, if update is available application will automatically update the system
        /// </summary>
        public bool EnableAutoApplicationUpdate
        {
            get { return enableAutoApplicationUpdate; }
            set { enableAutoApplicationUpdate = value; }
        }

        /// <summary>
        /// If auto update is true, it means application will automatically update the package based on a interval.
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

        /// <summary>
        /// The time (date) of last autoupdate.
        /// </summary>
        public DateTime LastUpdateChecked { get; set; }

        /// <summary>
        /// Path for the application log file.
        /// </summary>
        public string LogFilePath { get; set; }
        
        /// <summary>
        /// Autoupdate method
        /// </summary>
        public int AutoupdateMethod { get; set; }
                
        /// <summary>
        /// Offline update pacakage location
        /// </summary>
        public string OfflineUpdatePackageLocation { get; set; }

   
        #endregion

    }
}
