/*
 * Manages Jet .mdb files for the updater. It lists the user tables of a database, checks for and
 * drops tables in a target file, recreates a table's columns and primary key in a target file
 * through ADOX, and copies rows with a Jet cross-database INSERT. Source table names carry a
 * prefix before the first underscore; GetTables splits that prefix off as a database name and
 * CopyData strips it to get the target table name. CopyData's INSERT needs the target table to
 * exist already, and CopyTableSchema can create it. Failures are rethrown, and all methods but
 * CopyTableSchema log them first.
 */
using System;
using System.Linq;
using System.Data.OleDb;
using System.Data;
using System.IO;
using System.Windows.Forms;
using ADOX;
using ADODB;

namespace AbstractPlus.Updater
{
    /// <summary>
    /// Inherits GetConnectionOLEDB, which IsTableExists and DropTable use to build a connection
    /// from a file name.
    /// </summary>
    public class AccessDatabase : DBConnnection
    {
        #region "Private Methods"
       #region Database related methods.

       /// <summary>
       /// Method returns the name of the database
       /// </summary>
       /// <param name="s">Name of the database file</param>
       /// <returns></returns>
       private string GetDatabaseName(string s)
       {
           try
           {
                 // Example: "Hist_Orders" gives "Hist". If there is no underscore (-1) or the
                 // underscore comes first (0), the result is an empty string, so GetTables then
                 // yields just ".mdb".
                 int i = s.IndexOf("_");
                if (i > 0)
               return s.Substring(0, i);
                else
                    return "";
           }
           catch (Exception ex)
           {
               throw ex;
           }
       }

       /// <summary>
       /// Returns the name of the table from the filename
       /// </summary>
       /// <param name="s">filename</param>
       /// <returns></returns>
       private string GetTableName(string s)
       {
           try
           {
                 // Example: "Hist_Orders" gives "Orders". With no underscore, IndexOf returns -1,
                 // so Substring(0, Length) returns the whole name unchanged.
                 int i = s.IndexOf("_");
               return s.Substring(i+1, s.Length-i-1);
           }
           catch (Exception ex)
           {

               throw ex;
           }
       }
        #endregion
       #endregion

       #region PUBLIC METHODS
       /// <summary>
       /// Gets Table name and Database (filename) from the database.
       /// </summary>
       /// <param name="conn">Connection</param>
       /// <returns>DataTable</returns>
       public DataTable GetTables(OleDbConnection conn)
       {
           DataTable dtList = null;
           // Result handed to the caller, with one row per user table holding the file name and
           // the table name split from the prefixed name.
           DataTable dt = new DataTable("TablesToUpdate");
           try
           {

               if (conn.State != ConnectionState.Open)
                   conn.Open();

               dt.Columns.Add("DatabaseName");
               dt.Columns.Add("TableName");

               // The fourth restriction is TABLE_TYPE, so only user tables are listed and views
               // and system tables are left out. The null restrictions match any catalog, schema
               // and name.
               dtList = conn.GetSchema("Tables", new string[4] { null, null, null, "TABLE" });

               for (int i = 0; i < dtList.Rows.Count; i++)
               {
                   // Column 2 of the Tables schema is TABLE_NAME.
                   string fn = dtList.Rows[i][2].ToString();
                   // Example: a table "Hist_Orders" becomes the row ("Hist.mdb", "Orders").
                   dt.Rows.Add(new object[] { GetDatabaseName(fn) +  ".mdb", GetTableName(fn) });

               }

               return dt;

           }
           catch (Exception ex)
           {
               Common.objLogger.Write("Problem occurred in AccessDatabase. " + Environment.NewLine + ex.Message, true);
               
               throw ex;
           }
           finally {
               // The connection is closed on success and on failure, so the caller gets it back
               // closed even if it was open on entry.
               conn.Close();
           }
       }

       /// <summary>
       /// Method checks if a table already exists in 
       /// the specified database.
       /// </summary>
       /// <param name="tableName">Table to be found in the database</param>
       /// <param name="fullDatabaseFilename">Full database file name.</param>
       /// <returns></returns>
       public bool IsTableExists(string tableName, string fullDatabaseFilename)
       {
           OleDbConnection conn = new OleDbConnection();
           conn = GetConnectionOLEDB(fullDatabaseFilename);

           DataTable dataTableResult = new DataTable();

           try
           {
               if (conn.State != ConnectionState.Open)
                   conn.Open();

               // Restrictions are catalog, schema and table name. With no type restriction, a row
               // of any table type with that exact name counts as a match.
               dataTableResult = conn.GetSchema("TABLES", new string[] { null, null, tableName });

               if (dataTableResult.Rows.Count > 0)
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
               Common.objLogger.Write("Problem occurred in AccessDatabase.IsTableExists" + Environment.NewLine + ex.Message, true);
               throw ex;
           }
           finally
           {
               dataTableResult.Dispose();
               // Disposes, and so closes, the connection when it is still open at exit.
               if (conn.State == ConnectionState.Open)
                   conn.Dispose();


           }
       }

