using System.Collections.Generic;
using System.Data;

namespace AbstractPlus.NAACCRLayout
{
    /// <summary>
    /// Stand-in for System.Data's AsDataView, which Mono's System.Data.DataSetExtensions does not
    /// implement (it throws PlatformNotSupportedException): the selected rows, in their order, as
    /// the view of a copy of them. Being in this namespace, it binds before the library's.
    /// </summary>
    internal static class DataViewExtensions
    {
        public static DataView AsDataView<T>(this EnumerableRowCollection<T> source) where T : DataRow
        {
            List<T> rows = source.ToList();
            return rows.Count == 0 ? new DataTable().DefaultView : rows.CopyToDataTable().DefaultView;
        }
    }
}
