/*
 * Reads whole tables for the auto-update code over a connection supplied by the caller: GetFTPInfo
 * returns every row of AutoupdateSource, and GetCurrentVersionInfo returns every row of
 * AutoupdateLog. Each method opens the connection if needed and closes it in finally, so the
 * connection is left closed after a call, including one that fails. Errors are logged through
 * Common.objLogger and rethrown.
 */
using System;
using System.Data;
using System.Data.OleDb;

namespace AbstractPlus.Autoupdate
{
    /// <summary>
    /// This class is used to access database to get FTP information
    /// </summary>
    internal class FTPInfoDAO : AccessDatabase 
    {
        public DataTable GetFTPInfo(OleDbConnection cn)
        {
            OleDbDataAdapter da = new OleDbDataAdapter();
            OleDbCommand cmd = new OleDbCommand();
            DataTable dttable = new DataTable();
            string cmdText = string.Empty;

            try
            {
                if (cn.State != ConnectionState.Open)
                {
                    cn.Open();
                }

                cmdText = "SELECT * FROM AutoupdateSource";

                cmd.Connection = cn;
                cmd.CommandText = cmdText;
                da.SelectCommand = cmd;
                // Fill takes the column layout from the query result, so an empty table still
                // comes back with its columns and no rows.
                da.Fill(dttable);

                return dttable;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in FTPInfoDAO.GetFTPInfo" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                cn.Close();
                da.Dispose();
            }
        }

        /// <summary>
        /// Follows the same steps as GetFTPInfo, but against the AutoupdateLog table.
        /// </summary>
        public DataTable GetCurrentVersionInfo(OleDbConnection cn)
        {
            OleDbDataAdapter da = new OleDbDataAdapter();
            OleDbCommand cmd = new OleDbCommand();
            DataTable dttable = new DataTable();
            string cmdText = string.Empty;

            try
            {
                if (cn.State != ConnectionState.Open)
                {
                    cn.Open();
                }

                cmdText = "SELECT * FROM AutoupdateLog";

                cmd.Connection = cn;
                cmd.CommandText = cmdText;
                da.SelectCommand = cmd;
                da.Fill(dttable);

                return dttable;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in FTPInfoDAO.GetFTPInfo" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                cn.Close();
                da.Dispose();
            }
        }
    }
}
