/*
 * Reads the AutoupdateSource and AutoupdateLog tables of an Access database into DataTables, with
 * each method taking a connection from the caller. Both methods open the connection when needed,
 * fill an adapter with SELECT *, and log and rethrow any failure. Afterwards they dispose the
 * connection if it is still open, so the caller cannot reuse it for a later call.
 */
using System;
using System.Data.OleDb;
using System.Data;
using System.Windows.Forms;

namespace AbstractPlus.Autoupdate
{
    class FTPInfoDAO : AccessDatabase
    {
        public DataTable GetFTPInfo(OleDbConnection conn)
        {
            OleDbDataAdapter oleDBObj = new OleDbDataAdapter();
            OleDbCommand oleDBCommand = new OleDbCommand();
            DataTable dtbl = new DataTable();
            string cmdText = string.Empty;

            try
            {
                if (conn.State != ConnectionState.Open)
                    conn.Open();

                cmdText = "SELECT * FROM AutoupdateSource";

                oleDBCommand.Connection = conn;
                oleDBCommand.CommandText = cmdText;
                oleDBObj.SelectCommand = oleDBCommand;
                // Fill adds the columns and rows as the table defines them, so callers read fields
                // by the database column names.
                oleDBObj.Fill(dtbl);

                return dtbl;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in FTPInfoDAO.GetFTPInfo" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                // Disposing rather than closing also releases the connection object. A failure
                // while opening leaves it closed and not disposed.
                if (conn.State == ConnectionState.Open)
                    conn.Dispose();
                oleDBObj.Dispose();
            }
        }

        public DataTable GetCurrentVersionInfo(OleDbConnection conn)
        {
            OleDbDataAdapter oleDBObj = new OleDbDataAdapter();
            OleDbCommand oleDBCommand = new OleDbCommand();
            DataTable dtbl = new DataTable();
            string cmdText = string.Empty;

            try
            {
                if (conn.State != ConnectionState.Open)
                    conn.Open();

                // Returns every log row with no ordering or filter, leaving the choice of current
                // version to the caller.
                cmdText = "SELECT * FROM AutoupdateLog";

                oleDBCommand.Connection = conn;
                oleDBCommand.CommandText = cmdText;
                oleDBObj.SelectCommand = oleDBCommand;
                oleDBObj.Fill(dtbl);

                return dtbl;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in FTPInfoDAO.GetFTPInfo" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (conn.State == ConnectionState.Open)
                    conn.Dispose();
                oleDBObj.Dispose();
            }
        }
    }
}
