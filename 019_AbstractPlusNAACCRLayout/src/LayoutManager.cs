/*
 * Builds a layout of fixed-width record items, keyed by item number, from a control DataTable, and
 * derives table counts from those items. Three constructors read two shapes of control table: the
 * first two filter and order rows and read the same column names, and the first also resolves
 * message prompts through GetMessage. The third reads every row from differently named columns and
 * skips rows missing a start or stop column. Each row becomes a NAACCRDictionaryItem added to
 * Layout; a repeated item number makes Dictionary.Add throw, which is logged and rethrown like any
 * other failure.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace AbstractPlus.NAACCRLayout
{
    public class LayoutManager
    {
        #region Properties
        /// <summary>
        /// Starts at 2 in every constructor and becomes 3 once any item other than medrefid has a
        /// medical table of 4 or more; nothing lowers it again.
        /// </summary>
        public int MedicalSumTables { get; set; }
        public int PatientTables { get; set; }
        /// <summary>
        /// Starts at 3 and becomes 4 once any item other than absrefid has an abstract table of 8
        /// or more, for example an item with CRSAbsTable 9.
        /// </summary>
        public int AbstractTables { get; set; }
        /// <summary>
        /// Item number to layout entry, filled once by whichever constructor runs.
        /// </summary>
        public Dictionary<int, NAACCRDictionaryItem> Layout { get; set; }
        #endregion Properties

        #region Members
        /// <summary>
        /// Message rows sorted by MsgID, set only by the first constructor; GetMessage filters this
        /// view, so it needs an instance built with a message table.
        /// </summary>
        private DataView _dvMessages;
        #endregion Members

        #region Constructor
        /// <summary>
        /// Takes rows flagged as CRS array items with a positive start column, plus medrefid and
        /// absrefid whatever their flags, ordered by EntrySequence then item number; rows with a
        /// null EntrySequence sort first. Type M prompts are resolved into ItemUserPrompt here.
        /// </summary>
        public LayoutManager(DataTable controltable, DataTable dtMessages)
        {
            MedicalSumTables = 2;
            PatientTables = 2;
            AbstractTables = 3;

            try
            {
                _dvMessages = new DataView(dtMessages);
                _dvMessages.Sort = "MsgID";
                Layout = new Dictionary<int, NAACCRDictionaryItem>();
                NAACCRDictionaryItem v;


                // ctl_array_crs is read on every row, and columnstart whenever that flag is true,
                // both as non-nullable types, so a null there makes Field<T> throw; the fieldname
                // tests are case-sensitive, so only lowercase medrefid and absrefid get in without
                // the flag.
                foreach (DataRowView drv in (from selectedrow in controltable.AsEnumerable()
                        where ((selectedrow.Field<bool>("ctl_array_crs") && selectedrow.Field<int>("columnstart") > 0) || 
                        selectedrow.Field<string>("fieldname") == "medrefid" || 
                        selectedrow.Field<string>("fieldname") == "absrefid")
                        orderby selectedrow.Field<int?>("EntrySequence") ascending, selectedrow.Field<int>("NAACCR_Item_no") ascending
                        select selectedrow).AsDataView())
                {
                    v = new NAACCRDictionaryItem();
                    // short.Parse throws on an empty or non-numeric value, so a null item number,
                    // start, length or abstract table stops the whole load; only PatTable and
                    // MedTable map null to 0.
                    v.ItemNumber = short.Parse(drv["NAACCR_Item_No"].ToString());
                    v.ItemShortName = drv["FieldName"].ToString();
                    v.ItemStart = short.Parse(drv["ColumnStart"].ToString());
                    v.ItemLength = short.Parse(drv["FieldLength"].ToString());
                    v.ItemAbstractTable = short.Parse(drv["CRSAbsTable"].ToString());
                    v.ItemPatientTable = drv["PatTable"] == DBNull.Value ? (short)0 : short.Parse(drv["PatTable"].ToString());
                    v.ItemMedicalTable = drv["MedTable"] == DBNull.Value ? (short)0 : short.Parse(drv["MedTable"].ToString());
                    v.ItemLongName = drv["description"].ToString();
                    // medrefid and absrefid are left out of the table counts, so their own table
                    // numbers never raise MedicalSumTables or AbstractTables.
                    if (v.ItemShortName.ToLower() != "medrefid")
                    {
                        if (v.ItemMedicalTable >= 4)
                            MedicalSumTables = 3;
                    }
                    if (v.ItemShortName.ToLower() != "absrefid")
                    {
                        if (v.ItemAbstractTable >= 8)
                            AbstractTables = 4;
                    }

                    v.ItemPromptType = drv["Prompting"].ToString();
                    v.ItemPromptValue = drv["PromptingValue"].ToString();
                    v.ItemJustification = drv["Justification"].ToString();
                    // The direct cast needs Protected to hold a bool; a null there throws
                    // InvalidCastException.
                    v.ItemProtected = (bool)drv["Protected"];
                    v.ItemUnknownValue = drv["UnknownValues"].ToString();
                    // Only type M prompts with a value look up text. A non-numeric value leaves
                    // msgid at 0 after TryParse, so message 0 is used if it exists; with no match
                    // GetMessage returns "".
                    if (v.ItemPromptType == "M" && v.ItemPromptValue != "")
                    {
                        {
                            int msgid = 0;
                            int.TryParse(v.ItemPromptValue, out msgid);
                            v.ItemUserPrompt = GetMessage(msgid);
                        }
                    }
                    Layout.Add(v.ItemNumber, v);
                }
                // Set back to 2 after the loop, so no row changes PatientTables.
                PatientTables = 2;

            }
            catch (Exception ex)
            {
                // Logged under the class path and rethrown, so construction fails as a whole.
                AbstractPlus.Logger.Log.Write("AbstractPlus.NAACCRLayout\\LayoutManager", ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Same row filter, order and field mapping as the message-table constructor, but no
        /// message view is built, so ItemUserPrompt stays null and GetMessage cannot be used on
        /// this instance.
        /// </summary>
        public LayoutManager(DataTable controltable, int Mode)
        {
            MedicalSumTables = 2;
            PatientTables = 2;
            AbstractTables = 3;
            try
            {

                Layout = new Dictionary<int, NAACCRDictionaryItem>();
                NAACCRDictionaryItem v;

                foreach (DataRowView drv in (from selectedrow in controltable.AsEnumerable()
                                            where ((selectedrow.Field<bool>("ctl_array_crs") && selectedrow.Field<int>("columnstart") > 0) ||
                                            selectedrow.Field<string>("fieldname") == "medrefid" ||
                                            selectedrow.Field<string>("fieldname") == "absrefid")
                                            orderby selectedrow.Field<int?>("EntrySequence") ascending, selectedrow.Field<int>("NAACCR_Item_no") ascending
                                            select selectedrow).AsDataView())
                {
                    v = new NAACCRDictionaryItem();
                    v.ItemNumber = short.Parse(drv["NAACCR_Item_No"].ToString());
                    v.ItemShortName = drv["FieldName"].ToString();
                    v.ItemStart = short.Parse(drv["ColumnStart"].ToString());
                    v.ItemLength = short.Parse(drv["FieldLength"].ToString());
                    v.ItemAbstractTable = short.Parse(drv["CRSAbsTable"].ToString());
                    v.ItemPatientTable = drv["PatTable"] == DBNull.Value ? (short)0 : short.Parse(drv["PatTable"].ToString());
                    v.ItemMedicalTable = drv["MedTable"] == DBNull.Value ? (short)0 : short.Parse(drv["MedTable"].ToString());
                    v.ItemLongName = drv["description"].ToString();
                    if (v.ItemShortName.ToLower() != "medrefid")
                    {
                        if (v.ItemMedicalTable >= 4)
                            MedicalSumTables = 3;
                    }
                    if (v.ItemShortName.ToLower() != "absrefid")
                    {
                        if (v.ItemAbstractTable >= 8)
                            AbstractTables = 4;
                    }

                    v.ItemPromptType = drv["Prompting"].ToString();
                    v.ItemPromptValue = drv["PromptingValue"].ToString();
                    v.ItemJustification = drv["Justification"].ToString();
                    v.ItemProtected = (bool)drv["Protected"];
                    v.ItemUnknownValue = drv["UnknownValues"].ToString();
                    Layout.Add(v.ItemNumber, v);
                }
                PatientTables = 2;

            }
            catch (Exception ex)
            {
                AbstractPlus.Logger.Log.Write("AbstractPlus.NAACCRLayout\\LayoutManager", ex.Message, true);
                throw ex;
            }
        }
        /// <summary>
        /// Reads every row of a control table with Field-prefixed column names, with no filter or
        /// ordering, and also fills ItemStop. Rows with a blank FieldStart or FieldStop show a
        /// message box naming the field and are skipped; ItemProtected and ItemUnknownValue are not
        /// set and keep their defaults.
        /// </summary>
        public LayoutManager(DataTable controltable)
        {
            // Holds the last item number read, so the log entry can name the row that failed.
            string itemno = "";
            MedicalSumTables = 2;
            PatientTables = 2;
            AbstractTables = 3;
            try
            {
                Layout = new Dictionary<int, NAACCRDictionaryItem>();
                NAACCRDictionaryItem v;
                foreach (DataRowView drv in (from selectedrow in controltable.AsEnumerable()
                                             select selectedrow).AsDataView())
                {
                    
                        v = new NAACCRDictionaryItem();
                        // Parsed before the blank-column check, so a bad FieldNumber throws even
                        // on a row that would have been skipped.
                        v.ItemNumber = short.Parse(drv["FieldNumber"].ToString());
                        itemno = drv["FieldNumber"].ToString();
                        v.ItemShortName = drv["FieldName"].ToString();
                    // Example: FieldStart "12" with FieldStop "" shows "<name> has invalid Column
                    // Stop", and the row is left out of Layout.
                    if (drv["FieldStart"].ToString().Trim() == "" || drv["FieldStop"].ToString().Trim()=="")
                    {
                        if(drv["FieldStart"].ToString().Trim() == "" && drv["FieldStop"].ToString().Trim() == "")
                        {
                            MessageBox.Show(drv["FieldName"].ToString() + " has invalid Column Start and Column Stop");
                        }
                        else if (drv["FieldStart"].ToString().Trim() == "") 
                        {
                            MessageBox.Show(drv["FieldName"].ToString() + " has invalid Column Start");
                        }
                        else if (drv["FieldStop"].ToString().Trim() == "")
                        {
                            MessageBox.Show(drv["FieldName"].ToString() + " has invalid Column Stop");
                        }
                        continue;
                    }
                        v.ItemStart = short.Parse(drv["FieldStart"].ToString());
                        v.ItemStop = short.Parse(drv["FieldStop"].ToString());
                        v.ItemLength = short.Parse(drv["FieldLength"].ToString());
                        v.ItemAbstractTable = short.Parse(drv["FieldAbstractTable"].ToString());
                        v.ItemPatientTable = drv["FieldPatientTable"] == DBNull.Value ? (short)0 : short.Parse(drv["FieldPatientTable"].ToString());
                        v.ItemMedicalTable = drv["FieldMedicalSumTable"] == DBNull.Value ? (short)0 : short.Parse(drv["FieldMedicalSumTable"].ToString());
                        v.ItemLongName = drv["FieldDescription"].ToString();
                        if (v.ItemShortName.ToLower() != "medrefid")
                        {
                            if (v.ItemMedicalTable >= 4)
                                MedicalSumTables = 3;
                        }
                        if (v.ItemShortName.ToLower() != "absrefid")
                        {
                            if (v.ItemAbstractTable >= 8)
                                AbstractTables = 4;
                        }

                        v.ItemPromptType = drv["FieldPromptType"].ToString();
                        v.ItemPromptValue = drv["FieldPromptIndex"].ToString();
                        v.ItemJustification = drv["FieldJustify"].ToString();
                        Layout.Add(v.ItemNumber, v);
                }
                PatientTables = 2;

            }
            catch (Exception ex)
            {
                AbstractPlus.Logger.Log.Write("AbstractPlus.NAACCRLayout\\LayoutManager", ex.Message + Environment.NewLine + "NAACCR Item Number: " + itemno, true);
                throw ex;
            }
        }
        #endregion Constructor

        #region Methods
        /// <summary>
        /// Returns the Message text of every row with this MsgID, joined by "\n\r" in view order:
        /// rows "A" and "B" give "A\n\rB", and no match gives "". The filter stays on the shared
        /// view until the next call replaces it.
        /// </summary>
        public string GetMessage(int MsgID)
        {
            try
            {
                _dvMessages.RowFilter = "MsgID=" + MsgID.ToString();
                string MsgText = "";
                foreach (DataRowView dr in _dvMessages)
                {
                    if (MsgText == "")
                        MsgText = dr["Message"].ToString();
                    else
                        MsgText += "\n\r" + dr["Message"].ToString();
                }
                return MsgText;
            }
            catch (Exception ex)
            {
                AbstractPlus.Logger.Log.Write("AbstractPlus.NAACCRLayout\\LayoutManager.GetMessage", ex.Message, true);
                throw ex;
            }
        }

        #endregion Methods
    }
}
