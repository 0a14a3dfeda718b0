/*
 * Reads every row of the HelpFile table through a caller-supplied OleDbConnection, opening it if
 * needed and logging and rethrowing any failure.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.OleDb;

namespace AbstractPlus.Autoupdate
{
    class HelpFileDAOcs
    {
        /// <summary>
        /// Gets the help file and location from the file 
        /// </summary>
        /// <param name="conn"></param>
        /// <returns></returns>
        public DataTable GetHelpFileConfiguration(OleDbConnection conn)
        {
            OleDbDataAdapter oleDBObj = new OleDbDataAdapter();
            OleDbCommand oleDBCommand = new OleDbCommand();
            DataTable dtbl = new DataTable();
            try
            {
                if (conn.State != ConnectionState.Open)
                    conn.Open();

                oleDBCommand.Connection = conn;
                oleDBCommand.CommandText = "SELECT * FROM HelpFile";
                oleDBObj.SelectCommand = oleDBCommand;
                oleDBObj.Fill(dtbl);

                return dtbl;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in HelpFileDAOcs.GetHelpFileConfiguration" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                // The connection is disposed whenever it is not closed, so the caller cannot reuse
                // it. The command, adapter and returned table are disposed too, and
                // DataTable.Dispose leaves the filled rows readable.
                if (conn.State != ConnectionState.Closed)
                    conn.Dispose();
                oleDBCommand.Dispose();
                oleDBObj.Dispose();
                dtbl.Dispose();
            }
        }
    }
}
