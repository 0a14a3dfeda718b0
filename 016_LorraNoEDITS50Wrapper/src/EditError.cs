// Written from its callers (EditsEngine, 017, 001): one failed edit reported by a run, with the
// fields it read.
using System.Collections.Generic;

namespace AbstractPlus.EDITS50Wrapper
{
    public class EditError
    {
        public string Message { get; set; }
        public string MsgType { get; set; }
        public string EditName { get; set; }
        public List<ErrorField> ErrorFields { get; set; }
    }
}
