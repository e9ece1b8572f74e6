/*
 * A list of table items that also supplies a title row, tab-delimited unless the caller passes
 * another delimiter.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface ITableDataList<T> : IList<T>
    {
        string GetTitle(string delimeter = "\t");
    }
}
