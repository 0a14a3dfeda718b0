/*
 * Reads and writes the AppConfiguration and NAACCRParameters tables through a caller-supplied
 * OleDbConnection. Each method opens the connection if needed and closes it in its finally block,
 * so the connection is always left closed afterwards, even if it was open on entry. Failures are
 * written to Common.objLogger and then rethrown, so callers still see the exception. The read
 * methods return the filled DataTable, and the save method reports whether exactly one row
 * changed.
 */
using System;
using System.Data.OleDb;
using System.Data;
using System.Windows.Forms;


namespace AbstractPlus.Utility
{
    public class AppConfigDAO
    {
        public string DatabasePath { get; set; }

        /// <summary>
        /// Returns a table with at most one row: the NAACCRParameters row with the highest
        /// INAACCRVersion, or no rows if the table is empty.
        /// </summary>
        public DataTable GetNAACCRParametersInfo(OleDbConnection conn)
        {
            OleDbDataAdapter objAdapter = new OleDbDataAdapter();
            OleDbCommand objCommand = new OleDbCommand();
            DataTable objDT = new DataTable();
            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                
                objCommand.Connection = conn;
                // TOP 1 with DESC order keeps only the newest version; for versions 16 and 18, the
                // row for 18 is returned.
                objCommand.CommandText = "SELECT TOP 1 * FROM NAACCRParameters ORDER BY INAACCRVersion DESC";
                objAdapter.SelectCommand = objCommand;
                objAdapter.Fill(objDT);

                return objDT;

            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in AppConfigurationDAO.GetNAACCRParametersInfo" + Environment.NewLine + ex.Message, true);
                throw ex;
            }

            finally
            {
                if ( conn.State != ConnectionState.Closed) conn.Close();
                objCommand.Dispose();
                objAdapter.Dispose();
                objDT.Dispose();
            }
        }

        /// <summary>
        /// Returns every row and column of AppConfiguration; callers pick the values they need out
        /// of the returned table.
        /// </summary>
        public DataTable GetAppConfiguration(OleDbConnection conn)
        {
            OleDbDataAdapter objAdapter = new OleDbDataAdapter();
            OleDbCommand objCommand = new OleDbCommand();
            DataTable objDT = new DataTable();
            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                objCommand.Connection = conn;
                objCommand.CommandText = "SELECT * FROM AppConfiguration";
                objAdapter.SelectCommand = objCommand;
                objAdapter.Fill(objDT);

                return objDT;

            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in AppConfigurationDAO.GetAppConfiguration" + Environment.NewLine + ex.Message, true);
                throw ex;
            }

            finally
            {
                if (conn.State != ConnectionState.Closed) conn.Close();
                objCommand.Dispose();
                objAdapter.Dispose();
                objDT.Dispose();
            }
        }


        /// <summary>
        /// Updates one column of AppConfiguration, chosen by fieldName, and returns true only when
        /// the statement affects exactly one row.
        /// </summary>
        public bool SaveAppConfiguration(OleDbConnection conn, string fieldName, string fieldValue, string fieldType)
        {
            DataTable objDT = new DataTable();
            OleDbCommand objCommand = new OleDbCommand();
            string sqlString=string.Empty;
            int retVal=0;

            try
            {
                // "string" and "date" values are sent as a positional parameter, with null turned
                // into an empty string, so the value text is not placed inside the SQL.
                if (fieldType == "string")
                {
                    sqlString = "UPDATE AppConfiguration" +
                                 " SET " + fieldName + " = ?";
                    objCommand.Parameters.AddWithValue("@value", fieldValue ?? string.Empty);
                }

                if (fieldType == "date")
                {
                    sqlString = "UPDATE AppConfiguration" +
                                " SET " + fieldName + " = ?";
                    objCommand.Parameters.AddWithValue("@value", fieldValue ?? string.Empty);
                }

                // For "number" and "boolean", fieldValue is added straight into the statement, so
                // it must already be valid SQL literal text, for example "30" or "True".
                if (fieldType == "number")
                {
                    sqlString = "UPDATE AppConfiguration" +
                                " SET " + fieldName + " = " + fieldValue ;
                }

                if (fieldType == "boolean")
                {
                    sqlString = "UPDATE AppConfiguration" +
                                " SET " + fieldName + " = " + fieldValue;
                }

                // If fieldType matches none of the four strings, sqlString stays empty and that
                // empty text becomes the command text.
                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                objCommand.Connection = conn;
                objCommand.CommandText = sqlString;
                retVal = objCommand.ExecuteNonQuery();

                // The UPDATE has no WHERE clause, so it touches every row; the result is true only
                // if the table holds exactly one row, and false for zero or several rows.
                if (retVal == 1)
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
                Common.objLogger.Write("Problem occurred in UpdateAppConfiguration" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (conn.State != ConnectionState.Closed) conn.Close();
                objCommand.Dispose();
                objDT.Dispose();


            }

        }
    }
}
