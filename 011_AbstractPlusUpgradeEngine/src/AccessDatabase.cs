/*
 * Copies tables between Jet/Access database files and reads their schema, using OLE DB for SQL and
 * ADOX with ADODB for table definitions. CopyTable drives the work: it checks the target for the
 * table, may drop it, rebuilds its columns and primary key in CopyTableSchema, then fills it from
 * the source file in CopyData. Except CopyTableSchema, which opens its own ADO connections from
 * the given connection strings, each public method opens its OleDbConnection if needed and closes
 * it in finally, so each helper reopens what the last one closed. Names are bracketed by QuoteName
 * before entering SQL, and errors are logged through Common.objLogger and rethrown.
 */
using ADODB;
using ADOX;
using System;
using System.Data;
using System.Data.OleDb;

namespace AbstractPlus.UpgradeEngine
{
    /// <summary>
    /// Solo class for Access Database schema level Data copy operations
    /// Uses ADOX & ADODB Microsoft COM libraries and OLEDB connections
    /// 
    /// </summary>
    public class AccessDatabase : DBConnnection
    {
        /// <summary>
        /// Extracts filename from string that follows database standard naming convention
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        /// 
        private string GetDatabaseName(string s)
        {
            try
            {
                // Takes the text before the first underscore. For "Main_Patients" delimiterPos is
                // 4 and the result is "Main". With no underscore IndexOf gives -1, and with a
                // leading underscore it gives 0; both cases return an empty string.
                int delimiterPos = s.IndexOf("_");
                if (delimiterPos > 0)
                {
                    return s.Substring(0, delimiterPos);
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
        /// Extracts table name from string that follows database standard naming convention
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        private string GetTableName(string s)
        {
            try
            {
                // Takes everything after the first underscore: "Main_Patients" gives "Patients"
                // and "A_B_C" gives "B_C". Without an underscore delimiterPos is -1, so the start
                // is 0 and the length is the full length, and the whole name comes back unchanged.
                int delimiterPos = s.IndexOf("_");
                return s.Substring(delimiterPos + 1, s.Length - delimiterPos - 1);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Trims a name and wraps it in brackets for Jet SQL, so "  Patients " becomes
        /// "[Patients]". Null, blank, or names containing [ or ] raise ArgumentException, because a
        /// bracket inside the name would end or nest the quoted identifier.
        /// </summary>
        private static string QuoteName(string name)
        {
            string trimmed = (name ?? string.Empty).Trim();
            if (trimmed.Length == 0 || trimmed.IndexOf(']') >= 0 || trimmed.IndexOf('[') >= 0)
            {
                throw new ArgumentException("Invalid table name: " + name);
            }
            return "[" + trimmed + "]";
        }

        /// <summary>
        /// Generates a DataTable for tablenam  & databasename
        /// </summary>
        /// <param name="conn"></param>
        /// <returns></returns>
        public DataTable GetTables(OleDbConnection conn)
        {
            DataTable dtTables = null;
            // set return table structure
            DataTable dtTablesToUpdate = new DataTable("TablesToUpdate");
            
            try
            {
                // The caller's connection is opened here and closed in finally whatever happens,
                // so it ends up closed even if it arrived open.
                if (conn.State != ConnectionState.Open)
                {
                        conn.Open();
                }
                   
                 
                    // build the schema of the DataTable
                    dtTablesToUpdate.Columns.Add("DatabaseName");
                    dtTablesToUpdate.Columns.Add("TableName");
               

                // get all tables in the database
               
                String[] restrictions = new String[4];
                // The restriction slots are catalog, schema, table name and table type. Only the
                // type is set, so every table is listed but only those whose type is exactly
                // TABLE, leaving out other types such as views.
                restrictions[3] = "TABLE";
                dtTables = conn.GetSchema("Tables", restrictions);

                // put the table names in the datatable
                for (int i = 0; i < dtTables.Rows.Count; i++)
                {
                    // Column 2 of the Tables schema rowset is TABLE_NAME. Each name is split at
                    // its first underscore: "Main_Patients" becomes DatabaseName "Main.mdb" and
                    // TableName "Patients", while "Lookup" becomes ".mdb" and "Lookup".
                    string fullTableName = dtTables.Rows[i][2].ToString();
                    dtTablesToUpdate.Rows.Add(
                        new Object[]
                        {
                            GetDatabaseName(fullTableName) + ".mdb",
                            GetTableName(fullTableName)
                        });
                }

                return dtTablesToUpdate;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in AccessDatabase. " + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
            }
        }
        
        /// <summary>
        /// Checks existence of a table in a database
        /// </summary>
        /// <param name="tableName"></param>
        /// <param name="fullDatabaseFilename"></param>
        /// <returns></returns>
        public bool IsTableExists(string tableName, string fullDatabaseFilename)
        {
            // Builds its own connection from the file path, so the caller needs no open
            // connection.
            OleDbConnection conn = new OleDbConnection();
            conn = (GetConnectionOLEDB(fullDatabaseFilename));

            DataTable ds = new DataTable();
          
            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                // Only the table-name slot is restricted, so an object of that name counts as
                // existing whatever its type. The overload that takes a connection also requires
                // type TABLE.
                ds = conn.GetSchema("TABLES", new String[] { null, null, tableName});

                if (ds.Rows.Count > 0)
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
                ds.Dispose();
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// Drops Table from database
        /// </summary>
        /// <param name="tableName"></param>
        /// <param name="fullDatabaseFilename"></param>
        /// <returns></returns>
        public bool DropTable(string tableName, string fullDatabaseFilename)
        {
            // Opens a fresh connection to the named file. QuoteName runs only after the open, so
            // an invalid name still opens the file; the exception is then logged and the file
            // closed in finally.
            OleDbConnection conn = GetConnectionOLEDB(fullDatabaseFilename);
            OleDbCommand myCommand = new OleDbCommand();

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                myCommand.CommandText =
                      "DROP TABLE " + QuoteName(tableName);

                myCommand.CommandType = CommandType.Text;

                myCommand.Connection = conn;

                // True comes back only when the provider reports zero affected rows for the DROP;
                // any other count gives false. Provider errors arrive as exceptions, which are
                // logged and rethrown.
                if (myCommand.ExecuteNonQuery() == 0)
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
                Common.objLogger.Write("Problem occurred in AccessDatabase. " + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// Copies data from one table to another
        /// </summary>
        /// <param name="tableName"></param>
        /// <param name="SourceConn"></param>
        /// <param name="targetConn"></param>
        /// <returns></returns>
        public bool CopyData(string tableName, OleDbConnection SourceConn, OleDbConnection targetConn)
        {
            OleDbCommand myCommand = new OleDbCommand();
            string tableToCreate;
            string queryString = string.Empty;
            // Holds the source file path plus the password. It goes inside Jet's external-database
            // bracket, so that the statement running on the target connection can read the source
            // file directly.
            string databasePath = SourceConn.DataSource + "; pwd=" + Common.gDatabasePassword;

            // QuoteName trims both names as well, so the rows go into a table with the same name
            // in the target.
            tableToCreate = tableName.Trim();
            try
            {
                // The statement runs only on targetConn. SourceConn is still opened here and is
                // closed in finally along with the target.
                if (SourceConn.State != ConnectionState.Open)
                {
                    SourceConn.Open();
                }

                if (targetConn.State != ConnectionState.Open)
                {
                    targetConn.Open();
                }

                // For table "Patients" the text reads Insert into [Patients] SELECT * FROM [MS
                // Access;DATABASE=<source file>; pwd=<password>;].[Patients], which copies every
                // source row in a single statement.
                queryString = "Insert into " + QuoteName(tableToCreate) + " SELECT * FROM " +
                                "[MS Access;DATABASE=" + databasePath + ";]." +
                                QuoteName(tableName);

                myCommand.CommandText =
                    queryString;

                myCommand.CommandType = CommandType.Text;

                myCommand.Connection = targetConn;

                // Success means at least one row was inserted, so an empty source table returns
                // false even though nothing failed.
                if (myCommand.ExecuteNonQuery() >= 1)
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
                Common.objLogger.Write("Problem occurred in AccessDatabase.CopyData " + Environment.NewLine + ex.Message, true);

                throw ex;
            }
            finally
            {
                if (SourceConn.State != ConnectionState.Closed)
                {
                    SourceConn.Close();
                }
                if (targetConn.State != ConnectionState.Closed)
                {
                    targetConn.Close();
                }
            }
        }

        /// <summary>
        /// Copies Access Table schema to target database
        /// </summary>
        /// <param name="tableName"></param>
        /// <param name="SourceConn"></param>
        /// <param name="targetConn"></param>
        /// <returns></returns>
        public bool CopyTableSchema(string tableName, OleDbConnection SourceConn, OleDbConnection targetConn)
        {
            // ADOX catalogs attach to ADODB connections, so new ADO connections are opened from
            // the OLE DB connection strings. The OleDbConnection objects themselves are not opened
            // here.
            ADODB.Connection srcAdoConn = new ADODB.Connection();
            ADODB.Connection targetAdoConn = new ADODB.Connection();

            ADOX.Catalog adoxSrcCatalog = new Catalog();
            ADOX.Catalog adoxTargetCatalog = new Catalog();

            ADOX.Table tbl = new Table();
            ADOX.Table newTable = new Table();

            ADOX.Column col;
            ADOX.Column newCol;
            ADOX.Index idx = null;

            try
            {
                // connect to source and target database via ADO connection

                srcAdoConn.ConnectionString = SourceConn.ConnectionString;
                // The source is opened read-only. The target uses share-deny-none, so other
                // connections to the same file are not locked out while the catalog is attached.
                srcAdoConn.Mode = ConnectModeEnum.adModeRead;
                srcAdoConn.Open();

                targetAdoConn.ConnectionString = targetConn.ConnectionString;
                targetAdoConn.Mode = ConnectModeEnum.adModeShareDenyNone;
                targetAdoConn.Open();

                // set the Adox Catalog for source and target

                adoxSrcCatalog.ActiveConnection = srcAdoConn;

                adoxTargetCatalog.ActiveConnection = targetAdoConn;

                // get source table

                tbl = adoxSrcCatalog.Tables[tableName.Trim()];

                // set target table

                newTable = new Table();
                newTable.ParentCatalog = adoxTargetCatalog;

                string suffix = adoxSrcCatalog.Tables[tableName.Trim()].Name;

                newTable.Name = tableName;

                newCol = new Column();

                // Each primary-key column name is stored with its source index name in the "Type"
                // column. The table serves only as a lookup while the columns are copied.
                DataTable dtPK = new DataTable();
                dtPK.Columns.Add("FieldName");
                dtPK.Columns.Add("Type");

                // Every column of each primary-key index is recorded, so a composite key is
                // rebuilt whole.
                foreach (ADOX.Index adoxIdx in adoxSrcCatalog.Tables[tableName].Indexes)
                {
                    if (adoxIdx.PrimaryKey == true)
                    {
                        foreach (ADOX.Column keyCol in adoxIdx.Columns)
                        {
                            dtPK.Rows.Add(new Object[]
                               {
                                keyCol.Name,
                                adoxIdx.Name
                               });
                        }
                    }
                }

                // prepare to construct the target table
                // iterate through the source table and prepare the table columns

                foreach (ADOX.Column adoxCol in tbl.Columns)
                {
                    //  copy schema to target

                    newCol = new Column();

                    // Type, size, precision, scale and attributes such as nullability are taken
                    // from the source column before the column is appended to the new table.
                    newCol.Type = adoxCol.Type;
                    newCol.DefinedSize = adoxCol.DefinedSize;
                    newCol.ParentCatalog = adoxTargetCatalog;
                    newCol.Precision = adoxCol.Precision;
                    newCol.DefinedSize = adoxCol.DefinedSize;
                    newCol.Attributes = adoxCol.Attributes;
                    newCol.Name = adoxCol.Name;
                    newCol.NumericScale = adoxCol.NumericScale;
                    newTable.Columns.Append(newCol, ADOX.DataTypeEnum.adVarWChar, 0);

                    // A source column belongs to the primary key when dtPK has a row with its
                    // name.
                    if (dtPK.Select("FieldName ='" + adoxCol.Name + "'").Length > 0)
                    {
                        // All key columns share one primary index named idx_ plus the first key
                        // column name.
                        if (idx == null)
                        {
                            idx = new ADOX.Index();
                            idx.Name = "idx_" + adoxCol.Name;
                            idx.PrimaryKey = true;
                        }
                        // Key columns are added in the order they appear in the source table's
                        // column list, which can differ from their order in the source index.
                        idx.Columns.Append(adoxCol.Name, ADOX.DataTypeEnum.adVarWChar, 0);
                    }
                }

                // A source table without a primary key gets no index. Indexes that are not primary
                // keys are not gathered, so they are not recreated.
                if (idx != null)
                {
                    newTable.Indexes.Append(idx);
                }

                // save the target table

                adoxTargetCatalog.Tables.Append(newTable);

                // This method has no other way to end: it returns true once the table is appended,
                // and any failure throws.
                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in CopyTableSchema " + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                // An ADO State is an int bitmask. Comparing it with ConnectionState.Closed, which
                // is 0, treats any non-zero state as open.
                if (srcAdoConn.State != (int)ConnectionState.Closed)
                {
                    srcAdoConn.Close();
                }

                if (targetAdoConn.State != (int)ConnectionState.Closed)
                {
                    targetAdoConn.Close();
                }
                // Detaching the catalogs releases their references to the connections closed
                // above.
                adoxSrcCatalog.ActiveConnection = null;
                adoxTargetCatalog.ActiveConnection = null;
            }

        }

        /// <summary>
        /// Copies Access Table from one database to another
        /// validates table existence in target and sets the "Replace" behavior
        /// </summary>
        /// <param name="tableName"></param>
        /// <param name="IsReplaceable"></param>
        /// <param name="SourceConn"></param>
        /// <param name="targetConn"></param>
        /// <param name="msg"></param>
        /// <returns></returns>
        public bool CopyTable(string tableName, Boolean IsReplaceable, OleDbConnection SourceConn, OleDbConnection targetConn, ref string msg)
        {
            // Holds first the DropTable result and then the CopyTableSchema result, and is
            // returned as the method's outcome.
            bool bCopiedTableSchema = false;
            try
            {
                // Every helper called below closes the connection it is given in finally, so these
                // opens last only until the first helper. DropTable and CopyData reopen the
                // connection, and CopyTableSchema opens its own ADO connections.
                if (SourceConn.State != ConnectionState.Open)
                {
                    SourceConn.Open();
                }

                if (targetConn.State != ConnectionState.Open)
                {
                    targetConn.Open();
                }

                // Uses the overload that counts only objects of type TABLE.
                if (IsTableExists(targetConn, tableName))
                {
                    // Replacing drops the target table first, so its rows are gone before the copy
                    // starts. If a later step throws, the target is left without the table or with
                    // an empty one.
                    if (IsReplaceable)
                    {
                        bCopiedTableSchema = DropTable(targetConn, tableName);

                        // msg is overwritten at each step, so after an exception it names the last
                        // step that was reached.
                        msg = "Table " + tableName + " dropped successfully";

                        if (bCopiedTableSchema)
                        {
                            bCopiedTableSchema = CopyTableSchema(tableName, SourceConn, targetConn);

                            msg = "Table schema for " + tableName + " copied successfully";
                        }
                        else
                        {
                            msg = "Failed to copy Table schema for " + tableName;

                            Common.objLogger.Write("Problem found copying schema for " + tableName, true);

                            throw new Exception("Could not copy schema for : " + tableName);
                        }

                        if (bCopiedTableSchema)
                        {
                            CopyData(tableName, SourceConn, targetConn);

                            msg = "Data copied for " + tableName + " successfully";
                        }
                        else
                        {
                            msg = "Problem found copying Table " + tableName;

                            Common.objLogger.Write("Problem found copying data for " + tableName, true);

                            throw new Exception("Problem found copying data for " + tableName);
                        }
                    }
                    else
                    {
                        // Nothing is changed here: msg states the reason and the method returns
                        // false.
                        msg = "Table " + tableName + " is not replaceable without loosing data";
                    }
                }
                else
                {
                    // When the target lacks the table, it is created from the source schema and
                    // then filled.
                    bCopiedTableSchema = CopyTableSchema(tableName, SourceConn, targetConn);

                    if (!bCopiedTableSchema)
                    {
                        msg = "Problem found copying schema for " + tableName;

                        Common.objLogger.Write("Problem found copying schema for " + tableName, true);

                        throw new Exception("Could not copy schema for : " + tableName);
                    }

                    if (bCopiedTableSchema)
                    {
                        CopyData(tableName, SourceConn, targetConn);

                        msg = "Copied data for " + tableName + "successfully";
                    }
                    else
                    {
                        msg = "Problem found copying data for " + tableName;

                        Common.objLogger.Write("Problem found copying data for " + tableName, true);

                        throw new Exception("Problem found copying data for " + tableName);
                    }
                }

                return bCopiedTableSchema;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in CopyTable " + System.Environment.NewLine + ex.Message, true);

                throw ex;
            }
            finally
            {
                if (SourceConn.State != ConnectionState.Closed)
                {
                    SourceConn.Close();
                }

                if (targetConn.State != ConnectionState.Closed)
                {
                    targetConn.Close();
                }
            }
        }

        /// <summary>
        /// Checks for Table existence in a database
        /// </summary>
        /// <param name="dbConn"></param>
        /// <param name="table"></param>
        /// <returns></returns>
        public bool IsTableExists(OleDbConnection dbConn, string table)
        {
            try
            {

                if (dbConn.State != ConnectionState.Open)
                {
                    dbConn.Open();
                }

                DataTable schemaTable;

                // Slot 2 holds the table name and slot 3 the type, so only an object with that
                // name and type TABLE counts. A view with the same name returns false.
                String[] restrictions = new String[4];
                restrictions[2] = table;
                restrictions[3] = "TABLE";

                schemaTable = dbConn.GetSchema("Tables", restrictions);

                if (schemaTable.Rows.Count > 0)
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in CopyTable " + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {

                // The caller's connection is closed even if it arrived open, which is why
                // CopyTable's later helpers have to reopen it.
                if (dbConn.State != ConnectionState.Closed)
                {
                    dbConn.Close();
                }
            }
        }

        /// <summary>
        /// Drops a table from databasse
        /// </summary>
        /// <param name="dbConn"></param>
        /// <param name="table"></param>
        /// <returns></returns>
        public bool DropTable(OleDbConnection dbConn, string table)
        {
            OleDbCommand myCommand = new OleDbCommand();
           


            try
            {

                if ((dbConn.State != ConnectionState.Open))
                {
                    dbConn.Open();
                }
               

                myCommand.CommandText = "DROP TABLE " + QuoteName(table);
                myCommand.Connection = dbConn;
                // The affected-row count is ignored. True is returned whenever the statement runs,
                // so in CopyTable the DropTable result is always true unless an exception is
                // thrown.
                myCommand.ExecuteNonQuery();

                return true;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in CopyTable " + System.Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (dbConn.State != ConnectionState.Closed)
                {
                    dbConn.Close();
                }
            }
        }
    }
}
