/*
 * Caches application settings in static properties loaded from two Access databases, and writes
 * single settings back. LoadAppConfig reads the first row of CUSTOMIZATIONINFO from Custom.mdb to
 * set IsGenericVersion. It reads the first row of AppConfiguration from Absplus.mdb for the other
 * properties. SaveAppConfiguration updates one column of that table and does not refresh the
 * cached properties. Connections come from DBConnection, which reads its paths from MyConfig when
 * an instance is built, so MyConfig.Initialize must have run before this class is first used.
 */
using AbstractPlus.Logger;
using System;
using System.Data;
using System.Data.OleDb;

namespace AbstractPlus.Common
{
    public static class AppConfiguration
    {
        /// <summary>
        /// IsGenericVersion comes from CUSTOMIZATIONINFO. The other properties down to
        /// OfflineUpdatePackageLocation are copied by LoadAppConfig from the AppConfiguration
        /// column of the same name, and they keep their type defaults until it runs.
        /// </summary>
        public static bool IsGenericVersion { get; set; }
        public static DateTime LastUpdatedOn { get; set; }
        public static bool EnableAutoApplicationUpdate { get; set; }
        public static int AutoupdateCheckInterval { get; set; }
        public static string ExportPath { get; set; }
        public static string ImportPath { get; set; }
        public static string AuditDatabasePath { get; set; }
        public static string ReportTempaltePath { get; set; }
        public static string DataBaseBackupPath { get; set; }
        public static string HematopoieticDataBasePath { get; set; }
        public static string HelpFilePath { get; set; }
        public static string LogFilePath { get; set; }
        public static string ReleaseMode { get; set; }
        public static DateTime LastUpdateChecked { get; set; }
        public static int AutoupdateMethod { get; set; }
        public static string OfflineUpdatePackageLocation { get; set; }

        /// <summary>
        /// Folder of the Access databases (MyConfig's AccessDatabasePath), as the database
        /// utility sets and reads it.
        /// </summary>
        public static string DatabasePath { get; set; }

        /// <summary>
        /// Auto save interval
        /// </summary>
        public static int AutoSaveInterval { get; set; }

        /// <summary>
        /// Whether site wanted to enable the CS for 2016 rules
        /// </summary>
        public static bool EnableCSFor2016 { get; set; }

        /// <summary>
        /// To check whether optimized database folder is enabled
        /// </summary>
        public static bool IsOptDatabaseFolder { get; set; }

        /// <summary>
        /// Used by SaveAppConfiguration. It is created during type initialization, so it captures
        /// AccessDatabasePath as it stands then, and later option changes do not reach it.
        /// </summary>
        static DBConnection dbConnection = new DBConnection();

