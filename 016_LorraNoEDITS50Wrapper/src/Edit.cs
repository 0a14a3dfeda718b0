// Written from its callers (017 EditHelper, 015 DBProxy, 001): one edit of an edit set, its
// options (0/1, the form Edit_SetEditOptions takes) and the item numbers it reads.
using System;
using System.Collections.Generic;

namespace AbstractPlus.EDITS50Wrapper
{
    public class Edit
    {
        public string EditName { get; set; }
        public string Tag { get; set; }
        public string Description { get; set; }
        public int Index { get; set; }
        public int EditOption { get; set; }
        public int NoSkip { get; set; }
        public int SkipEmpty { get; set; }
        public int SkipFail { get; set; }
        public int Suppress { get; set; }
        public int SuppressWarn { get; set; }
        public string SuppressCondition { get; set; }
        public List<Int32> Fields { get; set; } = new List<Int32>();
    }
}
