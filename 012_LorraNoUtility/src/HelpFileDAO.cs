/*
 * Reads every row of the HelpFile table into a DataTable over a connection passed in by the
 * caller, and logs any error through Common.objLogger before rethrowing it.
 */
using System;
using System.Data;
using System.Data.OleDb;

namespace AbstractPlus.Utility
{
    public class HelpFileDAO
    {
        public DataTable GetHelpFileConfiguration(OleDbConnection conn) 
        {
            OleDbDataAdapter da = new OleDbDataAdapter();
            OleDbCommand cmd = new OleDbCommand();
            DataTable dataTable = new DataTable();

            try
            {
                // The connection may arrive open or closed. It is opened only when needed, and the
                // finally block closes it however the method exits, so callers find it closed
                // afterwards.
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                cmd.Connection  = conn;
                cmd.CommandText = "SELECT * FROM HelpFile";
                da.SelectCommand= cmd;
                da.Fill(dataTable);

                return dataTable;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in HelpFileDAOcs.GetHelpFileConfiguration" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (conn.State != ConnectionState.Closed)
                {conn.Close();}
                cmd.Dispose();
                da.Dispose();
                dataTable.Dispose();
            }
        }      
    }
}
