/*
 * Reads and writes the AppConfiguration and NAACCRParameters tables of an Access database through
 * a connection supplied by the caller. Each method opens the connection if needed, runs one
 * statement and closes it in finally, so the connection ends up closed even if it arrived open.
 * Reads fill a DataTable through an OleDbDataAdapter. The write builds an UPDATE whose column name
 * is bracketed by QuoteName and whose value goes in as a positional parameter, converted according
 * to a type word. Errors are logged through Common.objLogger and rethrown.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Globalization;

namespace AbstractPlus.UpgradeEngine
{
    /// <summary>
    /// Class for methods related to save and retrieve  MSAccess database details
    /// </summary>
    public class AppConfigurationDAO
    {
        /// <summary>
        /// Get's Naaccr parameters details of the database
        /// </summary>
        /// <param name="conn"></param>
        /// <returns></returns>
        public DataTable GetNAACCRParametersInfo(OleDbConnection conn)
        {
            OleDbDataAdapter theAdapter = new OleDbDataAdapter();
            OleDbCommand theCommand = new OleDbCommand();
            DataTable detailTable = new DataTable();
            try
            {
                if ((conn.State != ConnectionState.Open))
                {
                    conn.Open();
                }

                theCommand.Connection = conn;
                // TOP 1 with a descending sort returns only the row with the highest
                // INAACCRVersion. An empty table yields a DataTable with no rows.
                theCommand.CommandText = "SELECT TOP 1 * FROM NAACCRParameters ORDER BY INAACCRVersion DESC";
                theAdapter.SelectCommand = theCommand;
                theAdapter.Fill(detailTable);

                return detailTable;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in AppConfigurationDAO.GetNAACCRParametersInfo" + Environment.NewLine + ex.Message, true);

                throw ex;
            }
            finally
            {
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }

                theCommand.Dispose();
                theAdapter.Dispose();
                detailTable.Dispose();
            }
        }

        /// <summary>
        /// get's the configuration data from the database
        /// </summary>
        /// <param name="conn"></param>
        /// <returns></returns>
        public DataTable GetAppConfiguration(OleDbConnection conn)
        {
            OleDbDataAdapter theAdapter = new OleDbDataAdapter();
            OleDbCommand theCommand = new OleDbCommand();
            DataTable detailTable = new DataTable();
            try
            {
                if ((conn.State != ConnectionState.Open))
                {
                    conn.Open();
                }

                theCommand.Connection = conn;
                // Returns every row of AppConfiguration, while SaveAppConfiguration counts a save
                // as successful only when exactly one row changes.
                theCommand.CommandText = "SELECT * FROM AppConfiguration";
                theAdapter.SelectCommand = theCommand;
                theAdapter.Fill(detailTable);

                return detailTable;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in AppConfigurationDAO.GetAppConfiguration" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
                theCommand.Dispose();
                theAdapter.Dispose();
                detailTable.Dispose();
            }
        }

        /// <summary>
        /// saves the apoplication configuration returns a true on successful execution
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="fieldName"></param>
        /// <param name="fieldValue"></param>
        /// <param name="fieldType"></param>
        /// <returns></returns>
        public bool SaveAppConfiguration(OleDbConnection conn, string fieldName, string fieldValue, string fieldType)
        {
            DataTable detailTable = new DataTable();
            OleDbCommand theCommand = new OleDbCommand();
            string queryString = string.Empty;
            try
            {
                // fieldType is compared case-sensitively with "string", "date", "number" and
                // "boolean". Any other word leaves queryString empty and adds no parameter, so
                // ExecuteNonQuery fails and the error is logged and rethrown.
                if (fieldType == "string")
                {
                    // The UPDATE has no WHERE clause, so it sets the field in every row. OLE DB
                    // parameters are positional, so the "?" name simply fills the single
                    // placeholder.
                    queryString = "UPDATE AppConfiguration SET " + QuoteName(fieldName) + " = ?";
                    theCommand.Parameters.AddWithValue("?", fieldValue ?? string.Empty);
                }

                if (fieldType == "date")
                {
                    // Date text is passed as a string, and the provider does the conversion.
                    queryString = "UPDATE AppConfiguration SET " + QuoteName(fieldName) + " = ?";
                    theCommand.Parameters.AddWithValue("?", fieldValue ?? string.Empty);
                }

                if (fieldType == "number")
                {
                    queryString = "UPDATE AppConfiguration SET " + QuoteName(fieldName) + " = ?";
                    decimal numberValue;
                    // The Float style with invariant culture accepts a sign, a decimal point and
                    // an exponent, but no thousands separators. "1.5e2" binds as 150, while
                    // "1,500" fails to parse and is sent as the original text.
                    if (decimal.TryParse((fieldValue ?? string.Empty).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out numberValue))
                    {
                        theCommand.Parameters.AddWithValue("?", numberValue);
                    }
                    else
                    {
                        theCommand.Parameters.AddWithValue("?", fieldValue ?? string.Empty);
                    }
                }

                if (fieldType == "boolean")
                {
                    queryString = "UPDATE AppConfiguration SET " + QuoteName(fieldName) + " = ?";
                    string boolText = (fieldValue ?? string.Empty).Trim();
                    bool boolValue;
                    decimal boolNumber;
                    // bool.TryParse accepts "true" or "false" in any case. Otherwise a number maps
                    // zero to false and anything else to true, so "-1" gives true. Text such as
                    // "yes" is sent unchanged.
                    if (bool.TryParse(boolText, out boolValue))
                    {
                        theCommand.Parameters.AddWithValue("?", boolValue);
                    }
                    else if (decimal.TryParse(boolText, NumberStyles.Float, CultureInfo.InvariantCulture, out boolNumber))
                    {
                        theCommand.Parameters.AddWithValue("?", boolNumber != 0);
                    }
                    else
                    {
                        theCommand.Parameters.AddWithValue("?", boolText);
                    }
                }

                if ((conn.State == ConnectionState.Closed))
                {
                    conn.Open();
                }
                

                theCommand.Connection = conn;
                theCommand.CommandText = queryString;
                int rowCnt = theCommand.ExecuteNonQuery();
                // Only exactly one changed row counts as success. An empty table gives false, and
                // so do several rows, even though every one of them has been updated.
                if (rowCnt == 1)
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
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
                theCommand.Dispose();
                detailTable.Dispose();
            }
        }

        /// <summary>
        /// Trims the field name, rejects a blank name or one containing a bracket with
        /// ArgumentException, and wraps the rest in brackets, so "LogFilePath" becomes
        /// "[LogFilePath]".
        /// </summary>
        private static string QuoteName(string name)
        {
            string trimmed = (name ?? string.Empty).Trim();
            if (trimmed.Length == 0 || trimmed.IndexOf(']') >= 0 || trimmed.IndexOf('[') >= 0)
            {
                throw new ArgumentException("Invalid field name: " + name);
            }
            return "[" + trimmed + "]";
        }
    }
}
