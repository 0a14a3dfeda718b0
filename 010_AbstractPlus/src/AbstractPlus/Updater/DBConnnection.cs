/*
 * Builds Jet connections to password-protected .mdb files. GetConnectionOLEDB returns an OLE DB
 * connection that is not yet open, for the caller to open. OpenADOConnection returns an ADODB
 * connection that is already open in exclusive mode.
 */
using System;
using System.Linq;
using System.Text;
using System.Data.OleDb;
using ADODB;
using ADOX;
using System.Windows.Forms;

namespace AbstractPlus.Updater
{
   public class DBConnnection
    {
        #region Public Methods
        //new changes switching to a password protected db
        public OleDbConnection GetConnectionOLEDB(string fullDatabaseFileName)
        {
            OleDbConnection conn = new OleDbConnection();

            System.Text.StringBuilder strbuild = new System.Text.StringBuilder();

           
            try
            {
                strbuild.Append("Provider=Microsoft.Jet.OLEDB.4.0;");
                // The file name is trimmed, so spaces around a path do not reach the Data Source
                // value.
                strbuild.Append("Data Source=" + fullDatabaseFileName.Trim() + ";");
                strbuild.Append("Jet OLEDB:Database Password=" + Common.DBPassword + ";");
                conn.ConnectionString = strbuild.ToString();
                // The connection is returned unopened; callers such as AccessDatabase open it
                // themselves and dispose of it.
                return conn;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in AccessDatabase.OpenOleDbConnection" + Environment.NewLine + ex.Message, true);

                throw ex;
            }

        }
        public ADODB.Connection OpenADOConnection(string fullDatabaseName)
        {

            ADODB.Connection cn = new ADODB.Connection();
            string fileName = fullDatabaseName.Trim();
            bool opened = false;

           
            try
            {
                //Construct connection string for Source Technical Database
                string strConnection = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; Mode=Share Exclusive; OLE DB Services = -4;", fileName, Common.DBPassword);
                //Open Source Technical Database Connection
                cn.ConnectionString = strConnection;
                // Share Exclusive mode fails if another process has the file open, and while this
                // connection is open it keeps other processes out.
                cn.Open("", "", "", -1);
                opened = true;
                return cn;
            }
            catch (Exception ex)
            {
                throw (ex);
            }
            finally
            {

                // The opened flag makes the finally block close the connection only when Open
                // failed after partly opening. On success the caller owns the open connection and
                // must close it.
                if (!opened && cn.State != (int)ADODB.ObjectStateEnum.adStateClosed)
                    cn.Close();


            }
        }

        #endregion
    }
}
