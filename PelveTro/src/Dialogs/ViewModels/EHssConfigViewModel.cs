/*
 * Backs an HSS sync configuration page. Init loads an IHssData snapshot, and the page then exposes
 * protocol, domain, VLAN, transmission phase and TC mode as bindable properties. Those values are
 * validated through IDataErrorInfo, and SetData writes back only the ones that differ from the
 * snapshot, through injected callbacks. Init must run before IsDirty, SetData,
 * UpdateInitialValues, the IsVlanEnabled setter or domain validation, because they read the
 * snapshot without null checks. The optional ShareDataHelper receives protocol, phase and
 * operating state, and feeds the sync-service and WiMAX checks. After values are written,
 * UpdateInitialValues rebuilds the snapshot so later dirty checks compare against them.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows.Input;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Infra;
using LogoFX.ViewModels;
using PelveTro.Dialogs.Views;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// The view asks the indexer for Domain and VlanId errors; Error always returns empty, so no
    /// object-level message is produced.
    /// </summary>
    internal class EHssConfigViewModel : ObjectViewModel, IDataErrorInfo
    {
        /// <summary>
        /// Inclusive VLAN id range enforced by IsVlanValid, 2 to 4094.
        /// </summary>
        private const int MIN_VLAN_ID_VAL = 2;
        private const int MAX_VLAN_ID_VAL = 4094;

        /// <summary>
        /// Inclusive length bounds for the domain id, checked by IsDomainValid.
        /// </summary>
        private const int MAX_DOMAIN_ID_LENGTH = 8;
        private const int MIN_DOMAIN_ID_LENGTH = 1;

        private GlobalConsts.HssSyncProtocols _selectedProtocol;
        private string _domain;
        private bool _beginValidation;
        private bool _isErrorOnPage;
        /// <summary>
        /// Holds -1 after text that could not be parsed, which the VlanId getter shows as an empty
        /// string.
        /// </summary>
        private int _vlanId;
        private int _vlanPriorityId;
        private bool _isVlanEnabled;
        private GlobalConsts.eTxPhase _txPhase;

        private DiscoveryOptions _discoveryMode;
        /// <summary>
        /// Snapshot of the values the page started from; IsDirty, SetData, CreateWarningMessage and
        /// CheckResetRequired compare the current properties against it.
        /// </summary>
        private IHssData _initialHssData;

        /// <summary>
        /// _setCallback receives an attribute name and a value to write; _insertCallback also takes
        /// an index and is used for protocol changes that go with an operating state change.
        /// </summary>
        private readonly Action<string, object> _setCallback;
        private readonly Action<string, object, int> _insertCallback;
        private readonly Action<DiscoveryOptions> _discoveryCallback;
        private bool _tcModeEnabled;
                
        public ObservableCollection<string> Protocols{ get; set; }

        public GlobalConsts.HssSyncProtocols SelectedProtocol
        {
            get { return _selectedProtocol; }
            set
            {
                // Besides storing the value, the setter pushes it to the helper and raises change
                // for the two derived flags, because EthernetAndSyncServiceSelected reads this
                // field.
                _selectedProtocol = value;
                if(ShareDataHelper != null)
                    ShareDataHelper.SyncProtocol = value;
                NotifyOfPropertyChange(() => SelectedProtocol);
                NotifyOfPropertyChange(() => EthernetAndSyncServiceSelected);
                NotifyOfPropertyChange(() => NotGhssAndWimaxSelected);
            }
        }

        public string Domain
        {
            get { return _domain; }
            set 
            {
                _domain = value;
                NotifyOfPropertyChange(() => Domain); 
            }
        }

        public bool IsVlanEnabled
        {
            get { return _isVlanEnabled; }
            set
            {
                _isVlanEnabled = value;
                // Turning VLAN on for a device whose initial id is 0 preloads 1997 so the box is
                // not empty; an id already typed or loaded is kept. This reads _initialHssData, so
                // Init must come first.
                if (value && _initialHssData.HssVlanId == 0)
                    _vlanId = 1997; 
                // The VlanId and VlanPriorityId getters depend on IsVlanEnabled, so they are
                // refreshed as well.
                NotifyOfPropertyChange(() => VlanId);
                NotifyOfPropertyChange(() => VlanPriorityId);
                NotifyOfPropertyChange(() => IsVlanEnabled);
            }
        }

        public string VlanId
        {
            get 
            {
                // Empty text while VLAN is off or the last input failed to parse; otherwise the
                // stored number as text.
                if (!IsVlanEnabled) 
                    return string.Empty;
                if(_vlanId == -1) 
                    return string.Empty;
                return _vlanId.ToString(); 
            }
            set
            {
                // A blank or non-numeric entry stores -1. For example, "abc" gives -1, the getter
                // then shows empty text, and IsVlanValid reports the id as mandatory.
                if (value.IsNullOrWhiteSpace() || !Int32.TryParse(value, out _vlanId))
                    _vlanId = -1;
                NotifyOfPropertyChange(() => VlanId);
            }
        }

        
        /// <summary>
        /// Read-only text of the priority, empty when negative or when VLAN is off; the constructor
        /// sets it to 7 and nothing in this class changes it.
        /// </summary>
        public string VlanPriorityId
        {
            get
            {
                if (_vlanPriorityId < 0 || !IsVlanEnabled)
                    return string.Empty;
                else
                    return _vlanPriorityId.ToString();
            }
        }

        public DiscoveryOptions DiscoveryMode
        {
            get { return _discoveryMode; }
            set { _discoveryMode = value; NotifyOfPropertyChange(() => DiscoveryMode); }
        }

        /// <summary>
        /// Follows the same order of checks as SetData. A protocol change always counts, Serial
        /// ignores the other fields, and Gps compares only the transmission phase. Every other
        /// protocol compares domain, VLAN and TC mode.
        /// </summary>
        internal bool IsDirty
        {
            get
            {
                //Check difference from initial data to see if something has changed.
                if (_initialHssData.DesiredSyncProto != SelectedProtocol)
                    return true;

                // Testing only the initial protocol is enough here, because the check above has
                // already ensured the current one equals it.
                if (_initialHssData.DesiredSyncProto == GlobalConsts.HssSyncProtocols.Serial)
                    return false;

                if (_initialHssData.DesiredSyncProto == GlobalConsts.HssSyncProtocols.Gps)
                {
                    if (_txPhase != _initialHssData.TransmissionPhase)
                        return true;
                    else
                        return false;
                }

                // A null initial domain never counts as a change, matching SetData, which then
                // sends no domain.
                if (_initialHssData.HssDomainId != null && !_initialHssData.HssDomainId.Equals(Domain))
                    return true;

                // Compares the text forms, so an initial id of 0 against the preloaded "1997"
                // counts as changed once VLAN is turned on.
                if (IsVlanEnabled && (!VlanId.Equals(_initialHssData.HssVlanId.ToString()) ||
                                      !VlanPriorityId.Equals(_initialHssData.HssVlanPriority.ToString())))
                    return true;

                // Disabling VLAN counts as a change only if the device had a positive id or
                // priority.
                if (!IsVlanEnabled && (_initialHssData.HssVlanId > 0 || _initialHssData.HssVlanPriority > 0))
                    return true;

                if (TcModeEnabled != _initialHssData.HssTcModeEnabled)
                    return true;

                return false;
            }
        }

        public bool IsNotSyncDevice { get; set; }
        public GlobalConsts.eTxPhase TxPhase
        {
            get { return _txPhase; }
            set 
            { 
                _txPhase = value;
                if(ShareDataHelper != null)
                    ShareDataHelper.TxPhase = value;
                NotifyOfPropertyChange(() => TxPhase); 
            }
        }

        public IRuntimeSettings Settings { get; private set; }
        public BtsPageDataHelper ShareDataHelper { get; set; }

        /// <summary>
        /// True only for Ethernet or SerialAndEthernet while the shared helper reports sync service
        /// enabled; without a helper it is false.
        /// </summary>
        public bool EthernetAndSyncServiceSelected
        {
            get
            {
                if (_selectedProtocol == GlobalConsts.HssSyncProtocols.Ethernet ||
                    _selectedProtocol == GlobalConsts.HssSyncProtocols.SerialAndEthernet)
                {
                    if (ShareDataHelper != null)
                        return ShareDataHelper.SyncServiceEnabled;
                    }
                return false;
            }
        }

        public bool NotGhssAndWimaxSelected
        {
            get { return ShareDataHelper != null && ShareDataHelper.WiMaxEnabled; }
        }

        /// <summary>
        /// Builds a new command on each get; running it passes the current DiscoveryMode to the
        /// discovery callback if one was given.
        /// </summary>
        public ICommand StartDiscoveryCommand
        {
            get { return ActionCommand.Do(DiscoveryCommandInvoke); }
        }

        /// <summary>
        /// Resolves runtime settings from the IoC container, starts discovery in Serial mode and
        /// sets the VLAN priority to 7.
        /// </summary>
        public EHssConfigViewModel(Action<string, object> setCallback, Action<DiscoveryOptions> discoveryCallback, Action<string, object, int> insertCallback)
        {
            IsNotSyncDevice = true;             
            Settings = IoC.Get<IRuntimeSettings>();
            Protocols = new ObservableCollection<string>();
            _setCallback = setCallback;
            _discoveryCallback = discoveryCallback;
            _insertCallback = insertCallback;
            DiscoveryMode = DiscoveryOptions.Serial;
            _vlanPriorityId = 7;
        }

        /// <summary>
        /// Leaves the discovery and insert callbacks null and sets IsNotSyncDevice to false, so the
        /// discovery command does nothing.
        /// </summary>
        public EHssConfigViewModel(Action<string, object> setCallback) : this(setCallback, null, null)
        {
            IsNotSyncDevice = false;
        }
        
        /// <summary>
        /// Rebuilds the protocol names offered for the given operating state from what the device
        /// supports. It then re-applies the previous selection, switching to Ethernet where the
        /// state no longer allows it. It does nothing before Init has stored data.
        /// </summary>
        internal void InitProtocols(GlobalConsts.eHSSOperatingStates selectedState)
        {
            if(_initialHssData == null)
                return;

            GlobalConsts.HssSyncProtocols priorSelProtocol = SelectedProtocol;
            Protocols.Clear();

            switch(_initialHssData.SupportedSyncProto)
            {
                case GlobalConsts.HssSyncProtocols.Unknown:
                    Protocols.Add(GlobalConsts.WmuxNA);
                    break;
                case GlobalConsts.HssSyncProtocols.Serial:
                    Protocols.Add(GlobalResource.HssSerial);
                    break;
                case GlobalConsts.HssSyncProtocols.Ethernet:
                    Protocols.Add(GlobalResource.HssEthernet);
                    break;
                // The combined serial and Ethernet choice is listed only in the Normal, RFPatriot
                // and Shutdown states.
                case GlobalConsts.HssSyncProtocols.SerialAndEthernet:
                    Protocols.Add(GlobalResource.HssSerial);
                    Protocols.Add(GlobalResource.HssEthernet);
                    switch (selectedState)
                    {
                        case GlobalConsts.eHSSOperatingStates.Normal:
                        case GlobalConsts.eHSSOperatingStates.RFPatriot:
                        case GlobalConsts.eHSSOperatingStates.Shutdown:
                            Protocols.Add(GlobalResource.HssSerialAndEthernet);
                            break;
                        default:
                            break;
                    }
                    break;
                // For a GPS-capable device, the GPS choice is listed only in StandAlone, Base or
                // Shutdown.
                case GlobalConsts.HssSyncProtocols.Gps:
                    Protocols.Add(GlobalResource.HssEthernet);
                    switch (selectedState)
                    {
                        case GlobalConsts.eHSSOperatingStates.StandAlone:
                        case GlobalConsts.eHSSOperatingStates.Base:
                        case GlobalConsts.eHSSOperatingStates.Shutdown:
                            Protocols.Add(GlobalResource.GpsText);
                            break;
                        default:
                            break;
                    }
                    break;
            }

            //Filter current protocol by Operation State
            if (priorSelProtocol == GlobalConsts.HssSyncProtocols.SerialAndEthernet && selectedState != GlobalConsts.eHSSOperatingStates.Normal)
                priorSelProtocol = GlobalConsts.HssSyncProtocols.Ethernet;  // Means we were in serial and eth and moved to a state in which it's no longer supported


            // The fallback test uses only StandAlone and Base, so a prior Gps selection in Normal
            // or Shutdown becomes Ethernet; the check above likewise keeps SerialAndEthernet only
            // in Normal.
            if (priorSelProtocol == GlobalConsts.HssSyncProtocols.Gps && (selectedState != GlobalConsts.eHSSOperatingStates.StandAlone && selectedState != GlobalConsts.eHSSOperatingStates.Base))
                priorSelProtocol = GlobalConsts.HssSyncProtocols.Ethernet; 
                // Was in GPS transmission and moved to a state in which transmission config is no longer supported
            
            
            SelectedProtocol = priorSelProtocol;
            
            // Stores the new state on the shared helper.
            if (ShareDataHelper != null)
                ShareDataHelper.HssOperationState = selectedState;
        }

        /// <summary>
        /// Checks the displayed text for emptiness and numeric form, then tests the passed value
        /// against 2 to 4094. For example, 1 yields the range message ending in "2-4094". The
        /// message comes from the first rule that fails.
        /// </summary>
        private bool IsVlanValid(int val, out string errMessage)
        {
            errMessage = string.Empty;
            if (string.IsNullOrEmpty(VlanId))
            {
                errMessage = GlobalResource.VLANIdMandatory;
                return false;
            }

            int res; 
            if(!Int32.TryParse(VlanId, out res))
            {
                errMessage = GlobalResource.frmLoginMsg_BadFormat;
                return false;
            }

            if (val < MIN_VLAN_ID_VAL || val > MAX_VLAN_ID_VAL)
            {
                errMessage = string.Format("{0}: {1}-{2}", GlobalResource.VlanIdErrorTooltip, (MIN_VLAN_ID_VAL).ToString(), MAX_VLAN_ID_VAL);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Rules in order: not empty, then 1 to 8 characters, then a Unicode character check, then
        /// not "default". The message comes from the first rule that fails.
        /// </summary>
        private bool IsDomainValid(out string errMessage)
        {
            errMessage = string.Empty;
            if (string.IsNullOrEmpty(Domain))
            {
                errMessage = GlobalResource.frmLinkPasswordOldPswTooltip;
                return false;
            }

            if (Domain.Length < MIN_DOMAIN_ID_LENGTH || Domain.Length > MAX_DOMAIN_ID_LENGTH)
            {
                errMessage = string.Format(GlobalResource.HssDomainIdLenthError, MIN_DOMAIN_ID_LENGTH, MAX_DOMAIN_ID_LENGTH);
                return false;
            }

            // The character check runs only when the domain differs from the initial one and
            // Unicode is disabled in the runtime settings.
            if(!Domain.Equals(_initialHssData.HssDomainId) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(Domain, ref errMessage))
                return false;

            // Case-insensitive, so "Default" and "DEFAULT" are rejected too.
            if (Domain.Equals("default", StringComparison.InvariantCultureIgnoreCase))
            {
                errMessage = GlobalResource.DefaultDomainNotValid;
                return false;
            }

            return true;
        }

        private void DiscoveryCommandInvoke()
        {
            if (_discoveryCallback != null)
                _discoveryCallback(DiscoveryMode);
 
        }

        #region IDataErrorInfo & error validation

        internal void UpdateInitialValues()
        {
            // Replaces the snapshot with the current values, keeping the supported protocol and
            // hardware flag from the old one, so IsDirty reads false until something changes
            // again. Empty VLAN text is stored as 0, so with VLAN off both id and priority become
            // 0.
            _initialHssData = new HssDataUI(_initialHssData.SupportedSyncProto, _initialHssData.IsHssEthSupportedHw)
                                  {

                                      DesiredSyncProto = SelectedProtocol,
                                      HssDomainId = Domain,
                                      HssVlanId = VlanId.Equals(string.Empty) ? 0 : Int32.Parse(VlanId),
                                      HssVlanPriority = VlanPriorityId.Equals(string.Empty) ? 0 : Int32.Parse(VlanPriorityId),
                                      TransmissionPhase = TxPhase, 
                                      HssTcModeEnabled = TcModeEnabled
                                  };
            
        }
        /// <summary>
        /// Sends only what differs from the snapshot, in the same order as IsDirty. When the
        /// operating state is also changing, the protocol goes through
        /// CheckOpStateAndProtocolRelations instead of a direct set.
        /// </summary>
        internal void SetData(GlobalConsts.eHSSOperatingStates desiredState, bool isDesiredStateChanged)
        {
            //Check difference from initial data to see what has changed.        
            if (_initialHssData.DesiredSyncProto != SelectedProtocol)
            {
                if(isDesiredStateChanged)
                    CheckOpStateAndProtocolRelations(desiredState, SelectedProtocol); 
                else
                    _setCallback(MibAttributes.HssDesiredSyncProtocol, (int)SelectedProtocol);
            }

            // Serial has no further settings to send.
            if (SelectedProtocol == GlobalConsts.HssSyncProtocols.Serial)
                return;

            // For Gps only the phase is sent, and only when a helper exists to supply the current
            // asymmetric ratio.
            if (SelectedProtocol == GlobalConsts.HssSyncProtocols.Gps)
            {
                if (TxPhase != _initialHssData.TransmissionPhase && ShareDataHelper != null)
                {
                    CheckTxPhaseAndTxRatioRelations(TxPhase,  ShareDataHelper.Device.AsymmetricConfig.CurrentRatio);
                }
                return;
            }

            //Send new domain-id value.
            if (_initialHssData.HssDomainId != null && !_initialHssData.HssDomainId.Equals(Domain))
            {
                _setCallback(MibAttributes.HssDomainId, Domain);

            }
            if (IsVlanEnabled && (!VlanId.Equals(_initialHssData.HssVlanId.ToString()) ||
                                  !VlanPriorityId.Equals(_initialHssData.HssVlanPriority.ToString())))
            {
                // The tag is the id digits followed by the priority digits; for example, id "100"
                // and priority "7" give 1007.
                _setCallback(MibAttributes.HssEthVlanTag, Int32.Parse(VlanId + VlanPriorityId));
            }

            if (!IsVlanEnabled && (_initialHssData.HssVlanId > 0 || _initialHssData.HssVlanPriority > 0))
            {
                // Disabling VLAN on a device that had an id or priority sends tag 0.
                _setCallback(MibAttributes.HssEthVlanTag, 0);
            }

            //Set TimeCode mode flag.
            if (TcModeEnabled != _initialHssData.HssTcModeEnabled)
            {
                // TC mode is written as 1 for on and 2 for off.
                _setCallback(MibAttributes.HssTcMode, TcModeEnabled ? 1 : 2);
            }
        }


        /// <summary>
        /// Ethernet together with a move to Normal, StandAlone or Base goes through the insert
        /// callback at index 0; every other case is a plain set.
        /// </summary>
        private void CheckOpStateAndProtocolRelations(GlobalConsts.eHSSOperatingStates desiredState, GlobalConsts.HssSyncProtocols selectedProtocol)
        { 
            if (desiredState == GlobalConsts.eHSSOperatingStates.Normal && selectedProtocol == GlobalConsts.HssSyncProtocols.Ethernet)
                _insertCallback(MibAttributes.HssDesiredSyncProtocol, (int)SelectedProtocol, 0);

            else if ((desiredState == GlobalConsts.eHSSOperatingStates.StandAlone || desiredState == GlobalConsts.eHSSOperatingStates.Base) &&
                     selectedProtocol == GlobalConsts.HssSyncProtocols.Ethernet)
                _insertCallback(MibAttributes.HssDesiredSyncProtocol, (int)SelectedProtocol, 0);

            else
                _setCallback(MibAttributes.HssDesiredSyncProtocol, (int)SelectedProtocol);
        }



        /// <summary>
        /// Copies phase and protocol to the shared helper, if there is one.
        /// </summary>
        internal void UpdateDataHelperValues()
        {
            if (ShareDataHelper != null)
            {
                ShareDataHelper.TxPhase = TxPhase;
                ShareDataHelper.SyncProtocol = SelectedProtocol;
            }
        }

        /// <summary>
        /// With Phase_B_180Degrees and a ratio other than 500, the phase write is queued in the
        /// helper's set dictionary under AsymmetricDesiredTxRatio instead of being sent; otherwise
        /// it is set directly.
        /// </summary>
        private void CheckTxPhaseAndTxRatioRelations(GlobalConsts.eTxPhase phase, int currentRatio)
        { 
            if(ShareDataHelper != null && phase == GlobalConsts.eTxPhase.Phase_B_180Degrees && currentRatio != 500)                
                ShareDataHelper.AddObjectToSetDictionary(MibAttributes.AsymmetricDesiredTxRatio,  new SetDataObj(MibAttributes.HssRfpPhase, (int)TxPhase, 0));
            
            else 
                _setCallback(MibAttributes.HssRfpPhase, (int)TxPhase);
        }
        
        /// <summary>
        /// Requests a resync message only when the protocol changes to or from Gps; for example,
        /// Ethernet to Serial leaves it false.
        /// </summary>
        internal void CreateWarningMessage(out bool isResyncMsgRequired)
        {
            isResyncMsgRequired = false;
            if (_initialHssData.DesiredSyncProto != SelectedProtocol &&
                (_initialHssData.DesiredSyncProto == GlobalConsts.HssSyncProtocols.Gps || 
                SelectedProtocol == GlobalConsts.HssSyncProtocols.Gps))
            {
                isResyncMsgRequired = true;
            }
        }

        /// <summary>
        /// True when the TC mode differs from the snapshot.
        /// </summary>
        internal bool CheckResetRequired
        {
            get
            {
                return !(_initialHssData.HssTcModeEnabled == TcModeEnabled) ;
            }
            
        }

        public bool TcModeEnabled
        {
            get { return _tcModeEnabled; }
            set
            {
                _tcModeEnabled = value;
                NotifyOfPropertyChange(() => TcModeEnabled);
            }
        }

        public bool IsIsu { get; internal set; }
        #endregion


        /// <summary>
        /// Setting true raises change for Domain and VlanId so bindings query the indexer again;
        /// while false, the indexer returns no errors.
        /// </summary>
        public bool ValidationEnabled
        {
            get { return _beginValidation; }
            set
            {
                _beginValidation = value;
                if (!_beginValidation)
                    return;
                else
                {
                    NotifyOfPropertyChange(() => Domain);
                    NotifyOfPropertyChange(() => VlanId);
                }

                if (_isErrorOnPage)
                    _beginValidation = false;
            }
        }

        /// <summary>
        /// Serial and Gps never report an error. Otherwise it reports one for any of these: an
        /// Ethernet-based protocol with sync service on, WiMAX on, an invalid domain, or an invalid
        /// VLAN while VLAN is enabled.
        /// </summary>
        public bool IsErrorOnPage
        {
            get
            {
                string errMsg = string.Empty;
                if (SelectedProtocol == GlobalConsts.HssSyncProtocols.Serial ||
                    SelectedProtocol == GlobalConsts.HssSyncProtocols.Gps)
                    return false;

                if (ShareDataHelper != null && ShareDataHelper.SyncServiceEnabled)
                {
                    if (_selectedProtocol == GlobalConsts.HssSyncProtocols.Ethernet ||
                        _selectedProtocol == GlobalConsts.HssSyncProtocols.SerialAndEthernet)
                        return true;
                }
                if (ShareDataHelper != null && ShareDataHelper.WiMaxEnabled &&
                    _selectedProtocol != GlobalConsts.HssSyncProtocols.Gps)
                    return true;

                if (!IsDomainValid(out errMsg))
                   return true;


                if (IsVlanEnabled)
                {
                    if (!IsVlanValid(_vlanId, out errMsg))
                        return true;
                }
                return false;
            }
        }
        /// <summary>
        /// Returns the message for Domain or VlanId, and empty for any other property or while
        /// validation is off; VlanId is checked only while VLAN is enabled.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled)
                    return string.Empty;

                _isErrorOnPage = false;

                string errorMessage = string.Empty;
                switch (columnName)
                {
                    case "Domain":
                        IsDomainValid(out errorMessage);
                        break;
                    case "VlanId":
                        if (IsVlanEnabled)
                            IsVlanValid(_vlanId, out errorMessage);
                        break;
                }

                return errorMessage;
            }
        }

        public string Error
        {
            get { return string.Empty; }
        }

        /// <summary>
        /// Must run before the other members. An empty device domain is shown as the Default
        /// resource text. InitProtocols runs before the device protocol is selected, so its
        /// fallback acts on the previous selection and the next line then sets the device value
        /// directly. The VLAN id is stored before IsVlanEnabled so the setter's notifications show
        /// it. VLAN starts enabled only for an id of at least 2 and a priority that is not
        /// negative; for example, id 0 gives _vlanId 1997 with VLAN off.
        /// </summary>
        internal void Init(IHssData data)
        {
            _initialHssData = data;
            Domain = String.IsNullOrEmpty(_initialHssData.HssDomainId) ? GlobalResource.Default : _initialHssData.HssDomainId;
            InitProtocols(_initialHssData.DesiredOperatingState);
            SelectedProtocol = _initialHssData.DesiredSyncProto;                
            _vlanId = _initialHssData.HssVlanId == 0 ? 1997 : _initialHssData.HssVlanId;
            IsVlanEnabled = _initialHssData.HssVlanPriority >= 0 && _initialHssData.HssVlanId >= MIN_VLAN_ID_VAL;
            TxPhase = _initialHssData.TransmissionPhase;
            TcModeEnabled = _initialHssData.HssTcModeEnabled;
        }


        /// <summary>
        /// Raises change for the two flags that read the shared helper, so the view re-reads them
        /// on activation.
        /// </summary>
        internal void OnActivate()
        {
            NotifyOfPropertyChange(() => EthernetAndSyncServiceSelected);
            NotifyOfPropertyChange(() => NotGhssAndWimaxSelected);
        }
    }
}
