/*
 * One row of the recent events table, exposing read-only time, text, interface, severity and
 * number.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IRecentEventItem : ITableDataItem
    {
        string DateAndTime { get;}
        string Description { get;}
        string Interface { get;}
        GlobalConsts.eTrapType Severity { get;}
        int Number { get;}
    }
}
