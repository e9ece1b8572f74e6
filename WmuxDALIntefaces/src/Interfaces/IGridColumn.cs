/*
 * Grid column choice: selection flag, display position, fixed name and enabled flag.
 */
namespace WmuxDALIntefaces.Interfaces
{
    public interface IGridColumn
    {
        bool IsSelected { get; set; }
        string ColumnName { get; }
        int DisplayIndex { get; set; }
        bool IsEnabled { get; }
    }
}
