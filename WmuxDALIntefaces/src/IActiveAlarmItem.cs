/*
 * One active alarm table row, with its time as text, a trap-type severity and a settable
 * interface.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IActiveAlarmItem: ITableDataItem
    {
        string DateAndTime { get; }

        GlobalConsts.eTrapType Severity { get; }

        string Interface { get; set; }

        string Description { get; }
    }
}
