/*
 * One exportable table row, rendered by ToRawString with a tab as the default delimiter.
 */
namespace WmuxDALIntefaces
{
    public interface ITableDataItem
    {
        string ToRawString(string delimeter = "\t");
    }
}
