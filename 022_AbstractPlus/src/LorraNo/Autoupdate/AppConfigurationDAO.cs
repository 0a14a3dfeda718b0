/*
 * Reads and writes the AppConfiguration table of a Jet database over a connection the caller
 * supplies. GetAppConfiguration returns all of its rows and closes the connection afterwards.
 * SaveAppConfiguration sets one column on every row and leaves the connection open.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Autoupdate;

namespace LorraNo.Autoupdate
{
    public class AppConfigurationDAO
    {
        public DataTable GetAppConfiguration(OleDbConnection conn)
        {
            OleDbDataAdapter adp = new OleDbDataAdapter();
            OleDbCommand cmd = new OleDbCommand();
            DataTable dt = new DataTable();
            
            try
            {
                // The connection is opened only if needed, but the finally block closes it either
                // way, so a caller must reopen it before using it again.
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                cmd.Connection = conn;
                cmd.CommandText = "SELECT * FROM AppConfiguration";
                adp.SelectCommand = cmd;
                adp.Fill(dt);

                return dt;
            }
            catch (Exception ex)
            {
                //Logging Section
                Common.objLogger.Write("Problem occurred  in AppConfigurationDAO.GetAppConfiguration" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
                cmd.Dispose();
                adp.Dispose();
                dt.Dispose();
            }
        } //GetAppConfiguration

        /// <summary>
        /// Save the App Configuration for the database type of Microsoft Access
        /// </summary>
        public bool SaveAppConfiguration(OleDbConnection objConn, string fieldName, string fieldValue, string fieldType)
        {
            DataTable dt = new DataTable();
            OleDbCommand cmd = new OleDbCommand();
            string SQL = string.Empty;

            dynamic result = null;

            try
            {
                // Only the exact lower-case values "string", "date", "number" and "boolean" build
                // a statement. Any other fieldType leaves SQL empty, so the execution below fails,
                // and the error is logged and rethrown.
                if (fieldType == "string")
                {
                    // The statement has no WHERE clause, so it updates every row. OLE DB binds the
                    // ? marker by position, so the parameter's name is not used.
                    SQL = "UPDATE AppConfiguration SET " + fieldName + " = ?";
                    cmd.Parameters.AddWithValue("@fieldValue", fieldValue);
                }
                if (fieldType == "date")
                {
                    SQL = "UPDATE AppConfiguration SET " + fieldName + " = ?";
                    cmd.Parameters.AddWithValue("@fieldValue", fieldValue);
                }
                if (fieldType == "number")
                {
                    // Number and boolean values go into the SQL text as given, so fieldValue must
                    // already be a valid Jet literal such as 5 or True.
                    SQL = "UPDATE AppConfiguration SET " + fieldName + " = " + fieldValue;
                }
                if (fieldType == "boolean")
                {
                    SQL = "UPDATE AppConfiguration SET " + fieldName + " = " + fieldValue;
                }

                if (objConn.State == ConnectionState.Closed)
                {
                    objConn.Open();
                }
                cmd.Connection = objConn;
                cmd.CommandText = SQL;
                result = cmd.ExecuteNonQuery();

                // Returns true only when exactly one row changed, which fits a single-row table.
                // Zero or several rows give false, although any update has already been applied.
                if (result == 1)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                //Logging Section
                Common.objLogger.Write("Problem occurred in UpdateAppConfiguration" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
        } //SaveAppConfiguration

    }
}