       /// <summary>
       /// Method that drops the specified table from the database.
       /// </summary>
       /// <param name="tableName">name of the table</param>
       /// <param name="fullDatabaseFilename">Full database file name.</param>
       /// <returns>bool</returns>
       public bool DropTable(string tableName, string fullDatabaseFilename)
       {
           OleDbConnection conn = GetConnectionOLEDB(fullDatabaseFilename);
           OleDbCommand command = new OleDbCommand();

           try
           {
               if (conn.State != ConnectionState.Open)
                   conn.Open();

               // The name is trimmed and bracketed, so a name containing spaces is read as one
               // identifier.
               command.CommandText = "DROP TABLE [" + tableName.Trim() + "]";

               //Data in command
               command.CommandType = CommandType.Text;
               command.Connection = conn;

                        int result = command.ExecuteNonQuery();
                       // Returns true only when ExecuteNonQuery reports 0; any other count,
                       // including -1, returns false. Dropping a table that does not exist raises
                       // an exception instead, which is logged and rethrown.
                       if (result == 0)
                       { return true; }
                       else
                       { return false; }
           }
           catch (Exception ex)
           {
               Common.objLogger.Write("Problem occurred in AccessDatabase. " + Environment.NewLine + ex.Message, true);
               throw ex;
           }
           finally
           {
               if (conn.State == ConnectionState.Open)
                   conn.Dispose();
           }
       }

       /// <summary>
       /// Method copies the data from the historic table to a 
       /// corresponding table in workingDatabase
       /// </summary>
       /// <param name="tableName">name of the table</param>
       /// <param name="SourceConn">Source Connection (SourceDatabase)</param>
       /// <param name="targetConn">Target Connection (working database)</param>
       /// <returns>true if rows were copied</returns>
       public bool CopyData(string tableName, OleDbConnection SourceConn, OleDbConnection targetConn)
       {
           OleDbCommand command = new OleDbCommand();
           int result = 0;
           string tableNameTrimmed;
           string sql=string.Empty;
           // Appends the password so the external-database clause below can open the
           // password-protected source file; DataSource is the source file path.
           string fullSourceDatabaseFilename = SourceConn.DataSource + "; pwd=" + Common.DBPassword;

            // Drops everything up to and including the first underscore, so "Hist_Orders" becomes
            // "Orders". Without an underscore IndexOf gives -1 and the whole name is kept.
            tableNameTrimmed= tableName.Substring(tableName.Trim().IndexOf("_")+1);

           try
           {

               if (SourceConn.State != ConnectionState.Open) SourceConn.Open();
               if (targetConn.State != ConnectionState.Open) targetConn.Open();

               // Runs on the target connection, where Jet's [MS Access; DATABASE=...;] prefix
               // reads the source table straight from the source file. Example for "Hist_Orders":
               // INSERT INTO [Orders] SELECT * FROM the source path and password clause, then
               // .[Hist_Orders]. SELECT * requires both tables to have matching column order.
               sql = @"Insert into [" + tableNameTrimmed + "] SELECT * FROM " +
                         "[MS Access; DATABASE=" + fullSourceDatabaseFilename + ";]." +
                         "[" + tableName.Trim() + "]";

                    command.CommandText = sql;

                    //Data in command
                    command.CommandType = CommandType.Text;
                    command.Connection = targetConn;

                    result = command.ExecuteNonQuery();

                    // An empty source table inserts no rows and returns false; this is not treated
                    // as an error.
                    if (result < 1)
                        return false;

                    return true;

                
           }
           catch (Exception ex)
           {
               Common.objLogger.Write("Problem occurred in AccessDatabase.CopyData " + Environment.NewLine + ex.Message, true);
               throw ex;
           }
           finally
           {
               // Both connections passed in are disposed here, so the caller cannot reuse them
               // after this call.
               if (SourceConn.State == ConnectionState.Open) SourceConn.Dispose();
               if (targetConn.State == ConnectionState.Open)  targetConn.Dispose();
           }
       }

