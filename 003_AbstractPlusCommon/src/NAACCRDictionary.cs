/*
 * Builds the field tables that data entry works from, by joining NAACCR control table and display
 * settings read over OLE DB with item layouts loaded through XMLExchangePlus. The static
 * file-name, layout and table-name properties must be set first, because every loader reads them
 * to pick its base, user and registry dictionary files and its tables. GetNAACCRDictionary loads
 * the current dictionaries, runs the edits layout through an XmlToFlatConverter, builds a data
 * entry table with one of the GetDataEntryTable overloads, and then fills each row's FieldIndex
 * from a caller's table through GetIndexByNAACCRNumber and its FieldStart from the loaded items. A
 * single shared DBConnection serves every method, and each method opens its Master or Custom
 * connection when it finds it closed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using AbstractPlus.Logger;
using XMLExchangePlus;

namespace AbstractPlus.Common
{
    /// <summary>
    /// All state here is static, so the file names and table name below are shared by every caller
    /// in the process, and a value set by one part of the program is the one every later load uses.
    /// </summary>
    public static class NAACCRDictionary
    {
        #region Properties

        /// <summary>
        /// Shared by all methods of the class. Each method checks State and opens Master or Custom
        /// only when it is Closed, and nothing here closes them, so later calls reuse the
        /// connections that are already open.
        /// </summary>
        private static DBConnection dbConnection = new DBConnection();

        /// <summary>
        ///     Gets or sets the NAACCR previous.
        /// </summary>
        /// <value>
        ///     The NAACCR version previous.
        /// </value>
        public static string NAACCRVersionPrevious { get; set; }

        /// <summary>
        ///     Gets or sets the NAACCR current.
        /// </summary>
        /// <value>
        ///     The NAACCR version current.
        /// </value>
        public static string NAACCRVersionCurrent { get; set; }

        /// <summary>
        ///     Gets or sets the name of the layout.
        /// </summary>
        /// <value>
        ///     The name of the layout.
        /// </value>
        public static string LayoutName { get; set; }

        /// <summary>
        ///     Gets or sets the name of the meta file.
        /// </summary>
        /// <value>
        ///     The name of the meta file.
        /// </value>
        public static string MetaFileNamePrevious { get; set; }

        /// <summary>
        ///     Gets or sets the name of the meta file.
        /// </summary>
        /// <value>
        ///     The name of the meta file.
        /// </value>
        public static string MetaFileName { get; set; }

        /// <summary>
        ///     Gets or sets the name of the base dict previous filename.
        /// </summary>
        /// <value>
        ///     The name of the base dict previous filename.
        /// </value>
        public static string BaseDictPreviousFilename { get; set; }

        /// <summary>
        ///     Gets or sets the name of the user dict previous filename.
        /// </summary>
        /// <value>
        ///     The name of the user dict previous filename.
        /// </value>
        public static string UserDictPreviousFilename { get; set; }

        /// <summary>
        ///     Gets or sets the name of the base dict current filename.
        /// </summary>
        /// <value>
        ///     The name of the base dict current filename.
        /// </value>
        public static string BaseDictCurrentFilename { get; set; }

        /// <summary>
        ///     Gets or sets the name of the user dict current filename.
        /// </summary>
        /// <value>
        ///     The name of the user dict current filename.
        /// </value>
        public static string UserDictCurrentFilename { get; set; }

        /// <summary>
        ///     Gets or sets the name of the registry plus dictionary filename.
        /// </summary>
        /// <value>
        ///     The name of the registry plus dictionary filename.
        /// </value>
        public static string RegistryPlusDictionaryFilename { get; set; }

        /// <summary>
        ///     Gets or sets the name of the control table.
        /// </summary>
        /// <value>
        ///     The name of the control table.
        /// </value>
        public static string ControlTableName { get; set; }

        #endregion Properties

        #region Methods

        /// <summary>
        ///     Initializes the dictionary.
        /// </summary>
        /// <param name="V180">The previous version dictionary.</param>
        /// <param name="V210">The current version dictionary.</param>
        /// <param name="nconv21">The nconv21.</param>
        /// <returns></returns>
        public static bool InitializeDictionary(ref XMLExchangePlus.NAACCRDictionary V180, ref XMLExchangePlus.NAACCRDictionary V210, ref nconv21.NorthCon21 nconv21)
        {
            // Loads the previous-version dictionary into V180 and the current-version dictionary
            // into V210, both through the caller's objects, which are changed in place.
            try
            {
                // The user dictionary is passed only when its file exists; otherwise an empty
                // string takes its place. The last argument is false in every load in this method.
                if (File.Exists(UserDictPreviousFilename))
                {
                    V180.LoadDictionary(BaseDictPreviousFilename, UserDictPreviousFilename, false);
                }
                else
                {
                    V180.LoadDictionary(BaseDictPreviousFilename, "", false);
                }

                var xmlExchange = new XMLExchangePlus.NAACCRDictionary();
                // Makes the same choice for the current version: V210 gets the current base file,
                // plus the current user file only when that file exists.
                if (File.Exists(UserDictCurrentFilename))
                {
                    V210.LoadDictionary(BaseDictCurrentFilename, UserDictCurrentFilename, false);
                }
                else
                {
                    V210.LoadDictionary(BaseDictCurrentFilename, "", false);
                }

                // true is the only value returned; any failure is logged and rethrown instead of
                // turning into false.
                return true;
            }
            catch (Exception error)
            {
                // The log entry carries only the message, and the caller still receives the
                // exception.
                Log.Write("AbstractPlus.Common\\NAACCRDictionary.InitializeDictionary ", error.Message, true);
                throw error;
            }
        }

        /// <summary>
        ///     Gets the data entry table.
        /// </summary>
        /// <param name="displayID">The display ID.</param>
        /// <param name="user">The user.</param>
        /// <returns></returns>
        public static DataTable GetDataEntryTable(int displayID, string user)
        {
            // The table is named after the display id, so display 3 gives a table named "3". The
            // column set is the same as in the parameterless overload.
            var dataentry = new DataTable(displayID.ToString());
            var xmlId = new DataColumn("XMLID", typeof(string));
            var fieldName = new DataColumn("FieldName", typeof(string));
            var fieldNumber = new DataColumn("FieldNumber", typeof(int));
            var fieldDescription = new DataColumn("FieldDescription", typeof(string));
            var fieldValue = new DataColumn("FieldValue", typeof(string));
            var fieldDefault = new DataColumn("FieldDefault", typeof(string));
            var fieldIndex = new DataColumn("FieldIndex", typeof(int));
            var fieldSection = new DataColumn("FieldSection", typeof(string));
            var fieldInvisible = new DataColumn("FieldInvisible", typeof(string));
            var fieldProtected = new DataColumn("FieldProtected", typeof(string));
            var fieldLabel = new DataColumn("FieldLabel", typeof(string));
            var fieldMessage = new DataColumn("FieldMessage", typeof(string));
            var fieldCritical = new DataColumn("FieldCritical", typeof(string));
            var fieldPrompting = new DataColumn("FieldPrompting", typeof(string));
            var fieldLength = new DataColumn("FieldLength", typeof(string));
            var fieldStart = new DataColumn("FieldStart", typeof(string));
            var fieldStop = new DataColumn("FieldStop", typeof(string));
            var promptingValue = new DataColumn("PromptingValue", typeof(string));
            var promptValue = new DataColumn("AuditPromptValue", typeof(string));
            var fieldJustify = new DataColumn("FieldJustify", typeof(string));
            var fieldAbstractTable = new DataColumn("FieldAbstractTable", typeof(string));
            var fieldProtectedSSF = new DataColumn("FieldProtectedSSF", typeof(bool));
            fieldProtectedSSF.DataType = Type.GetType("System.Boolean");

            // Columns are added in this order, which is the column order callers see. FieldDefault
            // is added after FieldProtected even though it is declared earlier.
            dataentry.Columns.Add(xmlId);
            dataentry.Columns.Add(fieldName);
            dataentry.Columns.Add(fieldNumber);
            dataentry.Columns.Add(fieldDescription);
            dataentry.Columns.Add(fieldValue);
            dataentry.Columns.Add(fieldIndex);
            dataentry.Columns.Add(fieldSection);
            dataentry.Columns.Add(fieldInvisible);
            dataentry.Columns.Add(fieldProtected);
            dataentry.Columns.Add(fieldDefault);
            dataentry.Columns.Add(fieldLabel);
            dataentry.Columns.Add(fieldMessage);
            dataentry.Columns.Add(fieldCritical);
            dataentry.Columns.Add(fieldPrompting);
            dataentry.Columns.Add(fieldLength);
            dataentry.Columns.Add(fieldStart);
            dataentry.Columns.Add(fieldStop);
            dataentry.Columns.Add(promptingValue);
            dataentry.Columns.Add(promptValue);
            dataentry.Columns.Add(fieldJustify);
            dataentry.Columns.Add(fieldAbstractTable);
            dataentry.Columns.Add(fieldProtectedSSF);
            DataRow row;
            String fieldName1;
            String fieldMssg;
            // dtMesgs holds every field message from Master, dtCritical holds the critical items
            // of this display, and dtdisplay holds the joined control and display rows. Each row
            // of dtdisplay becomes exactly one data entry row.
            var dtMesgs = new DataTable("FieldMessages");
            var dtCritical = new DataTable("Criticalfields");
            var dtdisplay = new DataTable("DisplayFields");
            try
            {
                // FieldMessages is read over the Master connection, while the critical and display
                // queries use Custom, so both connections must be usable for this method to
                // succeed.
                if (dbConnection.Master.State == ConnectionState.Closed)
                {
                    dbConnection.Master.Open();
                }

                var daMesgs = new OleDbDataAdapter(
                    new OleDbCommand("SELECT Message, NAACCR_ITEM_NO FROM FieldMessages") { Connection = dbConnection.Master });
                daMesgs.Fill(dtMesgs);
                if (dbConnection.Custom.State == ConnectionState.Closed)
                {
                    dbConnection.Custom.Open();
                }

                // Only critical fields of the given display are read. The loop below only checks
                // whether at least one row exists for each item.
                var daCritical = new OleDbDataAdapter(
                    new OleDbCommand("SELECT * FROM criticalfields WHERE displayid = " + displayID) { Connection = dbConnection.Custom });
                daCritical.Fill(dtCritical);
                if (dbConnection.Custom.State == ConnectionState.Closed)
                {
                    dbConnection.Custom.Open();
                }

                // Keeps every control table item with a nonzero CTL_Array_AP, left-joined on item
                // number to this display's DISPLAYFIELDS rows. An item with no display row still
                // appears, with null display columns, and an item with several display rows gives
                // one row per match. The control table's Protected stays as Protected and the
                // display copy arrives as Protected1. naaccr_item_no1 keeps the control table's
                // item number even where the joined number is null. Rows are ordered by item
                // number, then by FieldSequence.
                var daDisplay = new OleDbDataAdapter(
                    new OleDbCommand(
                        $"SELECT {ControlTableName}.naaccr_item_no AS naaccr_item_no1, * FROM {ControlTableName} LEFT JOIN (SELECT Protected AS Protected1, * FROM DISPLAYFIELDS WHERE DisplayID = {displayID})  AS QUERY1 ON {ControlTableName}.naaccr_item_no = QUERY1.naaccr_item_no WHERE({ControlTableName}.CTL_Array_AP <> 0)ORDER BY {ControlTableName}.NAACCR_ITEM_NO, QUERY1.FieldSequence")
                    { Connection = dbConnection.Custom });

                daDisplay.Fill(dtdisplay);
                foreach (DataRow rw in dtdisplay.Rows)
                {
                    // int.Parse throws FormatException when naaccr_item_no1 is not integer text,
                    // so such a row ends the whole load in the catch below.
                    int.Parse(rw["naaccr_item_no1"].ToString());
                    // ToString on a DBNull FieldName gives an empty string. A column name that is
                    // missing from the query result throws ArgumentException.
                    fieldName1 = rw["FieldName"].ToString();

                    row = dataentry.NewRow();
                    // Column lookups ignore case when no exact match exists, so "xmlId" here and
                    // "fieldprompting" below reach the XMLID and FieldPrompting columns.
                    row["xmlId"] = rw["XML_NAACCR_ID"];

                    row["FieldNumber"] = rw["naaccr_item_no1"];
                    row["FieldName"] = rw["FieldName"];
                    row["FieldDescription"] = rw["Description"];
                    row["FieldDefault"] = rw["defaultval"] == null
                                              ? string.Empty
                                              : rw["defaultval"];
                    // DBNull prints as an empty string, so both a null and an empty defaultval
                    // reach the switch. Only the listed item numbers get a built-in default. For
                    // example, item 10 with no stored default gets "A", item 570 gets the user
                    // passed in, and item 2100 gets today's date as eight digits with the year
                    // first. Any other item keeps its empty or null default.
                    if (string.IsNullOrEmpty(rw["defaultval"]?.ToString() + string.Empty))
                    {
                        switch (Convert.ToString(rw["naaccr_item_no1"]))
                        {
                            case "10":
                                row["FieldDefault"] = "A";
                                break;
                            case "50":
                                row["FieldDefault"] = "210";
                                break;
                            case "570":
                                row["FieldDefault"] = user;
                                break;
                            case "2100":
                                row["FieldDefault"] = DateTime.Today.ToString("yyyyMMdd");

                                break;
                            case "2170":
                                row["FieldDefault"] = "AP ";
                                break;
                            case "10011":
                                row["FieldDefault"] = DateTime.Now;

                                break;
                            case "10012":
                                row["FieldDefault"] = 0;
                                break;
                        }
                    }
                    // FieldValue starts as the text of the default. A DBNull default gives an
                    // empty value, because DBNull prints as empty.
                    row["FieldValue"] = row["FieldDefault"]?.ToString() + string.Empty;

                    row["FieldInvisible"] = rw["Invisible"];
                    row["FieldSection"] = rw["sectionname"] == null
                                              ? string.Empty
                                              : rw["sectionname"];
                    // If the control table marks the item protected, that value wins. Otherwise
                    // the per-display Protected1 is used; an item with no display row (Protected1
                    // DBNull) is not protected (0). Convert.ToBoolean throws if Protected itself
                    // is DBNull.
                    if (Convert.ToBoolean(rw["Protected"]))
                    {
                        row["FieldProtected"] = rw["Protected"];
                    }
                    else
                    {
                        row["FieldProtected"] = rw["Protected1"] is DBNull ? 0 : rw["Protected1"];
                    }

                    // Always false when the row is built here. Any other value has to be set later
                    // by the caller.
                    row["FieldProtectedSSF"] = false;
                    row["FieldLabel"] = rw["Description"] == null
                                            ? fieldName1
                                            : rw["Description"];

                    row["fieldprompting"] = rw["Prompting"];
                    row["FieldLength"] = rw["FieldLength"];
                    row["FieldStart"] = rw["ColumnStart"];
                    row["FieldStop"] = rw["ColumnStop"];
                    row["PromptingValue"] = rw["PromptingValue"] == null
                                                ? string.Empty
                                                : rw["PromptingValue"];
                    row["AuditPromptValue"] = rw["AuditPromptValue"];
                    row["FieldJustify"] = rw["Justification"];
                    row["FieldAbstractTable"] = rw["APAbsTable"];

                    // Messages for the item are joined with each one preceded by a newline, so two
                    // messages A and B give newline, A, newline, B. When the item has no messages,
                    // FieldMessage is left null rather than empty.
                    fieldMssg = string.Empty;
                    var mssgrws = dtMesgs.Select("naaccr_item_no = " + rw["naaccr_item_no1"]);
                    if (mssgrws.Length > 0)
                    {
                        foreach (DataRow mssgrow in mssgrws)
                        {
                            fieldMssg = string.Concat(fieldMssg, Environment.NewLine, mssgrow["Message"]?.ToString());
                        }

                        row["FieldMessage"] = fieldMssg;
                    }

                    // FieldCritical is 1 when this display lists the item as critical at least
                    // once, and 0 otherwise.
                    var critical =
                        dtCritical.Select("NAACCR_ITEM_NO = " + row["fieldnumber"]?.ToString());
                    row["FieldCritical"] = critical.Length > 0 ? 1 : 0;

                    dataentry.Rows.Add(row);
                }

                // Each control row of the query has produced one row here, in the query's order.
                return dataentry;
            }
            catch (Exception error)
            {
                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetDataEntryTable ", error.Message, true);
                // The failure is logged under this method's name and then rethrown unchanged to
                // the caller.
                throw;
            }
            finally
            {
                dataentry.Dispose();
            }
        }

        /// <summary>
        ///     Gets the data entry table.
        /// </summary>
        /// <returns></returns>
        public static DataTable GetDataEntryTable()
        {
            // Unlike the display overload, this table has no name and covers the whole control
            // table, with display-specific columns left blank or null.
            var dataentry = new DataTable();
            var xmlId = new DataColumn("XMLID", typeof(string));
            var fieldName = new DataColumn("FieldName", typeof(string));
            var fieldNumber = new DataColumn("FieldNumber", typeof(int));
            var fieldDescription = new DataColumn("FieldDescription", typeof(string));
            var fieldValue = new DataColumn("FieldValue", typeof(string));
            var fieldDefault = new DataColumn("FieldDefault", typeof(string));
            var fieldIndex = new DataColumn("FieldIndex", typeof(int));
            var fieldSection = new DataColumn("FieldSection", typeof(string));
            var fieldInvisible = new DataColumn("FieldInvisible", typeof(string));
            var fieldProtected = new DataColumn("FieldProtected", typeof(string));
            var fieldLabel = new DataColumn("FieldLabel", typeof(string));
            var fieldMessage = new DataColumn("FieldMessage", typeof(string));
            var fieldCritical = new DataColumn("FieldCritical", typeof(string));
            var fieldPrompting = new DataColumn("FieldPrompting", typeof(string));
            var fieldLength = new DataColumn("FieldLength", typeof(string));
            var fieldStart = new DataColumn("FieldStart", typeof(string));
            var fieldStop = new DataColumn("FieldStop", typeof(string));
            var promptingValue = new DataColumn("PromptingValue", typeof(string));
            var promptValue = new DataColumn("AuditPromptValue", typeof(string));
            var fieldJustify = new DataColumn("FieldJustify", typeof(string));
            var fieldAbstractTable = new DataColumn("FieldAbstractTable", typeof(string));
            var fieldProtectedSSF = new DataColumn("FieldProtectedSSF", typeof(bool));
            fieldProtectedSSF.DataType = Type.GetType("System.Boolean");

            dataentry.Columns.Add(xmlId);
            dataentry.Columns.Add(fieldName);
            dataentry.Columns.Add(fieldNumber);
            dataentry.Columns.Add(fieldDescription);
            dataentry.Columns.Add(fieldValue);
            dataentry.Columns.Add(fieldIndex);
            dataentry.Columns.Add(fieldSection);
            dataentry.Columns.Add(fieldInvisible);
            dataentry.Columns.Add(fieldProtected);
            dataentry.Columns.Add(fieldDefault);
            dataentry.Columns.Add(fieldLabel);
            dataentry.Columns.Add(fieldMessage);
            dataentry.Columns.Add(fieldCritical);
            dataentry.Columns.Add(fieldPrompting);
            dataentry.Columns.Add(fieldLength);
            dataentry.Columns.Add(fieldStart);
            dataentry.Columns.Add(fieldStop);
            dataentry.Columns.Add(promptingValue);
            dataentry.Columns.Add(promptValue);
            dataentry.Columns.Add(fieldJustify);
            dataentry.Columns.Add(fieldAbstractTable);
            dataentry.Columns.Add(fieldProtectedSSF);
            DataRow row;
            String fieldName1;
            String fieldMssg;
            var dtMesgs = new DataTable("FieldMessages");
            var dtdisplay = new DataTable("DisplayFields");
            try
            {
                // Only the Master connection feeds the messages, and Custom feeds the control
                // table; no critical-field or display query is made in this overload.
                if (dbConnection.Master.State == ConnectionState.Closed)
                {
                    dbConnection.Master.Open();
                }

                var daMesgs = new OleDbDataAdapter(
                    new OleDbCommand("SELECT Message, NAACCR_ITEM_NO FROM FieldMessages") { Connection = dbConnection.Master });
                daMesgs.Fill(dtMesgs);
                if (dbConnection.Custom.State == ConnectionState.Closed)
                {
                    dbConnection.Custom.Open();
                }

                // DISTINCT applies to whole rows of the control table, so only fully identical
                // rows collapse. There is no CTL_Array_AP filter and no ORDER BY, so the row order
                // is whatever the provider returns.
                var daDisplay = new OleDbDataAdapter(
                    new OleDbCommand(
                        $"SELECT distinct {ControlTableName}.naaccr_item_no AS naaccr_item_no1, * FROM {ControlTableName} ")
                    { Connection = dbConnection.Custom });

                daDisplay.Fill(dtdisplay);
                foreach (DataRow rw in dtdisplay.Rows)
                {
                    int.Parse(rw["naaccr_item_no1"].ToString());
                    fieldName1 = rw["FieldName"].ToString();

                    row = dataentry.NewRow();
                    row["xmlId"] = rw["XML_NAACCR_ID"];

                    row["FieldNumber"] = rw["naaccr_item_no1"];
                    row["FieldName"] = rw["FieldName"];
                    row["FieldDescription"] = rw["Description"];
                    // There is no default lookup here: the default and the value are empty strings
                    // for every item.
                    row["FieldDefault"] = "";
                    row["FieldValue"] = row["FieldDefault"]?.ToString() + string.Empty;


                    // Invisible and section settings come from a display, so without one they are
                    // left empty.
                    row["FieldInvisible"] = "";
                    row["FieldSection"] =  "";
                    // Assigning DBNull.Value to a DataRow field stores a database null.
                    row["FieldProtected"] = DBNull.Value;

                    row["FieldProtectedSSF"] = false;
                    row["FieldLabel"] = rw["Description"] == null
                                            ? fieldName1
                                            : rw["Description"];

                    row["fieldprompting"] = rw["Prompting"];
                    row["FieldLength"] = rw["FieldLength"];
                    row["FieldStart"] = rw["ColumnStart"];
                    row["FieldStop"] = rw["ColumnStop"];
                    row["PromptingValue"] = rw["PromptingValue"] == null
                                                ? string.Empty
                                                : rw["PromptingValue"];
                    row["AuditPromptValue"] = rw["AuditPromptValue"];
                    row["FieldJustify"] = rw["Justification"];
                    row["FieldAbstractTable"] = rw["APAbsTable"];

                    fieldMssg = string.Empty;
                    // Messages are gathered exactly as in the display overload, newline-prefixed,
                    // and left null when the item has none.
                    var mssgrws = dtMesgs.Select("naaccr_item_no = " + rw["naaccr_item_no1"]);
                    if (mssgrws.Length > 0)
                    {
                        foreach (DataRow mssgrow in mssgrws)
                        {
                            fieldMssg = string.Concat(fieldMssg, Environment.NewLine, mssgrow["Message"]?.ToString());
                        }

                        row["FieldMessage"] = fieldMssg;
                    }

                    // Critical status depends on a display, so here it stays null rather than 0.
                    row["FieldCritical"] = DBNull.Value;
                                               
                    dataentry.Rows.Add(row);
                }

                return dataentry;
            }
            catch (Exception error)
            {
                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetDataEntryTable ", error.Message, true);
                throw;
            }
            finally
            {
                dataentry.Dispose();
            }
        }

        /// <summary>
        ///     Gets the index of the by NAACCR number.
        /// </summary>
        /// <param name="strNAACCRNumber">The string NAACCR number.</param>
        /// <param name="objDictionary">The object dictionary.</param>
        /// <returns></returns>
        private static int GetIndexByNAACCRNumber(string strNAACCRNumber, DataTable objDictionary)
        {
            // Scans rows in order, compares FieldNumber as text, and returns the first matching
            // position or -1 when there is no match. For example, rows numbered 10, 20, 50 give 2
            // for "50" and -1 for "30", and "050" does not match 50. An empty table gives -1.
            for (var cnt = 0; cnt <= objDictionary.Rows.Count - 1; cnt++)
            {
                if (objDictionary.Rows[cnt]["FieldNumber"].ToString() == strNAACCRNumber)
                {
                    return cnt;
                }
            }

            return -1;
        }

        /// <summary>
        ///     Gets the NAACCR dictionary.
        /// </summary>
        /// <param name="dictionary">The dictionary.</param>
        /// <param name="DisplayID">The display ID.</param>
        /// <returns></returns>
        /// <exception cref="System.Exception"></exception>
        public static DataTable GetNAACCRDictionary(ref DataTable dictionary, int DisplayID)
        {
            // Holds a description of the row being processed, so a failure log shows which item
            // the loop stopped at.
            string comment = "";
            try
            {
                // Both extra dictionaries are always passed, with a null file name turned into an
                // empty string: the user dictionary first, then the registry one.
                var dictionaries = new[] { "", "" };
                dictionaries[0] = UserDictCurrentFilename ?? "";

                dictionaries[1] = RegistryPlusDictionaryFilename ?? "";

                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "Created Dictionary array", true);

                // The sample XML path is fixed under Imports\XML in the current working directory,
                // so it changes with Environment.CurrentDirectory.
                var xmlPath = Path.Combine(Environment.CurrentDirectory, @"Imports\XML\",
                                           "AP_V210_Sample-Abstracts_01.xml");

                var xmlExchange = new XMLExchangePlus.NAACCRDictionary();

                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "XMLExchangePlus.NAACCRDictionary loaded", true);

                // dict maps XML ids to NAACCRItem entries. The loop below reads their ColumnStart.
                var dict = xmlExchange.LoadDictionary(BaseDictCurrentFilename, false, dictionaries);

                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "xmlExchange loaded", true);

                var converter = new XmlToFlatConverter(xmlExchange, xmlPath);

                // LayoutName and MetaFileName must be set before this call, because the converter
                // reads both.
                converter.ReadEditsLayout(LayoutName, MetaFileName);

                // An empty user name is passed, so item 570 with no stored default gets an empty
                // default.
                var dataentry = GetDataEntryTable(DisplayID, "");

                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "GetDataEntryTable", true);

                string xmlid;

                // For each row, FieldIndex becomes the row's position in the caller's dictionary
                // table by item number, or -1 when the item is absent. FieldStart, which was first
                // copied from ColumnStart of the control table, is replaced by the loaded item's
                // ColumnStart looked up by XML id, or by -1 when the id is not in dict.
                for (var cnt = 0; cnt <= dataentry.Rows.Count - 1; cnt++)
                {
                    xmlid = dataentry.Rows[cnt]["XmlId"].ToString();
                    var index = GetIndexByNAACCRNumber(dataentry.Rows[cnt]["FieldNumber"].ToString(), dictionary);
                    dataentry.Rows[cnt]["FieldIndex"] = index;
                    // This description is overwritten on each pass, so on failure only the row
                    // that failed is described.
                    comment = "Array Sequence " + cnt + " Field Number: " +
                              dataentry.Rows[cnt]["FieldNumber"] + " XML ID: " + xmlid
                              + " Index: " + index;
                    NAACCRItem value;
                    if (dict.TryGetValue(xmlid, out value))
                    {
                        dataentry.Rows[cnt]["FieldStart"] = value.ColumnStart;
                    }

                    else
                    {
                        dataentry.Rows[cnt]["FieldStart"] = -1;
                    }
                }

                return dataentry;
            }
            catch (Exception error)
            {
                // The log appends the last row description, so a failure inside the loop names its
                // field, while a failure before the loop logs an empty description.
                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ",
                          error.Message + Environment.NewLine + comment, true);
                throw error;
            }
        }

        /// <summary>
        ///     Gets the NAACCR dictionary.
        /// </summary>
        /// <param name="dictionary">The dictionary.</param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        public static DataTable GetNAACCRDictionary(ref DataTable dictionary)
        {
            var comment = "";
            try
            {
                // Builds the extra dictionary list only from files that are set and are not
                // directories, and sizes it to fit, so it has zero, one or two entries.
                var dictionaries = new string[] { };

                var userDictonaryArray = "";
                // Trim throws on null, so UserDictCurrentFilename and
                // RegistryPlusDictionaryFilename must be set, even if only to an empty string.
                // GetAttributes throws for a path that does not exist.
                if (UserDictCurrentFilename.Trim() != "")
                {
                    // This file name is used only for the length checks below; the full path, not
                    // the file name, is what goes into the array.
                    userDictonaryArray = Path.GetFileName(UserDictCurrentFilename);
                    // Get the file attributes for file or directory

                    var attr = File.GetAttributes(UserDictCurrentFilename);

                    //Path is a directory

                    if (attr.HasFlag(FileAttributes.Directory))
                    {
                        userDictonaryArray = "";
                    }
                }

                var registryDictionaryArray = "";
                if (RegistryPlusDictionaryFilename.Trim() != "")
                {
                    registryDictionaryArray = Path.GetFileName(RegistryPlusDictionaryFilename);

                    // Get the file attributes for file or directory
                    var attr = File.GetAttributes(RegistryPlusDictionaryFilename);
                    //Path is a directory
                    if (attr.HasFlag(FileAttributes.Directory))
                    {
                        registryDictionaryArray = "";
                    }
                }
                // The four tests cover every combination. For example, no user file with a
                // registry file gives a one-slot array.
                if (userDictonaryArray.Length == 0 && registryDictionaryArray.Length == 0)
                {
                    dictionaries = new string[] { };
                }
                if (userDictonaryArray.Length == 0 && registryDictionaryArray.Length > 0)
                {
                    dictionaries = new string[1];
                }
                if (userDictonaryArray.Length > 0 && registryDictionaryArray.Length == 0)
                {
                    dictionaries = new string[1];
                }
                if (userDictonaryArray.Length > 0 && registryDictionaryArray.Length > 0)
                {
                    dictionaries = new string[2];

                }


                var xmlExchange = new XMLExchangePlus.NAACCRDictionary();
                var xmlPath = Path.Combine(Environment.CurrentDirectory, @"Imports\XML\",
                                           "AP_V210_Sample-Abstracts_01.xml");
                // The user file takes slot 0 when present, and the registry file follows it or
                // takes slot 0 alone. With neither file, the empty array is passed.
                if (userDictonaryArray.Length > 0 && registryDictionaryArray.Length > 0)
                {
                    dictionaries[0] = UserDictCurrentFilename ?? "";
                    dictionaries[1] = RegistryPlusDictionaryFilename ?? "";
                    Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "Loaded User and Registry Plus Dictionary", true);
                }
                else if (userDictonaryArray.Length > 0)
                {
                    dictionaries[0] = UserDictCurrentFilename ?? "";
                    Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "XMLExchangePlus.NAACCRDictionary loaded", true);

                }
                else if (registryDictionaryArray.Length > 0)
                {
                    dictionaries[0] = RegistryPlusDictionaryFilename ?? "";
                    Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "Created Dictionary array", true);
                }
                
                // Uses the same current base file as the display overload; only the extra
                // dictionaries can differ.
                var dict = xmlExchange.LoadDictionary(BaseDictCurrentFilename, false, dictionaries);

                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "xmlExchange loaded", true);
                var converter = new XmlToFlatConverter(xmlExchange, xmlPath);
                converter.ReadEditsLayout(LayoutName, MetaFileName);

                // Rows cover the whole control table, so every item of that table goes through the
                // FieldStart lookup below.
                var dataentry = GetDataEntryTable();

                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ", "GetDataEntryTable", true);

                string xmlid;
                // This per-row pass is the same as in the display overload: FieldIndex from the
                // caller's table, and FieldStart from dict or -1.
                for (var cnt = 0; cnt <= dataentry.Rows.Count - 1; cnt++)
                {
                    xmlid = dataentry.Rows[cnt]["XmlId"].ToString();
                    var index = GetIndexByNAACCRNumber(dataentry.Rows[cnt]["FieldNumber"].ToString(), dictionary);
                    dataentry.Rows[cnt]["FieldIndex"] = index;
                    comment = "Array Sequence " + cnt + " Field Number: " +
                              dataentry.Rows[cnt]["FieldNumber"] + " XML ID: " + xmlid
                              + " Index: " + index;
                    NAACCRItem value;

                    if (dict.TryGetValue(xmlid, out value))
                    {
                        dataentry.Rows[cnt]["FieldStart"] = value.ColumnStart;
                    }
                    else
                    {
                        dataentry.Rows[cnt]["FieldStart"] = -1;
                    }
                }

                return dataentry;
            }
            catch (Exception error)
            {
                // The last row description is appended here, just as in the display overload.
                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetNAACCRDictionary ",
                          error.Message + Environment.NewLine + comment, true);
                throw error;
            }
        }

        /// <summary>
        ///     Gets the dictionary.
        /// </summary>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        public static DataTable GetDictionary()
        {
            // The table name is fixed. Only rows with a nonzero ctl_array_ap are returned, which
            // is the same filter the display overload of GetDataEntryTable applies to the control
            // table.
            var table = "NCCRV210";

            // The returned table is named DictionaryTable and keeps every column of the source
            // table.
            var dtTable = new DataTable("DictionaryTable");
            try
            {
                if (dbConnection.Custom.State == ConnectionState.Closed)
                {
                    dbConnection.Custom.Open();
                }

                var daDictionary = new OleDbDataAdapter(
                    new OleDbCommand("SELECT * FROM " + table.Trim()
                                             + " WHERE  ctl_array_ap <> 0", dbConnection.Custom));

                daDictionary.Fill(dtTable);

                return dtTable;
            }
            catch (Exception error)
            {
                Log.Write("AbstractPlus.Common\\NAACCRDictionary.GetDictionary ", error.Message, true);
                throw error;
            }
        }

        #endregion Methods
    }
}
