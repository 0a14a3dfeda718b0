// Written from its callers (EditsEngine): a metafile table and its columns.
using System.Collections.Generic;

namespace AbstractPlus.EDITS50Wrapper
{
    public class TableHelper
    {
        public string Name { get; set; }
        public List<TableColumn> Columns { get; set; }
    }
}
