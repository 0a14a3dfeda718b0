/*
 * Works with Access .mdb files over OLE DB and ADOX, where each table name is a database name, an
 * underscore and a table name. GetTables lists a file's tables split into that pair. IsTableExists
 * and DropTable check for or remove one table in a file. CopyTableSchema rebuilds a source table's
 * columns and primary key in a target file under the name after the prefix, and CopyData inserts
 * source rows into a target table that must already exist, such as one made by CopyTableSchema.
 * Each public method opens the connections it needs and closes or disposes them before returning,
 * and errors are rethrown, most after being logged.
 */
using System;
using System.Data.OleDb;
using System.IO;
using ADOX;
using System.Runtime.InteropServices;
using System.Data;

namespace AbstractPlus.Autoupdate
{
    public class AccessDatabase : DBConnnection
    {

        //This method is used to get the database name from the table name.
        //strDBName_TableName is the format of tables in the Access database.
        private string GetDatabaseName(string s)
        {
            int intIndex;
            try
            {
                // Splits at the first underscore, so "Abstract_Patient" gives "Abstract". A name
                // with no underscore, or one that starts with an underscore (IndexOf returns 0),
                // gives an empty string.
                intIndex = s.IndexOf("_");
                if (intIndex > 0)
                {
                    return s.Substring(0, intIndex);
                }
                return "";

            }
            catch (Exception e)
            {
                throw e;
            }


        }

        private string GetTableName(string s)
        {
            int intIndex;
            try
            {
                // Takes everything after the first underscore: "Abstract_Patient" gives "Patient"
                // and "A_B_C" gives "B_C". With no underscore IndexOf is -1, so Substring(0,
                // Length) returns the whole name.
                intIndex = s.IndexOf("_");
                return s.Substring(intIndex + 1, s.Length - intIndex - 1);
            }
            catch (Exception e)
            {
                throw e;
            }

        }

        //This method is used to get all tables in the access database file
        public DataTable GetTables(OleDbConnection conn)
        {
            DataTable dtblOriginal = null;
            // The result has two string columns, DatabaseName and TableName, with one row per user
            // table.
            DataTable dtblModified = new DataTable("TablesToUpdate");

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                dtblModified.Columns.Add("DatabaseName");
                dtblModified.Columns.Add("TableName");
                // The restriction row filters on TABLE_TYPE "TABLE", so views and system tables
                // are left out of the list.
                dtblOriginal = conn.GetSchema("Tables", new string[] { null, null, null, "TABLE" });

                for (int intRow = 0; intRow < dtblOriginal.Rows.Count; intRow++)
                {
                    // Column 2 of a schema row is TABLE_NAME. The table "Abstract_Patient" becomes
                    // the row ("Abstract.mdb", "Patient"), and a name with no underscore becomes
                    // (".mdb", full name).
                    string s = dtblOriginal.Rows[intRow][2].ToString();
                    dtblModified.Rows.Add(new string[2] { GetDatabaseName(s) + ".mdb", GetTableName(s) });
                }

                return dtblModified;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in AccessDatabase. " + Environment.NewLine + e.Message, true);
                throw e;
            }
            finally
            {
                // The connection is closed on success as well as failure, so a caller must reopen
                // it before using it again. The returned table does not depend on it.
                conn.Close();
            }

        }


