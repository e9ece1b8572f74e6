/*
 * One row of a discovery table, with writable fields for domain, IPv4 and IPv6 addresses, role,
 * supported and active sync protocol, sync status, location, RFP type, device name and ISU state.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IHssDiscoveryItem : ITableDataItem
    {
        string Domain { get; set; }
        string IpAddress { get; set; }
        string Ipv6Address { get; set; }
        GlobalConsts.eHSSOperatingStates HssRole { get; set; }
        GlobalConsts.HssSyncProtocols HssSupport { get; set; }
        GlobalConsts.HssSyncProtocols SyncProto { get; set; }
        GlobalConsts.HssEthernetSyncStatuses SyncStatus { get; set; }
        string Location { get; set; }
        GlobalConsts.eHSSExtPulseTypes RfpType { get; set; }
        /// <summary>
        /// VLAN id and priority are strings here, while IHssData exposes them as ints.
        /// </summary>
        string VlanId { get; set; }
        string VlanPriority { get; set; }
        string DeviceName { get; set; }
        GlobalConsts.IsuState IsuState { get; set; }
        new string ToString();
    }
}