        /// <summary>
        /// A missing column, or an empty table (Rows[0] on no rows), throws; the exception is
        /// logged and rethrown. Properties assigned before the failing line keep their new values.
        /// </summary>
        public static void LoadAppConfig()
        {
            DBConnection _db = new DBConnection();
            OleDbDataAdapter _dbAdapter = new OleDbDataAdapter();
            OleDbCommand _dbCommand = new OleDbCommand();
            DataTable tCustomizationInfo = new DataTable();
            DataTable tAppConfig = new DataTable();

            try
            {
                // Each read of _db.Custom returns a new connection, so the command gets its own
                // instance; Fill opens a closed connection itself and closes it again after
                // filling.
                if (_db.Custom.State != ConnectionState.Open)
                    _db.Custom.Open();
                _dbCommand.Connection = _db.Custom;
                _dbCommand.CommandText = "SELECT * FROM CUSTOMIZATIONINFO";
                _dbAdapter.SelectCommand = _dbCommand;
                _dbAdapter.Fill(tCustomizationInfo);

                // Only the exact, case-sensitive value Generic sets IsGenericVersion; any other
                // value, including an empty cell, clears it.
                if (tCustomizationInfo.Rows[0]["PackageGroup"].ToString() == "Generic")
                {
                    IsGenericVersion = true;
                }
                else
                {
                    IsGenericVersion = false;
                }

                if (_db.AbsPlus.State != ConnectionState.Open)
                    _db.AbsPlus.Open();
                _dbCommand.Connection = _db.AbsPlus;
                _dbCommand.CommandText = "SELECT * FROM AppConfiguration";
                _dbAdapter.SelectCommand = _dbCommand;
                _dbAdapter.Fill(tAppConfig);

                // When the parse fails, DateTime.TryParse writes DateTime.MinValue to the out
                // value, so the DateTime.Now start value never survives. The same holds for
                // LastUpdateChecked.
                DateTime _LastUpdatedOn = DateTime.Now;
                DateTime.TryParse(tAppConfig.Rows[0]["LastUpdatedOn"].ToString(), out _LastUpdatedOn);
                AppConfiguration.LastUpdatedOn = _LastUpdatedOn;
                bool _EnableAutoApplicationUpdate;
                // bool.TryParse accepts only True or False in any case; a null cell becomes an
                // empty string and yields false. The int settings fall back to 0 the same way.
                bool.TryParse(tAppConfig.Rows[0]["EnableAutoApplicationUpdate"].ToString(), out _EnableAutoApplicationUpdate);
                AppConfiguration.EnableAutoApplicationUpdate = _EnableAutoApplicationUpdate;
                int _AutoupdateCheckInterval = 0;
                int.TryParse(tAppConfig.Rows[0]["AutoupdateCheckInterval"].ToString(), out _AutoupdateCheckInterval);
                AppConfiguration.AutoupdateCheckInterval = _AutoupdateCheckInterval;
                // String settings take the cell text as it is; a null cell becomes an empty
                // string.
                AppConfiguration.ExportPath = tAppConfig.Rows[0]["ExportPath"].ToString();
                AppConfiguration.ImportPath = tAppConfig.Rows[0]["ImportPath"].ToString();
                AppConfiguration.AuditDatabasePath = tAppConfig.Rows[0]["AuditDatabasePath"].ToString();
                AppConfiguration.ReportTempaltePath = tAppConfig.Rows[0]["ReportTempaltePath"].ToString();
                AppConfiguration.DataBaseBackupPath = tAppConfig.Rows[0]["DataBaseBackupPath"].ToString();
                AppConfiguration.HematopoieticDataBasePath = tAppConfig.Rows[0]["HematopoieticDataBasePath"].ToString();
                AppConfiguration.HelpFilePath = tAppConfig.Rows[0]["HelpFilePath"].ToString();
                AppConfiguration.LogFilePath = tAppConfig.Rows[0]["LogFilePath"].ToString();
                AppConfiguration.ReleaseMode = tAppConfig.Rows[0]["ReleaseMode"].ToString();
                DateTime _LastUpdateChecked;
                DateTime.TryParse(tAppConfig.Rows[0]["LastUpdateChecked"].ToString(), out _LastUpdateChecked);
                AppConfiguration.LastUpdateChecked = _LastUpdateChecked;
                int _AutoupdateMethod;
                int.TryParse(tAppConfig.Rows[0]["AutoupdateMethod"].ToString(), out _AutoupdateMethod);
                AppConfiguration.AutoupdateMethod = _AutoupdateMethod;
                AppConfiguration.OfflineUpdatePackageLocation = tAppConfig.Rows[0]["OfflineUpdatePackageLocation"].ToString();
                int _AutoSaveInterval;
                int.TryParse(tAppConfig.Rows[0]["AutoSaveInterval"].ToString(), out _AutoSaveInterval);
                AppConfiguration.AutoSaveInterval = _AutoSaveInterval;

                bool _EnableCSFor2016;
                bool.TryParse(tAppConfig.Rows[0]["EnableCSFor2016"].ToString(), out _EnableCSFor2016);
                AppConfiguration.EnableCSFor2016 = _EnableCSFor2016;

                bool _IsOptDatabaseFolder;
                bool.TryParse(tAppConfig.Rows[0]["IsOptDatabaseFolder"].ToString(), out _IsOptDatabaseFolder);
                AppConfiguration.IsOptDatabaseFolder = _IsOptDatabaseFolder;
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Common\\AppConfig.GetAppConfig ", exp.Message, true);
                throw exp;
            }
            finally
            {
                if (_db.Custom.State != ConnectionState.Closed)
                    _db.Custom.Close();
                if (_db.AbsPlus.State != ConnectionState.Closed)
                    _db.AbsPlus.Close();
                _dbCommand.Dispose();
                _dbAdapter.Dispose();
                tCustomizationInfo.Dispose();
                tAppConfig.Dispose();
            }
        }

        /// <summary>
        /// Writes fieldValue into column fieldName of every row of AppConfiguration. It returns
        /// true only when exactly one row changed, so an empty table or one with several rows gives
        /// false. The four recognised fieldType values build the same statement. Any other value
        /// leaves the command text empty, which makes ExecuteNonQuery throw, and that exception is
        /// logged and rethrown.
        /// </summary>
        public static bool SaveAppConfiguration(string fieldName, string fieldValue, string fieldType)
        {
            DataTable tAppConfig = new DataTable();
            OleDbCommand _dbCommand = new OleDbCommand();
            OleDbConnection _connection = null;
            string _sqlText = string.Empty;
            try
            {
                if (fieldType == "string")
                {
                    // fieldName goes into the SQL text as it is and must name a column of
                    // AppConfiguration, while the value goes through the single positional ?
                    // parameter.
                    _sqlText = "UPDATE AppConfiguration SET " + fieldName + " = ?";
                }
                if (fieldType == "date")
                {
                    _sqlText = "UPDATE AppConfiguration SET " + fieldName + " = ?";
                }
                if (fieldType == "number")
                {
                    _sqlText = "UPDATE AppConfiguration SET " + fieldName + " = ?";
                }
                if (fieldType == "boolean")
                {
                    _sqlText = "UPDATE AppConfiguration SET " + fieldName + " = ?";
                }

                // Read once, because every read of AbsPlus returns a new connection; this same
                // instance is opened here and closed in finally.
                _connection = dbConnection.AbsPlus;
                if (_connection.State != ConnectionState.Open)
                    _connection.Open();
                _dbCommand.Connection = _connection;
                _dbCommand.CommandText = _sqlText;
                // The value is always bound as a string, or as DBNull when fieldValue is null.
                _dbCommand.Parameters.AddWithValue("?", (object)fieldValue ?? DBNull.Value);
                int _result = _dbCommand.ExecuteNonQuery();
                if (_result == 1)
                    return true;
                return false;
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Common\\AppConfig.SaveAppConfiguration ", exp.Message, true);
                throw exp;
            }
            finally
            {
                if (_connection != null && _connection.State != ConnectionState.Closed)
                    _connection.Close();
            }
        }
    }
}
