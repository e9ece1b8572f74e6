/*
 * Holds an observable copy of HSS settings that the configuration page keeps as its snapshot for
 * dirty checks and value writes. The supported protocol and hardware flag are fixed at
 * construction, and the editable fields are filled through object initializers.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    class HssDataUI : Model, IHssData
    {
        private WmuxCommonCS.GlobalConsts.HssSyncProtocols _desiredSyncProto;
         
        public HssDataUI(GlobalConsts.HssSyncProtocols supportedSyncProto, bool isHssEthSupportedHw)
        {
            SupportedSyncProto = supportedSyncProto;
            IsHssEthSupportedHw = isHssEthSupportedHw;
        }


        /// <summary>
        /// Copies the constructor values and the settable fields into a new instance;
        /// DesiredOperatingState, HssMonitorData, EthernetHSCes and HssDiscoveryData are not
        /// copied.
        /// </summary>
        public IHssData Clone()
        {
            return new HssDataUI(SupportedSyncProto, IsHssEthSupportedHw)
                       {
                           DesiredSyncProto = DesiredSyncProto,
                           ExternalPulseType = ExternalPulseType,
                           HssDomainId = HssDomainId,
                           HssVlanId = HssVlanId,
                           HssVlanPriority = HssVlanPriority,
                           TransmissionPhase = TransmissionPhase,
                           HssTcModeEnabled = HssTcModeEnabled
                       };
        }


        #region IHssData
        /// <summary>
        /// Nothing in this class assigns it, so it keeps the enum's default value.
        /// </summary>
        public GlobalConsts.eHSSOperatingStates DesiredOperatingState { get; private set; }

        public GlobalConsts.eHSSExtPulseTypes ExternalPulseType { get; set; }

        public IHssMonitorData HssMonitorData { get; private set; }

        /// <summary>
        /// Returns null whatever state is passed.
        /// </summary>
        public List<IAlert> GetAlerts(GlobalConsts.eHSSOperatingStates desiredOperState)
        {
            return null;
        }

        /// <summary>
        /// The only property here that raises change notifications; the others are plain
        /// auto-properties.
        /// </summary>
        public GlobalConsts.HssSyncProtocols DesiredSyncProto
        {
            get { return _desiredSyncProto; }
            set
            {
                _desiredSyncProto = value;
                NotifyOfPropertyChange(() => DesiredSyncProto);
            }
        }
        public GlobalConsts.HssSyncProtocols SupportedSyncProto { get; private set; }
        
        public bool IsHssEthSupportedHw { get; private set; }
        
        public string HssDomainId { get; set; }
        
        public int HssVlanId { get; set; }
        
        public int HssVlanPriority { get; set; }

        /// <summary>
        /// Not assigned in this class, so it stays null, as does HssDiscoveryData below.
        /// </summary>
        public ObservableCollection<IEthernetHsc> EthernetHSCes { get; private set; }
        
        public ITableDataList<IHssDiscoveryItem> HssDiscoveryData { get; private set; }
        
        public GlobalConsts.eTxPhase TransmissionPhase { get; set; }
        
        public bool HssTcModeEnabled { get; set; }
        #endregion
    }
}
