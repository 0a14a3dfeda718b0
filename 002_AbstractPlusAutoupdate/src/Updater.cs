/*
 * Provides OLE DB helpers for running SQL statements stored in a database. GetSQLCommand reads the
 * SQLSyntax table in Sequence order, and ExecuteSQL runs one statement, optionally inside a
 * caller's transaction. Both open the connection only when it is closed and close it only if they
 * opened it. A caller that opens a connection and starts a transaction can therefore run several
 * statements on it before committing.
 */
using System;
using System.IO.Compression;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data;
using Ionic.Zip;
namespace AbstractPlus.Autoupdate
{
    public class Updater
    {
        public OleDbConnection m_con = new OleDbConnection();
        public OleDbTransaction m_oTran;


        public  DataTable GetSQLCommand(OleDbConnection conn  )
        {

            OleDbDataAdapter objda = new OleDbDataAdapter();
            OleDbCommand objcomm = new OleDbCommand();
            DataTable dt = new DataTable();
            bool opened = false;
            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                    opened = true;
                }
                objcomm.Connection = conn;
                // Sorting by Sequence returns the statements in the order they are meant to run.
                objcomm.CommandText = "SELECT * FROM SQLSyntax Order By Sequence";
                objda.SelectCommand = objcomm;
                objda.Fill(dt);
                return dt;
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred  in Autoupdate.GetSQLCommand" + Environment.NewLine + exp.Message, true);
                throw exp;
            }
            finally
            {
                // A connection the caller had already opened is left open.
                if (opened && conn.State  == ConnectionState.Open)
                {
                    conn.Close();
                }
                objcomm.Dispose();
                objda.Dispose();
                dt.Dispose();
            }
        }
       
        public bool ExecuteSQL(string sqlString, OleDbConnection dbConn , OleDbTransaction  transaction = null)
        {
            OleDbCommand comm = new OleDbCommand();
            DataTable dtSQL = new DataTable();
            bool opened = false;

            try
            {
                // An empty statement returns false without opening the connection.
                if (sqlString.Length > 0)
                {
                    
               
                    if (dbConn.State != ConnectionState.Open)
                    {
                        dbConn.Open();
                        opened = true;
                    }
                    comm.Connection = dbConn;
                    comm.CommandText = sqlString;

                    // OLE DB refuses to run a command on a connection with a pending transaction
                    // unless the command carries that transaction, so callers inside a transaction
                    // must pass it.
                    if (transaction  != null)
                    {
                        comm.Transaction = transaction;
                    }
                    
                    
                    // ExecuteNonQuery returns the affected row count only for INSERT, UPDATE and
                    // DELETE, and -1 for other statements. So a CREATE or ALTER that ran returns
                    // false, while an UPDATE touching zero rows returns true.
                    if (comm.ExecuteNonQuery() == -1)
                    {
                        return false;
                    }
                    else
                    {
                        return true;
                    }


                    

                 
                }
                else
                {
                    return false;
                }
            }
            catch (Exception exp)
            {

                // On failure the caller's transaction is rolled back here, so the caller must not
                // commit it after catching the rethrown exception.
                if (comm.Transaction != null)
                {
                    comm.Transaction.Rollback();
                }
                Common.objLogger.Write("Problem occurred  in ExecuteSQL " + Environment.NewLine + exp.Message, true);
                throw exp;
            }
            finally
            {
                // The connection is closed only if this call opened it.
                if (opened && dbConn.State == ConnectionState.Open)
                {
                    dbConn.Close();
                }
                comm.Dispose();
            }
        }

    }
}
