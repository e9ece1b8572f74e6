/*
 * Drives the RADIUS user authentication dialog for one device. On view load it requests the
 * current configuration asynchronously. InitDataCallback then fills the servers presenter, the ACL
 * and white-list child lists and the enable flags, and keeps _initialData as the baseline. Apply
 * walks a fixed sequence of checks and confirmations, writes the changed modes to the device in
 * one request, and closes only after that request succeeds. The NAS identifier choice is read from
 * and written to the shared PageDataHelper. On success, the RADIUS state is also copied into
 * IRuntimeSettings and that helper.
 */
using Caliburn.Micro;
using System.Windows.Input;
using LogoFX.Infra;
using System;
using System.Collections.Extensions;
using System.Collections.Generic;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using WmuxCommonCS;
using System.Windows;
using LogoFX.Async;
using System.Linq;
using System.Collections;
using WmuxDALCommon;

namespace PelveTro.Dialogs.ViewModels
{
    public class RadiusUserAuthenticationViewModel : Screen
    {
        /// <summary>
        /// Values written for the ACL and RADIUS mode attributes: 2 when on, 1 when off.
        /// </summary>
        private const int ENABLED = 2;
        private const int DISABLED = 1;

        private const string FEATURE_NAME = "RADIUS User Authentication";
        private const string ENABLE_TELNET_WARNING = "Enabling of the feature will cause Telnet protocol enabling as well.\nAre you sure you want to continue?";
        private const string NO_TESTED_SERVERS = "No Connected/Tested servers were found.\nPlease configure at least one RADIUS server and perform testing.";
        private const string ACL_TITLE = "Access Control List";
        private const string WHITE_LIST_TITLE = "White Access List";

        public string WhiteListTitle { get; private set; }
        public string AclTitle { get; private set; }

        private bool _isBusy;
        private readonly IDevice _device;
        private IRadiusAuthentication _initialData;
        private bool _radiusAuthenticationEnabled;
        private bool _aclEnabled;
        private PageDataHelper _sharedDataHelper;

        private readonly IList<string> _nasIdentifierList;
        public BLConsts.NasIdentifierConvention _nasIdentifier;

        public bool RadiusAuthenticationEnabled
        {
            get
            {
                return _radiusAuthenticationEnabled;
            }
            set
            {
                _radiusAuthenticationEnabled = value;
                // LogOffRequired flips on every assignment rather than following the new value. It
                // is true only after an odd number of changes since InitDataCallback reset it, so
                // turning RADIUS on and back off leaves it false.
                LogOffRequired = !LogOffRequired;
                NotifyOfPropertyChange(() => RadiusAuthenticationEnabled);
                // Raised here because the warning's value depends on RadiusAuthenticationEnabled.
                NotifyOfPropertyChange(() => IsNasIdentifierChangeWarningNeeded);
            }
        }

        public bool AclEnabled
        {
            get
            {
                return _aclEnabled;
            }
            set
            {
                _aclEnabled = value;
                NotifyOfPropertyChange(() => AclEnabled);
            }
        }

        public bool IsBusy
        {
            get
            {
                return _isBusy;
            }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        public bool IsConfigurationEnabled
        {
            get
            {
                return _device is IBts;
            }
        }

        public bool IsRadiusConfigurationEnabled 
        {
            get
            {
                // Requires a Bts device plus either an SNMPv3 login or a device without RADIUS
                // SNMP authentication support. The non-short-circuit & evaluates both sides, so
                // IoC is queried even for non-Bts devices.
                return IsConfigurationEnabled & (IoC.Get<IRuntimeSettings>().LoginSnmpVersion == GlobalConsts.SnmpMode.V3 || !_device.Support.RadiusSnmpAuthenticationSupported);
            }
        }

        public bool RadiusWasEnabledByUser
        {
            get
            {
                // True only after data has loaded, when RADIUS is on now but was off on the
                // device. In other words, the user is turning RADIUS on in this session.
                return null != _initialData && true == RadiusAuthenticationEnabled && false == _initialData.IsRadiusAuthenticationAllowed;
            }
        }

        public bool LogOffRequired
        {
            get;
            private set;
        }

        public RadiusServersPresenterViewModel RadiusServersComponent
        {
            get;
            set;
        }

        public RadiusItemsConfigurationListViewModel<IAclTableItem> AclListConfig
        {
            get;
            private set;
        }

        public RadiusItemsConfigurationListViewModel<IWhiteListTableItem> WhiteListConfig
        {
            get;
            private set;
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(CancelRequested);
            }
        }

