/*
 * Builds Jet 4.0 OLE DB connection strings for a password-protected Access file, reading the
 * password from Common.gDatabasePassword. GetConnectionOLEDB returns an unopened OleDbConnection,
 * and OpenOleDbConnection opens that same object. OpenADOConnection opens a separate ADODB
 * connection in exclusive share mode.
 */
using System;
using System.Linq;
using System.Text;
using System.Data.OleDb;

namespace AbstractPlus.Autoupdate
{
    public class DBConnnection
    {
        /// <summary>
        /// Create OLEDB
        /// </summary>
        /// <param name="fullDatabaseFileName"></param>
        /// <returns></returns>
        public OleDbConnection GetConnectionOLEDB(string fullDatabaseFileName)
        {
            OleDbConnection conn = new OleDbConnection();

            StringBuilder str = new StringBuilder();
            try
            {
                str.Append("Provider=Microsoft.Jet.OLEDB.4.0;");
                // The path is trimmed, so leading or trailing spaces from a config value do not
                // reach the Data Source.
                str.Append("Data Source=" + fullDatabaseFileName.Trim() + ";");
                str.Append("Jet OLEDB:Database Password=" + Common.gDatabasePassword + ";");
                conn.ConnectionString = str.ToString();

                // Returned closed; the caller owns it and must open and dispose it.
                return conn;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in AccessDatabase.OpenOleDbConnection" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        public OleDbConnection OpenOleDbConnection(string fullDatabaseFileName)
        {
            OleDbConnection conn = GetConnectionOLEDB(fullDatabaseFileName);
            // An open failure propagates to the caller unlogged, unlike the string-building step.
            conn.Open();
            return conn;
        }

        /// <summary>
        /// Open ADO Connection
        /// </summary>
        /// <param name="fullDatabaseName"></param>
        /// <returns></returns>
        public ADODB.Connection OpenADOConnection(string fullDatabaseName)
        {
            ADODB.Connection conn = new ADODB.Connection();
            string databaseName = fullDatabaseName.Trim();
            try
            {
                // Mode=Share Exclusive asks Jet to deny other openers, so this open fails while
                // any other connection holds the file.
                string connString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; Mode=Share Exclusive; OLE DB Services = -4;", 
                    databaseName, Common.gDatabasePassword);
                conn.ConnectionString = connString;
                conn.Open();
                return conn;
            }
            catch(Exception ex)
            {
                // Only an open connection is closed before rethrowing; a failed Open leaves
                // nothing to release.
                if (conn.State == (int)ADODB.ObjectStateEnum.adStateOpen)
                {
                    conn.Close();
                }
                throw ex;
            }
        }
    }
}
