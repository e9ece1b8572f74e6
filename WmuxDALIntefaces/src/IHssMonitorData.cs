/*
 * Declares a read-only, cloneable snapshot of HSS runtime status: current operating state,
 * synchronization and external pulse detection status, Ethernet sync status, the EHSM IPv4 and
 * IPv6 addresses, the delay to it and a sync seconds count.
 */
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IHssMonitorData : IModel, INotifyPropertyChanged, IHaveId<int>, IClonable<IHssMonitorData>
    {
        GlobalConsts.eHSSOperatingStates CurrentOperatingState { get; }
        GlobalConsts.eHSSSynchronizationStatus SynchronizationStatus { get; }
        GlobalConsts.eHSSExtPulsesDetectionStatus ExternalPulsesDetectionStatus { get; }
        GlobalConsts.HssEthernetSyncStatuses SynchronizationStatusEth { get; }
        string EhsmIpAddress { get; }
        string EhsmIpv6Address { get; }
        int DelayToEhsm { get; }
        int SyncSeconds { get; }
    }
}
