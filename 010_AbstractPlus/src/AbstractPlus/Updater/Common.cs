/*
 * Holds shared state for the updater: a logger, configuration objects and the database password
 * that every connection string in these classes includes, all created when the class is first
 * used.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;

namespace AbstractPlus.Updater
{
    public static class Common
    {
        #region "Private members"
        internal static string defaultDBPath;

        #endregion
        #region PUBLIC METHODS
        /// <summary>
        /// Method opens the folder that holds the log files
        /// </summary>
        public static void ViewLogs()
        {
            // Logs is resolved against the current working directory, which can differ from
            // applicationPath. Process.Start opens the folder in the shell.
            string logFolder = Path.Combine(Environment.CurrentDirectory, "Logs");

            try
            {
                Process.Start(logFolder);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in ViewLogs " + Environment.NewLine + ex.Message, true);
                // Failures are logged and shown to the user, not rethrown.
                MessageBox.Show(ex.Message);
            }
        }

        #endregion

        #region "Child Class Instance Creators"
        internal static string applicationPath = AppDomain.CurrentDomain.BaseDirectory;
        internal static AppConfiguration objAppConfig = new AppConfiguration();
        internal static Configuration objConfig = new Configuration();
        internal static MyConfig objMyConfig = new MyConfig();
        internal static Logger objLogger=new Logger();
        internal static string DBPassword = "<DB_PASSWORD>";
        #endregion
    }
}
