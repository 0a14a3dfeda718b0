// Stand-in for XMLExchangePlus.NAACCRItem (NAACCR XML exchange library): one data item, as
// defined by an ItemDef of a NAACCR dictionary, with the value it holds in a record.
namespace XMLExchangePlus
{
    public class NAACCRItem
    {
        public string NaaccrId { get; set; }
        public int ItemNumber { get; set; }
        public string NaaccrName { get; set; }
        public int ColumnStart { get; set; }
        public int Length { get; set; }
        public string RecordTypes { get; set; }
        public string ParentXmlElement { get; set; }
        public string DataType { get; set; }
        public string Padding { get; set; }
        public bool Selected { get; set; }
        public string DataValue { get; set; }

        public NAACCRItem Copy()
        {
            return (NAACCRItem)MemberwiseClone();
        }
    }
}
