using ADODB;
using ADOX;
using System;
using System.Data.OleDb;
using System.Text;
using Connection = ADODB.Connection;

namespace AbstractPlus.UpgradeEngine
{
    /// <summary>
    /// Class to handle the access database connections
    /// </summary>
    public class DBConnnection
    {
        /// <summary>
        /// Opens the designated database with an OleDb connection
        /// </summary>
        /// <param name="fullDatabaseFileName"></param>
        /// <returns></returns>
        public OleDbConnection GetConnectionOLEDB(String fullDatabaseFileName)
        {
            OleDbConnection conn = new OleDbConnection();

            StringBuilder connString = new StringBuilder();
            try
            {

                connString.Append("Provider=Microsoft.Jet.OLEDB.4.0;");
                // A path containing ';' would split the connection string, since the value is not
                // quoted.
                connString.Append("Data Source=" + fullDatabaseFileName.Trim() + ";");
                connString.Append("Jet OLEDB:Database Password=" + Common.gDatabasePassword + ";");

                // The connection is returned unopened; callers open and close it themselves.
                conn.ConnectionString = connString.ToString();

                return conn;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in AccessDatabase.OpenOleDbConnection" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Opens the designated database with an ADODB connection
        /// </summary>
        /// <param name="fullDatabaseName"></param>
        /// <returns></returns>
        public Connection OpenADOConnection(string fullDatabaseName)
        {

          Connection conn = new ADODB.Connection();

            string fullPath = fullDatabaseName.Trim();
            try
            {
                // Share Exclusive locks the file against other users; OLE DB Services = -4 turns
                // off pooling so the lock is dropped on close.
                string connString = string.Format(@"Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; Mode=Share Exclusive; OLE DB Services = -4;", fullPath, Common.gDatabasePassword);

                conn.ConnectionString = connString;

                conn.Open();

                return conn;
            }
            catch (Exception ex)
            {
                // The connection is closed only on failure; on success the caller receives it open.
                if ((conn.State & (int)ObjectStateEnum.adStateOpen) != 0)
                {
                    conn.Close();
                }
                throw ex;
            }
        }
    }
}
