/*
 * Builds view items by matching each row of a display table to the layout by item number. Each
 * match copies the layout's position, length, names, justification and prompt settings, then adds
 * the row's label, order, default, section, message and lookup table. Rows whose item number is
 * not in the layout are skipped without notice. ViewItems is keyed by item number, so a repeated
 * number in the display table makes Add throw.
 */
using System.Collections.Generic;
using System.Data;

namespace AbstractPlus.NAACCRLayout
{
    public class NAACCRView
    {
        #region Properties
        public Dictionary<int, NAACCRViewItem> ViewItems = new Dictionary<int, NAACCRViewItem>();
        #endregion Properties
        #region Constructor
        public NAACCRView(DataTable dtDisplay, Dictionary<int, NAACCRDictionaryItem> NAACCRLayout)
        {
            foreach (DataRow row in dtDisplay.Rows)
            {
                NAACCRViewItem v = new NAACCRViewItem();
                // short.Parse throws on an empty or non-numeric naaccr_item_no and ends
                // construction. It runs before the layout check, so even rows that would be
                // skipped must hold a number.
                v.ItemNumber = short.Parse(row["naaccr_item_no"].ToString());
                if (NAACCRLayout.ContainsKey(v.ItemNumber))
                {
                    v.ItemInvisible = NAACCRLayout[v.ItemNumber].ItemInvisible;
                    v.ItemProtected = NAACCRLayout[v.ItemNumber].ItemProtected;
                    v.ItemJustification = NAACCRLayout[v.ItemNumber].ItemJustification;
                    v.ItemLongName = NAACCRLayout[v.ItemNumber].ItemLongName;
                    v.ItemShortName = NAACCRLayout[v.ItemNumber].ItemShortName;
                    v.ItemLength = NAACCRLayout[v.ItemNumber].ItemLength;
                    v.ItemStart = NAACCRLayout[v.ItemNumber].ItemStart;
                    v.ItemLength = NAACCRLayout[v.ItemNumber].ItemLength;
                    v.ItemUnknownValue = NAACCRLayout[v.ItemNumber].ItemUnknownValue;
                    v.ItemPromptType = NAACCRLayout[v.ItemNumber].ItemPromptType;
                    v.ItemPromptValue = NAACCRLayout[v.ItemNumber].ItemPromptValue;
                    v.Label = row["label"].ToString();
                    // FieldSequence must parse as an int on every matched row, or int.Parse
                    // throws.
                    v.SortOrder = int.Parse(row["FieldSequence"].ToString());
                    v.DefaultValue = row["DefaultVal"].ToString();
                    v.Section = row["Section"].ToString();
                    // PromptMessage and LookupTable stay null when their column is DBNull.
                    if (row["Message"] != System.DBNull.Value)
                    {
                        v.PromptMessage = row["Message"].ToString();
                    }
                    if (row["LookupTable"] != System.DBNull.Value)
                    {
                        v.LookupTable = row["LookupTable"].ToString();
                    }
                    ViewItems.Add(v.ItemNumber, v);
                }
            }
        } 
        #endregion Constructor
    }

    /// <summary>
    /// Class to hold current column data from viewitemscontrol database table. Not from the NAACCR layout.
    /// </summary>
    public class NAACCRViewItem : NAACCRDictionaryItem
    {
        #region Properties
        /// <summary>
        /// Taken from FieldSequence; the ViewItems dictionary is keyed by item number, not by this
        /// value.
        /// </summary>
        public int SortOrder { get; set; }
        public string Label { get; set; }
        public string Section { get; set; }
        public string DefaultValue { get; set; }
        public string PromptMessage { get; set; }
        public string LookupTable { get; set; } 
        #endregion Properties

        #region Constructor
        public NAACCRViewItem()
        {

        }
        #endregion Constructor

    }
}
