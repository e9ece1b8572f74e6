/*
 * Abstract base for table lists whose items implement ITableDataItem; each subclass supplies the
 * header text through GetTitle.
 */
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public abstract class CTableDataList<T> : System.Collections.Generic.List<T>, ITableDataList<T> where T : ITableDataItem
    {
        protected CTableDataList()
        {
        }

        public abstract string GetTitle(string delimeter = "\t");
    }
}
