/*
 * Opens connections to a Jet database file, using the shared password from
 * Common.gDatabasePassword. OpenOleDbConnection returns an open ADO.NET connection.
 * OpenADOConnection returns an open COM ADO connection in exclusive share mode. In both cases the
 * caller owns the connection and must close it.
 */
using System;
using System.Linq;
using System.Text;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Windows.Forms;
using Autoupdate;

namespace LorraNo.Autoupdate
{
    public class DBConnnection
    {
        public OleDbConnection OpenOleDbConnection(string fullDatabaseFileName)
        {
            OleDbConnection conn = new OleDbConnection();
            StringBuilder svrConnStr = new StringBuilder();

            try
            {
                svrConnStr.Append("Provider=Microsoft.Jet.OLEDB.4.0;");
                // The path is trimmed, so surrounding spaces in fullDatabaseFileName never reach
                // the provider.
                svrConnStr.Append("Data Source=" + fullDatabaseFileName.Trim() + ";");
                svrConnStr.Append("Jet OLEDB:Database Password=" + Common.gDatabasePassword + ";");

                conn.ConnectionString = svrConnStr.ToString();
                conn.Open();
                return conn;
            }
            catch (Exception ex)
            {
                //Logging Section
                Common.objLogger.Write("Problem occurred  in AccessDatabase.OpenOleDbConnection" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        }

        public ADODB.Connection OpenADOConnection(string fullDatabaseName)
        {
            ADODB.Connection conn = new ADODB.Connection();
            string strDatabaseName = fullDatabaseName.Trim();

            try
            {
                // Share Exclusive stops any other connection from opening the file while this one
                // is held.
                string connectionString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; " + 
                    "Data Source={0}; " + 
                    "Jet OLEDB:Database Password={1}; " + 
                    "Mode=Share Exclusive; " +
                    "OLE DB Services = -4;",
                    strDatabaseName,
                    Common.gDatabasePassword);
                conn.ConnectionString = connectionString;

                conn.Open("", "", "", -1);

                return conn;
            }
            catch (Exception ex)
            {
                // On failure, a connection that did open is closed before the exception is
                // rethrown. Unlike OpenOleDbConnection, nothing is logged.
                if (conn.State != (int)ADODB.ObjectStateEnum.adStateClosed)
                {
                    conn.Close();
                }
                throw ex;
            }

        }

    }
}