        public ICommand ApplyCommand
        {
            get
            {
                return ActionCommand.Do(ApplyRequested);
            }
        }

        public RadiusUserAuthenticationViewModel(IDevice device, PageDataHelper SharedDataHelper)
        {
            WhiteListTitle = WHITE_LIST_TITLE;
            AclTitle = ACL_TITLE;

            _device = device;
            LogOffRequired = false;
            _sharedDataHelper = SharedDataHelper;
            // Management-type servers presenter. The two child lists receive the section titles as
            // feature names, which also title their edit and confirmation dialogs.
            RadiusServersComponent = new RadiusServersPresenterViewModel(_device, RadiusServerType.MANAGEMENT, null);
            AclListConfig = new RadiusItemsConfigurationListViewModel<IAclTableItem>(_device, AclTitle);
            WhiteListConfig = new RadiusItemsConfigurationListViewModel<IWhiteListTableItem>(_device, WhiteListTitle);

            /// Create the nas-id list
            _nasIdentifierList = new List<string> { GlobalResource.NasIdentifierDeviceName, GlobalResource.NasIdentifierDeviceLocation };
        }

        protected override void OnViewLoaded(object view)
        {
            DisplayName = FEATURE_NAME;
            base.OnViewLoaded(view);

            // The request is asynchronous, so all fields stay at their defaults and IsBusy stays
            // true until InitDataCallback runs.
            IsBusy = true;
            _device.GetDataRequest(BLConsts.eMPBLInterrupts.MPBL_CALL_FLOW_USER_AUTHENTICATION_CONFIG_INIT, InitDataCallback, 0);
        }

        private void InitDataCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            IsBusy = false;

            // A null event, an error, or a missing response or data object all lead to the same
            // message. _initialData then stays null, so IsPageDirty is false and Apply simply
            // closes.
            if (null == e || null != e.Error || null == e.Responce || null == e.Responce.DataObject)
            {
                UnableToCommunicateMesage();
                return;
            }

            _initialData = (IRadiusAuthentication)e.Responce.DataObject;
            AclListConfig.UpdateCollection(_initialData.AclItems);
            WhiteListConfig.UpdateCollection(_initialData.WhiteListItems);

            RadiusServersComponent.AddServers(_initialData.Servers);
            AclListConfig.IsRadiusEnabled = _initialData.IsRadiusAuthenticationAllowed;
            WhiteListConfig.IsRadiusEnabled = _initialData.IsRadiusAuthenticationAllowed;
            RadiusAuthenticationEnabled = _initialData.IsRadiusAuthenticationAllowed;
            // Setting RadiusAuthenticationEnabled above flipped LogOffRequired. Resetting it here
            // makes the loaded state the baseline.
            LogOffRequired = false;

            AclEnabled = _initialData.IsAclAllowed;

            // Sets the Nas-id,
            // if _sharedDataHelper.NasIdentifier == _nasIdUndefined then :
            // use value from device, Else user selection
            if (_sharedDataHelper.NasIdentifier == BLConsts.NasIdentifierConvention.NasIdUndefined)
            {
                NasIdentifier = _initialData.NasIdentifier;
                _sharedDataHelper.NasIdentifier = NasIdentifier;
            }
            // else (_sharedDataHelper.NasIdentifier != _nasIdUndefined) then
            // user already selected NAS_ID, take selected value to display
            else
            {
                NasIdentifier = _sharedDataHelper.NasIdentifier;
            }
        }

