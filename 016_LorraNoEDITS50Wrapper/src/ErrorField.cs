// Written from its callers (EditsEngine, 001): a field of a failed edit and its value in the
// record.
namespace AbstractPlus.EDITS50Wrapper
{
    public class ErrorField
    {
        public string FieldName { get; set; }
        public int FieldNumber { get; set; }
        public string DisplayName { get; set; }
        public string DataType { get; set; }
        public int StartPos { get; set; }
        public string Value { get; set; }
    }
}
