/*
 * Holds three runtime settings as unchecked get/set properties: a debug flag, a database folder
 * path and a SQL Server connection string. FileFolder.XMove reads DatabasePath as the destination
 * for moved .mdb files.
 */
namespace AbstractPlus.Autoupdate
{
    public class MyConfig
    {
        #region Internal Properties
        private bool _IsDebugMode;
        private string _DatabasePath;
        private string _SQLServerConnString;

        #endregion

        #region External Properties
        public bool IsDebugMode
        {
            get { return _IsDebugMode; }
            set { _IsDebugMode = value; }
        }

        public string DatabasePath
        {
            get { return _DatabasePath; }
            set { _DatabasePath = value; }
        }

        public string SQLServerConnString
        {
            get { return _SQLServerConnString; }
            set { _SQLServerConnString = value; }
        }

        #endregion
    }
}
