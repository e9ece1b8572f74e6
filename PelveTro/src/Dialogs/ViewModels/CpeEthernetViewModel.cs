/*
 * Shows and edits a CPE's Ethernet settings and sends the changes to the BTS and the CPE.
 * Assigning InitialValues stores the ethernet model and runs InitPageFields, which fills MIR, port
 * copies, bridging, PPPoE/DHCP filtering and WiFi state from it. IsPageDirty and
 * AddDirtyValuestToSetList compare the current values with that baseline; AddDirtyValuestToSetList
 * also queues attributes on the BTS or the device and raises the _isBtsDataDirty and
 * _isCpeDataDirty flags. SetDirtyAttributes resets the flags, queues the changes and sends the BTS
 * request and then the CPE request. After each request succeeds, UpdateBtsInitialValues or
 * UpdateInitialValues moves the baseline to the values just sent.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxDALIntefaces;
using LogoFX.Data;
using LogoFX.Async;
using Caliburn.Micro;
using WmuxDALIntefaces.Interfaces;
using PelveTro.Config.ViewModel;

namespace PelveTro.Dialogs.ViewModels
{
    internal class CpeEthernetViewModel : CpeEthernetBase
    {
        #region fields
        /// <summary>
        /// Baseline set through InitialValues; every dirty check compares against it, and the
        /// update methods overwrite it after a successful send.
        /// </summary>
        protected IEthernet m_initialValues;

        /// <summary>
        /// Set by AddDirtyValuestToSetList when device-side attributes were queued;
        /// SetDirtyAttributes clears it before each pass.
        /// </summary>
        protected bool _isCpeDataDirty;
        /// <summary>
        /// Resolved in the constructor only for devices that are not ICpeDirect, so it stays null
        /// for direct CPEs.
        /// </summary>
        private readonly ISector _sector;
        private bool _isWiFiEnabled;
        /// <summary>
        /// WiFi state taken from the baseline; IsWiFiEnabled is compared with it to detect a WiFi
        /// change.
        /// </summary>
        protected bool _initialWiFiState;
        private bool _isAthenticator8021X;

        private DhcpPpoeFilteringViewModel _pppoeDhcpfilteringViewModel;

        #endregion

        #region Public
        /// <summary>
        /// Return true if WiFi is enabled and can be switched from/to "Active/STA" from the UI.
        /// </summary>
        public bool IsWiFiEnabled
        {
            get { return _isWiFiEnabled; }

            set
            {
                _isWiFiEnabled = value;
                NotifyOfPropertyChange(() => IsWiFiEnabled);
            }
        }

        public bool MirConfigurationVisibility
        {
            // MIR settings are hidden for a directly connected CPE.
            get { return !(m_device is ICpeDirect); }
        }

        /// <summary>
        /// Return CPE's supportingSTA state. If WiFi Power mode is in BBMode only, do not show settings in UI.  
        /// </summary>
        public bool WifiVisibility
        {
            // Shown only when the power mode is not BBOnly, the product is not ULC, and the device
            // is an IMobilityDevice that reports itself as a mobility device.
            get { return m_device.Ethernet.WiFiPowerMode != WiFiPowerModes.BBOnly && 
                !m_device.IsUlcProduct && m_device is IMobilityDevice && ((IMobilityDevice)m_device).IsMobilityDevice; }
        }

        public bool IsAthenticator8021X
        {
            get
            {
                return _isAthenticator8021X;
            }
            set
            {
                _isAthenticator8021X = value;

                NotifyOfPropertyChange(() => IsAthenticator8021X);
            }
        }

        public bool PppoeAndDhcpFilteringSupported
        {
            // The null check on _sector makes this false for a direct CPE before the BTS support
            // flag is read.
            get { return m_device.Support.PppoeAndDhcpFilteringSupported &&
                                    _sector != null && _sector.Bts.Support.PppoeAndDhcpFilteringSupported ; }
        }

        public bool ConflictFilteringAnd8021XConfiguration
        {
            // True when filtering is supported and the sector uses an 802.1X authenticator, so the
            // view can flag that both are configured together.
            get { return PppoeAndDhcpFilteringSupported && IsAthenticator8021X; }
        }

        #region Dirty checking

        internal override bool IsPageDirty
        {
            get
            {
                // Returns not dirty until a baseline has been assigned.
                if (m_initialValues == null)
                { return false; }

                var ethernetCpe = m_initialValues as IEthernetCpe;

                // MIR, bridging and filtering are compared only for a remote CPE whose baseline
                // carries the CPE-specific fields.
                if ((m_device is ICpeRemote) && ethernetCpe != null)
                {
                    if (MaximumInformationRate.CurrentMIRUpLink != ethernetCpe.MIRUpLink ||
                        MaximumInformationRate.CurrentMIRDownLink != ethernetCpe.MIRDownLink)
                    {
                        return true;
                    }

                    if (m_device.Support.Lan2Supported && 
                        EthernetPortsData.IsBridgingEnabled != ethernetCpe.LanPortsConnection)
                    {
                        return true;
                    }

                    if (PppoeAndDhcpFilteringSupported && _pppoeDhcpfilteringViewModel.IsDirty)
                    {
                        return true;
                    }
                }

                // Joins each edited port with the baseline port that has the same PortIndex and
                // keeps the pairs whose values differ. For example, with ports 1 and 2 where only
                // port 2 changed, q yields port 2.
                if (m_device.Support.AsymmetricSupported)
                {
                    //Using Linq inner join to find changes in attributes
                    var q = from port in EthernetPorts
                            from page in m_initialValues.Ports
                            where port.PortIndex.Equals(page.PortIndex) && !port.Equals(page)
                            select port;

                    if (q.Any())
                    { return true; }
                }

                // A WiFi toggle alone is enough to make the page dirty.
                if (IsWiFiEnabled != _initialWiFiState)
                {
                    return true;
                }

                return false;
            }
        }

        public DhcpPpoeFilteringViewModel PppoeDhcpFilteringViewModel
        {
            get { return _pppoeDhcpfilteringViewModel; }
            set
            {
                // Skips the change notification when the same instance is assigned again.
                if (_pppoeDhcpfilteringViewModel == value)
                { return; }
                _pppoeDhcpfilteringViewModel = value;
                NotifyOfPropertyChange(() => PppoeDhcpFilteringViewModel);
            }
        }
        #endregion

        #endregion

        #region override properties
        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                // A dictionary without the ethernet page, or with a value of another type, is
                // ignored and the previous baseline is kept.
                if (!value.ContainsKey(BLConsts.eConfigPages.ethernetSettings))
                {
                    return;
                }
                var initialData = value[BLConsts.eConfigPages.ethernetSettings] as IEthernet;
                if (initialData == null)
                {
                    return;
                }

                m_initialValues = initialData;
                // The page fields are rebuilt from the new baseline each time it is assigned.
                InitPageFields();
            }
        }
        #endregion

        #region Ethernet Ports MiniViewModel
        public virtual bool EthernetPortsVisibility
        {
            get { return m_device.Support.AsymmetricSupported; }
        }

        public ObservableCollection<IEthernetPort> EthernetPorts { get; set; }

        #endregion
        public CpeEthernetViewModel(IDevice device)
            : base(device)
        {
            // Only devices reached through a BTS get the sector and the MIR enable flag, which
            // follows the link state at construction.
            if (!(device is ICpeDirect))
            {
                MaximumInformationRate.IsMIRConfigurationEnabled = LinkStateIsRegisteredOrRegPassive;
                _sector = IoC.Get<IDataAccess>().Sector;
            }
        }

        protected override void InitPageFields()
        {
            // The 802.1X and DHCP relay flags go into SharedDataHelper before the filtering view
            // model is created or refreshed, because it is given the same helper.
            if (m_device is ICpeRemote && m_initialValues is IEthernetCpe)
            {
                MaximumInformationRate.CurrentMIRDownLink = (m_initialValues as IEthernetCpe).MIRDownLink;
                MaximumInformationRate.CurrentMIRUpLink = (m_initialValues as IEthernetCpe).MIRUpLink;

                // Reads the sector's BTS directly, so this branch depends on _sector having been
                // set in the constructor.
                var authenticator8021X = _sector.Bts.Security as ISecurityBts;
                SharedDataHelper.IsAuthenticator8021X = authenticator8021X.Authenticator8021X == BLConsts.Authenticator8021X.enabled;

                var ethernetBts = _sector.Bts.Ethernet as IEthernetBts;
                SharedDataHelper.IsDhcpRelaySelected = ethernetBts.DhcpRelayState;

                // The filtering view model is created on the first load and only refreshed on
                // later loads, so view bindings keep the same instance.
                if (_pppoeDhcpfilteringViewModel == null)
                {
                    PppoeDhcpFilteringViewModel = new DhcpPpoeFilteringViewModel(_sector.Bts,
                        m_device as ICpeRemote, null, SharedDataHelper);
                }
                else
                {
                    PppoeDhcpFilteringViewModel.InitValues(m_device as ICpeRemote);
                }
            }
            //Init Ethernet Ports
            if (m_device.Support.AsymmetricSupported)
            {
                // The same collection is cleared and refilled when it already exists, so bindings
                // to it stay valid.
                if (this.EthernetPorts != null)
                {
                    this.EthernetPorts.Clear();
                }
                else
                {
                    this.EthernetPorts = new ObservableCollection<IEthernetPort>();
                }
            
                // Ports are cloned so edits in the UI do not change the baseline ports that the
                // dirty checks compare against.
                EthernetPorts.AddRange(
                       m_initialValues.Ports.Select(port => port.Clone()).ToList());

                // The ports view model is built once and then pointed at the refilled collection
                // on later loads.
                if (EthernetPortsData == null)
                {
                    EthernetPortsData = new EthernetPortsViewModel(EthernetPorts, m_device);
                }
                else
                {
                    EthernetPortsData.UpdateInternalData(EthernetPorts);
                }

                //Create/update ethernetPortsData from model data
    
                if (m_device.Support.Lan2Supported)
                {
                    if (m_device is ICpeRemote || m_device is ICpePtp)
                    {
                        if (m_initialValues is IEthernetCpe)
                        {
                            // Bridging is copied from the baseline only after the port data
                            // exists, and only for LAN2-capable remote or PTP CPEs.
                            EthernetPortsData.UpdateBridging(((IEthernetCpe)m_initialValues).LanPortsConnection);
                        }
                    }
                }
            }
            if (m_device is ICpeRemote)
            {
                var authenticator8021X = _sector.Bts.Security as ISecurityBts;
                IsAthenticator8021X = authenticator8021X.Authenticator8021X == BLConsts.Authenticator8021X.enabled;
            }
             // Both ActiveSta and ActiveAp count as WiFi enabled. Setting the baseline before
             // IsWiFiEnabled means a fresh load does not look dirty.
             _initialWiFiState = (m_initialValues.WiFiPowerMode == WiFiPowerModes.ActiveSta) || (m_initialValues.WiFiPowerMode == WiFiPowerModes.ActiveAp);
            IsWiFiEnabled = _initialWiFiState;
        }

        protected override void AddDirtyValuestToSetList()
        {

            // BTS-side attributes need a remote CPE and a sector; the method returns early, with
            // nothing queued, if the baseline lacks the CPE fields.
            if (m_device is ICpeRemote && _sector != null) //add Mir setting to BTS and CPE
            {
                var cpe = (ICpeRemote)m_device;

                var initialNetData = m_initialValues as IEthernetCpe;
                if (initialNetData == null)
                {
                    return;
                }

                if (MaximumInformationRate.CurrentMIRUpLink != initialNetData.MIRUpLink ||
                    MaximumInformationRate.CurrentMIRDownLink != initialNetData.MIRDownLink)
                {
                    _isBtsDataDirty = true;

                    // For a mobility CPE the MIR is applied to every CPE id the sector returns for
                    // its mobility type and level; otherwise it is applied only to this CPE's id.
                    var cpeID = cpe.IsMobilityDevice ? _sector.GetMobilityCpeIds(cpe.MobilityType, cpe.MobilityLevel)
                                                                     : new List<int> { cpe.CpeId };

                    // Each direction is queued only when it changed, so changing only the uplink
                    // sends a single attribute.
                    if (MaximumInformationRate.CurrentMIRUpLink != initialNetData.MIRUpLink)
                    {
                        _sector.Bts.SetAttributeData(MibAttributes.MirUpLink,
                                                            (int)MaximumInformationRate.CurrentMIRUpLink, cpeID);
                    }

                    if (MaximumInformationRate.CurrentMIRDownLink != initialNetData.MIRDownLink)
                    {
                        _sector.Bts.SetAttributeData(MibAttributes.MirDownLink,
                                                            (int)MaximumInformationRate.CurrentMIRDownLink, cpeID);
                    }
                }

                // The bridging flag maps to the bridge or unbridge value and always targets this
                // CPE's own id.
                if (m_device.Support.Lan2Supported &&
                    EthernetPortsData.IsBridgingEnabled != initialNetData.LanPortsConnection)
                {
                    _sector.Bts.SetAttributeData(MibAttributes.LanPortsConnection,
                        EthernetPortsData.IsBridgingEnabled ? (int)GlobalConsts.eLanPortsConnection.bridge : (int)GlobalConsts.eLanPortsConnection.unbridge,
                        cpe.CpeId);
                    _isBtsDataDirty = true;
                }

                // The filtering view model queues its own changes for this CPE.
                if (PppoeAndDhcpFilteringSupported && PppoeDhcpFilteringViewModel.IsDirty)
                {
                    PppoeDhcpFilteringViewModel.SetData(cpe.CpeId);
                    _isBtsDataDirty = true;
                }
            }

            if (m_device.Support.AsymmetricSupported)
            {
                // Same port join as IsPageDirty; each baseline port with a matching index is
                // looked up again to compare admin state.
                var q = from port in EthernetPorts
                       from page in m_initialValues.Ports
                       where port.PortIndex.Equals(page.PortIndex) && !port.Equals(page)
                       select port;

                foreach (var port in q)
                {
                    var q1 = from page in m_initialValues.Ports
                             where page.PortIndex == port.PortIndex
                             select page;

                    // Only a DesiredState change queues PortAdminStatus, but any differing port
                    // marks the CPE data dirty.
                    if (q1.First().DesiredState != port.DesiredState)
                    {
                        m_device.SetAttributeData(MibAttributes.PortAdminStatus, (int)port.DesiredState, port.PortIndex);
                    }
                    _isCpeDataDirty = true;
                }
            }

            // Turning WiFi on writes ActiveSta and turning it off writes PwrOldSta, whatever the
            // original mode was; a baseline of ActiveAp switched off becomes PwrOldSta.
            if (IsWiFiEnabled != _initialWiFiState)
            {
                // Active\PwrOldSta according to the WiFiPowerMode.
                m_device.SetAttributeData(MibAttributes.WiFiPowerMode, (IsWiFiEnabled) ? (int)WiFiPowerModes.ActiveSta : (int)WiFiPowerModes.PwrOldSta);
                // The device's in-memory model is updated too, so WifiVisibility reads the new
                // mode.
                m_device.Ethernet.WiFiPowerMode = (IsWiFiEnabled) ? WiFiPowerModes.ActiveSta : WiFiPowerModes.PwrOldSta;
                _isCpeDataDirty = true;
            }
        }

        internal override void CreateWarningMessage()
        {
            // Warnings apply only when the baseline holds the CPE-specific fields.
            var net = m_initialValues as IEthernetCpe;
            if (net == null)
            {
                return;
            }

            //create messages
            if (MirConfigurationVisibility)
            {
                if (MaximumInformationRate.CurrentMIRUpLink != net.MIRUpLink ||
                                MaximumInformationRate.CurrentMIRDownLink != net.MIRDownLink)
                {
                    // A MIR change on a remote mobility CPE adds a minor alert, because the value
                    // is applied to several CPE ids.
                    if (m_device is ICpeRemote && ((ICpeRemote)m_device).IsMobilityDevice)
                    {
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.MIR_SET_FOR_MOBILITY_CPE,
                                    GlobalConsts.eNodeNames.Cn, GlobalConsts.eSeverities.Minor, string.Empty);
                    }
                }
            }
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            #region set Attributes for BTS and CPE
            // Both flags are cleared so that only changes found in this pass decide which requests
            // are sent.
            _isCpeDataDirty = false;
            _isBtsDataDirty = false;
            #endregion

            AddDirtyValuestToSetList();

            // When both sides changed, the BTS request goes first and the CPE request starts only
            // from its completion handler.
            if (_isBtsDataDirty && _isCpeDataDirty && _sector != null)
            {
                _sector.Bts.SetDataRequest(BLConsts.eMPBLInterrupts.ETHERNET_MAC_ADDRESS, btsArgs =>
                {
                    // A BTS error is reported at once and the CPE request is not sent; the BTS
                    // baseline is updated only when there is no error.
                    if (btsArgs != null &&
                        btsArgs.Error != null)
                    {
                        callback(btsArgs);
                        return;
                    }

                    UpdateBtsInitialValues();
                    m_device.SetDataRequest(BLConsts.eMPBLInterrupts.ETHERNET_MAC_ADDRESS, cpeArgs =>
                    {
                        if (cpeArgs != null && cpeArgs.Error == null)
                        {
                            UpdateInitialValues();
                        }

                        // The callback reports the CPE result once the CPE request completes.
                        callback(cpeArgs);
                    });
                }); return;
            }

            // Only the BTS changed: the BTS baseline is updated on success, and the callback
            // receives the BTS result either way.
            if (_isBtsDataDirty && _sector != null)
            {
                _sector.Bts.SetDataRequest(BLConsts.eMPBLInterrupts.ETHERNET_MAC_ADDRESS, btsArgs =>
                {
                    if (btsArgs != null &&
                        btsArgs.Error == null)
                    {
                        UpdateBtsInitialValues();
                    }

                    callback(btsArgs);
                }); return;
            }

            // Only the CPE changed: the CPE baseline is updated on success, and the callback
            // receives the CPE result.
            if (_isCpeDataDirty)
            {
                m_device.SetDataRequest(BLConsts.eMPBLInterrupts.ETHERNET_MAC_ADDRESS, cpeArgs =>
                {
                    if (cpeArgs != null && cpeArgs.Error == null)
                    {
                        UpdateInitialValues();
                    }

                    callback(cpeArgs);
                });
            }
        }

        internal override void UpdateInitialValues()
        {
            if (m_device.Support.AsymmetricSupported)
            {
                // The new baseline is a fresh clone of the edited ports, so later edits can again
                // be compared against it.
                m_initialValues.Ports = EthernetPorts.Select(port => port.Clone()).ToList();
            }
            _initialWiFiState = IsWiFiEnabled;
        }

        /// <summary>
        /// Moves the BTS-side baseline (MIR, bridging and filtering) to the values just sent.
        /// </summary>
        private void UpdateBtsInitialValues()
        {
            var concreteModel = m_initialValues as IEthernetCpe;
            if (concreteModel == null)
            {
                return;
            }
            concreteModel.MIRDownLink = MaximumInformationRate.CurrentMIRDownLink;
            concreteModel.MIRUpLink = MaximumInformationRate.CurrentMIRUpLink;
            if (EthernetPortsData != null)
            {
                concreteModel.LanPortsConnection = EthernetPortsData.IsBridgingEnabled;
            }

            if (PppoeAndDhcpFilteringSupported && m_device is ICpeRemote)
            {
                PppoeDhcpFilteringViewModel.UpdateInitialValues();
            }
        }
        public bool IsVlanEnabled
        {
            get
            {
                if(m_device is ICpeDirect) {
                    return false;
                }
                else
                {
                    // The non-short-circuit & evaluates every operand; the ICpeDirect check above
                    // keeps the null _sector from being read for direct CPEs.
                    return m_device.Support.VlanSuppoted
                          & _sector.Bts.Support.VlanSuppoted
                          & LinkStateIsRegisteredOrRegPassive; 
                }
            }
        }

        public bool IsQosEnabled
        {
            get
            {
                if (m_device is ICpeDirect) {           
                        return false;
                }
                else
                {
                    // QoS availability uses the asymmetric support flags of both the CPE and the
                    // BTS, together with the link state.
                    return m_device.Support.AsymmetricSupported
                          & _sector.Bts.Support.AsymmetricSupported
                          & LinkStateIsRegisteredOrRegPassive;
                 }
             }
        }

        public bool IsFilteringEnabled
        {
            get
            {
               if (m_device is ICpeDirect)
                {
                    return false;
                }
                else
                {
                    // The filtering tab needs support on both ends and a registered or passively
                    // registered link.
                    return m_device.Support.PppoeAndDhcpFilteringSupported
                          & _sector.Bts.Support.PppoeAndDhcpFilteringSupported
                          & LinkStateIsRegisteredOrRegPassive;
                }
            }
        }
    }
}
