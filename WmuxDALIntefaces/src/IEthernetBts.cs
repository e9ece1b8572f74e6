/*
 * Adds BTS-side settings to IEthernet: aging time, broadcast and multicast protection values with
 * their admin states, sector multicast MIR, DHCP relay options, and a read-only SyncE performance
 * state.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IEthernetBts : IEthernet
    {
        int AgingTime { get; set; }

        int BroadcastProtectionValue { get; set; }

        int MulticastProtectionValue { get; set; }

        int SectorMulticastMirValue { get; set; }

        GlobalConsts.eAdminState FloodProtectEnabled { get; set; }

        GlobalConsts.eAdminState FloodMulticastProtectEnabled { get; set; }

        bool SectorMulticastMirState { get; set; }

        BLConsts.SyncSrvSyncEPerfStates SyncEPerformance { get; }

        bool DhcpRelayState { get; set; }

        BLConsts.CircuitIdSource CircuitIdSource { get; set; }

        BLConsts.RemoteIdSource RemoteIdSource { get; set; }

        bool ConcatenateSources { get; set; }
    }
}
