/*
 * Moves tables between password-protected Jet (.mdb) databases, where a table's name carries its
 * target database as a prefix before the first underscore. GetTables lists the tables of an open
 * connection and splits each name into a database file and a bare table name. The other public
 * methods act on one table: IsTableExists and DropTable check for it or remove it in a target
 * file, and CopyTableSchema recreates its columns and primary key there under the bare name.
 * CopyData then fills that bare-named target table with one cross-database INSERT, so the table
 * must already exist in the target.
 */
using System;
using System.Data.OleDb;
using System.Data;
using System.IO;
using System.Reflection;
using ADODB;
using ADOX;

namespace LorraNo.Autoupdate
{
    /// <summary>
    /// Inherits OpenOleDbConnection from DBConnnection, which supplies the connections that
    /// IsTableExists and DropTable use.
    /// </summary>
    public class AccessDatabase: DBConnnection
    {
        /// <summary>
        /// Return the database name from the name of the table that contains the underscore character.
        /// </summary>
        private string GetDatabaseName(string s)
        {
            // A prefix is returned only when the underscore comes after the first character:
            // "Sales_Orders" gives "Sales", while "Orders" (IndexOf -1) and "_Orders" (index 0)
            // both give an empty string.
            int intDelimiterPos = 0;
            try
            {
                intDelimiterPos = s.IndexOf("_");
                if (intDelimiterPos > 0)
                {
                    return s.Substring(0, intDelimiterPos);
                }
                else
                {
                    return "";
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Return the name of the table.
        /// </summary>
        private string GetTableName(string s)
        {
            // Keeps everything after the first underscore: "Sales_Orders" gives "Orders" and
            // "A_B_C" gives "B_C". With no underscore, IndexOf returns -1, so the substring starts
            // at 0 and the whole name comes back unchanged.
            int intDelimiterPos = 0;
            try
            {
                intDelimiterPos = s.IndexOf("_");
                return s.Substring(intDelimiterPos + 1, s.Length - intDelimiterPos - 1);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Return all of the tables in the Access Database that is updatable
        /// </summary>
        public DataTable GetTables(OleDbConnection conn)
        {
            // Each result row pairs a database file with a bare table name. Table "Sales_Orders"
            // becomes ("Sales.mdb", "Orders"), and an unprefixed "Orders" becomes (".mdb",
            // "Orders") because GetDatabaseName returns an empty string for it.
            DataTable dtTables = null;
            DataTable dtTablesToUpdate = new DataTable("TablesToUpdate");
            string[] restrictions = null;
            int x;
            string s;

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                dtTablesToUpdate.Columns.Add("DatabaseName");
                dtTablesToUpdate.Columns.Add("TableName");

                // The fourth restriction of the OLE DB Tables schema is TABLE_TYPE, so only
                // entries of type TABLE are listed, not views or system tables.
                restrictions = new string[4];
                restrictions[3] = "TABLE";

                dtTables = conn.GetSchema("Tables", restrictions);

                for (x = 0; x < dtTables.Rows.Count; x++)
                {
                    // Column 2 of the Tables schema rows holds TABLE_NAME.
                    s = dtTables.Rows[x][2].ToString();
                    dtTablesToUpdate.Rows.Add(GetDatabaseName(s) + ".mdb", GetTableName(s));
                }
                return dtTablesToUpdate;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in AccessDatabase. " + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                // The connection is closed here even if the caller passed it in already open.
                conn.Close();
            }
        }

        /// <summary>
        /// Check if the table exists in the Microsoft Access Database
        /// </summary>
        public bool IsTableExists(string tableName, string fullDatabaseFilename)
        {
            OleDbConnection conn = new OleDbConnection();
            Boolean result;

            //Open the connection
            conn = OpenOleDbConnection(fullDatabaseFilename);
            DataTable DT = new DataTable();

            // The connection is opened before this try, so a failure to open it is logged by
            // OpenOleDbConnection and never reaches this catch or finally.
            try
            {
                // The third restriction is TABLE_NAME, and no type is given, so any schema entry
                // with exactly that name counts as existing.
                DT = conn.GetSchema("TABLES", new string[] { null, null, tableName });
                if (DT.Rows.Count > 0)
                {
                    result = true;
                }
                else
                {
                    result = false;
                }
                return result;
            }
            catch (Exception ex)
            {
                //Logging Section
                Common.objLogger.Write("Problem occurred in AccessDatabase.IsTableExists" + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                //Release resources
                DT.Dispose();
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Dispose();
                }
            }
        }

        /// <summary>
        /// Drop the table.  This is important as each local Microsoft Access database is not capable of having schema changes. 
        /// </summary>
        public Boolean DropTable(string tableName, string fullDatabaseFilename)
        {
            OleDbConnection conn = OpenOleDbConnection(fullDatabaseFilename);
            OleDbCommand cmd = new OleDbCommand();
            int result;

            try
            {
                // The trimmed name is bracketed so that names containing spaces still parse as one
                // identifier.
                cmd.CommandText = "DROP TABLE [" + tableName.Trim() + "]";
                cmd.CommandType = CommandType.Text;
                cmd.Connection = conn;
                result = cmd.ExecuteNonQuery();
                // Returns true only when ExecuteNonQuery reports zero affected rows; any other
                // count gives false. A missing table raises an error, which is logged and
                // rethrown.
                if (result == 0)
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
                Common.objLogger.Write("Problem occurred in AccessDatabase. " + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                // Disposing closes the connection that was opened at the top, on success and on
                // failure alike.
                conn.Dispose();
            }
        }

        /// <summary>
        /// Copy the rows of the table from the source database into the target database.
        /// </summary>
        public bool CopyData(string tableName, OleDbConnection souceConn, OleDbConnection targetConn)
        {
            OleDbCommand cmd = new OleDbCommand();
            int result = 0;
            string strTableName = null;
            string strSQL = string.Empty;
            // Only the source connection's file path and the shared password are taken from
            // souceConn; the statement itself runs on targetConn.
            string DBName = souceConn.DataSource + "; pwd=" + Common.gDatabasePassword;

            // Strips the database prefix, so "Sales_Orders" becomes "Orders". This matches the
            // name CopyTableSchema gives the table when the target file is Sales.mdb.
            strTableName = tableName.Substring(tableName.Trim().IndexOf("_") + 1);
            
            try
            {
                // The bracketed [MS Access;DATABASE=...;] prefix makes Jet read the prefixed
                // source table from the other file. One statement therefore copies all its rows
                // into the bare-named table, for example INSERT INTO [Orders] SELECT * FROM
                // [...source...].[Sales_Orders].
                strSQL = "Insert into [" + strTableName + "] SELECT * FROM [MS Access;DATABASE=" +
                    DBName +
                    ";].[" + tableName.Trim() + "]";

                cmd.CommandText = strSQL;
                cmd.CommandType = CommandType.Text;
                // targetConn must already be open, because ExecuteNonQuery does not open it.
                cmd.Connection = targetConn;
                result = cmd.ExecuteNonQuery();

                // An empty source table copies zero rows and so returns false rather than raising
                // an error.
                if (result < 1)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in AccessDatabase.CopyData " + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                // Both connections are closed, even though the caller supplied them.
                souceConn.Close();
                targetConn.Close();
            }
        }

        /// <summary>
        /// Copy the table schema from the source database to the target database
        /// </summary>
        public Boolean CopyTableSchema(string tableName, string fullSourceDatabaseFilename, string fullTargetDatabaseFilename)
        {
            // ADOX catalogs read the source table's definition and build a new one in the target.
            // The table exists in the target only after the final Tables.Append.
            Catalog sourceCat = new Catalog();
            Catalog targetCat = new Catalog();
            Table sourceTable;
            Column newColumn;
            Table destTable;
            string strTableName;

            Connection sourceCon = new Connection();
            Connection targetCon = new Connection();

            try
            {
                //source database
                string strSourceDatabaseName = fullSourceDatabaseFilename;

                string sourceConnectionString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; OLE DB Services = -4;", strSourceDatabaseName, Common.gDatabasePassword);
                sourceCon.ConnectionString = sourceConnectionString;
                // Read mode is enough here, because only the source schema is read.
                sourceCon.Mode = ConnectModeEnum.adModeRead;
                sourceCon.Open("", "", "", -1);

                //target database
                string strTargetDatabaseName = fullTargetDatabaseFilename;

                string targetConnectionString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; OLE DB Services = -4;", strTargetDatabaseName, Common.gDatabasePassword);
                targetCon.ConnectionString = targetConnectionString;
                targetCon.Mode = ConnectModeEnum.adModeShareDenyNone;
                targetCon.Open("", "", "", -1);

                // Binding each catalog to its open connection makes Tables and Indexes reflect and
                // change the actual database files.
                sourceCat.ActiveConnection = sourceCon;
                targetCat.ActiveConnection = targetCon;

                sourceTable = null;
                // Looks up the trimmed name; an unknown table makes the indexer throw, and the
                // exception is rethrown.
                sourceTable = sourceCat.Tables[tableName.Trim()];

                destTable = new Table();
                destTable.ParentCatalog = targetCat;
                strTableName = sourceCat.Tables[tableName.Trim()].Name;
                // Removes the target file name turned into a prefix: for target C:\data\Sales.mdb
                // the text "Sales_" is removed, so "Sales_Orders" becomes "Orders". If the file
                // name doesn't match the prefix, the name stays whole. Replace also removes every
                // occurrence, not only a leading one.
                strTableName = strTableName.Replace(Path.GetFileName(fullTargetDatabaseFilename).Replace(".mdb", "_"), string.Empty);

                destTable.Name = strTableName;
                newColumn = null;

                // Gathers the names of the columns in the source table's primary key, so the
                // column loop below can rebuild that key.
                DataTable dtTempIndex = new DataTable();
                dtTempIndex.Columns.Add("FieldNames");
                foreach (Index index in sourceCat.Tables[tableName].Indexes)
                {
                    if (index.PrimaryKey)
                    {
                        foreach (Column keyColumn in index.Columns)
                        {
                            dtTempIndex.Rows.Add(keyColumn.Name);
                        }
                    }
                }

                Index ind = null;
                foreach (Column column in sourceTable.Columns)
                {
                    // Each new column copies its type, size, precision, scale, attributes and name
                    // from the source column and is bound to the target catalog before it is
                    // appended.
                    newColumn = new Column();

                    newColumn.Type = column.Type;
                    newColumn.DefinedSize = column.DefinedSize;
                    newColumn.ParentCatalog = targetCat;
                    newColumn.Precision = column.Precision;
                    newColumn.DefinedSize = column.DefinedSize;
                    newColumn.Attributes = column.Attributes;
                    newColumn.Name = column.Name;
                    newColumn.NumericScale = column.NumericScale;

                    destTable.Columns.Append(newColumn, ADOX.DataTypeEnum.adVarWChar, 0);
                    DataRow[] tempRow = dtTempIndex.Select("FieldNames ='" + column.Name + "'");
                    if (tempRow.Length > 0)
                    {
                        // All key columns go into one primary-key index named after the first key
                        // column met, such as "idx_OrderId". The columns are added in the source
                        // table's column order.
                        if (ind == null)
                        {
                            ind = new Index();
                            ind.Name = "idx_" +  column.Name;
                            ind.PrimaryKey = true;
                        }
                        ind.Columns.Append(column.Name, ADOX.DataTypeEnum.adVarWChar, 0);
                    }
                }
                // No index is added when the source table has no primary key.
                if (ind != null)
                {
                    destTable.Indexes.Append(ind, Missing.Value);
                }

                // Appending to the target catalog creates the table in the target file; the method
                // either returns true here or throws.
                targetCat.Tables.Append(destTable);

                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                // Both connections are closed and both catalogs unbound, whether or not the copy
                // succeeded.
                sourceCon.Close();
                targetCon.Close();
                sourceCat.ActiveConnection = null;
                targetCat.ActiveConnection = null;
            }
        }
    }
}