        private void CancelRequested()
        {
            // A server counts as configured when its Ip is anything other than 0.0.0.0.
            bool isServerConfigured = RadiusServersComponent.Servers.Any(a => a.Ip != "0.0.0.0");
            if (RadiusAuthenticationEnabled)
            {
                // While RADIUS is enabled, Cancel will not close the dialog unless at least one
                // configured server and one ACL address exist. The check uses current values, so
                // it applies even when RADIUS was already on at load.
                if (false == isServerConfigured || false == IsAnyAclAddressExists)
                {
                    MessageBoxViewModel.Show(GlobalResource.RadiusAuthenticationCannotCancel, FEATURE_NAME, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                    return;
                }
            }

            // Cleared before closing, so a cancelled dialog never reports that a log-off is
            // required.
            LogOffRequired = false;
            TryClose();
        }
        
        private void ApplyRequested()
        {
            // Dirtiness is measured before any prompt; the prompts below do not change it.
            bool isDirty = IsPageDirty();

            if (IsEnablingTelnetRequired)
            {
                if (MessageBoxResult.Yes != MessageBoxViewModel.Show(ENABLE_TELNET_WARNING, FEATURE_NAME, MessageBoxButton.YesNo, MessageBoxImage.Question, false, null))
                {
                    return;
                }
            }

            if (RadiusAuthenticationEnabled)
            {
                if (IsAnyAclAddressExists == false)
                {
                    MessageBoxViewModel.Show(GlobalResource.RadiusAtLeastOneAclShouldBe, FEATURE_NAME, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                    return;
                }
            }

            // A connected server is required when RADIUS is being turned on now, or when it stays
            // on and a server was cleared in the presenter.
            if (RadiusWasEnabledByUser || (RadiusAuthenticationEnabled && RadiusServersComponent.IsClearServerCalled))
            {
                bool isServerConnected = RadiusServersComponent.Servers.Any(a => a.RadiusServerConnectivity == RadiusServerConnectivityStatus.RADIUS_SERVER_CONNECTIVITY_STATUS_CONNECTED);
                if (false == isServerConnected)
                {
                    MessageBoxViewModel.Show(NO_TESTED_SERVERS, FEATURE_NAME, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                    return;
                }
            }

            if (LogOffRequired)
            {
                if (MessageBoxResult.Yes != MessageBoxViewModel.Show(GlobalResource.ChangeRadiusWithLoginQuestion, FEATURE_NAME, MessageBoxButton.YesNo, MessageBoxImage.Question, false, null))
                {
                    return;
                }
            }

            // Writes happen only when the RADIUS mode, ACL mode or NAS identifier differ from the
            // baseline. Otherwise the dialog just closes, even after the confirmations above.
            if (isDirty)
            {
                if (true == IsEnablingTelnetRequired)
                {
                    // Telnet is staged only when BLMethods.CanModifyTelnetState allows it;
                    // otherwise the request goes ahead without it.
                    if (true == BLMethods.CanModifyTelnetState(_device))
                    {
                        _device.SetAttributeData(MibAttributes.TelnetProtocol, 1, 0);
                    }
                }

                /// If new Nas-id selected, then update the device with it
                if (NasIdentifier != _initialData.NasIdentifier)
                {
                    // DeviceLocation is written as 1 and every other convention as 2.
                    _device.SetAttributeData(MibAttributes.HbsServiceRadiusHsuNasIdentifierConvention, NasIdentifier == BLConsts.NasIdentifierConvention.DeviceLocation ? 1 : 2, 0);
                }

                _device.SetAttributeData(MibAttributes.AccessControlListMode, AclEnabled ? ENABLED : DISABLED, 0);
                _device.SetAttributeData(MibAttributes.UserAuthenticationRadiusMode, RadiusAuthenticationEnabled ? ENABLED : DISABLED, 0);
                // All staged attributes go out in this single request. On failure a message is
                // shown and the dialog stays open with its current values.
                _device.SetDataRequest(BLConsts.eMPBLInterrupts.MPBL_CALL_FLOW_NOTHING, (e =>
                {
                    if (null == e || null != e.Error)
                    {
                        MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg, "MessageBox", MessageBoxButton.OK, MessageBoxImage.None, false, null);
                        return;
                    }

                    // Runtime settings and the shared helper receive the new RADIUS state only
                    // after the device has accepted it.
                    IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive = RadiusAuthenticationEnabled;
                    if (null != _sharedDataHelper)
                    {
                        _sharedDataHelper.IsRadiusAuthenticationActive = RadiusAuthenticationEnabled;
                    }
                    TryClose();
                }));
            }
            else
            {
                TryClose();
            }
        }

        public bool IsAnyAclAddressExists
        {
            get
            {
                // All on an empty list is true, so an empty ACL list counts as having no address.
                // So does a list where every entry is 0.0.0.0.
                return !AclListConfig.ItmsList.All(a => a.IpAddress.Equals("0.0.0.0"));
            }
        }

        public bool IsEnablingTelnetRequired
        {
            get
            {
                // Telnet has to be enabled only when the user turns RADIUS on, on devices that lack
                // RADIUS SNMP authentication, and only when Telnet is currently off.
                return RadiusWasEnabledByUser && false == _initialData.IsTelnetProtocolEnabled && !_device.Support.RadiusSnmpAuthenticationSupported;
            }
        }

        public IList<string> NasIdentifierList
        {
            get { return this._nasIdentifierList; }
        }

        public bool IsNasConventionIdentifierVisible
        {
            get
            {
                bool res;
                
                // The cast to ISupportBts is reached only when the device is an IBts, because &&
                // stops first.
                res = (_device is IBts && ((ISupportBts)_device.Support).NasIdetifierSupported == true);

                return res;
            }
        }

        public BLConsts.NasIdentifierConvention NasIdentifier
        {
            get
            {
                // When the shared helper holds a defined value that differs from the local field,
                // the getter adopts it. It also writes that value into _initialData, so a choice
                // made on another page is not counted as a change by IsPageDirty or
                // ApplyRequested. Example: local field DeviceName, helper DeviceLocation → the
                // getter returns DeviceLocation and the baseline becomes DeviceLocation too.
                if (_sharedDataHelper.NasIdentifier != BLConsts.NasIdentifierConvention.NasIdUndefined && _nasIdentifier != _sharedDataHelper.NasIdentifier)
                {
                    _nasIdentifier = _sharedDataHelper.NasIdentifier;
                    if (_initialData != null)
                    {
                        _initialData.NasIdentifier = _sharedDataHelper.NasIdentifier;
                    }
                }

                return this._nasIdentifier;
            }
            set
            {
                _nasIdentifier = value;
                // Writes through to the shared helper so other pages see the same selection.
                _sharedDataHelper.NasIdentifier = _nasIdentifier;

                NotifyOfPropertyChange(() => NasIdentifier);
            }
        }

        public bool IsNasIdentifierChangeWarningNeeded 
        {
            get
            {
                bool result;
                
                // True only while RADIUS is on, on a Bts device that supports the NAS identifier,
                // and when the shared helper reports authorization or an 802.1X authenticator. The
                // setter ignores its value and only raises the change notification.
                result = RadiusAuthenticationEnabled &&
                         (_device is IBts) &&
                         ((ISupportBts)_device.Support).NasIdetifierSupported == true &&
                         (_sharedDataHelper.IsAuthorizaionSelected || _sharedDataHelper.IsAuthenticator8021X);

                return result;
            }
            set
            {
                NotifyOfPropertyChange(() => IsNasIdentifierChangeWarningNeeded);
            }
        }

        /// <summary>
        /// Compares the current values against the loaded baseline. Before data arrives it always
        /// returns false.
        /// </summary>
        private bool IsPageDirty()
        {
            if (null != _initialData)
            {
                if (RadiusAuthenticationEnabled != _initialData.IsRadiusAuthenticationAllowed)
                {
                    return true;
                }

                if (AclEnabled != _initialData.IsAclAllowed)
                {
                    return true;
                }

                if (NasIdentifier != _initialData.NasIdentifier)
                {
                    return true;
                }
            }

            return false;
        }

        protected void UnableToCommunicateMesage()
        {
            // Titled with DisplayName, which OnViewLoaded sets to the feature name before sending
            // the request.
            MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxUnableToCommunicate, DisplayName, MessageBoxButton.OK, MessageBoxImage.Asterisk, false, null);
        }
    }
}