        //This method is used to check whether the table exists in the access database.
        public bool IsTableExists(string tableName, string fullDatabaseFilename)
        {
            OleDbConnection conn = new OleDbConnection();
            conn = GetConnectionOLEDB(fullDatabaseFilename);
            DataTable dtblTables = new DataTable();

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                // The three restriction values are catalog, schema and table name, so only a table
                // whose name matches tableName comes back. Any returned row means the table
                // exists.
                dtblTables = conn.GetSchema("TABLES", new string[3] { null, null, tableName });

                if (dtblTables.Rows.Count > 0)
                {
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in AccessDatabase.IsTableExists" + Environment.NewLine + e.Message, true);
                throw e;
            }
            finally
            {
                dtblTables.Dispose();
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }
            }

        }

        //This method is used to drop a table from the target database
        public bool DropTable(string tableName, string fullDatabaseFilename)
        {
            OleDbConnection conn = GetConnectionOLEDB(fullDatabaseFilename);
            OleDbCommand comm = new OleDbCommand();

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                // The name is trimmed and wrapped in brackets, so a table name with spaces still
                // forms a valid statement.
                comm.CommandText = "DROP TABLE [" + tableName.Trim() + "]";
                comm.CommandType = CommandType.Text;
                comm.Connection = conn;

                // The result is true only when ExecuteNonQuery reports 0 affected rows. Any other
                // count gives false.
                if (comm.ExecuteNonQuery() == 0)
                {
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in AccessDatabase. " + Environment.NewLine + e.Message, true);
                throw e;
            }
            finally
            {
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }
            }
        }

        //This method is used to copy data from source database table to target database table 
        public bool CopyData(string tableName, OleDbConnection SourceConn, OleDbConnection targetConn)
        {
            OleDbCommand comm = new OleDbCommand();
            string strNewTableName;
            string strSQLStatement = string.Empty;
            // The source is referred to by its file path with the shared database password
            // appended, for the Jet external-database reference in the statement below.
            string sSourceAccessFileName = SourceConn.DataSource + "; pwd=" + Common.gDatabasePassword;

            // The target table name drops everything up to the first underscore, so
            // "Abstract_Patient" is inserted into "Patient".
            strNewTableName = tableName.Substring(tableName.Trim().IndexOf("_") + 1);
            try
            {
                if (SourceConn.State != ConnectionState.Open)
                {
                    SourceConn.Open();
                }
                if (targetConn.State != ConnectionState.Open)
                {
                    targetConn.Open();
                }

                // The statement runs on the target connection and reads the source file by path.
                // Because of SELECT * with no column list, the two tables' columns are matched by
                // position.
                strSQLStatement = "Insert into [" + strNewTableName + "] " + "SELECT * FROM [MS Access;DATABASE=" + sSourceAccessFileName + ";]." + "[" + tableName.Trim() + "]";
                comm.CommandText = strSQLStatement;
                comm.CommandType = CommandType.Text;
                comm.Connection = targetConn;


                // Returns true only if at least one row was inserted, so an empty source table
                // gives false.
                if (comm.ExecuteNonQuery() >= 1)
                {
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Common.objLogger.Write("Problem occurred in AccessDatabase.CopyData " + Environment.NewLine + e.Message, true);
                throw e;
            }
            finally
            {
                // Both connections are disposed here, so the caller cannot reuse either one after
                // this call.
                if (SourceConn.State == ConnectionState.Open)
                {
                    SourceConn.Dispose();
                }
                if (targetConn.State == ConnectionState.Open)
                {
                    targetConn.Dispose();
                }
            }


        }

        //This method is used to create table in the target database.
        public bool CopyTableSchema(string tableName, string fullSourceDatabaseFilename, string fullTargetDatabaseFilename)
        {
            ADODB.Connection cnSource = new ADODB.Connection();
            ADODB.Connection cnTarget = new ADODB.Connection();
            ADOX.Catalog catSource = new Catalog();
            ADOX.Catalog catTarget = new Catalog();

            try
            {
                string strSourceFilename = fullSourceDatabaseFilename;
                // Both connections use the Jet 4.0 provider with the shared password. The source
                // opens read-only, and the target opens without denying others access so that it
                // can receive the new table.
                string strSourceConnectionStirng = string.Format(
                    "Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; OLE DB Services = -4;",
                    strSourceFilename, Common.gDatabasePassword);
                cnSource.ConnectionString = strSourceConnectionStirng;
                cnSource.Mode = ADODB.ConnectModeEnum.adModeRead;
                cnSource.Open();

                string strTargetFilename = fullTargetDatabaseFilename;
                string strTargetConnectionString = string.Format(
                    "Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; OLE DB Services = -4;",
                    strTargetFilename, Common.gDatabasePassword);
                cnTarget.ConnectionString = strTargetConnectionString;
                cnTarget.Mode = ADODB.ConnectModeEnum.adModeShareDenyNone;
                cnTarget.Open();

                // Gain link to the Catalogs.
                catSource.ActiveConnection = cnSource;
                catTarget.ActiveConnection = cnTarget;

                // Table to be copied
                Table tblSource = null;
                tblSource = catSource.Tables[tableName.Trim()];

                // Making the new table within the target catalog
                Table tblTarget = new Table();
                tblTarget.ParentCatalog = catTarget;

                string strModifiedTableName;

                //To remove database name from table name
                strModifiedTableName = catSource.Tables[tableName.Trim()].Name;
                // Removes the target file name, with ".mdb" turned into "_", from the source name.
                // For target "Abstract.mdb", "Abstract_Patient" becomes "Patient". Every
                // occurrence is removed, and a source name with a different prefix keeps its full
                // name.
                strModifiedTableName = strModifiedTableName.Replace(Path.GetFileName(fullTargetDatabaseFilename).Replace(".mdb", "_"), string.Empty);
                tblTarget.Name = strModifiedTableName;


                Column col = null;
                Index idx = null;
                // Each row records one primary-key column and the name of its source index. The
                // loop below uses these rows to decide which new columns join the key.
                DataTable dtblPrimaryKeys = new DataTable();
                dtblPrimaryKeys.Columns.Add("FieldName");
                dtblPrimaryKeys.Columns.Add("Type");

                //Get all the primary key indexes
                foreach (Index i in catSource.Tables[tableName].Indexes)
                {
                    if (i.PrimaryKey)
                    {
                        foreach (Column keyCol in i.Columns)
                        {
                            dtblPrimaryKeys.Rows.Add(new string[2] { keyCol.Name, i.Name });
                        }
                    }
                }


                // Each source column is cloned property by property into a new column bound to the
                // target catalog, so the source column order is kept.
                foreach (Column curCol in tblSource.Columns)
                {
                    // Create new column 
                    col = new Column();
                    col.Type = curCol.Type;
                    col.DefinedSize = curCol.DefinedSize;
                    col.ParentCatalog = catTarget;
                    col.Precision = curCol.Precision;
                    col.DefinedSize = curCol.DefinedSize;
                    col.Attributes = curCol.Attributes;

                    col.Name = curCol.Name;
                    col.NumericScale = curCol.NumericScale;
                    tblTarget.Columns.Append(col, DataTypeEnum.adVarWChar, 0);

                    if (dtblPrimaryKeys.Select("FieldName ='" + curCol.Name + "'").Length != 0)
                    {
                        // All key columns share one primary index named "idx_" plus the first key
                        // column name.
                        if (idx == null)
                        {
                            idx = new Index();
                            idx.Name = "idx_" + curCol.Name;
                            idx.PrimaryKey = true;
                        }
                        idx.Columns.Append(curCol.Name, DataTypeEnum.adVarWChar, 0);
                    }

                }

                // A table with no primary-key columns gets no index.
                if (idx != null)
                {
                    tblTarget.Indexes.Append(idx, System.Type.Missing);
                }

                //Append table to catalog (database)
                catTarget.Tables.Append(tblTarget);
                // Any failure throws instead, so the method never returns false.
                return true;
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                // Closing both connections and clearing both catalog links runs after success and
                // failure alike.
                cnSource.Close();
                cnTarget.Close();
                catSource.ActiveConnection = null;
                catTarget.ActiveConnection = null;
            }



        }




    }
}
