/*
 * Declares a read-only, cloneable model of HSS configuration: desired operating state, external
 * pulse type, desired and supported sync protocols, Ethernet HSS hardware support, domain id, VLAN
 * id and priority, transmission phase and TC mode. It also nests monitor data, an observable
 * collection of Ethernet HSC entries and a discovery table.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IHssData : IModel, INotifyPropertyChanged, IHaveId<int>, IClonable<IHssData>
    {
        GlobalConsts.eHSSOperatingStates DesiredOperatingState { get; }
        GlobalConsts.eHSSExtPulseTypes ExternalPulseType { get; }
        IHssMonitorData HssMonitorData { get; }
        /// <summary>
        /// Takes the operating state as an argument, so alerts can be produced for a state other
        /// than the current DesiredOperatingState.
        /// </summary>
        List<IAlert> GetAlerts(GlobalConsts.eHSSOperatingStates desiredOperState);
        GlobalConsts.HssSyncProtocols DesiredSyncProto { get; }
        GlobalConsts.HssSyncProtocols SupportedSyncProto { get; }
        bool IsHssEthSupportedHw { get; }
        string HssDomainId { get; }
        int HssVlanId { get; }
        int HssVlanPriority { get; }
        ObservableCollection<IEthernetHsc> EthernetHSCes { get; }
        ITableDataList<IHssDiscoveryItem> HssDiscoveryData { get; }
        GlobalConsts.eTxPhase TransmissionPhase { get; }
        bool HssTcModeEnabled { get; }
    }
}
