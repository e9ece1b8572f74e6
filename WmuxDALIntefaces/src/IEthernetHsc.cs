/*
 * Table row for an Ethernet sync entry; every value except Status is a string. UpdateInternalData
 * takes another IEthernetHsc, and ToString is declared so implementations supply their own text.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IEthernetHsc : ITableDataItem
    {
        string Name { get;}

        string Ip { get;}

        string Ipv6 { get;}

        GlobalConsts.HssEthernetSyncStatuses Status { get;}

        string SyncSeconds { get; }

        string Delay { get; }

        string Compatibility { get; }

        string Speed { get;}

        string Rx { get;}

        string VlanId { get;}

        string VlanPriority { get;}

        string TcMode { get;}

        string ToString();

        void UpdateInternalData(IEthernetHsc tempEhsc);
    }
}
