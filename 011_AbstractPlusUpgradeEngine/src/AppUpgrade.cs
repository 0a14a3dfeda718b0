using System;
using System.Data;
using System.Data.OleDb;
using System.IO;

namespace AbstractPlus.UpgradeEngine
{
    /// <summary>
    /// 
    /// Class for processing upgrade tasks against the application databases
    /// </summary>
    public class AppUpgrade
    {
        /// <summary>
        /// Method to process the custom upgrade package task direcly on the core database
        /// without using the target tables
        /// </summary>
        public void UpdateUsingSQL()
        {
            AppUpdater objAppUpdator = new AppUpdater();
            OleDbConnection conn = new OleDbConnection();
            OleDbConnection dataConn = new OleDbConnection();
            DBConnnection dBConnnection = new DBConnnection();
            DataTable dtTasks = new DataTable();

            string sqlCommand = string.Empty;
            string databaseName = string.Empty;
            try
            {
                // The task list is read from Updator.mdb in the configured database folder.
                conn = dBConnnection.GetConnectionOLEDB(Path.Combine(Common.objMyConfig.DatabasePath, "Updator.mdb"));

                dtTasks = objAppUpdator.GetUpdateTaskList(conn);

                foreach (DataRow dr in dtTasks.Rows)
                {
                    sqlCommand = dr["SQL"].ToString();
                    databaseName = dr["DatabaseName"].ToString();
                    // A connection is built for each task's database but the SQL text is never
                    // run, so each pass only replaces dataConn.
                    dataConn = dBConnnection.GetConnectionOLEDB(Path.Combine(Common.objMyConfig.DatabasePath, databaseName.Trim() + ".mdb"));
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
    }
}
