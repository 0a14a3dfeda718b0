/*
 * Data holder for one fixed-width record item: its position and width, table assignments, prompt
 * settings, justification and current value. LayoutManager fills it from control rows, and
 * NaaccrRecord copies it for each record and reads or writes ItemValue at those columns.
 */
namespace AbstractPlus.NAACCRLayout
{
    public class NAACCRDictionaryItem
    {
        #region Properties
        public short ItemNumber { get; set; }
        public string ItemShortName { get; set; }
        public string ItemLongName { get; set; }
        /// <summary>
        /// 1-based start column; NaaccrRecord subtracts 1 before indexing strings.
        /// </summary>
        public short ItemStart { get; set; }
        public short ItemLength { get; set; }
        public short ItemStop { get; set; }
        public string ItemPromptType { get; set; }
        public string ItemPromptValue { get; set; }
        public string ItemUserPrompt { get; set; }
        public bool ItemInvisible { get; set; }
        public bool ItemProtected { get; set; }
        public short ItemPatientTable { get; set; }
        public short ItemMedicalTable { get; set; }
        public short ItemAbstractTable { get; set; }
        public string ItemValue { get; set; }
        public string ItemJustification { get; set; }
        public string ItemUnknownValue { get; set; }


        #endregion Properties

        #region Constructor
        public NAACCRDictionaryItem()
        {

        }
        #endregion Constructor
    }
}
