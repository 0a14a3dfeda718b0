// Written from its callers (EditsEngine): a column of a metafile table.
namespace AbstractPlus.EDITS50Wrapper
{
    public class TableColumn
    {
        public string FieldName { get; set; }
        public string DataType { get; set; }
        public bool Nullable { get; set; }
        public string Default { get; set; }
    }
}
