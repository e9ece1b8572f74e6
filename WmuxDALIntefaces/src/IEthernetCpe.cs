/*
 * Adds CPE-side settings to IEthernet: uplink and downlink MIR as doubles, LAN ports connection,
 * PPPoE and DHCP filtering, plus read-only SyncE, 1588 TC and link quality data.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IEthernetCpe : IEthernet
    {
        double MIRUpLink { get; set; }

        double MIRDownLink { get; set; }

        bool LanPortsConnection { get; set; }

        BLConsts.SyncSrvSyncEPerfStates SyncEPerformance { get; }

        BLConsts.SyncSrv1588TcPerfStates TcPerformance { get; }

        ILinkQualityDetectionHsu LinkQualityDetection { get; }

        BLConsts.PpoeFiltering PppoeFiltering { get; set; }
        BLConsts.DhcpPpoeFiltering DhcpFiltering { get; set; }
    }
}
