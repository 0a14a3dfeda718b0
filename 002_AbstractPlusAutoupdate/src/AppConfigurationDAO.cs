using System;
using System.Data.OleDb;
using System.Data;

namespace AbstractPlus.Autoupdate
{
    public class AppConfigurationDAO
    {
        //This method is used to get NAACCR parameters info and returns it in a data table.
        public DataTable GetNAACCRParametersInfo(OleDbConnection conn)
        {
            OleDbDataAdapter adapter = new OleDbDataAdapter();
            OleDbCommand comm = new OleDbCommand();
            DataTable dtbl = new DataTable();

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                comm.Connection = conn;
                // Returns at most one row, the one with the highest INAACCRVersion.
                comm.CommandText = "SELECT TOP 1 * FROM NAACCRParameters ORDER BY INAACCRVersion DESC";
                adapter.SelectCommand = comm;
                adapter.Fill(dtbl);
                return dtbl;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred  in AppConfigurationDAO.GetNAACCRParametersInfo" + Environment.NewLine + e.Message, true);
                throw e;
            }
            finally
            {
                // The caller's connection is disposed after the read, so a new one is needed for
                // each call.
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }
                comm.Dispose();
                adapter.Dispose();
                // The returned table is disposed in finally; it stays usable because Dispose does
                // not clear its rows.
                dtbl.Dispose();
            }
        }

        //This method is used to get Application configuration information and returns it in a data table.
        public DataTable GetAppConfiguration(OleDbConnection conn)
        {
            OleDbDataAdapter adapter = new OleDbDataAdapter();
            OleDbCommand comm = new OleDbCommand();
            DataTable dtbl = new DataTable();

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                comm.Connection = conn;
                comm.CommandText = "SELECT * FROM AppConfiguration";
                adapter.SelectCommand = comm;
                adapter.Fill(dtbl);
                return dtbl;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred  in AppConfigurationDAO.GetAppConfiguration" + Environment.NewLine + e.Message, true);
                throw e;
            }
            finally
            {
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }
                comm.Dispose();
                adapter.Dispose();
                dtbl.Dispose();
            }
        }

        //This method is used to save Application configuration information of a particular field
        public bool SaveAppConfiguration(OleDbConnection objConn, string fieldName, string fieldValue, string fieldType)
        {
            DataTable dtbl = new DataTable();
            OleDbCommand comm = new OleDbCommand();
            string sSQLText = string.Empty;

            try
            {

                //If the type of the field is a text then the value is passed as a parameter.
                if (fieldType == "string")
                {
                    sSQLText = "UPDATE AppConfiguration SET " + fieldName + " = ?";
                    // A null value is stored as an empty string.
                    comm.Parameters.AddWithValue("?", fieldValue ?? string.Empty);
                }

                //If the type of the field is date then the value is passed as a parameter.
                if (fieldType == "date")
                {
                    sSQLText = "UPDATE AppConfiguration SET " + fieldName + " = ?";
                    comm.Parameters.AddWithValue("?", fieldValue ?? string.Empty);
                }
                //If the type of the field is a number then need not to apply delimiter.
                if (fieldType == "number")
                {
                    // Number and boolean values are put into the text as they are, so fieldValue
                    // must already be a valid Jet literal.
                    sSQLText = "UPDATE AppConfiguration SET " + fieldName + " = " + fieldValue;
                }
                //If the type of the field is a boolean then need not to apply delimiter.
                if (fieldType == "boolean")
                {
                    sSQLText = "UPDATE AppConfiguration SET " + fieldName + " = " + fieldValue;
                }

                // An unknown fieldType leaves the SQL empty, and the statement then fails when it
                // runs.
                if (objConn.State == ConnectionState.Closed)
                {
                    objConn.Open();
                }
                comm.Connection = objConn;
                comm.CommandText = sSQLText;

                // True only when exactly one row changed, which assumes AppConfiguration holds one
                // row.
                if (comm.ExecuteNonQuery() == 1)
                {
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in UpdateAppConfiguration" + Environment.NewLine + e.Message, true);
                throw e;
            }
        }






    }
}