       /// <summary>
       /// Creates a new table in workstation with the same schema 
       /// as in the HistoricDatabase
       /// </summary>
       /// <param name="tableName">name of the table</param>
       /// <param name="fullSourceDatabaseFilename">full filename of the historic database</param>
       /// <param name="fullTargetDatabaseFilename">full filename of the workstation database</param>
       /// <returns>True if done correctly</returns>
       public bool CopyTableSchema(string tableName, string fullSourceDatabaseFilename, string fullTargetDatabaseFilename)
       {
           // Single primary-key index for the new table, created by the first key column found.
           Index index = null;

           ADODB.Connection sourceConn = new ADODB.Connection();
           ADODB.Connection targetConn = new ADODB.Connection();

           Catalog sourceCatalog = new Catalog();
           Catalog targetCatalog = new Catalog();

           try
           {
               string sourceFilename = fullSourceDatabaseFilename;

               //Construct connection string for Source Technical Database
               string sourceConnStr = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; OLE DB Services = -4;", sourceFilename, Common.DBPassword);


               //Open Source Technical Database Connection
               sourceConn.ConnectionString = sourceConnStr;
               // Only the source catalog is read, so the source is opened in read mode.
               sourceConn.Mode = ConnectModeEnum.adModeRead;
               sourceConn.Open("", "", "", -1);

               string targetFilename = fullTargetDatabaseFilename;

               //Construct connection string for target database
               string targetConnStr = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; OLE DB Services = -4;", targetFilename, Common.DBPassword);

               //open connection
               targetConn.ConnectionString = targetConnStr;
               // The target is opened without denying shared access, so other connections to the
               // file stay possible while the table is appended.
               targetConn.Mode = ConnectModeEnum.adModeShareDenyNone;
               targetConn.Open("", "", "", -1);

               //Catalogs are used to access and modify the schema of database
               sourceCatalog.ActiveConnection = sourceConn;
               targetCatalog.ActiveConnection = targetConn;

               ADOX.Table sourceTable = null;

               //Get the recordset that contains the columns
               sourceTable = sourceCatalog.Tables[tableName.Trim()];

               ADOX.Table newTable = new ADOX.Table();
               newTable.ParentCatalog = targetCatalog;

               //create a new ado table

               string name = sourceCatalog.Tables[tableName.Trim()].Name;
               // Strips the target file's base name plus an underscore from the source table name.
               // Example: target "Work.mdb" gives "Work_", so source table "Work_Orders" becomes
               // "Orders". Replace removes every occurrence, not just a leading one. A name
               // without that text is kept as is.
               name = name.Replace(Path.GetFileName(fullTargetDatabaseFilename).Replace(".mdb", "_"),string.Empty);

               newTable.Name = name;

               ADOX.Column newColumn = null;

               DataTable dtIndex = new DataTable();
               dtIndex.Columns.Add("FieldName");
               dtIndex.Columns.Add("Type");
               // Collects the columns of every primary-key index of the source table; the Type
               // column holds the index name.
               foreach (ADOX.Index currentIndex in sourceCatalog.Tables[tableName].Indexes)
               {
                        if (currentIndex.PrimaryKey)
                        {
                            foreach (ADOX.Column keyColumn in currentIndex.Columns)
                            {
                                dtIndex.Rows.Add(new object[] { keyColumn.Name, currentIndex.Name });
                            }
                        }
               }

               foreach (ADOX.Column column in sourceTable.Columns)
               {
                   // Each source column is rebuilt with its type, size, precision, scale,
                   // attributes and name.
                   newColumn = new ADOX.Column();
                   newColumn.Type = column.Type;
                   newColumn.DefinedSize = column.DefinedSize;
                   newColumn.ParentCatalog = targetCatalog;
                   newColumn.Precision = column.Precision;
                   newColumn.DefinedSize = column.DefinedSize;
                   newColumn.Attributes = column.Attributes;
                   newColumn.Name = column.Name;
                   newColumn.NumericScale = column.NumericScale;
                   newTable.Columns.Append(newColumn, ADOX.DataTypeEnum.adVarWChar, 0);
                   DataRow[] drFixed = dtIndex.Select("FieldName ='" + column.Name + "'");
                  
                   if (drFixed.Length != 0)
                    {
                    // All key columns go into one index named after the first key column seen, for
                    // example "idx_ID". Key columns are added in the source table's column order,
                    // not in the source index order.
                    if (index == null)
                    {
                    index = new Index();
                    index.Name = "idx_"+ column.Name;
                    index.PrimaryKey = true;
                    }
                    index.Columns.Append(column.Name, ADOX.DataTypeEnum.adVarWChar, 0);
                    }
               }

               // The index is added only when at least one key column was found. Missing.Value
               // leaves out the optional Columns argument.
               if (index != null)
                   newTable.Indexes.Append(index, System.Reflection.Missing.Value);

               // Appending to the target catalog creates the table in the target file. If a table
               // with that name already exists, this throws.
               targetCatalog.Tables.Append(newTable);
               return true;
           }
           catch (Exception ex)
           {
               throw ex;
           }
           finally
           {
               // Connections are closed and catalogs detached on every exit path.
               sourceConn.Close();
               targetConn.Close();
               sourceCatalog.ActiveConnection = null;
               targetCatalog.ActiveConnection = null;
           }
       }

        #endregion PUBLICMETHODS
    }
}
