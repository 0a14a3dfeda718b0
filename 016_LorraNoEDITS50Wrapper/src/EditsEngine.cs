/*
 * Wraps a native edits engine reached through APIWrapper, so Initialize must run first: it stores
 * the engine's metafile index, and every later native call passes that index back. Metafile
 * contents are read with SQL through GetCursorData, which builds a DataTable from engine
 * callbacks, and most lookup methods are short queries on top of it. Edits run through RunEditset
 * or RunSingleFieldEdit, whose callbacks append results to the shared EditErrors list. The private
 * fields are reset by the method that uses them and then filled by callbacks during a native call,
 * so two such calls overlapping on one instance would mix their results.
 */
using AbstractPlus.Logger;
using AbstractPlus.NAACCRLayout;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace AbstractPlus.EDITS50Wrapper
{
    // This class is here to provide access to the EDITS DLL. 
    public class EditsEngine
    {
        // Private or properties
        private List<TableColumn> columns = new List<TableColumn>();
        /// <summary>
        /// Holds the name and columns of the table most recently requested through
        /// GetTableStructure or its unprotected twin.
        /// </summary>
        private TableHelper structure = new TableHelper();
        /// <summary>
        /// Appended to by TableNameHandler. It is created once and GetTableNames does not reset it,
        /// so each call adds the engine's names to the same list and returns that list.
        /// </summary>
        private List<string> tables = new List<string>();
        /// <summary>
        /// Receives one primary key per row from PKeysHandler during Edit_GetPKeys; the
        /// GetTableData methods then read one row per key in this list.
        /// </summary>
        private List<Int32> PKeys = new List<int>();
        /// <summary>
        /// Set by Edit_Initialize through a ref argument and passed as the first argument to every
        /// engine call; the first Initialize overload treats -1 together with a non-empty error
        /// buffer as a failed open.
        /// </summary>
        private Int32 MetafileIndex = new int();
        /// <summary>
        /// Points at the most recent error built by MyEditResults during a debug run.
        /// </summary>
        private EditError currentError = null;
        /// <summary>
        /// The table under construction: ReadDataHandler adds columns or cell values to it, and
        /// GetCursorData and GetTableData return it.
        /// </summary>
        private DataTable currenttable = null;
        /// <summary>
        /// Acts as a mode switch for ReadDataHandler: while null, each callback adds a column; once
        /// set, each callback writes a value into this row.
        /// </summary>
        private DataRow currentrow = null;
        /// <summary>
        /// Result list of RunEditset and RunSingleFieldEdit; each of them replaces it before
        /// running, and the result callbacks append to it.
        /// </summary>
        private List<EditError> EditErrors;
        /// <summary>
        /// Field list of the error being built: RunEditsHandler replaces it per error and
        /// GetDetailsHandler appends to it.
        /// </summary>
        private List<ErrorField> ErrorFields;

        /// <summary>
        /// Product version of the engine DLL file; the single-argument Initialize sets it to
        /// "error" when the file's version cannot be read.
        /// </summary>
        public string Version { get; set; }
        public Dictionary<int, NAACCRDictionaryItem> NAACCRDictionary { get; set; }
        public List<Editset> Editsets { get; set; }
        /// <summary>
        /// When set, LoadEditset stores the new engine handle on it and RunEditset uses its
        /// ExecuteOption in place of the caller's argument.
        /// </summary>
        public Editset CurrentEditset { get; set; }

        /// <summary>
        /// Opens the metafile and returns the engine's result code, 0 on success. The engine may
        /// write up to 500 characters of error text into ErrBuffer. Any failure is logged under
        /// this method's name and rethrown to the caller.
        /// </summary>
        public int Initialize(string FileName, ref int Version, StringBuilder ErrBuffer)
        {
            try
            {
                int RetVal  = APIWrapper.Edit_Initialize(ref this.MetafileIndex, FileName, ErrBuffer, 500, ref Version);
                // A -1 index with text in the buffer means the engine reported its own message, so
                // that text becomes the exception; any other non-zero result uses the collected
                // engine error text instead.
                if (this.MetafileIndex == -1 & ErrBuffer.ToString() != "")
                {
                    throw new Exception(ErrBuffer.ToString());
                }
                else if (RetVal != 0)
                {
                    throw new Exception(Common.GetEngineErrors(MetafileIndex).ToString());
                }
                // The version here is looked up by the bare DLL file name, while the other
                // overload builds the path from the executable's folder.
                FileVersionInfo AssemblyVersion = FileVersionInfo.GetVersionInfo("edits50.dll");
                this.Version = AssemblyVersion.ProductVersion;
                return RetVal;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.Initialize", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Opens the metafile without exposing the error buffer or version number, and fills
        /// Version from the DLL next to the executable. The engine result is checked only after the
        /// version lookup, and a failed version read is only logged.
        /// </summary>
        public void Initialize(string FileName)
        {
            StringBuilder Buffer = new StringBuilder(new string(' ', 1000));
            Int32 VersionNumber = 0;
            // Here the version number goes into a local and is discarded; Version is filled from
            // the file's product version below.
            int returnValue = APIWrapper.Edit_Initialize(ref this.MetafileIndex, FileName, Buffer, 500, ref VersionNumber);
            try
            {
                // Builds the DLL path from the folder of the running executable, so the version
                // read does not depend on the current directory.
                string EDITS50Path = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "EDITS50.dll");
                UriBuilder Uri = new UriBuilder(EDITS50Path);
                string path = System.Uri.UnescapeDataString(Uri.Path);
                FileVersionInfo AssemblyVersion = FileVersionInfo.GetVersionInfo(EDITS50Path);
                this.Version = AssemblyVersion.ProductVersion;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.Initialize", " Version error " + Environment.NewLine + Ex.Message, true);
                // A failed version read is logged and recorded as "error" but does not stop
                // initialization.
                this.Version = "error";
            }
            // The engine result is checked only after the version block, so a failed open still
            // throws even when the version was read.
            if (returnValue != 0)
            {
                throw new Exception(Common.GetEngineErrors(MetafileIndex).ToString());
            }
        }
        /// <summary>
        /// Returns the tags of every edit linked to the named field through the edit/field pivot,
        /// in cursor order, or an empty list when none match.
        /// </summary>
        public List<string> GetEditTagsByFieldName(string FieldName)
        {
            //Get edit tags that search the field
            List<string> TagList = new List<string>();
            try
            {
                // The field name is put inside a quoted literal after EscapeSql doubles its
                // quotes, so a name such as O'Neil becomes O''Neil in the query.
                string Statement = @"select editname, edittag, fieldpkey, fieldname, fieldnumber from EE_EditFieldsPivot A 
                        join EE_Edits B on a.EditPKey = b.pkey join ee_fields c on a.fieldpkey = c.pkey
                        where fieldname = '" + EscapeSql(FieldName) + "'";
                DataTable records = GetCursorData(Statement);
                foreach (DataRow RowItem in records.Rows)
                {
                    TagList.Add(RowItem["edittag"].ToString());
                }
                return TagList;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditTagsByFieldName", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Same lookup as GetEditTagsByFieldName but keyed on the field number, which is formatted
        /// straight into the query because an integer needs no quoting.
        /// </summary>
        public List<string> GetEditTagsByFieldNumber(int FieldNumber)
        {
            //Get edit tags that search the field
            List<string> TagList = new List<string>();
            try
            {
                string Statement = @"select editname, edittag, fieldpkey, fieldname, fieldnumber from EE_EditFieldsPivot A 
                        join EE_Edits B on a.EditPKey = b.pkey join ee_fields c on a.fieldpkey = c.pkey
                        where fieldnumber = " + FieldNumber.ToString();
                DataTable records = GetCursorData(Statement);
                foreach (DataRow RowItem in records.Rows)
                {
                    TagList.Add(RowItem["edittag"].ToString());
                }
                return TagList;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditTagsByFieldNumber", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Returns an empty string on success or the exception message on failure; unlike most
        /// methods here, it does not rethrow.
        /// </summary>
        public string SuppressEditsByFieldNumber(int FieldNumber, string EditsetTag, string LayoutTag)
        {
            try
            {
                // Load editset
                LoadEditset(EditsetTag, LayoutTag);
                // The tag query is not filtered by editset, so every edit in the metafile that
                // references the field is set, with suppress on and both skip options off, against
                // the given editset tag.
                foreach (string EditTag in GetEditTagsByFieldNumber(FieldNumber))
                {
                    SetEditOptions(EditsetTag, EditTag, 1, 0, 0);
                }
                return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.SuppressEditsByFieldNumber", Ex.Message, true);
                return Ex.Message;
            }
        }
        /// <summary>
        /// Lists every layout name in the metafile in cursor order; an empty metafile table gives
        /// an empty list.
        /// </summary>
        public List<string> GetRecordLayouts()
        {
            string Statement = @"select layoutname from ee_layouts";
            try
            {
                List<string> Layouts = new List<string>();
                DataTable recs = GetCursorData(Statement);
                foreach (DataRow RowItem in recs.Rows)
                {
                    Layouts.Add(RowItem["layoutname"].ToString());
                }
                return Layouts;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetRecordLayouts", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Lists every editset name in the metafile in cursor order.
        /// </summary>
        public List<string> GetEditsets()
        {
            string Statement = @"select editsetname from ee_editsets";
            try
            {
                List<string> Editsets = new List<string>();
                DataTable Recs = GetCursorData(Statement);
                foreach (DataRow RowItem in Recs.Rows)
                {
                    Editsets.Add(RowItem["editsetname"].ToString());
                }
                return Editsets;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditsets", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Joins edits to editsets through the editset/edit pivot and returns the names of edits
        /// belonging to the editset with the given tag.
        /// </summary>
        public List<string> GetEdits(string EditsetTag)
        {
            string Statement = @"select editname from ee_edits a join ee_editseteditspivot b on a.pkey = b.editpkey join ee_editsets c on c.pkey = b.editsetpkey where editsettag = '" + EscapeSql(EditsetTag) + "'";
            try
            {
                List<string> Edits = new List<string>();
                DataTable Recs = GetCursorData(Statement);
                foreach (DataRow RowItem in Recs.Rows)
                {
                    Edits.Add(RowItem["editname"].ToString());
                }
                return Edits;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEdits", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Both branches make the same engine call. The difference is that a loaded CurrentEditset
        /// also records the returned handle, which RunEditset does not read but callers may use.
        /// The handle value is returned without being checked here.
        /// </summary>
        public int LoadEditset(string EditsetTag, string LayoutTag)
        {
            Int32 Handle = 0;
            try
            {
                // if current editset is loaded, reload it into the current handle.
                if (CurrentEditset != null)
                {
                    Handle = APIWrapper.Edit_LoadEditSet(MetafileIndex, EditsetTag, LayoutTag);
                    CurrentEditset.Handle = Handle;
                }
                else
                {
                    Handle = APIWrapper.Edit_LoadEditSet(MetafileIndex, EditsetTag, LayoutTag);
                }
                return Handle;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.LoadEditset", Ex.Message, true);
                throw Ex;
            }
        }

        /// <summary>
        /// Asks the engine to report each column of the table through TableStructureHandler and
        /// returns the collected list, which is also stored in structure.Columns.
        /// </summary>
        public List<TableColumn> GetTableStructure(string TableName)
        {
            // Remember to free the handle.
            try
            {
                structure.Name = TableName;

                APIWrapper.CallbackTableStructure CallbackStructurePointer
                    = new APIWrapper.CallbackTableStructure(TableStructureHandler);
                // The GCHandle keeps the delegate reachable while native code holds its function
                // pointer; it is freed right after the engine call returns, so the pointer must
                // not be kept past this method.
                GCHandle handle = GCHandle.Alloc(CallbackStructurePointer);
                IntPtr IntStructurePointer = IntPtr.Zero;
                // reset the column list
                columns = new List<TableColumn>();
                IntStructurePointer = Marshal.GetFunctionPointerForDelegate(CallbackStructurePointer);
                APIWrapper.Edit_GetTableStructure(MetafileIndex, TableName, IntPtr.Zero, IntStructurePointer);
                handle.Free();
                structure.Columns = columns;
                return columns;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetTableStructure", Ex.Message, true);
                throw Ex;
            }
        }

        /// <summary>
        /// Same steps as GetTableStructure but without a GCHandle around the delegate.
        /// </summary>
        public List<TableColumn> GetTableStructure_unprotected(string TableName)
        {
            try
            {
                structure.Name = TableName;

                APIWrapper.CallbackTableStructure CallbackStructurePointer
                    = new APIWrapper.CallbackTableStructure(TableStructureHandler);
                IntPtr IntStructurePointer = IntPtr.Zero;
                // reset the column list
                columns = new List<TableColumn>();
                IntStructurePointer = Marshal.GetFunctionPointerForDelegate(CallbackStructurePointer);
                APIWrapper.Edit_GetTableStructure(MetafileIndex, TableName, IntPtr.Zero, IntStructurePointer);
                structure.Columns = columns;
                return columns;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetTableStructure_unprotected", Ex.Message, true);
                throw Ex;
            }
        }

        /// <summary>
        /// Has the engine report each table name through TableNameHandler, which appends to the
        /// shared tables list that is then returned.
        /// </summary>
        public List<string> GetTableNames()
        {
            try
            {
                APIWrapper.CallbackGetTableNames CallbackIMyPointer
                    = new APIWrapper.CallbackGetTableNames(TableNameHandler);
                GCHandle handle = GCHandle.Alloc(CallbackIMyPointer);
                IntPtr IntMyPointer = IntPtr.Zero;
                IntMyPointer = Marshal.GetFunctionPointerForDelegate(CallbackIMyPointer);
                APIWrapper.Edit_GetTableNames(MetafileIndex, IntPtr.Zero, IntMyPointer);
                handle.Free();
                return tables;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetTableNames", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Same two-phase read as GetCursorData, except that no GCHandle is taken on the delegate
        /// and the function pointer is fetched again for every row.
        /// </summary>
        public DataTable GetCursorData_unprotected(string sql)
        {
            try
            {
                // stolen from getTableData and changed slightly
                APIWrapper.CallbackReadData CallbackPointer
                      = new APIWrapper.CallbackReadData(ReadDataHandler);
                IntPtr IntMyPointer = IntPtr.Zero;
                // make sure that we start with an empty table and that the current row is set to null
                currenttable = new DataTable();
                currentrow = null;
                if (APIWrapper.Edit_OpenCursor(MetafileIndex, "nullcursor", sql) != 0)
                {
                    throw new Exception(Common.GetEngineErrors(MetafileIndex));
                }
                // Construct the structure ready for the callback
                IntMyPointer = Marshal.GetFunctionPointerForDelegate(CallbackPointer);
                APIWrapper.Edit_ReadCursorData(MetafileIndex, "nullcursor", IntPtr.Zero, IntMyPointer);
                APIWrapper.Edit_CloseCursor(MetafileIndex, "nullcursor");
                // retrieve the rows in the datatable
                APIWrapper.Edit_OpenCursor(MetafileIndex, "mycursor", sql);
                int RowCount = 0;
                // retrieve the number of rows
                APIWrapper.Edit_CursorRowCount(MetafileIndex, "mycursor", ref RowCount);
                int ColCount = 0;
                // retrieve the number of cols
                APIWrapper.Edit_CursorColCount(MetafileIndex, "mycursor", ref ColCount);
                for (int i = 0; i < RowCount; i++)
                {
                    // create a new row to fill
                    currentrow = currenttable.NewRow();
                    // Get the row data - one column at a time
                    IntMyPointer = Marshal.GetFunctionPointerForDelegate(CallbackPointer);
                    APIWrapper.Edit_ReadCursorData(MetafileIndex, "mycursor", IntPtr.Zero, IntMyPointer);
                    // add the completed row
                    currenttable.Rows.Add(currentrow);
                    // move the cursor on to the next - required by EDIT30 when looping in your own code
                    APIWrapper.Edit_CursorNext(MetafileIndex, "mycursor");
                }
                // close the cursor
                APIWrapper.Edit_CloseCursor(MetafileIndex, "mycursor");
                // return the data to the caller
                return currenttable;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetCursorData_unprotected", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Runs the SQL in two passes. The first pass reads one row with currentrow null, so
        /// ReadDataHandler turns each reported field into a string column. The second pass adds a
        /// row per cursor row, and the callback fills its cells by field name. For example, a query
        /// for edittag and editname over three edits yields two columns and three rows, and every
        /// value arrives as text, so callers parse numbers themselves.
        /// </summary>
        public DataTable GetCursorData(string sql)
        {
            // Fetch all output into a data table

            // initialize variables
            try
            {
                APIWrapper.CallbackReadData CallbackPointer
               = new APIWrapper.CallbackReadData(ReadDataHandler);
                // Keeps the delegate reachable until both cursors are closed and its pointer is no
                // longer used.
                GCHandle handle = GCHandle.Alloc(CallbackPointer);
                IntPtr IntMyPointer = IntPtr.Zero;
                // make sure that we start with an empty table and that the current row is set to null
                currenttable = new DataTable();
                currentrow = null;
                // Only this first open is checked: a bad statement throws the engine's collected
                // error text before any table is built.
                if (APIWrapper.Edit_OpenCursor(MetafileIndex, "nullcursor", sql) != 0)
                {
                    throw new Exception(Common.GetEngineErrors(MetafileIndex));
                }
                // Construct the structure ready for the callback
                IntMyPointer = Marshal.GetFunctionPointerForDelegate(CallbackPointer);
                // This read happens while currentrow is null, so it defines the columns only; its
                // values are not kept.
                APIWrapper.Edit_ReadCursorData(MetafileIndex, "nullcursor", IntPtr.Zero, IntMyPointer);
                APIWrapper.Edit_CloseCursor(MetafileIndex, "nullcursor");
                // retrieve the rows in the datatable
                APIWrapper.Edit_OpenCursor(MetafileIndex, "mycursor", sql);
                int RowCount = 0;
                // retrieve the number of rows
                APIWrapper.Edit_CursorRowCount(MetafileIndex, "mycursor", ref RowCount);
                int ColCount = 0;
                // retrieve the number of cols
                APIWrapper.Edit_CursorColCount(MetafileIndex, "mycursor", ref ColCount);
                // Each pass reads the cursor's current row into a new DataRow, adds it to the
                // table, then advances the cursor; with a row count of 0 the table keeps its
                // columns and has no rows.
                for (int i = 0; i < RowCount; i++)
                {
                    // create a new row to fill
                    currentrow = currenttable.NewRow();
                    // Get the row data - one column at a time
                    APIWrapper.Edit_ReadCursorData(MetafileIndex, "mycursor", IntPtr.Zero, IntMyPointer);
                    // add the completed row
                    currenttable.Rows.Add(currentrow);
                    // move the cursor on to the next - required by EDIT30 when looping in your own code
                    APIWrapper.Edit_CursorNext(MetafileIndex, "mycursor");
                }
                // close the cursor
                APIWrapper.Edit_CloseCursor(MetafileIndex, "mycursor");
                // write the handle back and free it.
                handle.Free();
                // return the data to the caller
                return currenttable;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetCursorData", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Returns the distinct field numbers of a layout in ascending order, or an empty list when
        /// the tag does not match exactly one layout.
        /// </summary>
        public List<Int32> GetLayoutFields(string LayoutTag)
        {
            List<Int32> FieldNumbers = new List<Int32>();
            try
            {
                // check for existence of layout
                string Statement = @"select pkey from ee_layouts where layouttag = '" + EscapeSql(LayoutTag) + "'";
                int parentkey;
                DataTable records = GetCursorData(Statement);
                // Zero matches or more than one match both skip the field query, so an unknown tag
                // gives an empty list rather than an error.
                if (records.Rows.Count == 1)
                {
                    // Cells come back as strings from GetCursorData, hence the parse; a
                    // non-numeric key would throw FormatException and be logged and rethrown.
                    parentkey = Int32.Parse(records.Rows[0][0].ToString());
                    Statement = @"select distinct fieldnumber from ee_layoutfieldspivot a join ee_fields b on a.fieldpkey = b.pkey where layoutpkey = " + parentkey.ToString() + " order by fieldnumber";
                    records = GetCursorData(Statement);
                    foreach (DataRow RowItem in records.Rows)
                    {
                        FieldNumbers.Add(Int32.Parse(RowItem[0].ToString()));
                    }
                }
                return FieldNumbers;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetLayoutFields", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Collects the field numbers used by any edit in the editset, ascending and without
        /// repeats, or an empty list when the tag does not match exactly one editset.
        /// </summary>
        public List<Int32> GetEditsetFields(string EditsetTag)
        {
            try
            {
                List<Int32> FieldNumbers = new List<int>();
                // check for existence of editset
                string Statement = @"select pkey from ee_editsets where editsettag = '" + EscapeSql(EditsetTag) + "'";
                int parentkey;
                DataTable records = GetCursorData(Statement);
                if (records.Rows.Count == 1)
                {
                    parentkey = Int32.Parse(records.Rows[0][0].ToString()); ;
                    // The inner query lists one field key per edit/field pair, so a field used by
                    // several edits appears several times.
                    Statement = @"select fieldnumber from (
                    select fieldpkey from ee_editfieldspivot where editpkey in 
                    (select editpkey from ee_editseteditspivot where editsetpkey = " + parentkey.ToString() + " ) ) a join ee_fields b on a.fieldpkey=b.pkey order by fieldnumber";
                    records = GetCursorData(Statement);
                    foreach (DataRow RowItem in records.Rows)
                    {
                        // Removes those repeats while keeping the query's ascending order; rows
                        // 10, 10, 20 give the list [10, 20].
                        if (!FieldNumbers.Contains(Int32.Parse(RowItem[0].ToString())))
                        {
                            FieldNumbers.Add(Int32.Parse(RowItem[0].ToString()));
                        }
                    }
                }
                return FieldNumbers;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditsetFields", Ex.Message, true);
                throw Ex;
            }
        }

        /// <summary>
        /// Same row-by-key read as GetTableData, but the GCHandles here are allocated on the
        /// function pointers rather than on the delegates, and none are freed.
        /// </summary>
        public DataTable GetTableData_unprotected(string TableName)
        {
            try
            {
                //' This function returns the data from the specified tablename or the current record layout
                //' it works fine, but unsure for REALLY big tables or record layouts.
                PKeys = new List<Int32>();
                currenttable = new DataTable();
                APIWrapper.CallbackPKeys PKeysCallbackPointer
                    = new APIWrapper.CallbackPKeys(PKeysHandler);
                IntPtr IntPKeysPointer = IntPtr.Zero;
                IntPtr intptrRowPointer = IntPtr.Zero;
                IntPKeysPointer = Marshal.GetFunctionPointerForDelegate(PKeysCallbackPointer);
                GCHandle handle1 = GCHandle.Alloc(IntPKeysPointer);
                APIWrapper.Edit_GetPKeys(MetafileIndex, TableName, "", IntPtr.Zero, IntPKeysPointer);
                // get the structure of the specified table or record layout
                APIWrapper.CallbackReadData RowCallbackPointer
                    = new APIWrapper.CallbackReadData(ReadDataHandler);
                intptrRowPointer = Marshal.GetFunctionPointerForDelegate(RowCallbackPointer);
                GCHandle handle2 = GCHandle.Alloc(intptrRowPointer);
                foreach (TableColumn Column in GetTableStructure(TableName))
                {
                    currenttable.Columns.Add(Column.FieldName);
                }
                foreach (int Index in PKeys)
                {
                    currentrow = currenttable.NewRow();
                    APIWrapper.Edit_ReadData(MetafileIndex, TableName, Index, IntPtr.Zero, intptrRowPointer);
                    currenttable.Rows.Add(currentrow);
                }
                return currenttable;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetTableData_unprotected", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Reads a whole table: it first collects every primary key, then builds string columns
        /// from the table structure, then asks the engine for one row per key. For keys [5, 9] the
        /// result has two rows, each filled by ReadDataHandler one field at a time.
        /// </summary>
        public DataTable GetTableData(string TableName)
        {
            //' This function returns the data from the specified tablename or the current record layout
            //' it works fine, but unsure for REALLY big tables or record layouts.
            try
            {
                PKeys = new List<Int32>();
                currenttable = new DataTable();
                APIWrapper.CallbackPKeys PKeysCallbackPointer
                    = new APIWrapper.CallbackPKeys(PKeysHandler);
                // Keeps the key callback delegate reachable while the engine calls back through
                // its pointer.
                GCHandle handle1 = GCHandle.Alloc(PKeysCallbackPointer);
                IntPtr IntPKeysPointer = IntPtr.Zero;
                IntPtr intptrRowPointer = IntPtr.Zero;
                IntPKeysPointer = Marshal.GetFunctionPointerForDelegate(PKeysCallbackPointer);
                APIWrapper.Edit_GetPKeys(MetafileIndex, TableName, "", IntPtr.Zero, IntPKeysPointer);
                // get the structure of the specified table or record layout
                APIWrapper.CallbackReadData RowCallbackPointer
                    = new APIWrapper.CallbackReadData(ReadDataHandler);
                GCHandle handle = GCHandle.Alloc(RowCallbackPointer);
                intptrRowPointer = Marshal.GetFunctionPointerForDelegate(RowCallbackPointer);
                // Columns come from the structure here because currentrow is set before each read,
                // so ReadDataHandler writes values and never adds columns; a reported field
                // missing from the structure makes the DataRow indexer throw.
                foreach (TableColumn Column in GetTableStructure(TableName))
                {
                    currenttable.Columns.Add(Column.FieldName);
                }
                foreach (int Index in PKeys)
                {
                    currentrow = currenttable.NewRow();
                    APIWrapper.Edit_ReadData(MetafileIndex, TableName, Index, IntPtr.Zero, intptrRowPointer);
                    currenttable.Rows.Add(currentrow);
                }
                // Both delegate handles are released only after the last row has been read.
                handle1.Free();
                handle.Free();
                return currenttable;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetTableData", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Returns the name of the first edit whose tag matches, or an empty string when no edit
        /// has that tag.
        /// </summary>
        public string GetEditNameByTag(string TagName)
        {
            try
            {
                DataTable records = GetCursorData("select editname from ee_edits where edittag = '" + EscapeSql(TagName) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditNameByTag", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Returns the description of the first edit with this tag, or an empty string when none
        /// match.
        /// </summary>
        public string GetEditDescriptionByTag(string TagName)
        {
            try
            {
                DataTable records = GetCursorData("select description from ee_edits where edittag = '" + EscapeSql(TagName) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditDescriptionByTag", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Same as GetEditDescriptionByTag but matched on the edit name.
        /// </summary>
        public string GetEditDescriptionByName(string Name)
        {
            try
            {
                DataTable records = GetCursorData("select description from ee_edits where editname = '" + EscapeSql(Name) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditDescriptionByName", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Returns the layout name for a layout tag, or an empty string when no layout matches.
        /// </summary>
        public string GetLayoutNameByTag(string TagName)
        {
            try
            {
                DataTable records = GetCursorData("select layoutname from ee_layouts where layouttag = '" + EscapeSql(TagName) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetLayoutNameByTag", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Returns the editset name for an editset tag, or an empty string when the tag is unknown.
        /// </summary>
        public string GetEditsetNameByTag(string TagName)
        {
            try
            {
                DataTable records = GetCursorData("select editsetname from ee_editsets where editsettag = '" + EscapeSql(TagName) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditsetNameByTag", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Reverse of GetEditNameByTag: it returns the tag of the first edit with this name, or an
        /// empty string.
        /// </summary>
        public string GetEditTagByName(string Name)
        {
            try
            {
                DataTable records = GetCursorData("select edittag from ee_edits where editname = '" + EscapeSql(Name) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditTagByName", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Returns the layout tag for a layout name, or an empty string when no layout matches.
        /// </summary>
        public string GetLayoutTagByName(string Name)
        {
            try
            {
                DataTable records = GetCursorData("select layouttag from ee_layouts where layoutname = '" + EscapeSql(Name) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetLayoutTagByName", Ex.Message, true);
                throw Ex;
            }
        }

        /// <summary>
        /// Returns the editset tag for an editset name, or an empty string when the name is
        /// unknown.
        /// </summary>
        public string GetEditsetTagByName(string Name)
        {
            try
            {
                DataTable records = GetCursorData("select editsettag from ee_editsets where editsetname = '" + EscapeSql(Name) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditsetTagByName", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Returns the description of the editset with this tag, or an empty string.
        /// </summary>
        public string GetEditsetDescriptionByTagName(string tagName)
        {
            try
            {
                DataTable records = GetCursorData("select description from ee_editsets where editsettag = '" + EscapeSql(tagName) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditsetDescriptionByTagName", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Same as GetEditsetDescriptionByTagName but matched on the editset name.
        /// </summary>
        public string GetEditsetDescriptionByName(string Name)
        {
            try
            {
                DataTable records = GetCursorData("select description from ee_editsets where editsetname = '" + EscapeSql(Name) + "'");
                if (records.Rows.Count > 0)
                {
                    return records.Rows[0][0].ToString();
                }
                else
                    return "";
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditsetDescriptionByName", Ex.Message, true);
                throw Ex;
            }
        }
        // ************************** Private area
        // Doubles single quotes so a value can be placed inside a quoted SQL literal.
        private static string EscapeSql(string value)
        {
            // Null passes through unchanged, and string concatenation treats null as empty, so a
            // null argument produces an empty quoted literal in the query.
            return value == null ? null : value.Replace("'", "''");
        }
        /// <summary>
        /// Called by the engine once per key during Edit_GetPKeys; keys are kept in the order
        /// reported.
        /// </summary>
        private void PKeysHandler(IntPtr ptr2object, string table, Int32 pkey)
        {
            try
            {
                this.PKeys.Add(pkey);
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.PKeysHandler", Ex.Message, true);
                throw Ex;
            }
        }
        //
        // This is the function that we provide to Edit_GetTableStructure to call us back as soon as the whole structure
        // is available.
        private void TableStructureHandler(IntPtr ptr2object, string table, Int32 column_order, string FieldName, string DataType, string Nullability, Int32 is_trigger_field,
                                           string default_value, string check_limit_to_list, string check_between)
        {
            try
            {
                TableColumn Column = new TableColumn();
                Column.FieldName = FieldName;
                Column.DataType = DataType;
                // Only the exact text "NULLABLE" marks a column nullable; the order, trigger and
                // check arguments are not stored.
                Column.Nullable = Nullability == "NULLABLE" ? true : false;
                Column.Default = default_value;
                // Appends to the list that GetTableStructure reset just before the engine call.
                columns.Add(Column);
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.TableStructureHandler", Ex.Message, true);
                throw Ex;
            }
        }

        /// <summary>
        /// Serves both the column pass and the value pass of GetCursorData, and the row reads of
        /// GetTableData, choosing by whether currentrow is null.
        /// </summary>
        private void ReadDataHandler(IntPtr ptr2object, string table, Int32 pkey, Int32 colOrder,
                                                      string FieldName, string DataType, string DataValue)
        {
            try
            {
                if (currentrow == null)
                {
                    //We're getting the datatable structure
                    currenttable.Columns.Add(FieldName);
                }
                else
                {
                    //We're getting the datatable values
                    currentrow[FieldName] = DataValue;
                }
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.ReadDataHandler", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Called once per table name during Edit_GetTableNames and appended to the shared tables
        /// list.
        /// </summary>
        private void TableNameHandler(IntPtr ptr2object, string table)
        {
            try
            {
                this.tables.Add(table);
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.TableNameHandler", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Sets suppress, skip-empty and skip-failed flags for one edit within an editset; the last
        /// engine argument is passed as 0.
        /// </summary>
        public void SetEditOptions(string EditsetTag, string EditTag, int Suppress, int SkipEmpty, int SkipFailed, int NoSkipsOverride = 0)
        {
            try
            {
                // Set the Edits options
                Int32 returnVal = APIWrapper.Edit_SetEditOptions(this.MetafileIndex, EditsetTag, EditTag, Suppress, SkipEmpty, SkipFailed, 0);
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.SetEditOptions", Ex.Message
                    + Environment.NewLine + "EDIT SET TAG" + EditsetTag
                    + "  EDIT TAG" + EditTag + " Suppress " + Suppress.ToString()
                    + " Skip Empty " + SkipEmpty.ToString() + "  Skip Failed " + SkipFailed.ToString() + "No Skips Override " + NoSkipsOverride.ToString(), true);
                throw Ex;
            }
        }
        /// <summary>
        /// Runs every edit of the editset against one data record in the given layout and returns
        /// one EditError per issue, each with the fields involved.
        /// </summary>
        public List<EditError> RunEditset(string EditsetTag, string LayoutTag, string DataRecord, int ExecuteOption)
        {
            // Replaced before running, because RunEditsHandler appends to this field rather than
            // to a local.
            EditErrors = new List<EditError>();
            try
            {
                int nIssuesCount = 0;
                // Call back to using "RunEditHandler" function passing messages back to this function.
                APIWrapper.CallbackRunEdits CallbackEditResults = new APIWrapper.CallbackRunEdits(RunEditsHandler);
                // Handles on the delegate and on this instance keep both alive while the engine
                // runs; the pointer to this instance reaches RunEditsHandler as its context
                // argument.
                GCHandle EditErrorsHandle = GCHandle.Alloc(CallbackEditResults);
                IntPtr intptrEditResultsHandler = IntPtr.Zero;
                GCHandle EditHandlerSelf;
                IntPtr intptrEditHandlerSelf = IntPtr.Zero;
                EditHandlerSelf = GCHandle.Alloc(this);
                intptrEditHandlerSelf = GCHandle.ToIntPtr(EditHandlerSelf);
                // check for new editset
                int RetVal;
                // A loaded CurrentEditset overrides the ExecuteOption argument; otherwise the
                // caller's value is passed straight to the engine.
                if (CurrentEditset != null)
                {
                    intptrEditResultsHandler = Marshal.GetFunctionPointerForDelegate(CallbackEditResults);
                    RetVal = APIWrapper.Edit_RunEdits(MetafileIndex, EditsetTag, LayoutTag, DataRecord, CurrentEditset.ExecuteOption, ref nIssuesCount, intptrEditHandlerSelf,
                                intptrEditResultsHandler);
                }
                else
                {
                    intptrEditResultsHandler = Marshal.GetFunctionPointerForDelegate(CallbackEditResults);
                    RetVal = APIWrapper.Edit_RunEdits(MetafileIndex, EditsetTag, LayoutTag, DataRecord, ExecuteOption, ref nIssuesCount, intptrEditHandlerSelf,
                                intptrEditResultsHandler);
                }
                // A non-zero result throws the collected engine error text; the issue count is
                // filled by the engine but not returned.
                if (RetVal != 0)
                {
                    throw new Exception(Common.GetEngineErrors(MetafileIndex));
                }
                // The handles are released only after the engine has returned, since callbacks
                // fire during Edit_RunEdits.
                EditHandlerSelf.Free();
                EditErrorsHandle.Free();
                return EditErrors;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.RunEditset", Ex.Message, true);
                throw Ex;
            }
        }
        //*************************************************************************************
        // Called Back from Edit_RunEdits - this function records the error and collects the fields
        // involved through Edit_GetEditDetails.
        private void RunEditsHandler(IntPtr ptr2object, string edit_tag, string edit_name, string admin_code, string error_type, string message)
        {
            try
            {
                // Called once per issue during Edit_RunEdits. It builds an EditError and, inside
                // this callback, asks the engine for the edit's details, which arrive through
                // GetDetailsHandler.
                APIWrapper.CallbackDisplayDataRecord CallBackDisplayPointer
                    = new APIWrapper.CallbackDisplayDataRecord(GetDetailsHandler);
                GCHandle handle = GCHandle.Alloc(CallBackDisplayPointer);
                IntPtr IntDisplayPointer = IntPtr.Zero;
                EditError Error = new EditError();
                Error.Message = message;
                Error.MsgType = error_type;
                Error.EditName = edit_name;
                // A fresh list per issue keeps one issue's fields from being attached to the next,
                // because GetDetailsHandler appends to this shared field.
                ErrorFields = new List<ErrorField>();
                IntDisplayPointer = Marshal.GetFunctionPointerForDelegate(CallBackDisplayPointer);
                // The context pointer received from Edit_RunEdits is passed on unchanged, and the
                // details callback fires before this call returns, so ErrorFields is complete on
                // the next line.
                APIWrapper.Edit_GetEditDetails(MetafileIndex, edit_tag, ptr2object, IntDisplayPointer);
                Error.ErrorFields = ErrorFields;
                EditErrors.Add(Error);
                handle.Free();
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.RunEditsHandler", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Called once per field of an edit during Edit_GetEditDetails; it copies name, number,
        /// display name, type, start position and value into the current ErrorFields list, and
        /// drops the key, macro order and length.
        /// </summary>
        private void GetDetailsHandler(IntPtr ptr2object, int pkey,
        int start_pos, int field_number, int field_macro_order, string field_name, string display_name, int field_length, string data_type, string value)
        {
            try
            {
                ErrorField ErrorField = new ErrorField();
                ErrorField.FieldName = field_name;
                ErrorField.FieldNumber = field_number;
                ErrorField.DisplayName = display_name;
                ErrorField.DataType = data_type;
                ErrorField.StartPos = start_pos;
                ErrorField.Value = value;
                ErrorFields.Add(ErrorField);
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetDetailsHandler", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Runs one single-field edit of the editset against a record in debug mode and returns the
        /// errors it reports; these errors carry no field lists. Four callbacks are handed to the
        /// engine: three write debug information to the console and MyEditResults collects the
        /// errors.
        /// </summary>
        public List<EditError> RunSingleFieldEdit(string editset_tag, string layout_tag, string data, string field_name)
        {
            // ' This demonstrates how you retrieve information from a single edit run on a single field.
            //' Declare some variables, create connections, and generally set things up.
            IntPtr callback_ptr_debugfunction__ = IntPtr.Zero;
            IntPtr callback_ptr_debugvariablesfunction__ = IntPtr.Zero;
            IntPtr callback_ptr_debugFieldsfunction__ = IntPtr.Zero;
            IntPtr callback_ptr_editresults__ = IntPtr.Zero;
            try
            {
                GCHandle editResultself;
                IntPtr editResultselfPtr = IntPtr.Zero;
                editResultself = GCHandle.Alloc(this);
                editResultselfPtr = GCHandle.ToIntPtr(editResultself);
                // Set up callback functions into this object - until C# has a free-thread
                // delegate pool, we need to create a GCHandle for each delegate that we use
                // for callbacks.
                //
                APIWrapper.CallbackDebugFunction cb = new APIWrapper.CallbackDebugFunction(MyDebugLogic);
                GCHandle cb_GC_handle = GCHandle.Alloc(cb);
                APIWrapper.CallbackDebugVarsFunction cbvars = new APIWrapper.CallbackDebugVarsFunction(MyDebugVariables);
                GCHandle cbvars_GC_handle = GCHandle.Alloc(cbvars);
                APIWrapper.CallbackDebugFieldsFunction cbfields = new APIWrapper.CallbackDebugFieldsFunction(MyDebugFields);
                GCHandle cbfields_GC_handle = GCHandle.Alloc(cbfields);
                APIWrapper.CallbackRunEdits cberrors = new APIWrapper.CallbackRunEdits(MyEditResults);
                GCHandle cberrors_GC_handle = GCHandle.Alloc(cberrors);
                // Setup the internal pointers for the callback functions and an internal pointer
                // to this object
                editResultself = GCHandle.Alloc(this);
                editResultselfPtr = GCHandle.ToIntPtr(editResultself);
                callback_ptr_debugfunction__ = Marshal.GetFunctionPointerForDelegate(cb);
                callback_ptr_debugvariablesfunction__ = Marshal.GetFunctionPointerForDelegate(cbvars);
                callback_ptr_debugFieldsfunction__ = Marshal.GetFunctionPointerForDelegate(cbfields);
                callback_ptr_editresults__ = Marshal.GetFunctionPointerForDelegate(cberrors);
                // set up the list that will store the errors from our callback function
                EditErrors = new List<EditError>();
                // Get fieldnumber for fieldname
                DataTable records = GetCursorData(@"select fieldnumber from ee_fields where fieldname = '" + EscapeSql(field_name) + "'");
                // Stays 0 when the name matches no field or more than one, and the edit query then
                // runs with field number 0.
                int field_number = 0;
                if (records.Rows.Count == 1)
                {
                    field_number = Int32.Parse(records.Rows[0][0].ToString());
                }
                // get a single edit tag that searches on field fieldname
                string Statement = @"SELECT b.EditTag 
                FROM EE_EditFieldsPivot a, EE_Edits b, EE_Fields c, 
                EE_EditSetEditsPivot d, EE_EditSets e
                WHERE a.EditPKey = b.PKey
                AND a.FieldPKey = c.PKey
                AND a.EditPKey = d.EditPKey
                AND d.EditSetPKey = e.PKey 
                AND b.IsMultiField = 0
                AND c.FieldNumber = " + field_number.ToString() + " AND e.EditSetTag = '" + EscapeSql(editset_tag) + "'";
                records = GetCursorData(Statement);
                var edit_tag = "";
                // The tag is used only when exactly one edit qualifies; otherwise an empty tag is
                // passed to the debug call.
                if (records.Rows.Count == 1)
                {
                    edit_tag = records.Rows[0][0].ToString();
                }
                // set up data record
                APIWrapper.Edit_UpdateRecordByTag(this.MetafileIndex, layout_tag, data);
                // Debug the edit
                APIWrapper.Edit_DebugEdit(this.MetafileIndex, edit_tag, layout_tag, data, editResultselfPtr, callback_ptr_debugfunction__, callback_ptr_debugvariablesfunction__,
                                        callback_ptr_debugFieldsfunction__, callback_ptr_editresults__);
                Int32 countErrors = 0;
                Int32 countErrorsRetVal = APIWrapper.Edit_GetEngineErrorsCount(MetafileIndex, ref countErrors);
                string ErrorMessages = "";
                // Error text is fetched only when the count call itself returns non-zero; the
                // count value in countErrors is not examined.
                if (countErrorsRetVal != 0)
                    ErrorMessages = Common.GetEngineErrors(MetafileIndex);
                if (ErrorMessages != "")
                {
                    throw (new Exception("Error running RunSingleFieldEdit: " + ErrorMessages));
                }
                // clean up
                editResultself.Free();
                cb_GC_handle.Free();
                cbvars_GC_handle.Free();
                cbfields_GC_handle.Free();
                cberrors_GC_handle.Free();
                return EditErrors;

            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.RunSingleFieldEdit", Ex.Message, true);
                throw Ex;

            }
        }
        /// <summary>
        /// Returns every field number linked to the edit tag, unordered and with repeats kept, or
        /// an empty list when the tag is unknown.
        /// </summary>
        public List<Int32> GetEditFields(string EditTag)
        {
            List<Int32> FieldNumbers = new List<int>();
            try
            {
                string Statement = "select c.fieldnumber  from EE_editfieldspivot a, EE_edits b, ee_fields c "
                    + "where  b.pkey=a.editpkey and c.pkey=a.fieldpkey and edittag = '" + EscapeSql(EditTag) + "'";
                DataTable records = GetCursorData(Statement);
                foreach (DataRow RowItem in records.Rows)
                {
                    FieldNumbers.Add(Int32.Parse(RowItem[0].ToString()));
                }
                return FieldNumbers;
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.GetEditFields", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Debug-line callback that only writes the reported line number to the console; the LPStr
        /// attribute marshals the text as a single-byte character pointer.
        /// </summary>
        private void MyDebugLogic(IntPtr ptr2object, int line_number, int line_executed, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string AString)
        {
            Console.WriteLine(line_number);
        }
        /// <summary>
        /// Debug-variable callback that writes just the line number; the variable name, value,
        /// iteration and string flag are ignored.
        /// </summary>
        private void MyDebugVariables(IntPtr ptr2object, int line_number, int iteration, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string variable, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string var_value, int is_string_var)
        {
            Console.WriteLine(line_number);
        }
        /// <summary>
        /// Error callback for the debug run. Unlike RunEditsHandler, it requests no details, so
        /// each error's field list is null, and currentError is left pointing at the last error
        /// reported.
        /// </summary>
        private void MyEditResults(IntPtr ptr2object, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string edit_tag, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string edit_name, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string admin_code, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string error_type, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string message)
        {
            try
            {
                currentError = new EditError();
                currentError.Message = message;
                currentError.MsgType = error_type;
                currentError.EditName = edit_name;
                currentError.ErrorFields = null;
                // extract the callback data into the structures
                EditErrors.Add(currentError);
            }
            catch (Exception Ex)
            {
                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.MyEditResults", Ex.Message, true);
                throw Ex;
            }
        }
        /// <summary>
        /// Reports each field the debugged edit references and writes its name to the console.
        /// </summary>
        private void MyDebugFields(IntPtr ptr2Object, [param: System.Runtime.InteropServices.In]
    [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string fieldName)
        {
            try
            {
                // this is a callback from the debug function.  We are passing fields referenced in the edit to C# layer
                ErrorField field = new ErrorField();
                field.FieldName = fieldName;
                Console.WriteLine(fieldName);
            }
            catch (Exception Ex)
            {

                Log.Write("LorraNo.EDITS50Wrapper\\EditsEngine.MyDebugFields", Ex.Message, true);
                throw Ex;
            }
        }
    }
}
