// Written from its callers (017 EditHelper, 015 DBProxy, 001): an edit set of the metafile as the
// program holds it, with its edits by name and the exceptions of the current display.
using System;
using System.Collections.Generic;

namespace AbstractPlus.EDITS50Wrapper
{
    public class Editset
    {
        public string Name { get; set; }
        public string Tag { get; set; }
        public string Description { get; set; }
        public int Handle { get; set; }
        public int ExecuteOption { get; set; }
        public int NumEdits { get; set; }
        public string SkipCondition { get; set; }
        public Dictionary<string, Edit> Edits { get; set; } = new Dictionary<string, Edit>();
        public List<Edit> EditsetExceptions { get; set; } = new List<Edit>();
    }
}
