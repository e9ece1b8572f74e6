/*
 * Holds the editable Ethernet settings of a base-station sector: aging time, DHCP relay and option
 * 82 sources, port admin states, QoS queues, flood and storm limits, sector multicast MIR and the
 * asymmetric Tx ratio. InitialValues receives the stored configuration and calls InitPageFields,
 * which copies it into editable fields, cloning the ports so edits never touch the stored copy.
 * IsPageDirty compares those fields with the stored copy. AddDirtyValuestToSetList writes only the
 * changed values to the device, and UpdateInitialValues then copies the current values back so the
 * page is clean again. While active, the page listens to HSS state, channel bandwidth and Tx ratio
 * changes, and shares the Tx ratio and relay choice through SharedDataHelper.
 */
using System;
namespace PelveTro.Dialogs.ViewModels
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Linq;
    using System.Windows;
    using System.Windows.Input;

    using Caliburn.Micro;

    using LogoFX.Infra;

    using WmuxCommonCS;

    using WmuxDALIntefaces;

    public class EthernetViewModel : EthernetBtsViewModelBase
    {
        #region Constants

        /// <summary>
        /// String values written for the VoIP state attribute in AddQosDirtyValues; the enabled and
        /// disabled values must stay distinct.
        /// </summary>
        private const string VOIP_ENABLED = "2";
       
        private const string VOIP_DISABLED = "1";

        /// <summary>
        /// String values written for the DHCP relay attribute in AddDirtyValuestToSetList, chosen
        /// by IsDhcpRelaySelected.
        /// </summary>
        private const string DHCP_RELAY_ENABLED = "2";

        private const string DHCP_RELAY_DISABLED = "1";

        /// <summary>
        /// String values written for the concatenated-sources attribute when DHCP option 82
        /// concatenation is supported.
        /// </summary>
        private const string CONCATENATION_ENABLED = "2";
        private const string CONCATENATION_DISABLED = "1";

        #endregion

        #region Fields

        /// <summary>
        /// Becomes true only when InitialValues receives an IAsymmetric entry, and nothing here
        /// resets it. It gates the Tx ratio write and sync.
        /// </summary>
        private bool m_isAsymmetricVisible;
        private GlobalConsts.eAdminState m_floodProtection;
        private GlobalConsts.eAdminState m_floodMulticastProtection;
        private bool m_sectorMulticastMir;
        /// <summary>
        /// Created once in the constructor and never replaced, so event handlers attached to it
        /// stay valid for the lifetime of this view model.
        /// </summary>
        private TxRatioViewModel _txRatio;
        /// <summary>
        /// QoS data taken from the QoS entry of InitialValues. It is null if that entry is missing
        /// or of another type.
        /// </summary>
        private IQosBtsData _qosBtsData;
        private QosBtsQueuesViewModel _qosViewModelData;
        /// <summary>
        /// Set by InitPageFields when any HSU service category uses Client or Relay DHCP filtering.
        /// </summary>
        private bool _radiusAndDhcpConfigurationConflict;
        private bool _isDhcpRelayEnabled;
        /// <summary>
        /// The user's DHCP relay choice. It is compared with DhcpRelayState of the stored values to
        /// decide dirtiness and whether to write.
        /// </summary>
        private bool _isDhcpRelaySelected;
        private int _broadcastProtectionValue;
        private int _multicastProtectionValue;
        private int _sectorMulticastMirValue;
        private BLConsts.CircuitIdSource _circuitIdSource;
        private BLConsts.RemoteIdSource _remoteIdSource;
        private bool _isConcatenateSources;
        private FilteringViewModel _filteringViewModel;

        #endregion

        #region Properties

        /// <summary>
        /// Child view model for the asymmetric Tx ratio. Its IsDirty and CurrentAtddValue feed
        /// dirtiness, the warning and the device write.
        /// </summary>
        public TxRatioViewModel TxRatio
        {
            get { return _txRatio; }
        }

        public bool IsAsymmetricVisible
        {
            set
            {
                m_isAsymmetricVisible = value;
                NotifyOfPropertyChange(() => IsAsymmetricVisible);
            }
            get
            {
                return m_isAsymmetricVisible;
            }
        }

        /// <summary>
        /// Gets circuit id source list for Bts dhcp option 82.
        /// </summary>
        public IList<string> CircuitIdSourceList
        {
            get
            {
                // A new list is built on each read from resource strings, so a binding gets a
                // fresh instance every time it reads.
                return new List<string> { GlobalResource.HbsMacAddress, GlobalResource.HbsName, GlobalResource.HbsSerialNumber };
            }
        }

        /// <summary>
        /// Gets remote id source list for bts dhcp option 82.
        /// </summary>
        public IList<string> RemoteIdSourceList
        {
            get
            {
                // Built fresh on each read, like CircuitIdSourceList.
                return new List<string> { GlobalResource.HsuMacAddress, GlobalResource.HsuName, GlobalResource.HsuSerialNumber };
            }
        }

        /// <summary>
        /// Gets or sets the circuit id source.
        /// </summary>
        public BLConsts.CircuitIdSource CircuitIdSource
        {
            get
            {
                return _circuitIdSource;
            }
            set
            {
                _circuitIdSource = value;
                NotifyOfPropertyChange(() => CircuitIdSource);
            }
        }

        /// <summary>
        /// Gets or sets the remote id source.
        /// </summary>
        public BLConsts.RemoteIdSource RemoteIdSource
        {
            get
            {
                return _remoteIdSource;
            }
            set
            {
                _remoteIdSource = value;
                NotifyOfPropertyChange(() => RemoteIdSource);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether concatenate sources.
        /// </summary>
        public bool IsConcatenateSources
        {
            get
            {
                return _isConcatenateSources;
            }
            set
            {
                _isConcatenateSources = value;
                NotifyOfPropertyChange(() => IsConcatenateSources);
            }
        }

        public bool IsMirTclSupported
        {
            get
            {
                // Supported only when the device support object implements ISupportBts and reports
                // MirTclSupported. Any other support type gives false.
                var tmpSupport = m_device.Support as ISupportBts;
                return tmpSupport != null && tmpSupport.MirTclSupported;
            }
        }

        internal override bool IsPageDirty
        {
            get
            {
                // Before InitialValues has supplied an IEthernetBts, the page is treated as clean.
                if (null == m_initialValues)
                {
                    return false;
                }

                // The checks return on the first difference found, so their order only affects
                // speed, not the result.
                if (m_currentAgingTime != m_initialValues.AgingTime)
                {
                    return true;
                }

                if (_isDhcpRelaySelected != m_initialValues.DhcpRelayState)
                {
                    return true;
                }

                if (TxRatio.IsDirty)
                {
                    return true;
                }

                // Port, QoS and broadcast flood checks apply only to devices that support
                // asymmetric operation, matching the branch that writes them in
                // AddDirtyValuestToSetList.
                if (Device.Support.AsymmetricSupported)
                {
                    // A port counts as changed when a stored port with the same PortIndex is not
                    // Equal to it. Edited ports are clones, so any changed field breaks equality.
                    // A port with no stored match is never counted.
                    if (EthernetPorts.Any(a => (m_initialValues as IEthernet).Ports.Any(b => b.PortIndex.Equals(a.PortIndex) && !b.Equals(a))))
                    {
                        return true;
                    }

                    if (null != QosViewModelData && (QosViewModelData.IsModeDirty || QosViewModelData.IsVoipDirty || QosViewModelData.AreValuesDirty))
                    {
                        return true;
                    }

                    if (m_floodProtection != m_initialValues.FloodProtectEnabled)
                    {
                        return true;
                    }
                }

                if (StormProtectionSupported)
                {
                    if (m_initialValues.FloodMulticastProtectEnabled != m_floodMulticastProtection)
                    {
                        return true;
                    }

                    // A limit is compared only while its protection is enabled, so editing the
                    // broadcast value while protection is Disabled leaves the page clean.
                    if (GlobalConsts.eAdminState.Enabled == m_floodProtection)
                    {
                        if (m_initialValues.BroadcastProtectionValue != BroadcastProtectionValue)
                        {
                            return true;
                        }
                    }

                    if (GlobalConsts.eAdminState.Enabled == m_floodMulticastProtection)
                    {
                        if (m_initialValues.MulticastProtectionValue != MulticastProtectionValue)
                        {
                            return true;
                        }
                    }
                }

                // The MIR value is compared whenever asymmetric is supported, even when
                // SectorMulticastMirState is off, in which case its setter has already forced the
                // value to 0.
                if (Device.Support.AsymmetricSupported && m_initialValues.SectorMulticastMirValue != SectorMulticastMirValue)
                {
                    return true;
                }

                if (DhcpOption82Supported)
                {
                    if (m_initialValues.CircuitIdSource != _circuitIdSource)
                    {
                        return true;
                    }

                    if (m_initialValues.RemoteIdSource != _remoteIdSource)
                    {
                        return true;
                    }

                    // Concatenation is only compared when the device supports both option 82 and
                    // concatenated sources.
                    if (DhcpConcatenatedSourcesSupported && m_initialValues.ConcatenateSources != _isConcatenateSources)
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        internal override System.Collections.Generic.Dictionary<WmuxCommonCS.BLConsts.eConfigPages, LogoFX.Data.IModel> InitialValues
        {
            set
            {
                // Without an Ethernet entry of type IEthernetBts, the setter returns early. The
                // previous stored values stay, and InitPageFields is not run.
                if (!value.ContainsKey(WmuxCommonCS.BLConsts.eConfigPages.Ethernet))
                {
                    return;
                }

                if (!(value[WmuxCommonCS.BLConsts.eConfigPages.Ethernet] is WmuxDALIntefaces.IEthernetBts))
                {
                    return;
                }

                m_initialValues = value[WmuxCommonCS.BLConsts.eConfigPages.Ethernet] as WmuxDALIntefaces.IEthernetBts;
                
                // IsAsymmetricVisible is set only by an IAsymmetric entry. The later check also
                // runs InitAsymmetricConfigurations when an earlier call had already made it
                // visible.
                if (value.ContainsKey(WmuxCommonCS.BLConsts.eConfigPages.Asymmetric))
                {
                    if (value[WmuxCommonCS.BLConsts.eConfigPages.Asymmetric] is WmuxDALIntefaces.IAsymmetric)
                    {
                        IsAsymmetricVisible = true;
                        TxRatio.AsymmetricConfig = value[WmuxCommonCS.BLConsts.eConfigPages.Asymmetric] as WmuxDALIntefaces.IAsymmetric;
                    }

                    if (IsAsymmetricVisible)
                    {
                        InitAsymmetricConfigurations();
                    }
                }

                if (value.ContainsKey(WmuxCommonCS.BLConsts.eConfigPages.QoS))
                {
                    // The `as` cast leaves _qosBtsData null when the entry is not IQosBtsData, and
                    // that null is passed on to InitData or the constructor.
                    _qosBtsData = value[WmuxCommonCS.BLConsts.eConfigPages.QoS] as WmuxDALIntefaces.IQosBtsData;
                    // The QoS child view model is created once and refreshed through InitData
                    // afterwards, so bindings to QosViewModelData keep the same instance.
                    if (QosViewModelData != null)
                    {
                        QosViewModelData.InitData(_qosBtsData);
                    }
                    else
                    {
                        // The 4-queue or 8-queue variant is chosen by the device's Qos8Queues
                        // support flag.
                        if (!Device.Support.Qos8Queues)
                        {
                            QosViewModelData = new QosBts4QueuesViewModel((IBts)Device, _qosBtsData);
                        }
                        else
                        {
                            QosViewModelData = new QosBts8QueuesViewModel((IBts)Device, _qosBtsData);
                        }
                    }
                }
               
                // Runs last so that TxRatio and QoS data are already in place when the editable
                // fields are reset from the stored values.
                InitPageFields();
            }
        }

        internal override bool IsErrorOnPage
        {
            get
            {
                // The page reports an error only through QoS validation. With no QoS child view
                // model there is never an error.
                return null != QosViewModelData && !QosViewModelData.IsValid;
            }
        }

        public bool EthernetPortsVisibility
        {
            get
            {
                return Device.Support.AsymmetricSupported;
            }
        }

        public QosBtsQueuesViewModel QosViewModelData
        {
            get
            {
                return _qosViewModelData;
            }

            set
            {
                // Assigning the same instance raises no change notification.
                if (_qosViewModelData == value)
                {
                    return;
                }

                _qosViewModelData = value;
                NotifyOfPropertyChange(() => QosViewModelData);
            }
        }

        public bool IsQosSupported
        {
            get
            {
                // Sync devices never show QoS. For others, the check reads _qosBtsData.Mode, so it
                // needs InitialValues to have supplied QoS data first.
                if (Device is ISyncDevice)
                {
                    return false;
                }

                return Device.Support.AsymmetricSupported && _qosBtsData.Mode != GlobalConsts.eQoSMode.EthQosDscpVlanTunnelMode;
            }
        }

        public bool StormProtectionSupported
        {
            get
            {
                // Device is IBts is checked first, so the ISupportBts cast of Support is reached
                // only for base stations.
                return (Device is IBts) && ((ISupportBts)Device.Support).StormProtectionSupported;
            }
        }

        public bool DhcpOption82Supported
        {
            get
            {
                return (Device is IBts) && ((ISupportBts)Device.Support).DhcpOption82Supported;
            }
        }

        public bool DhcpConcatenatedSourcesSupported
        {
            get
            {
                return (Device is IBts) && ((ISupportBts)Device.Support).DhcpConcatenatedSourcesSupported;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the device is not sync device. (needed when qos table is not supported).
        /// </summary>
        public bool IsNotSyncDevice
        {
            get
            {
                // Reports false for sync devices and true for every other device.
                if (Device is ISyncDevice)
                {
                    return false;
                }

                return true;
            }
        }

        public GlobalConsts.eAdminState FloodProtectionState
        {
            get
            {
                return m_floodProtection;
            }

            set
            {
                m_floodProtection = value;
                NotifyOfPropertyChange(() => FloodProtectionState);
            }
        }

        public GlobalConsts.eAdminState FloodMulticastProtectionState
        {
            get
            {
                return m_floodMulticastProtection;
            }

            set
            {
                m_floodMulticastProtection = value;
                NotifyOfPropertyChange(() => FloodMulticastProtectionState);
            }
        }

        public bool SectorMulticastMirState
        {
            get
            {
                return m_sectorMulticastMir;
            }

            set
            {
                m_sectorMulticastMir = value;
                // Turning MIR off resets the value to 0, so switching it back on starts from 0
                // rather than the earlier value.
                if (!m_sectorMulticastMir)
                {
                    SectorMulticastMirValue = 0;
                }

                NotifyOfPropertyChange(() => SectorMulticastMirState);
            }
        }

        public GlobalConsts.eHSSOperatingStates CurrentHssState
        {
            get
            {
                // Without a device, OperationalUnsynchronized is returned. Otherwise the live
                // monitor state of the BTS is read.
                if (null == m_device)
                {
                    return GlobalConsts.eHSSOperatingStates.OperationalUnsynchronized;
                }

                return Bts.HssData.HssMonitorData.CurrentOperatingState;
            }
        }

        private IBts Bts
        {
            get { return (IBts)m_device; }
        }

        /// <summary>
        /// Hides the base helper with the BTS-specific type. The cast assumes the base helper is a
        /// BtsPageDataHelper.
        /// </summary>
        private BtsPageDataHelper SharedDataHelper
        {
            get { return (BtsPageDataHelper)base.SharedDataHelper; }
        }

        public bool IsDhcpRelaySelected
        {
            get
            {
                return _isDhcpRelaySelected;
            }

            set
            {
                    _isDhcpRelaySelected = value;
                    // Mirrors the choice into the shared helper so other configuration pages see
                    // the pending relay state before it is applied.
                    SharedDataHelper.IsDhcpRelaySelected = _isDhcpRelaySelected;
                    NotifyOfPropertyChange(() => IsDhcpRelaySelected);
            }
        }

        public bool IsDhcpRelayEnabled
        {
            get
            {
                return _isDhcpRelayEnabled;
            }

            set
            {
                _isDhcpRelayEnabled = value;
                NotifyOfPropertyChange(() => IsDhcpRelayEnabled);
            }
        }

        public bool RadiusAndDhcpConfigurationConflict
        {
            get
            {
                return _radiusAndDhcpConfigurationConflict;
            }

            set
            {
                _radiusAndDhcpConfigurationConflict = value;
                NotifyOfPropertyChange(() => RadiusAndDhcpConfigurationConflict);
            }
        }

        public bool IsDhcpRelaySupported
        {
            // Relay is supported only for IBtsSector devices whose support flag allows it.
            get
            { return Bts is IBtsSector && Bts.Support.DhcpRelaySupported; }
        }

        public bool PppoeAndDhcpFilteringSupported
        {
            get
            {
                // Casts Support to ISupportMp, so the device support object must implement that
                // interface.
                return ((ISupportMp)Bts.Support).PppoeAndDhcpFilteringSupported;
            }
        }

        public bool PppoeAndDhcpFilteringConflict
        {
            get
            {
                // True only when PPPoE and DHCP filtering are supported and the shared helper
                // reports an 802.1X authenticator.
                return PppoeAndDhcpFilteringSupported && SharedDataHelper.IsAuthenticator8021X;
            }
        }

        public string PppoeFilteringMessage
        {
            get
            {
                return "Local management to the HSU will be lost if PPPoE" + System.Environment.NewLine + "filtering is applied";
            }
        }

        public int BroadcastProtectionValue
        {
            get
            {
                return _broadcastProtectionValue;
            }

            set
            {
                // Stored as entered. AddDirtyValuestToSetList multiplies it by 10 when writing,
                // for example 5 is written as 50.
                _broadcastProtectionValue = value;
                NotifyOfPropertyChange(() => BroadcastProtectionValue);
            }
        }

        public int MulticastProtectionValue
        {
            get
            {
                return _multicastProtectionValue;
            }

            set
            {
                _multicastProtectionValue = value;
                NotifyOfPropertyChange(() => MulticastProtectionValue);
            }
        }

        public int SectorMulticastMirValue
        {
            get
            {
                return _sectorMulticastMirValue;
            }

            set
            {
                _sectorMulticastMirValue = value;
                NotifyOfPropertyChange(() => SectorMulticastMirValue);
            }
        }

        public int SectorMulticastMirMaxValueKbps
        {
            get
            {
                // Converts the aggregate capacity string to a whole number times 1000. For
                // example, "100" gives 100000, while an empty or non-numeric string gives 0.
                if (string.IsNullOrEmpty(m_device.Product.AggregateCapacity))
                {
                    return 0;
                }

                int maxValueMbps;
                if (!int.TryParse(m_device.Product.AggregateCapacity, out maxValueMbps))
                {
                    return 0;
                }

                return maxValueMbps * 1000;
            }
        }

        public FilteringViewModel FilteringViewModel
        {
            get
            {
                return _filteringViewModel;
            }

            set
            {
                if (_filteringViewModel == value)
                {
                    return;
                }

                _filteringViewModel = value;
                NotifyOfPropertyChange(() => FilteringViewModel);
            }
        }

        #endregion

        #region Commands

        public ICommand ChangeFilteringCommand
        {
            get
            {
                // A new command wrapping FilteringsDialog is created on each read.
                return ActionCommand.Do(FilteringsDialog);
            }
        }

        #endregion

        #region Constructors

        public EthernetViewModel(IBts device): base(device)
        {
            // TxRatio must exist before OnActivate, AddEvents and IsPageDirty use it, so it is
            // built here rather than lazily.
            _txRatio = new TxRatioViewModel(device);
        }

        #endregion

        #region Public

        public override void OnActivate()
        {
            base.OnActivate();
            // The Tx phase is normal unless all of these hold: the HSS state is neither
            // Operational nor OperationalUnsynchronized, the sync protocol is Ts, and the Tx phase
            // is Tdd.
            TxRatio.IsTxPhaseNormal = SharedDataHelper.HssOperationState == GlobalConsts.eHSSOperatingStates.Operational ||
                                      SharedDataHelper.HssOperationState == GlobalConsts.eHSSOperatingStates.OperationalUnsynchronized ||
                                      SharedDataHelper.SyncProtocol != GlobalConsts.HssSyncProtocols.Ts ||
                                      !(SharedDataHelper.TxPhase == GlobalConsts.eTxPhase.Tdd);
            TxRatio.IsWiMaxEnabled = SharedDataHelper.WiMaxEnabled;
            // Handlers are attached after base activation and after TxRatio is primed from the
            // shared helper.
            AddEvents();
        }

        public override void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            // Detaching on deactivate keeps the long-lived device objects from calling into an
            // inactive page.
            RemoveEvents();
        }

        #endregion

        #region Event Handling

        private void HssDataPropertyChangedHandler(object sender, PropertyChangedEventArgs e)
        {
            // Only a change of the HSS operating state recalculates the Tx ratio. Other monitor
            // properties are ignored.
            if (e.PropertyName.Equals("CurrentOperatingState"))
            {
                TxRatio.UpdateFromAsymmetricConfiguration(CurrentHssState);
            }       
        }

        private void ChannelMgrPropertyChangedHandler(object sender, PropertyChangedEventArgs e)
        {
            // A channel bandwidth change recalculates the Tx ratio against the current HSS state.
            if (e.PropertyName.Equals("ChannelBW"))
            {
                TxRatio.UpdateFromAsymmetricConfiguration(CurrentHssState);
            }
        }

        private void TxRatioOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("CurrentAtddValue"))
            {
                // Publishes each new Tx ratio to the shared helper so dependent pages read the
                // value being edited.
                SharedDataHelper.TxRatio = TxRatio.CurrentAtddValue;
            }
        }

        #endregion

        #region Protected

        #region Methods

        protected override void InitPageFields()
        {
            // The setters below raise change notifications, so bindings refresh with the stored
            // values.
            CurrentAgingTime = m_initialValues.AgingTime;
            IsDhcpRelaySelected = m_initialValues.DhcpRelayState;
            if (m_device.Support.AsymmetricSupported)
            {
                // The existing collection is cleared rather than replaced, so views bound to
                // EthernetPorts keep their reference.
                if (null != EthernetPorts)
                {
                    EthernetPorts.Clear();
                }
                else
                {
                    EthernetPorts = new ObservableCollection<IEthernetPort>();
                }
                // Clones are stored so edits never alter the stored ports. IsPageDirty relies on
                // that when it compares them with Equals.
                EthernetPorts.AddRange((m_initialValues as IEthernet).Ports.Select(port => port.Clone()).ToList());
                if (null == EthernetPortsData)
                {
                    // The ports child view model is created on first load and afterwards only
                    // given the refreshed collection.
                    EthernetPortsData = new EthernetPortsViewModel(EthernetPorts, m_device);
                }
                else
                {
                    EthernetPortsData.UpdateInternalData(EthernetPorts);
                }

                FloodProtectionState = m_initialValues.FloodProtectEnabled;
                if (StormProtectionSupported)
                {
                    FloodMulticastProtectionState = m_initialValues.FloodMulticastProtectEnabled;
                    BroadcastProtectionValue = m_initialValues.BroadcastProtectionValue;
                    MulticastProtectionValue = m_initialValues.MulticastProtectionValue;
                }

                // The value is set before the state. If the stored state is off, the state setter
                // then resets the value to 0.
                SectorMulticastMirValue = m_initialValues.SectorMulticastMirValue;
                SectorMulticastMirState = m_initialValues.SectorMulticastMirState;
            }

            if (DhcpOption82Supported)
            {
                // Assigned to the fields directly, so no change notification is raised for these
                // option 82 values.
                _circuitIdSource = m_initialValues.CircuitIdSource;
                _remoteIdSource = m_initialValues.RemoteIdSource;
                if (DhcpConcatenatedSourcesSupported)
                {
                    _isConcatenateSources = m_initialValues.ConcatenateSources;
                }
            }

            // True only when no CPE in the sector uses Client or Relay DHCP filtering. For a
            // sector with no CPEs, All returns true.
            IsDhcpRelayEnabled = Caliburn.Micro.IoC.Get<IDataAccess>().Sector.Cpes
                .All(a => ((IEthernetCpe)a.Ethernet).DhcpFiltering != BLConsts.DhcpPpoeFiltering.Client && !(((IEthernetCpe)a.Ethernet).DhcpFiltering == BLConsts.DhcpPpoeFiltering.Relay));
            // Any returns false when there are no service categories. The field is assigned
            // directly, without notification.
            _radiusAndDhcpConfigurationConflict = Caliburn.Micro.IoC.Get<IDataAccess>().Sector.Bts.HsuCategories.ServiceCategories
                .Any(a => a.DhcpFiltering == BLConsts.DhcpPpoeFiltering.Client || a.DhcpFiltering == BLConsts.DhcpPpoeFiltering.Relay);
        }
        private void InitAsymmetricConfigurations()
        {
            // Recalculates the ratio for the current HSS state, then stores it in the shared
            // helper when one exists.
            TxRatio.UpdateFromAsymmetricConfiguration(CurrentHssState);
            if (null != SharedDataHelper)
            {
                SharedDataHelper.TxRatio = TxRatio.CurrentAtddValue;
            }
        }

        #endregion
        
        private void AddEvents()
        {
            // Detaching first makes repeated activation safe, because handlers never end up
            // attached twice.
            RemoveEvents();
            Bts.HssData.HssMonitorData.PropertyChanged += HssDataPropertyChangedHandler;
            Bts.ChannelManager.PropertyChanged += ChannelMgrPropertyChangedHandler;
            TxRatio.PropertyChanged += TxRatioOnPropertyChanged;
        }

        private void RemoveEvents()
        {
            // Device handlers are only detached when a device exists. TxRatio is checked
            // separately.
            if (null != m_device)
            {
                Bts.HssData.HssMonitorData.PropertyChanged -= HssDataPropertyChangedHandler;
                Bts.ChannelManager.PropertyChanged -= ChannelMgrPropertyChangedHandler;
            }

            if (null != TxRatio)
            {
                TxRatio.PropertyChanged -= TxRatioOnPropertyChanged;
            }
        }

        protected override void AddDirtyValuestToSetList()
        {
            // Each block writes only a value that differs from the stored one. Index 0 is used for
            // scalar attributes, and the port index is used for port rows.
            if (m_currentAgingTime != m_initialValues.AgingTime)
            {
                m_device.SetAttributeData(MibAttributes.BtsAgingTime, m_currentAgingTime, 0);
            }

            if (IsDhcpRelaySelected != m_initialValues.DhcpRelayState)
            {
                m_device.SetAttributeData(MibAttributes.DhcpRelay, IsDhcpRelaySelected ? DHCP_RELAY_ENABLED : DHCP_RELAY_DISABLED, 0);
                (Bts.Ethernet as IEthernetBts).DhcpRelayState = IsDhcpRelaySelected;
            }

            if (IsAsymmetricVisible && TxRatio.IsDirty)
            {
                m_device.SetAttributeData(MibAttributes.AsymmetricDesiredTxRatio, TxRatio.CurrentAtddValue, 0);
                // The shared helper may hold a companion attribute tied to the desired Tx ratio.
                // If so, it is written in the same batch.
                var obj = SharedDataHelper.GetObjectToSet(MibAttributes.AsymmetricDesiredTxRatio);
                if (null != obj)
                {
                    m_device.SetAttributeData(obj.MibName, obj.Value, obj.Index);
                }

                // A Tx ratio change marks the set as delayed and raises the maximum delay interval
                // to 2000.
                HasDelayedSet = true;
                SetMaxDalayedInterval(2000);
            }

            if (Device.Support.AsymmetricSupported)
            {
                // Only ports whose DesiredState differs from their stored match are written. Other
                // port differences make the page dirty but are not sent here.
                foreach (var port in EthernetPorts.Where(a => (m_initialValues as IEthernet).Ports.Any(b => b.PortIndex.Equals(a.PortIndex) && !b.Equals(a))))
                {
                    if ((m_initialValues as IEthernet).Ports.First(a => a.PortIndex == port.PortIndex).DesiredState != port.DesiredState)
                    {
                        m_device.SetAttributeData(MibAttributes.PortAdminStatus, (int)port.DesiredState, port.PortIndex);
                    }
                }

                if (null != QosViewModelData)
                {
                    if (QosViewModelData.IsModeDirty || QosViewModelData.IsVoipDirty || QosViewModelData.AreValuesDirty)
                    {
                        AddQosDirtyValues();
                    }
                }

                if (m_floodProtection != m_initialValues.FloodProtectEnabled)
                {
                    // The admin state enum is written as its integer value.
                    m_device.SetAttributeData(MibAttributes.HbsFloodOverloadProtect, (int)m_floodProtection, 0);
                }

                if (StormProtectionSupported)
                {
                    if (m_floodMulticastProtection != m_initialValues.FloodMulticastProtectEnabled)
                    {
                        m_device.SetAttributeData(MibAttributes.MulticastOverloadProtection, (int)m_floodMulticastProtection, 0);
                    }

                    // Limits are written only while their protection is enabled, multiplied by 10.
                    // For example, a multicast value of 12 is written as 120.
                    if (_broadcastProtectionValue != m_initialValues.BroadcastProtectionValue && GlobalConsts.eAdminState.Enabled == m_floodProtection)
                    {
                        m_device.SetAttributeData(MibAttributes.FloodBroadcastLimit, _broadcastProtectionValue * 10, 0);
                    }

                    if (_multicastProtectionValue != m_initialValues.MulticastProtectionValue && GlobalConsts.eAdminState.Enabled == m_floodMulticastProtection)
                    {
                        m_device.SetAttributeData(MibAttributes.FloodMulticastLimit, _multicastProtectionValue * 10, 0);
                    }
                }

                // The MIR value is written as held, without scaling.
                if (_sectorMulticastMirValue != m_initialValues.SectorMulticastMirValue)
                {
                    m_device.SetAttributeData(MibAttributes.HbsBridgeSectorMulticastMIR, _sectorMulticastMirValue, 0);
                }
            }

            if (DhcpOption82Supported)
            {
                if (_circuitIdSource != m_initialValues.CircuitIdSource)
                {
                    // Option 82 source enums are written as their integer values.
                    m_device.SetAttributeData(MibAttributes.DhcpRelayAgentCircuitIdSource, (int)_circuitIdSource, 0);
                }

                if (_remoteIdSource != m_initialValues.RemoteIdSource)
                {
                    m_device.SetAttributeData(MibAttributes.DhcpRelayAgentRemoteIdSource, (int)_remoteIdSource, 0);
                }

                if (DhcpConcatenatedSourcesSupported && _isConcatenateSources != m_initialValues.ConcatenateSources)
                {
                    m_device.SetAttributeData(MibAttributes.ConcatenatedSources, _isConcatenateSources ? CONCATENATION_ENABLED : CONCATENATION_DISABLED, 0);
                }
            }
        }

        internal override void CreateWarningMessage()
        {
            // A warning is raised only for an edited Tx ratio while the lower channel-bandwidth
            // bounds are shown. Its text comes from the asymmetric configuration for the current
            // value.
            if (TxRatio.IsDirty && TxRatio.IsLowerCbwBoundsVisible)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.AsymRatioOutside, GlobalConsts.eNodeNames.BTS, GlobalConsts.eSeverities.Warn, TxRatio.AsymmetricConfig.GetAlert(TxRatio.CurrentAtddValue));
            }
        }

        #region helpers

        private void AddQosDirtyValues()
        {
            if (QosViewModelData.IsModeDirty)
            {
                // Mode, VoIP and priorities are checked separately, so only the changed parts of
                // QoS are written.
                m_device.SetAttributeData(MibAttributes.QosMode, (int)QosViewModelData.QosPriorityMode, 0);
            }

            if (QosViewModelData.IsVoipDirty)
            {
                m_device.SetAttributeData(MibAttributes.QoSVoIPState, QosViewModelData.IsVoipEnabled ? VOIP_ENABLED : VOIP_DISABLED, 0);
            }

            if (QosViewModelData.AreValuesDirty)
            {
                var priorityStr = QosViewModelData.BuildPrioritiesStr();
                // Priorities go to the VLAN or DSCP attribute depending on the mode. In any other
                // mode, no priority string is written.
                if (QosViewModelData.QosPriorityMode == GlobalConsts.eQoSMode.EthQosSingleTommVlanMode)
                {
                    m_device.SetAttributeData(MibAttributes.QosVlanPriorities, priorityStr.ToString(), 0);
                }
                else if (QosViewModelData.QosPriorityMode == GlobalConsts.eQoSMode.EthQosSingleTommDscp)
                {
                    m_device.SetAttributeData(MibAttributes.QosDiffServPriorities, priorityStr.ToString(), 0);
                }
            }
        }

        #endregion
        /// <summary>
        /// Runs after a successful set, copying current values into the stored copy so that
        /// IsPageDirty becomes false and later comparisons start from what was applied.
        /// </summary>
        internal override void UpdateInitialValues()
        {
            m_initialValues.AgingTime = m_currentAgingTime;
            m_initialValues.DhcpRelayState = IsDhcpRelaySelected;
            if (IsAsymmetricVisible)
            {
                // Syncs the ratios inside TxRatio, then republishes the current value to the
                // shared helper.
                TxRatio.SyncAssymetricConfigRatios();
                if (null != SharedDataHelper)
                {
                    SharedDataHelper.TxRatio = TxRatio.CurrentAtddValue;
                }
            }
            
            (m_initialValues as IEthernet).Ports = EthernetPorts.Select(port => port.Clone()).ToList();

            // The QoS child view model keeps its own baseline and resets it here.
            if (null != QosViewModelData)
            {
                QosViewModelData.UpdateInitialValues();
            }

            m_initialValues.FloodProtectEnabled = FloodProtectionState;
            if (StormProtectionSupported)
            {
                m_initialValues.FloodMulticastProtectEnabled = FloodMulticastProtectionState;
                m_initialValues.BroadcastProtectionValue = BroadcastProtectionValue;
                m_initialValues.MulticastProtectionValue = MulticastProtectionValue;
            }

            // Copied without a support check, unlike in InitPageFields, where they are read only
            // when asymmetric is supported.
            m_initialValues.SectorMulticastMirValue = SectorMulticastMirValue;
            m_initialValues.SectorMulticastMirState = SectorMulticastMirState;

            if (DhcpOption82Supported)
            {
                m_initialValues.CircuitIdSource = _circuitIdSource;
                m_initialValues.RemoteIdSource = _remoteIdSource;
                if (DhcpConcatenatedSourcesSupported)
                {
                    m_initialValues.ConcatenateSources = _isConcatenateSources;
                }
            }
        }

        private void FilteringsDialog()
        {
            // The dialog gets its own view model built from the device and shared helper. It is
            // shown modally through the window manager.
            var viewModel = new FilteringViewModel((IBts)Device, SharedDataHelper);
            IoC.Get<IWindowManager>().ShowDialog(viewModel); 
        }
        #endregion
    }
}
