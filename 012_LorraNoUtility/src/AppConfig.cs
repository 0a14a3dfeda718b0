/*
 * Holds application settings as plain read/write properties with no validation or logic; each
 * getter returns exactly what was last set. Some properties keep an explicit private field and
 * others are auto-properties, but they behave the same. Until assigned, strings are null, the int
 * properties are 0, the bool is false and the DateTime properties are DateTime.MinValue, so
 * readers must treat those defaults as "not configured".
 */
using System;

namespace AbstractPlus.Utility
{
   public  class AppConfig
    {
       #region "private members"

       //Global  variables      

       private int autoupdateCheckInterval;
       private string reportTempaltePath;
       private string dataBaseBackupPath;
       private string auditDatabasePath;
       private string hematopoieticDataBasePath;
       private string importPath;
       private string exportPath;
       private string helpFilePath;
       private string updateSource;
       private DateTime lastUpdatedOn;
       private bool enableAutoApplicationUpdate;
       #endregion

       #region PUBLIC PROPERTIES

       public string UpdateSource
       {
           get { return updateSource; }
           set { updateSource = value; }
       }

       /// <summary>
       /// Kept apart from LastUpdatedOn: assigning one never changes the other.
       /// </summary>
       public DateTime LastUpdateChecked {get;set;}


       public string LogFilePath { get; set; }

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
       /// An integer with no range check, so any value is accepted and stored as is.
       /// </summary>
       public int AutoupdateMethod { get; set; }


       public string OfflineUpdatePackageLocation { get; set; }

       /// <summary>
       /// Stored unchanged; nothing here converts it to a time unit or rejects zero or negative
       /// values.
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

       /// <summary>
       /// Declared here rather than with the other fields, but it is used the same way as they are.
       /// </summary>
       private string releaseMode;
       public string ReleaseMode
       {
           get { return releaseMode; }
           set { releaseMode = value; }
       }

       #endregion

    }
}
