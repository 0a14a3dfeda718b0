// Written from its callers (017 EditHelper, 001): a display's edit set and how its edits run.
using System.Collections.Generic;

namespace AbstractPlus.EDITS50Wrapper
{
    public class EditsetPreference
    {
        public int ConfigID { get; set; }
        public string EditsetName { get; set; }
        public string SkipCondition { get; set; }
        public bool SkipEmpty { get; set; }
        public bool SkipFail { get; set; }
        public bool SuppressWarning { get; set; }
        public bool RunMulti { get; set; }
        public bool RunSingle { get; set; }
        public bool RunOnMove { get; set; }
        public bool RunOnOpen { get; set; }
        public bool RunOnSave { get; set; }
        public bool SuppressInit { get; set; }
        public List<Edit> Exceptions { get; set; } = new List<Edit>();

        /// <summary>
        /// The execute option a run of the edit set takes from these preferences: the skip and
        /// suppress flags as EditOptions bits.
        /// </summary>
        public int ExeOption
        {
            get
            {
                return (SkipEmpty ? (int)EditOptions.SkipEmpty : 0)
                    | (SkipFail ? (int)EditOptions.SkipFail : 0)
                    | (SuppressWarning ? (int)EditOptions.SuppressWarn : 0);
            }
        }
    }
}
