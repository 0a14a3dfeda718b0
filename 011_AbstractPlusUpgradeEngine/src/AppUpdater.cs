/*
 * Loads the single AppConfig row into the shared Common.objAppConfig, runs three fixed data
 * corrections on the Abstracts tables, and carries out a table-driven upgrade. GetUpdateTaskList
 * returns the TaskList rows ordered by Sequence. ExecuteSQL runs one statement, first calling
 * ParseSQLSyntax to pull out the table and column names, so that DROP and ALTER statements are
 * checked against the schema through IsTableExists and IsFieldExist. UpdateCompletedTask then
 * flags a task and copies its row into UPDATE_LOG on a second connection. Each method opens the
 * connection it is given if needed, but only some close it again. Most failures are written to
 * Common.objLogger and rethrown.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Data.OleDb;
using System.Text.RegularExpressions;
using System.Security.Cryptography;


namespace AbstractPlus.UpgradeEngine
{
    /// <summary>
    /// AppUpdater class
    /// </summary>
    public class AppUpdater : AccessDatabase
    {
        //Connection
        public OleDbConnection m_con = new OleDbConnection();
        public OleDbTransaction m_oTran;

        #region "Methods"
        /// <summary>
        /// This method will retrive data from AppConfig table and store data 
        /// to the AppConfiguration object
        /// </summary>
        /// <returns>True</returns>
        public bool LoadAppConfiguration(OleDbConnection conn)
        {
            //Initialize the objects
            AppConfigurationDAO objAppConfigDAO = new AppConfigurationDAO();
            DataTable dTable = new DataTable();

            try
            {
                //Retrieve application configuration
                dTable = objAppConfigDAO.GetAppConfiguration(conn);

                // Only the first row is read, so an empty AppConfig table makes Rows[0] throw;
                // that is logged and rethrown. A DBNull value turns into an empty string through
                // ToString, so a null LastUpdateChecked also takes the DateTime.Now branch.
                if (dTable.Rows[0]["LastUpdateChecked"].ToString().Length > 0)
                {
                    // DateTime.Parse uses the current culture, and a non-empty value that is not a
                    // date throws FormatException.
                    Common.objAppConfig.LastUpdateChecked = DateTime.Parse(dTable.Rows[0]["LastUpdateChecked"].ToString());
                }
                else
                {
                    Common.objAppConfig.LastUpdateChecked = DateTime.Now;
                }
                Common.objAppConfig.AuditDatabasePath = dTable.Rows[0]["AuditDatabasePath"].ToString();
                // Boolean.Parse accepts only "True" or "False" (any case), and Int32.Parse needs
                // digits. An empty or null column therefore throws here and aborts the whole load,
                // even after the earlier fields have already been written to Common.objAppConfig.
                Common.objAppConfig.EnableAutoApplicationUpdate = Boolean.Parse(dTable.Rows[0]["EnableAutoApplicationUpdate"].ToString());
                Common.objAppConfig.AutoupdateCheckInterval = Int32.Parse(dTable.Rows[0]["AutoupdateCheckInterval"].ToString());
                Common.objAppConfig.ExportPath = dTable.Rows[0]["ExportPath"].ToString();
                Common.objAppConfig.ImportPath = dTable.Rows[0]["ImportPath"].ToString();
                Common.objAppConfig.AuditDatabasePath = dTable.Rows[0]["AuditDatabasePath"].ToString();
                Common.objAppConfig.ReportTempaltePath = dTable.Rows[0]["ReportTempaltePath"].ToString();
                Common.objAppConfig.DataBaseBackupPath = dTable.Rows[0]["DataBaseBackupPath"].ToString();
                Common.objAppConfig.HematopoieticDataBasePath = dTable.Rows[0]["HematopoieticDataBasePath"].ToString();
                Common.objAppConfig.HelpFilePath = dTable.Rows[0]["HelpFilePath"].ToString();
                Common.objAppConfig.LogFilePath = dTable.Rows[0]["LogFilePath"].ToString();
                Common.objAppConfig.ReleaseMode = dTable.Rows[0]["ReleaseMode"].ToString();
                Common.objAppConfig.AutoupdateMethod = Int32.Parse(dTable.Rows[0]["AutoupdateMethod"].ToString());
                Common.objAppConfig.OfflineUpdatePackageLocation = dTable.Rows[0]["OfflineUpdatePackageLocation"].ToString();
                
                
                // The method returns true or throws; it never returns false.
                return true;
            }
            catch (Exception err)
            {
                // The logger call comes before the rethrow, so the failure is recorded even if the
                // caller swallows the exception.
                Common.objLogger.Write("Problem occurred in Autoupdate.LoadAppConfiguration " + err.Message, true);
                throw err;
            }
            finally
            {
                // The table can be disposed because every value has already been copied into the
                // shared configuration object.
                dTable.Dispose();
            }
        }
        /// <summary>
        /// UpdateDxDate
        /// </summary>
        /// <param name="conn"></param>
        /// <returns></returns>
        public bool UpdateDxDate(OleDbConnection conn)
        {
            //Declaring local variables
            OleDbCommand objDataCmd = new OleDbCommand();
            string objSQLString = string.Empty;
            string funcName = string.Empty;
            
            try
            {
                // Fills NULL DxDate values with a fixed string of blanks. After one run no row
                // matches the WHERE clause, so running it again changes nothing.
                objSQLString = "UPDATE Abstracts SET DxDate='        ' WHERE DxDate IS NULL";
                // The connection is opened if needed and left open on return, so the caller owns
                // closing it.
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                objDataCmd.CommandText = objSQLString;
                objDataCmd.Connection = conn;
                objDataCmd.ExecuteNonQuery();
               
                // The affected-row count is ignored, so true is returned even when no row matched.
                return true;
            }
            catch (Exception errEx)
            {
                Common.objLogger.Write("Problem occurred in DataManager.UpdateParrisValue", true);
                throw errEx;
            }
            finally
            {
                objDataCmd.Dispose();
            }
        }
        /// <summary>
        /// UpdateParrisValue
        /// </summary>
        /// <param name="conn"></param>
        /// <returns></returns>
        public bool UpdateParrisValue(OleDbConnection conn)
        {
            //Declaring local variables
            OleDbCommand objDataCmd = new OleDbCommand();
            string objSQLString = string.Empty;
            string funcName = string.Empty;

            try
            {
                // Remaps every PARRISH value of 6601002 to 6601010 in Abstracts_5. Once run, no
                // row holds the old code, so a repeat changes nothing.
                objSQLString = "UPDATE Abstracts_5 SET PARRISH='6601010' WHERE PARRISH IN ('6601002')";
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                objDataCmd.CommandText = objSQLString;
                objDataCmd.Connection = conn;
                objDataCmd.ExecuteNonQuery();

                return true;
            }
            catch (Exception errEx)
            {
                Common.objLogger.Write("Problem occurred in DataManager.UpdateParrisValue", true);
                throw errEx;
            }
            finally
            {
                objDataCmd.Dispose();
            }
        }
        /// <summary>
        /// UpdateParrisTab
        /// </summary>
        /// <param name="conn"></param>
        /// <returns></returns>
        public bool UpdateParrisTab(OleDbConnection conn)
        {
            //Declaring local variables
            OleDbCommand objDataCmd = new OleDbCommand();
            string objSQLString = string.Empty;
            string funcName = string.Empty;

            try
            {
                // Jet SQL accepts the asterisk in DELETE. This removes the two listed codes from
                // PARRISHTab and leaves the connection open.
                objSQLString = "DELETE * FROM PARRISHTab WHERE Value IN ('6601002', '6601009')";
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                objDataCmd.CommandText = objSQLString;
                objDataCmd.Connection = conn;
                objDataCmd.ExecuteNonQuery();

                return true;
            }
            catch (Exception errEx)
            {
                Common.objLogger.Write("Problem occurred in DataManager.UpdateParrisTab", true);
                throw errEx;
            }
            finally
            {
                objDataCmd.Dispose();
            }
        }
        /// <summary>
        /// Gets a list of updates to perform
        /// </summary>
        /// <returns>Datatable of updates</returns>
        public DataTable GetUpdateTaskList(OleDbConnection conn)
        {
            OleDbDataAdapter dbAdapter = new OleDbDataAdapter();
            OleDbCommand dbCmd = new OleDbCommand();
            DataTable dt = new DataTable();

            try
            {

                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                dbCmd.Connection = conn;
                // The Sequence order of the returned rows is the order in which the tasks are
                // listed.
                dbCmd.CommandText = "SELECT * FROM TaskList Order By Sequence";
                dbAdapter.SelectCommand = dbCmd;
                dbAdapter.Fill(dt);

                return dt;
            }
            catch (Exception err)
            {
                Common.objLogger.Write("Problem occurred  in Autoupdate.GetSQLCommand" + Environment.NewLine + err.Message, true);
                throw err;
            }
            finally
            {
                // The connection is closed here even if the caller opened it before the call.
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
                dbCmd.Dispose();
                dbAdapter.Dispose();
                dt.Dispose();
            }
        }
        /// <summary>
        /// Update completed task
        /// </summary>
        /// <param name="isSucessful">Whether task successful or not</param>
        /// <param name="taskID">the task ID</param>
        /// <returns>True for sucess</returns>
        public bool UpdateCompletedTask(bool isSucessful,  OleDbConnection updaterConn,  OleDbConnection logConn, int taskID)
        {
            OleDbCommand dbCmd = new OleDbCommand();
            OleDbDataAdapter dbAdapter = new OleDbDataAdapter();
            DataTable dt = new DataTable();

            try
            {
                
                
                if (updaterConn.State != ConnectionState.Open)
                {
                    updaterConn.Open();
                }
                
                dbCmd.Connection = updaterConn;
                // bool.ToString gives "True" or "False", which Jet reads as boolean literals, and
                // taskID is an int, so the SQL stays well formed. For example, (false, 7) gives
                // "UPDATE TaskList SET IsTaskComplete = False WHERE TaskID = 7".
                dbCmd.CommandText = "UPDATE TaskList SET IsTaskComplete = " + isSucessful.ToString() + " WHERE TaskID = " + taskID;
                dbCmd.ExecuteNonQuery();

                // The row is read back after the update, so the log copy carries the
                // IsTaskComplete value just written. The same command object is reused with a new
                // CommandText.
                dbCmd.CommandText = "SELECT * FROM TaskList WHERE TaskID = " + taskID;
                dbAdapter.SelectCommand = dbCmd;
                // If no row has this TaskID, the table stays empty and Rows[0] below throws, which
                // is logged and rethrown.
                dbAdapter.Fill(dt);

                // logConn may be a different database from updaterConn; the log insert below runs
                // on it.
                if (logConn.State != ConnectionState.Open)
                {
                    logConn.Open();
                }

                int taskid;
                int seq;
                bool isComplete;
                int taskGroupId;
                string targetDB;
                string task;
                bool isReplaceable;
                string action;
                string desc;
                DateTime execDate;

                // Columns are read by position, so the TaskList column order must stay TaskID,
                // Sequence, IsTaskComplete, group id, target database, task, IsReplaceable,
                // action, description, date. The TryParse calls leave 0, false or
                // DateTime.MinValue instead of throwing when a value does not parse.
                int.TryParse(dt.Rows[0].ItemArray[0].ToString(), out taskid);
                int.TryParse(dt.Rows[0].ItemArray[1].ToString(), out seq);
                bool.TryParse(dt.Rows[0].ItemArray[2].ToString(), out isComplete);
                int.TryParse(dt.Rows[0].ItemArray[3].ToString(), out taskGroupId);
                targetDB = dt.Rows[0].ItemArray[4].ToString();
                task = dt.Rows[0].ItemArray[5].ToString();
                bool.TryParse(dt.Rows[0].ItemArray[6].ToString(), out isReplaceable);
                action = dt.Rows[0].ItemArray[7].ToString();
                desc = dt.Rows[0].ItemArray[8].ToString();
                DateTime.TryParse(dt.Rows[0].ItemArray[9].ToString(), out execDate);

                dbCmd.Connection = logConn;
                // OleDb binds ? placeholders by position and ignores parameter names, so the
                // AddRange order must match the column list. For example, Sequence is ninth in
                // both. The brackets make Jet read Action as a column name.
                dbCmd.CommandText = "INSERT INTO UPDATE_LOG (TaskID, IsTaskComplete, Task_GroupID, Target_Database, Task, IsReplaceable, [Action], Sequence, Description) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ? )";
                dbCmd.Parameters.AddRange(new OleDbParameter[] { new OleDbParameter("@TaskID", taskID), 
                                                                 new OleDbParameter("@IsTaskComplete", isComplete), 
                                                                 new OleDbParameter("@Task_GroupID", taskGroupId), 
                                                                 new OleDbParameter("@Target_Database", targetDB), 
                                                                 new OleDbParameter("@Task", task), 
                                                                 new OleDbParameter("@IsReplaceable", isReplaceable), 
                                                                 new OleDbParameter("@Action", action), 
                                                                 new OleDbParameter("@Sequence", seq), 
                                                                 new OleDbParameter("@Description", desc) });
                dbCmd.ExecuteNonQuery();

                return true;
            }
            catch (Exception err)
            {
                Common.objLogger.Write("Problem occurred  in UpdateCompletedTask " + Environment.NewLine + err.Message, true);
                throw err;
            }
            finally
            {
                // Only logConn is closed; updaterConn stays open for the next call.
                if (logConn.State != ConnectionState.Closed)
                {
                    logConn.Close();
                }
                dbCmd.Dispose();
            }
        }
        
        /// <summary>
        /// Check whether the field exists or not in the given table.
        /// </summary>
        /// <param name="tableName">Name of the table</param>
        /// <param name="fieldName">Name of the field</param>
        /// <param name="conn">Connection object</param>
        /// <returns>True if the field exists</returns>
        private bool IsFieldExists(string tableName, string fieldName, OleDbConnection conn)
        {
            try
            {
                OleDbCommand cm = new OleDbCommand();
                cm.Connection = conn;
                cm.CommandType = CommandType.Text;
                // The field and table names are pasted into the SQL, so each must be a plain
                // identifier that Jet can parse.
                cm.CommandText = "SELECT TOP 1 " + fieldName.Trim() + "  FROM " + tableName.Trim();

                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                bool exists = true;

                try
                {
                    // Jet raises an error when the column or table is unknown. Any such error, or
                    // any other failure, is reported as false rather than thrown.
                    cm.ExecuteScalar();
                }
                catch (Exception)
                {
                    exists = false;
                }
                return exists;
            }
            catch (Exception)
            {
                return false;
            }
            finally
            {
                // The connection is closed on every path, including the early returns.
                conn.Close();
            }
        }

        /// <summary>
        /// Execute mdb related sql
        /// </summary>
        /// <param name="sqlString">Real sql query</param>
        /// <param name="conn">Connection to the database.</param>
        /// <param name="msg">Corresponding message</param>
        /// <returns>True if the sql is OK</returns>
        public bool ExecuteSQL(string sqlString, OleDbConnection conn, ref string msg)
        {
            // -1 marks "not executed". It stays -1 when the statement is skipped by a schema check
            // or fails, and either case makes the method return false.
            int nrRowsAffected = -1;
            string tblToVerify = string.Empty;
            string fldToVerify = string.Empty;
            OleDbCommand dbCmd = new OleDbCommand();
            DataTable dt = new DataTable();

            try
            {
                // Trimming lets the IndexOf(...) == 0 keyword tests below match statements that
                // carry leading blanks.
                sqlString = sqlString.Trim();
                if (sqlString.Length == 0)
                {
                    // An empty statement is thrown rather than returned as false, so it reaches
                    // the outer catch, is logged and propagates.
                    throw new Exception("Empty Syntax. Cannot do anything");
                }
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                dbCmd.Connection = conn;
                
                //To parse sql syntax and detect whether a table need to wipe out or a certain field needed to take some actions
                ParseSQLSyntax(sqlString, ref tblToVerify, ref fldToVerify);
                
                //Drop sql
                if (sqlString.IndexOf("drop", StringComparison.CurrentCultureIgnoreCase) == 0)
                {
                    
                    //Check whether the target table exists; If it exists, continue to delete it; 
                    //Otherwise only a message is set
                    if (IsTableExists(conn, tblToVerify.Trim()))
                    {
                        // For DROP TABLE no column is parsed, so fldToVerify is empty and the
                        // table is dropped.
                        if (fldToVerify.Length == 0 || IsFieldExist(conn, tblToVerify, fldToVerify))
                        {
                            // Setting CommandText is what arms execution below. Branches that only
                            // set msg leave CommandText empty, so nothing runs.
                            dbCmd.CommandText = sqlString;
                            msg = "Table " + tblToVerify + " dropped successfully";
                        }
                        else
                        {
                            // Example: "DROP TABLE Foo" parses to table "Foo" with no column. If
                            // Foo exists, the statement runs; if not, only msg is set and the
                            // method returns false.
                            msg = fldToVerify + " doesn't exists in " + tblToVerify;
                        }
                    }
                    else
                    {
                        msg = "Table " + tblToVerify + " does not exists. No need to drop";
                    }
                }
                //ADD COLUMN sql
                else if (sqlString.IndexOf("alter", StringComparison.CurrentCultureIgnoreCase) == 0 && sqlString.IndexOf("add column", StringComparison.CurrentCultureIgnoreCase) > 12)
                {
                    //To check whether the target field already exists before we actually send the command to add the field into the table
                    if (IsFieldExist(conn, tblToVerify.Trim(), fldToVerify.Trim()))
                    {
                        // The add is skipped when the column is already there, which lets an
                        // upgrade script be re-run without an error. Note that IsFieldExist also
                        // answers false on any lookup error, which lets the add go ahead.
                        msg = "Column " + fldToVerify + " already exists. No need to add";
                    }
                    else
                    {
                        //Make it a valid query;
                        dbCmd.CommandText = sqlString;
                        // The "added successfully" text survives only if execution is skipped. A
                        // successful run overwrites msg with "SQL ran successfully", and a failure
                        // overwrites it with the error text.
                        msg = "Column " + fldToVerify + " added successfully";
                    }
                }
                else if (sqlString.IndexOf("alter", StringComparison.CurrentCultureIgnoreCase) == 0 && sqlString.IndexOf("DROP COLUMN", StringComparison.CurrentCultureIgnoreCase) > 12)
                {
                    //To check whether the target field exists before we actually send the command to drop the field from the table
                    if (IsFieldExist(conn, tblToVerify.Trim(), fldToVerify.Trim()))
                    {
                        // A DROP COLUMN runs only when the column is found, so dropping an already
                        // removed column is skipped with a message instead of failing.
                        dbCmd.CommandText = sqlString;
                        msg = "Column " + fldToVerify + " altered successfully";
                    }
                    else
                    {
                        msg = "Column " + fldToVerify + " doesn't exists. Failed to alter " + fldToVerify;
                    }
                }
                else
                {
                    // Statements of any other kind, including UPDATE and TRUNCATE, run without a
                    // schema check.
                    dbCmd.CommandText = sqlString;
                }


                // A new OleDbCommand reports an empty CommandText, so this test tells executed
                // branches apart from skipped ones.
                if (dbCmd.CommandText.Trim().Length != 0)
                {
                    try
                    {
                        // Jet returns 0 for a successful schema change; nrRowsAffected stays -1 only
                        // when the statement failed or was skipped.
                        nrRowsAffected = dbCmd.ExecuteNonQuery();
                        msg = "SQL ran successfully";
                    }
                    catch (Exception err)
                    {
                        // An execution failure is reported through msg and a false return, not
                        // thrown, so the caller decides whether to continue.
                        msg = "Failed to run SQL" + Environment.NewLine + sqlString + Environment.NewLine + err.Message;
                    }
                }
                if (nrRowsAffected == -1)
                {
                    return false;
                }
                return true;
            }
            catch (Exception err)
            {
                Common.objLogger.Write("Problem occurred  in ExecuteSQL " + Environment.NewLine + err.Message, true);
                throw err;
            }
            finally
            {
                // The connection is always closed, so each ExecuteSQL call reopens it.
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// The purpose of the method is to verify whether a field target exists in a table on a OleDB connection
        /// </summary>
        /// <param name="conn">OleDb Connnection object</param>
        /// <param name="tblName">Name of the table to verify</param>
        /// <param name="fldName">Name of the field to verify</param>
        /// <returns>[True|False] The conditon of all above</returns>
        public bool IsFieldExist(OleDbConnection conn, string tblName, string fldName)
        {
            bool fldExist = true;

            DataTable dt = new DataTable();
            OleDbCommand dbCmd = new OleDbCommand();
            OleDbDataAdapter dbAdaptor = new OleDbDataAdapter();
            try
            {
                // Blank names return false without querying the database.
                if (tblName.Trim().Length == 0)
                {
                    return false;
                }
                if (fldName.Trim().Length == 0)
                {
                    return false;
                }

                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                dbCmd.Connection = conn;

                // The lookup is "SELECT TOP 1 field FROM table". An unknown column makes Jet raise
                // an error, which the catch turns into false.
                dbCmd.CommandText = "SELECT TOP 1 " + fldName.Trim() + " FROM " + tblName;
                dbAdaptor.SelectCommand = dbCmd;
                dbAdaptor.Fill(dt);

                // The column index is checked in the filled schema, so a query that succeeds but
                // names the column differently still counts as not found.
                if (dt.Columns.IndexOf(fldName) == -1)
                {
                    fldExist = false;
                }
                else
                {
                    fldExist = true;
                }

                return fldExist;

            }
            catch (Exception)
            {
                // Every failure, including a missing table or a connection problem, is reported as
                // false.
                return false;
            }
            finally
            {
                // Only the table is disposed here, and the connection is left open for the caller.
                dt.Dispose();
            }
        }


        /// <summary>
        /// This method helps to parse the source sql to figure out the target table
        /// and field we are dealing with
        /// </summary>
        /// <param name="sqlSyntax">to parse</param>
        /// <param name="tableName">To hold the target table name</param>
        /// <param name="columnName">To hold the targe field name</param>
        public void ParseSQLSyntax(string sqlSyntax, ref string tableName, ref string columnName)
        {
            // Results come back through the ref arguments. A statement that matches no branch
            // leaves them as the caller passed them, which in ExecuteSQL are empty strings.
            sqlSyntax = sqlSyntax.Trim();

            try
            {
                Match theMatch;
                // The IndexOf tests ignore case, but the Regex patterns below are case-sensitive.
                // A name is captured only when the keywords are written in upper case; otherwise
                // the failed match yields an empty string.
                if (sqlSyntax.IndexOf("ALTER TABLE", StringComparison.CurrentCultureIgnoreCase) == 0)
                {
                    //Get table name
                    if (sqlSyntax.IndexOf("DROP COLUMN", StringComparison.CurrentCultureIgnoreCase) >= 0)
                    {
                        //alter table attempt drop column 
                        Regex r1 = new Regex(@"ALTER TABLE(.*)\sDROP\s");
                        theMatch = r1.Match(sqlSyntax);
                        tableName = theMatch.Groups[1].ToString().Trim();
                    }
                    if (sqlSyntax.IndexOf("ADD COLUMN", StringComparison.CurrentCultureIgnoreCase) > 0)
                    {
                        Regex r1 = new Regex(@"ALTER TABLE(.*)\sADD\s");
                        theMatch = r1.Match(sqlSyntax);
                        tableName = theMatch.Groups[1].ToString().Trim();
                    }
                    //Get Column Name
                    if (sqlSyntax.IndexOf("DROP COLUMN", StringComparison.CurrentCultureIgnoreCase) > 0)
                    {
                        // Groups[0] is the whole match, "DROP COLUMN Foo", and removing the
                        // keyword and trimming leaves "Foo".
                        Regex r1 = new Regex(@"DROP COLUMN(.*)");
                        theMatch = r1.Match(sqlSyntax);
                        columnName = theMatch.Groups[0].ToString().Replace("DROP COLUMN", "").Trim();
                    }
                    if (sqlSyntax.IndexOf("ADD COLUMN", StringComparison.CurrentCultureIgnoreCase) > 0)
                    {
                        // The pattern needs a non-blank run followed by whitespace. In "ALTER
                        // TABLE T ADD COLUMN Foo TEXT(50)" the match is "ADD COLUMN Foo ", so the
                        // column becomes "Foo".
                        Regex r1 = new Regex(@"ADD COLUMN(.*)[^\s]+\s");
                        theMatch = r1.Match(sqlSyntax);
                        columnName = theMatch.Groups[0].ToString().Replace("ADD COLUMN", "").Trim();
                    }
                    return;
                }

                //Parse out the table name from drop table sql
                if (sqlSyntax.IndexOf("DROP TABLE", StringComparison.CurrentCultureIgnoreCase) == 0)
                {
                    // \w* stops at the first non-word character, so a bracketed or spaced table
                    // name yields an empty table name.
                    Regex r1 = new Regex(@"DROP TABLE\s(\w*)");
                    theMatch = r1.Match(sqlSyntax);
                    tableName = theMatch.Groups[1].ToString().Trim();
                    return;
                }
                //Parse out the table name from truncate table sql
                if (sqlSyntax.IndexOf("TRUNCATE TABLE", StringComparison.CurrentCultureIgnoreCase) == 0)
                {
                    // The table name is parsed here, but ExecuteSQL runs TRUNCATE statements
                    // through its generic branch without checking it.
                    Regex r1 = new Regex(@"TRUNCATE TABLE\s(\w*)");
                    theMatch = r1.Match(sqlSyntax);
                    tableName = theMatch.Groups[1].ToString().Trim();
                    return;
                }

                if (sqlSyntax.IndexOf("UPDATE", StringComparison.CurrentCultureIgnoreCase) == 0)
                {
                    //Get table name
                    Regex r1 = new Regex(@"UPDATE\s(\w*)");
                    theMatch = r1.Match(sqlSyntax);
                    // Example: "UPDATE Abstracts SET DxDate = ''" gives table "Abstracts" and,
                    // from the SET match, column "DxDate".
                    tableName = theMatch.Groups[1].ToString().Trim();

                    //Get Column Name
                    Regex r2 = new Regex(@"SET\s(\w*)");
                    theMatch = r2.Match(sqlSyntax);
                    columnName = theMatch.Groups[1].ToString().Trim();
                    return;
                }

            }
            catch (Exception err)
            {
                // Parse errors are rethrown unchanged. In ExecuteSQL they reach its outer catch
                // and are logged there.
                throw err;
            }
        }

        #endregion
    }
}
