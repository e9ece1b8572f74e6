/*
 * Loads the management settings handed to InitialValues: IPv4 and IPv6 addressing, VLAN, protocol
 * modes, SNMP users and trap destinations. It exposes them as bindable properties, validates edits
 * and writes changed values back to the device. InitialValues stores the data objects and calls
 * InitPageFields, which copies them into editable fields. IsPageDirty and AddDirtyValuestToSetList
 * compare those fields against the stored objects. SetDirtyAttributes sends the changes in one
 * request, re-targets the connection if the local device's address changed, then calls
 * UpdateInitialValues so the stored objects become the new baseline.
 */
using System;
using System.Linq;
using System.Windows.Input;
using System.Net;
using System.Collections.Generic;
using System.Collections.Extensions;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxDALIntefaces.Services;
using PelveTro.Dialogs.ViewModels.Pages;
using PelveTro.Dialogs.ViewModels.RadiusUserAuthentication;
using BraveRo.Dialogs.ViewModels;
using System.Net.Sockets;


using System.Diagnostics;
using System.Windows;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Provides management data for BTS
    /// </summary>
    public class ManagementViewModel : PageViewModel
    {

        #region Constants

        /// <summary>
        /// Used only as the initial capacity of the SNMP user list when the device lacks the newer
        /// user management support; a List capacity does not limit how many users are added.
        /// </summary>
        private const int MAX_SNMP_USERS = 7;
        /// <summary>
        /// Values written to the device for remote trap generation: 2 when
        /// IsRemoteTrapGenerationEnabled is true, 1 when it is false.
        /// </summary>
        private const int TRAP_GENERATION_ENABLED = 2;
        private const int TRAP_GENERATION_DISABLED = 1;
        private const int MIN_VLAN_ID_VAL = 1;
        /// <summary>
        /// Upper bound of the accepted VLAN ID range 1..4094, used by IsErrorOnPage, the indexer
        /// and the range message.
        /// </summary>
        private const int MAX_VLAN_ID_VAL = 4094;
        private const int MIN_VLAN_PRIORITY_VAL = 0;
        private const int MAX_VLAN_PRIORITY_VAL = 7;

        #endregion
        #region Fields
        /// <summary>
        /// Editable IPv4 values. InitPageFields fills them from _ipParamsInfo and replaces null
        /// with an empty string, because the dirty checks call Equals on them directly.
        /// </summary>
        private string m_ipAddress;
        private string m_defaultGateway;
        private string m_subnetMask;
        /// <summary>
        /// Editable IPv6 values; the address and gateway setters store them in lower case.
        /// </summary>
        private string _ipv6Address;
        private int _ipv6SubnetPrefix;
        private string _ipv6DefaultGateway;

        /// <summary>
        /// Editable VLAN values. -1 marks an empty or unparsable entry, so it fails range
        /// validation and is shown as an empty box.
        /// </summary>
        private int _vlanId;
        private int _vlanPriorityId;
        private bool _isVlanEnabled;

        /// <summary>
        /// Read once in the constructor from the runtime SNMP working mode; true only when that
        /// mode is Enabled.
        /// </summary>
        private readonly bool _isSnmpV3WorkingMode;

        /// <summary>
        /// Captions offered for the IP stack selection, built once in the constructor.
        /// </summary>
        private readonly IList<string> _ipStackList;
        private GlobalConsts.IpStack _ipStack;

        private bool _isAdmin;
        #endregion
        #region Properties
        #region Private
        /// <summary>
        /// Initial-value objects received through InitialValues. They hold the values last read
        /// from or written to the device and are the baseline for every dirty check. _vlanInfo,
        /// _protocolStates and _managementData may stay null, which turns off the matching
        /// Is...Supported properties.
        /// </summary>
        private IVlanManagement _vlanInfo;

        /// <summary>
        /// Working copies shown in the trap destination and SNMP user tables; InitPageFields builds
        /// new lists from the device data.
        /// </summary>
        private List<TrapHosts> m_trapDestView;
        private List<ISnmpUser2> m_snmpUsers;
        private IIpParams _ipParamsInfo;
        private IGlobalData _protocolStates;
        private IManagementData _managementData;

        private GlobalConsts.TelnetSupportState _telnetOn;
        private GlobalConsts.eWISupportState _webState;
        private GlobalConsts.SnmpMode _securityModel;

        private GlobalConsts.SshProtocol _sshProtocol;
        private GlobalConsts.AuthenticationMode _authenticationMode;

        private bool _isRemoteTrapGenerationEnabled;

        /// <summary>
        /// Optional owner passed to the constructor. It is handed to the log-off service when the
        /// RADIUS dialog asks for log-off; nothing happens when it is null.
        /// </summary>
        private object _parent;

        /// <summary>
        /// User names that DeleteUserCommand refuses to delete, compared case-insensitively.
        /// </summary>
        private List<string> _defaultUsers;

        private GlobalConsts.StrictHttpsSupportStates _strictHttpsState;

        #endregion
        #region Public
        /// <summary>
        /// True when any edited value differs from its baseline in the initial-value objects.
        /// Requires InitialValues to have set _ipParamsInfo and InitPageFields to have run. Each
        /// protocol check is skipped when the device lacks the feature or _protocolStates is null.
        /// </summary>
        internal override bool IsPageDirty
        {
            get
            {
                if (_ipStack != GlobalConsts.IpStack.IPV6)
                {
                    if (!m_ipAddress.Equals(_ipParamsInfo.IPAddress))
                        return true;

                    if (!m_subnetMask.Equals(_ipParamsInfo.SubnetMask))
                        return true;

                    if (!m_defaultGateway.Equals(_ipParamsInfo.DefaultGateway))
                        return true;
                }

                if (_ipStack != GlobalConsts.IpStack.IPV4)
                {
                    if (!_ipv6Address.Equals(_ipParamsInfo.IPv6Address))
                        return true;

                    if (!_ipv6SubnetPrefix.Equals(_ipParamsInfo.IPv6SubnetPrefix))
                        return true;

                    if (!_ipv6DefaultGateway.Equals(_ipParamsInfo.IPv6DefaultGateway))
                        return true;
                }

                // The stack choice itself is compared whatever stack is selected.
                if (!_ipStack.Equals(_ipParamsInfo.IPStack))
                    return true;

                if (IsVlanSupported)
                {
                    // VLAN counts as enabled on the device when its stored ID is above 0, so
                    // toggling the check box is a change even if the ID is unchanged. ID and
                    // priority are compared only while enabled, so edits made while disabled are
                    // ignored.
                    if (IsVlanEnabled != (_vlanInfo.VlanId > 0))
                        return true;
                    if (IsVlanEnabled)
                    {
                        if (_vlanId != _vlanInfo.VlanId)
                            return true;
                        if (_vlanPriorityId != _vlanInfo.VlanPriorityId)
                            return true;
                    }
                }

                if (IsProtocolSupported && TelnetOn != _protocolStates.TelnetProtocolState)
                    return true;
                if (IsWiProtocolSupported && WebState != _protocolStates.WebProtocolState)
                    return true;
                if (IsSnmpV3Supported && SecurityModel != _protocolStates.SecutityModel)
                    return true;
                if (IsSshSupported && SshProtocol != _protocolStates.SshProtocol)
                    return true;
                if (IsRemoteTrapGeneratingSupportedAndNotNull && IsRemoteTrapGenerationEnabled != ((IGlobalDataBts)_protocolStates).RemoteTrapMode)
                    return true;
                // The authentication mode counts only while IsShe1ForShow, that is while the SNMP
                // mode is Enabled or V1_V3_Combined.
                if (IsShe1ForShow && AuthenticationMode != _protocolStates.AuthenticationMode)
                    return true;
                if (IsStrictHttpsSupported && StrictHttpsState != _protocolStates.StrictHttpsState)
                    return true;
                return false;
            }
        }
        //Performs validation for all the fields on the page
        internal override bool IsErrorOnPage
        {
            get
            {
                string outMsg = string.Empty;
                int errCounter = 1;
                // IpInputValidation returns true on error, the reverse of VlanValidation. The
                // message and counter it fills are discarded here; only its result is used.
                bool isError = IpInputValidation(ref outMsg, ref errCounter);
                // VLAN ranges apply only when VLAN is supported and enabled: ID 1..4094, priority
                // 0..7. The -1 placeholder fails both, e.g. an empty VLAN ID box gives _vlanId -1
                // and makes the page erroneous.
                if (IsVlanSupported && IsVlanEnabled)
                {
                    isError = isError || !VlanValidation(_vlanId, 1, MAX_VLAN_ID_VAL) ||
                              !VlanValidation(_vlanPriorityId, 0, 7);
                }
                return isError;
            }
        }

        /// <summary>
        /// Turning validation on or off re-raises change notifications for the IP and VLAN fields,
        /// so the view queries the indexer again; the indexer returns empty text while validation
        /// is off.
        /// </summary>
        internal override bool ValidationEnabled
        {
            get
            {
                return m_beginValidation;
            }
            set
            {
                m_beginValidation = value;

                NotifyOfPropertyChange(() => IpAddressView);
                NotifyOfPropertyChange(() => SubnetMaskView);
                NotifyOfPropertyChange(() => DefaultGatewayView);
                NotifyOfPropertyChange(() => IPv6AddressView);
                NotifyOfPropertyChange(() => IPv6SubnetPrefixView);
                NotifyOfPropertyChange(() => IPv6DefaultGatewayView);

                if (IsVlanSupported)
                {
                    NotifyOfPropertyChange(() => VlanId);
                    NotifyOfPropertyChange(() => VlanPriorityId);
                }

                // If an indexer query has already recorded an error in m_isErrorOnPage,
                // m_beginValidation is cleared again after the notifications.
                if (m_isErrorOnPage)
                {
                    m_beginValidation = false;
                }
            }
        }

        public Pages.SysLogConfigurationViewModel SysLogConfiguration { get; private set; }

        /// <summary>
        /// Shown only for a BTS device that supports RADIUS authentication and is connected
        /// locally.
        /// </summary>
        public bool IsRadiusAuthenticationVisible
        {
            get { return (Model is IBts && Model.Support.RadiusAuthenticationSupported && Model.IsLocal); }
        }

        #endregion

        /// <summary>
        /// Accepts the data objects read from the device, keyed by page. Without an IpSetting entry
        /// holding IIpParams, nothing is stored and InitPageFields is not called, so the page keeps
        /// its previous state. Every other entry is optional; a missing or mistyped one leaves its
        /// field as it was.
        /// </summary>
        internal override Dictionary<BLConsts.eConfigPages, LogoFX.Data.IModel> InitialValues
        {
            set
            {

                if (!value.ContainsKey(BLConsts.eConfigPages.IpSetting))
                    return;

                {
                    IIpParams tIpParamInfo = value[BLConsts.eConfigPages.IpSetting] as IIpParams;
                    if (tIpParamInfo == null)
                        return;
                    _ipParamsInfo = tIpParamInfo;
                }

                if (value.ContainsKey(BLConsts.eConfigPages.Vlan))
                {
                    var tVlanInfo = value[BLConsts.eConfigPages.Vlan] as IVlanManagement;
                    if (tVlanInfo != null)
                        _vlanInfo = tVlanInfo;
                }
                if (value.ContainsKey(BLConsts.eConfigPages.Protocols))
                {
                    var protocolsInfo = value[BLConsts.eConfigPages.Protocols] as IGlobalData;
                    if (protocolsInfo != null)
                    {
                        _protocolStates = protocolsInfo;
                        if (protocolsInfo.SysLogIpAddress != null)
                        {
                            // The syslog server address is passed to the nested syslog view model
                            // only when present.
                            SysLogConfiguration.SysLogserverIpAddress = protocolsInfo.SysLogIpAddress;
                        }
                    }
                    // The same Protocols entry is checked again for the BTS-specific interface, to
                    // publish through SharedDataHelper whether RADIUS user authentication is on.
                    var protocolsInfoBtsInfo = value[BLConsts.eConfigPages.Protocols] as IGlobalDataBts;
                    if (protocolsInfoBtsInfo != null)
                    {
						SharedDataHelper.IsRadiusAuthenticationActive = protocolsInfoBtsInfo.UserAuthenticationRadiusEnabled;
                    }
                }

                if (value.ContainsKey(BLConsts.eConfigPages.Management))
                {
                    var managementData = value[BLConsts.eConfigPages.Management] as IManagementData;
                    if (managementData != null)
                    {
                        _managementData = managementData;
                    }
                }
                // Must run after all objects are stored, because the Is...Supported checks it uses
                // read _vlanInfo and _protocolStates.
                InitPageFields();
            }
        }

        /// <summary>
        /// When the device reports software capabilities and has the IP configuration feature, its
        /// IPv6 support flag decides. Otherwise IPv6 is required for any non-ULC product.
        /// </summary>
        public bool IsIpV6Required
        {
            get
            {
                if (m_device.Support.SwCapabilitySupported &&
                    m_device.Support.FeatureExist(SwFeature.wmuxBB_Hma_IpConfig))
                    return m_device.Support.IPv6Supported;

                return !m_device.IsUlcProduct;
            }
        }

        /// <summary>
        /// Same rule as IsIpV6Required, using the SNMPv3 feature and support flag.
        /// </summary>
        public bool IsSnmpV3Required
        {
            get
            {
                if (m_device.Support.SwCapabilitySupported &&
                    m_device.Support.FeatureExist(SwFeature.wmuxBB_Hma_SnmpV3))
                    return m_device.Support.SnmpV3Supported;

                return !m_device.IsUlcProduct;
            }
        }

        #region IpAddressView

        public string IpAddressView
        {
            get
            {
                return m_ipAddress;
            }
            // Also copied to SharedDataHelper.IpAddress, so the address being edited is available
            // there before it is saved.
            set
            {
                m_ipAddress = value;
                SharedDataHelper.IpAddress = m_ipAddress;

                NotifyOfPropertyChange(() => IpAddressView);
            }
        }
        #endregion

        #region SubnetMaskView

        public string SubnetMaskView
        {
            get
            {
                return m_subnetMask;
            }
            set
            {
                m_subnetMask = value;
                SharedDataHelper.SubnetMask = m_subnetMask;
                NotifyOfPropertyChange(() => SubnetMaskView);
            }
        }
        #endregion

        #region DefaultGatewayView

        public string DefaultGatewayView
        {
            get
            {
                return m_defaultGateway;
            }
            // Unlike the address and the mask, the gateway is not copied into SharedDataHelper.
            set
            {
                m_defaultGateway = value;
                NotifyOfPropertyChange(() => DefaultGatewayView);
            }
        }
        #endregion

        #region IPv6AddressView

        public string IPv6AddressView
        {
            get { return _ipv6Address; }
            // Lower-cased on entry, so the value stored, compared in IsPageDirty and sent to the
            // device is lower case. A null value would throw, which is why InitPageFields replaces
            // null with an empty string first.
            set
            {
                _ipv6Address = value.ToLower();
                NotifyOfPropertyChange(() => IPv6AddressView);
            }
        }
        #endregion

        #region IPv6SubnetPrefixView

        public int IPv6SubnetPrefixView
        {
            get { return _ipv6SubnetPrefix; }
            set
            {
                _ipv6SubnetPrefix = value;
                NotifyOfPropertyChange(() => IPv6SubnetPrefixView);
            }
        }
        #endregion

        #region IPv6DefaultGatewayView

        public string IPv6DefaultGatewayView
        {
            get { return _ipv6DefaultGateway; }
            set
            {
                _ipv6DefaultGateway = value.ToLower();
                NotifyOfPropertyChange(() => IPv6DefaultGatewayView);
            }
        }
        #endregion


        #region AuthenticationMode

        public GlobalConsts.AuthenticationMode AuthenticationMode
        {
            get
            {
                return _authenticationMode;
            }
            set
            {
                _authenticationMode = value;
                NotifyOfPropertyChange(() => AuthenticationMode);
            }
        }

        public List<string> AuthenticationModeList
        {
            get
            {
                return GlobalConsts.AuthenticationModeList;
            }
        }

        #endregion

        #region WebStateList

        /// <summary>
        /// A device with enhanced ULC security also offers the all-modes-disabled caption. A new
        /// list is built on each read.
        /// </summary>
        public List<string> WebStateList
        {
            get
            {
                if (Device.Support.EnhancedUlcSecuritySupported)
                {
                    List<string> retVal = new List<string>() {
                                                                 GlobalResource.UlcWISupportStateHttps,
                                                                 GlobalResource.UlcWISupportStateHttp,
                                                                 GlobalResource.UlcWISupportStateHttpsAndHttp,
                                                                 GlobalResource.AllModesDisabled
                                                             };
                    return retVal;
                }
                else
                {
                    List<string> retVal = new List<string>() {
                                                                 GlobalResource.UlcWISupportStateHttps,
                                                                 GlobalResource.UlcWISupportStateHttp,
                                                                 GlobalResource.UlcWISupportStateHttpsAndHttp
                                                             };
                    return retVal;
                }
            }
        }
        #endregion

        #region TrapDestView
        public List<TrapHosts> TrapDestView
        {
            get { return m_trapDestView; }
            set
            {
                m_trapDestView = value;
                NotifyOfPropertyChange(() => TrapDestView);
            }
        }
        #endregion

        #region SnmpUsers
        public List<ISnmpUser2> SnmpUsers
        {
            get { return m_snmpUsers; }
            set
            {
                m_snmpUsers = value;
                NotifyOfPropertyChange(() => SnmpUsers);
            }
        }

        /// <summary>
        /// Set in the constructor when the runtime SNMP user name is exactly "admin", compared
        /// case-sensitively.
        /// </summary>
        public bool IsAdmin
        {
            get { return _isAdmin; }
            set
            {
                _isAdmin = value;
                NotifyOfPropertyChange(() => IsAdmin);
            }
        }
        #endregion

        #region SecurityRecommendationLine1

        /// <summary>
        /// Picks the recommendation text by the secure-mode flag in SharedDataHelper, read each
        /// time the view asks.
        /// </summary>
        public String SecurityRecommendations1
        {
            get
            {
                return SharedDataHelper.IsSecureMode
                           ? GlobalResource.SnmpSecurityRecommendations1WithSecure
                           : GlobalResource.SnmpSecurityRecommendations1;
            }
        }

        #endregion
        #region VLAN support properties

        /// <summary>
        /// Builds the VLAN ID tooltip resource followed by " 1-4094."
        /// </summary>
        private string VlanIdRangeProblemMessage
        {
            get
            {
                return String.Format(GlobalResource.VlanIdErrorTooltip + " {0}-{1}.", 1, MAX_VLAN_ID_VAL);
            }
        }

        /// <summary>
        /// Builds the priority tooltip resource followed by " 0-7."
        /// </summary>
        private string VlanPriorityRangeProblemMessage
        {
            get
            {
                return String.Format(GlobalResource.VlanPriorityErrorTooltip+" {0}-{1}.", 0, 7);
            }
        }

        /// <summary>
        /// VLAN editing needs both device support and VLAN data received through InitialValues.
        /// </summary>
        public bool IsVlanSupported
        {
            get { return m_device.Support.VlanSuppoted && _vlanInfo != null; }
        }

        public bool IsVlanEnabled
        {
            get { return _isVlanEnabled; }
            // When VLAN is switched on with an ID of 0, as InitPageFields leaves it for a device
            // without VLAN, the ID becomes -1. The box then shows empty and fails validation until
            // a valid ID is typed. ID and priority are re-notified because their getters return
            // empty text while VLAN is disabled.
            set
            {
                _isVlanEnabled = value;
                if (_vlanId == 0)
                {
                    _vlanId = -1;
                }
                NotifyOfPropertyChange(() => VlanId);
                NotifyOfPropertyChange(() => VlanPriorityId);
                NotifyOfPropertyChange(() => IsVlanEnabled);
            }
        }

        public bool IsVlanVisible
        {
            get { return IsConfig && IsVlanSupported; }
        }

        public string VlanId
        {
            get
            {
                if (_vlanId < 0 || !IsVlanEnabled) return string.Empty;
                return _vlanId.ToString();
            }
            // An empty, whitespace or non-numeric entry stores -1; TryParse has already set
            // _vlanId to 0 on failure. A number out of range, e.g. "5000", is stored as is and
            // reported by the indexer.
            set
            {
                if (value.IsNullOrWhiteSpace() ||
                    !Int32.TryParse(value, out _vlanId))
                {
                    _vlanId = -1;
                }

                NotifyOfPropertyChange(() => VlanId);
            }
        }

        public string VlanPriorityId
        {
            get
            {
                if (_vlanPriorityId < 0 || !IsVlanEnabled) return string.Empty;
                return _vlanPriorityId.ToString();
            }
            set
            {
                // Only null or empty is checked up front; whitespace still fails TryParse and
                // stores -1.
                if (value.IsNullOrEmpty() ||
                    !Int32.TryParse(value, out _vlanPriorityId))
                {
                    _vlanPriorityId = -1;
                }

                NotifyOfPropertyChange(() => VlanPriorityId);
            }
        }
        #endregion

        #region UlcWi Protocol Properties
        /// <summary>
        /// Telnet controls use the same device support flag as VLAN, combined with IsConfig.
        /// </summary>
        public bool IsProtocolVisible
        {
            get { return IsConfig && m_device.Support.VlanSuppoted; }
        }
        /// <summary>
        /// The two Web protocol selectors exclude each other through IsHttpsSupport: this one is
        /// for asymmetric-capable devices, IsWiProtocolVisibleUlc for ULC products with HTTPS.
        /// </summary>
        public bool IsWiProtocolVisible
        {
            get
            {
                return IsConfig && m_device.Support.AsymmetricSupported && !IsHttpsSupport;
            }
        }

        public bool IsWiProtocolVisibleUlc
        {
            get
            {
                return (IsConfig && (IsHttpsSupport));
            }
        }

        public bool IsHttpsSupport
        {
            get
            {
                return (m_device.IsUlcProduct && m_device.Support.HttpsSupported);
            }
        }


        /// <summary>
        /// The SSH selector is hidden when the device's global data reports SSH as Only.
        /// </summary>
        public bool IsSshProtocolVisible
        {
            get
            {
                return IsConfig && (m_device.Support.SshSupported && (m_device.GlobalData.SshProtocol != GlobalConsts.SshProtocol.Only));
            }
        }

        public GlobalConsts.TelnetSupportState TelnetOn
        {
            get
            {
                return _telnetOn;
            }
            set
            {
                // Equal values are ignored, so no change notification is raised.
                if (_telnetOn == value) return;
                _telnetOn = value;

                NotifyOfPropertyChange(() => TelnetOn);
            }
        }

                
        public GlobalConsts.eWISupportState WebState
        {
            get { return _webState; }
            set
            {
                if (_webState == value)
                    return;

                _webState = value;

                NotifyOfPropertyChange(() => WebState);
                // Notifies IsStrictHttpsVisible because the strict HTTPS option appears only in
                // HTTPS-and-HTTP mode.
                NotifyOfPropertyChange(() => IsStrictHttpsVisible);

            }
        }


        public GlobalConsts.SshProtocol SshProtocol
        {
            get { return _sshProtocol; }
            set
            {
                if (_sshProtocol == value)
                    return;

                _sshProtocol = value;

                NotifyOfPropertyChange(() => SshProtocol);
            }
        }
        /// <summary>
        /// Each Is...Supported property pairs a device support flag with a non-null
        /// _protocolStates, so it stays false until InitialValues has delivered protocol data.
        /// InitPageFields, IsPageDirty, UpdateInitialValues and AddDirtyValuestToSetList all gate
        /// their protocol steps on these.
        /// </summary>
        public bool IsProtocolSupported
        {
            get { return m_device.Support.VlanSuppoted && _protocolStates != null; }
        }

        public bool IsWiProtocolSupported
        {
            get { return m_device.Support.AsymmetricSupported && _protocolStates != null; }
        }

        public bool IsUlcWiProtocolSupported
        {
            // Requires a CPE device that is a ULC product with HTTPS support, protocol data and
            // configuration mode.
            get { return IsConfig && m_device is ICpe && ((ICpe)m_device).IsUlcProduct && (IsHttpSupported && _protocolStates != null); }
        }

        public bool IsHttpSupported
        {
            get { return m_device.Support.HttpsSupported; }
        }


        public bool IsShe1Supported
        {
            get { return m_device.Support.She1Supported && _protocolStates != null; }
        }

        /// <summary>
        /// The SHE1 authentication mode is relevant only while the SNMP mode is Enabled or
        /// V1_V3_Combined. The SecurityModel setter re-notifies this property.
        /// </summary>
        public bool IsShe1ForShow
        {
            get
            {
                return
                    IsShe1Supported && ((GlobalConsts.SnmpMode.Enabled == SecurityModel) ||
                                        (GlobalConsts.SnmpMode.V1_V3_Combined == SecurityModel));
            }
        }

        public bool IsSshSupported
        {
            get { return m_device.Support.SshSupported && _protocolStates != null; }
        }

        /// <summary>
        /// True only for a BTS device with remote trap mode support and protocol data. The code
        /// that uses it casts _protocolStates to IGlobalDataBts.
        /// </summary>
        public bool IsRemoteTrapGeneratingSupportedAndNotNull
        {
            get { return m_device is IBts && ((IBts)m_device).Support.RemoteTrapMode && _protocolStates != null; }
        }


        public bool IsSnmpV3Supported
        {
            get { return m_device.Support.SnmpV3Supported && _protocolStates != null; }
        }

        public bool IsStrictHttpsSupported
        {
            get { return m_device.Support.StrictHttpsSupported && _protocolStates != null; }
        }

        /// <summary>
        /// Both branches need IsConfig, multi-user SNMP support, SNMPv3 working mode and a loaded
        /// user list. Without software capability reporting, the device must also not be a ULC
        /// product.
        /// </summary>
        public bool IsMultiUserTableVisible
        {
            get
            {
                if (m_device.Support.SwCapabilitySupported)
                {

                    return IsConfig
                           && m_device.Support.MultiUserSnmpSupported
                           && _isSnmpV3WorkingMode
                           && SnmpUsers != null;
                }

                return !m_device.IsUlcProduct &&
                       (IsConfig && m_device.Support.MultiUserSnmpSupported && _isSnmpV3WorkingMode && SnmpUsers != null);
            }
        }

        public GlobalConsts.SnmpMode SecurityModel
        {
            get
            {
                return _securityModel;
            }
            set
            {
                // DEFAULT and unchanged values are ignored. A new mode is also published as
                // SharedDataHelper.CurrentSnmpMode, and IsShe1ForShow is re-notified because it
                // depends on the mode.
                if (_securityModel == value || value == GlobalConsts.SnmpMode.DEFAULT)
                    return;

                _securityModel = value;
                SharedDataHelper.CurrentSnmpMode = _securityModel;

                NotifyOfPropertyChange(() => SecurityModel);
                NotifyOfPropertyChange(() => IsShe1ForShow);
            }
        }
        #endregion

        #region Ip Stack Properties

        public IList<string> IpStackList
        {
            get { return _ipStackList; }
        }

        public GlobalConsts.IpStack IpStack
        {
            get { return _ipStack; }
            set
            {
                // Switching the stack re-notifies the IPv6 fields so their validation reruns for
                // the new stack; the IPv4 fields are not re-notified here.
                _ipStack = value;
                NotifyOfPropertyChange(() => IpStack);
                NotifyOfPropertyChange(() => IPv6AddressView);
                NotifyOfPropertyChange(() => IPv6SubnetPrefixView);
                NotifyOfPropertyChange(() => IPv6DefaultGatewayView);
            }
        }

        public bool IsRemoteTrapGenerationEnabled
        {
            get { return _isRemoteTrapGenerationEnabled; }
            set
            {
                _isRemoteTrapGenerationEnabled = value;
                NotifyOfPropertyChange(() => IsRemoteTrapGenerationEnabled);
            }
        }

        #endregion

        /// <summary>
        /// With software capability reporting, the IPv6 support flag decides alone; otherwise the
        /// device must also not be a ULC product.
        /// </summary>
        public bool IPv6Supported
        {
            get
            {
                if (m_device.Support.SwCapabilitySupported)
                {
                    return m_device.Support.IPv6Supported;
                }
                return (m_device.Support.IPv6Supported && !m_device.IsUlcProduct);
            }
        }

        public bool IsStrictHttpsVisible
        {
            get
            {
                return WebState == GlobalConsts.eWISupportState.UlcHttpsAndHTTP;
            }

        }


        public GlobalConsts.StrictHttpsSupportStates StrictHttpsState
        {
            get { return _strictHttpsState; }
            set
            {
                _strictHttpsState = value;
                NotifyOfPropertyChange(() => StrictHttpsState);
            }
        }

        /// <summary>
        /// Version selection is blocked only when the device supports RADIUS SNMP authentication
        /// and RADIUS authentication is active in the settings. A null Support gives false.
        /// </summary>
        public bool IsSnmpVersionSelectionAvailable
        {
            get
            {
                return m_device.Support != null && (!m_device.Support.RadiusSnmpAuthenticationSupported || !m_settings.IsRadiusAuthenticationActive);
            }
        }
        #endregion
        /// <summary>
        /// Reads the SNMP working mode and user name from the runtime settings through IoC, and
        /// creates the nested syslog view model and the fixed lists. Device data arrives later
        /// through InitialValues.
        /// </summary>
        public ManagementViewModel(IDevice device, object parent = null)
            : base(device)
        {
            _parent = parent;
            // This raises notifications for the IP fields; the VLAN ones are skipped because
            // _vlanInfo is still null.
            ValidationEnabled = false;
            Name = GlobalResource.frmCnfgMilRTTxt_tpManagement;
            _isSnmpV3WorkingMode = IoC.Get<IRuntimeSettings>().SnmpWorkingMode == GlobalConsts.SnmpMode.Enabled;
            var currentUser = IoC.Get<IRuntimeSettings>().SnmpUserName;
            _isAdmin = currentUser != null && IoC.Get<IRuntimeSettings>().SnmpUserName.Equals("admin");
            SysLogConfiguration = new Pages.SysLogConfigurationViewModel(device);

            _ipStackList = new List<string>()
                               {
                                   GlobalResource.IPv4Caption,
                                   GlobalResource.IPv6Caption,
                                   GlobalResource.IPv4IPv6Caption
                               };
            _defaultUsers = new List<string>() { "admin", "installer", "observer", "operator" };
            // Strict HTTPS starts as Enabled; InitPageFields replaces it only when the device
            // supports the option.
            _strictHttpsState = GlobalConsts.StrictHttpsSupportStates.Enabled;
        }

        /// <summary>
        /// Copies the edited values into the initial-value objects so they become the new baseline
        /// and IsPageDirty returns false. SetDirtyAttributes calls it after a successful write.
        /// Each protocol field is copied only under the same support check used when it was read.
        /// </summary>
        internal override void UpdateInitialValues()
        {
            _ipParamsInfo.IPAddress = m_ipAddress;
            _ipParamsInfo.SubnetMask = m_subnetMask;
            _ipParamsInfo.DefaultGateway = m_defaultGateway;

            _ipParamsInfo.IPv6Address = _ipv6Address;
            _ipParamsInfo.IPv6SubnetPrefix = _ipv6SubnetPrefix;
            _ipParamsInfo.IPv6DefaultGateway = _ipv6DefaultGateway;
            _ipParamsInfo.IPStack = _ipStack;

            if (IsVlanSupported)
            {
                _vlanInfo.VlanId = _vlanId;
                _vlanInfo.VlanPriorityId = _vlanPriorityId;
            }
            if (IsProtocolSupported)
            {
                _protocolStates.TelnetProtocolState = TelnetOn;
            }
            if (IsWiProtocolSupported)
            {
                _protocolStates.WebProtocolState = WebState;
            }
            if (IsSshSupported)
            {
                _protocolStates.SshProtocol = SshProtocol;
            }
            if (IsRemoteTrapGeneratingSupportedAndNotNull)
            {
                ((IGlobalDataBts)_protocolStates).RemoteTrapMode = IsRemoteTrapGenerationEnabled;
            }
            if (IsSnmpV3Supported)
            {

                // For ULC devices the SNMP mode is stored in the runtime settings, except the
                // combined V1_V3 mode, which leaves them untouched. Other devices store it in the
                // device's global data. The protocol object is updated in both cases.
                if (Device.Community == GlobalConsts.eCommunityType.ULC)
                {
                    if (SecurityModel != GlobalConsts.SnmpMode.V1_V3_Combined)
                    {
                        m_settings.SnmpWorkingMode = SecurityModel;
                    }
                }
                else
                {
                    m_device.GlobalData.SecutityModel = SecurityModel;
                }

                _protocolStates.SecutityModel = SecurityModel;

            }

            if (IsShe1Supported)
            {
                _protocolStates.AuthenticationMode = AuthenticationMode;
                // ULC devices also keep the authentication mode in the runtime settings.
                if (Device.Community == GlobalConsts.eCommunityType.ULC)
                {
                    m_settings.AuthenticationMode = AuthenticationMode;
                }
            }

            if (IsStrictHttpsSupported)
            {
                _protocolStates.StrictHttpsState = StrictHttpsState;
            }
        }

        /// <summary>
        /// Writes all changed values in one request. When nothing is dirty it returns without
        /// calling callback. Otherwise AddDirtyValuestToSetList queues the attributes and
        /// SetDataRequest sends them with a UI refresh. callback always receives the response,
        /// after any reconnect and baseline update on success.
        /// </summary>
        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            if (!IsPageDirty) return;

            AddDirtyValuestToSetList();

            m_device.SetDataRequest(
                BLConsts.eMPBLInterrupts.UI_REFRSH,
                e =>
                {
                    if (e != null && e.Error == null)
                    {
                        // These checks compare against the old baseline, so they must run before
                        // UpdateInitialValues replaces it.
                        if (m_device.IsLocal)
                        {
                            // A changed stack moves the connection to the new IPv4 or IPv6
                            // address. The combined stack has no case and keeps the current
                            // target.
                            if (!_ipStack.Equals(_ipParamsInfo.IPStack))
                                switch (_ipStack)
                                {
                                    case GlobalConsts.IpStack.IPV4:
                                        IoC.Get<IDataAccess>().ChangeTarget(m_ipAddress);
                                        break;
                                    case GlobalConsts.IpStack.IPV6:
                                        IoC.Get<IDataAccess>().ChangeTarget(_ipv6Address);
                                        break;
                                }
                            else
                            {
                                if (!m_ipAddress.Equals(_ipParamsInfo.IPAddress) && IPAddress.Parse(m_settings.IpAddress).AddressFamily == AddressFamily.InterNetwork
                                    && _ipParamsInfo.IPAddress.Equals(m_settings.IpAddress))
                                    IoC.Get<IDataAccess>().ChangeTarget(m_ipAddress);
                                else if (!_ipv6Address.Equals(_ipParamsInfo.IPv6Address) && IPAddress.Parse(m_settings.IpAddress).AddressFamily == AddressFamily.InterNetworkV6
                                    && IPAddress.Parse(_ipParamsInfo.IPv6Address).Equals(IPAddress.Parse(m_settings.IpAddress)))
                                    IoC.Get<IDataAccess>().ChangeTarget(_ipv6Address);
                            }
                        }
                        else
                        {
                            // For a remote device, an IPv4 change is passed to ReportToBaseIfNeed.
                            if (!m_ipAddress.Equals(_ipParamsInfo.IPAddress))
                                ReportToBaseIfNeed(m_ipAddress);
                        }

                        UpdateInitialValues();
                    }
                    callback(e);
                });
        }
        #region Actions

        public ICommand EditCommand
        {
            get
            {
                // Each command property builds a new command on every read.
                return ActionCommand<TrapHosts>.Do(EditTrapDialog);
            }
        }

        public ICommand EditUserCommand
        {
            get
            {
                return ActionCommand<ISnmpUser2>.Do(EditUserDialog);
            }
        }

        public ICommand ClearTrapCommand
        {
            get
            {
                // Enabled only for a selected trap whose IP is not 0.0.0.0. ClearHost receives the
                // trap's index, the shown list and the device.
                return ActionCommand<TrapHosts>.When((trap) => trap != null && !trap.IP.Equals("0.0.0.0"))
                                                  .Do((trap) =>
                                                  {
                                                      EditTrapDestinationViewModel.ClearHost(trap.Index, TrapDestView, m_device);
                                                  });
            }
        }
        public ICommand DeleteUserCommand
        {
            get
            {
                // Names in _defaultUsers cannot be deleted; see CanDeleteV3User.
                return ActionCommand<ISnmpUser>.When(user => user != null && CanDeleteV3User(user.UserName))
                                                  .Do((user) =>
                                                  {
                                                      EditSnmpUserViewModel.DeleteUser(user.Index, SnmpUsers, m_device);
                                                  });
            }
        }

        public ICommand OpenRadiusUserAuthenticationCommand
        {
            get
            {
                return ActionCommand.Do(OpenRadiusAuthenticationDialog);
            }
        }

        public ICommand OpenRadiusAuthenticationTokenCommand
        {
            get
            {
                // Opens the token dialog modally for this device.
                return ActionCommand.Do(() => IoC.Get<IWindowManager>().ShowDialog(new RadiusAuthenticationTokenViewModel(m_device)));
            }
        }

        #endregion

        /// <summary>
        /// Returns false for a null or empty name and for any name in _defaultUsers regardless of
        /// case, so "Admin" is also protected.
        /// </summary>
        private bool CanDeleteV3User(string userName)
        {
            if (String.IsNullOrEmpty(userName))
                return false;

            return !_defaultUsers.Any(item => item.Equals(userName, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// Reports a new IP address of an ICpeRemote or ICpePtp device to its BTS. It does nothing
        /// unless the link state is ACQUIREDSTATS, LINKOK or REGISTRATION, the data layer yields a
        /// BTS as a sector or PTP layer, and that BTS supports IP change reports. The address is
        /// set against the CPE's ID and sent with no callback and no UI refresh.
        /// </summary>
        private void ReportToBaseIfNeed(string mIpAddress)
        {
            if (!(m_device is ICpeRemote || m_device is ICpePtp))
                return;

            var cpe = m_device as ICpe;
            if (cpe.LinkState != BLConsts.eCpeStates.ACQUIREDSTATS
                && cpe.LinkState != BLConsts.eCpeStates.LINKOK
                && cpe.LinkState != BLConsts.eCpeStates.REGISTRATION)
                return;

            var dataLayer = IoC.Get<IDataAccess>().DataLayer;

            IBts bts = null;
            if (dataLayer is ISector)
            {
                var sector = dataLayer as ISector;
                bts = sector.Bts;
            }
            if (dataLayer is IPtpDataLayer)
            {
                var ptpDataLayer = dataLayer as IPtpDataLayer;
                bts = ptpDataLayer.Bts;
            }

            if (bts != null && bts.Support.ReportChangeIpSupported)
            {
                bts.SetAttributeData(MibAttributes.HbsAirConfIpAddress, mIpAddress, cpe.CpeId);
                bts.SetDataRequest(BLConsts.eMPBLInterrupts.NONE, null);
            }
        }

        /// <summary>
        /// Shows the RADIUS user dialog modally. When the dialog reports that log-off is needed and
        /// a parent was given, the application administration service logs off with that parent.
        /// </summary>
        private void OpenRadiusAuthenticationDialog()
        {
            var vm = new RadiusUserAuthenticationViewModel(m_device, SharedDataHelper);
            IoC.Get<IWindowManager>().ShowDialog(vm);
            if (vm.LogOffRequired && _parent != null)
            {
                IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().LogOff(_parent);
            }
        }
        private void EditTrapDialog(TrapHosts trap)
        {
            // The dialog receives the shown trap and user lists along with the selected trap.
            var vm = new EditTrapDestinationViewModel(m_device, trap, TrapDestView, SnmpUsers);
            IoC.Get<IWindowManager>().ShowDialog(vm);
        }

        private void EditUserDialog(ISnmpUser2 user)
        {
            // The admin user may be edited only over a local connection; remotely, an information
            // box is shown instead. The name comparison is case-sensitive.
            if (user.UserName.Equals("admin") && !m_device.IsLocal)
            {
                MessageBoxViewModel.Show(GlobalResource.EditAdminSnmpUserRemote, "Edit User", MessageBoxButton.OK,
                                         MessageBoxImage.Information);
            }
            else
            {
                var vm = new EditSnmpUserViewModel(m_device, user, SnmpUsers);
                IoC.Get<IWindowManager>().ShowDialog(vm);
            }

        }
        #region InitPageFields
        // Initialize all the controls on the page with their default values
        protected override void InitPageFields()
        {
            // Null values from the device become empty strings, because the dirty checks and the
            // IPv6 setters call methods on these strings.
            IpAddressView = _ipParamsInfo.IPAddress ?? string.Empty;
            SubnetMaskView = _ipParamsInfo.SubnetMask ?? string.Empty;
            DefaultGatewayView = _ipParamsInfo.DefaultGateway ?? string.Empty;
            IpStack = _ipParamsInfo.IPStack;

            IPv6AddressView = _ipParamsInfo.IPv6Address ?? string.Empty;
            IPv6SubnetPrefixView = _ipParamsInfo.IPv6SubnetPrefix;
            IPv6DefaultGatewayView = _ipParamsInfo.IPv6DefaultGateway ?? string.Empty;

            // The remaining fields load only in configuration mode. A null trap table is logged
            // and ends the method early, so the VLAN, protocol and SNMP user fields then keep
            // their previous values.
            if (IsConfig)
            {
                // Get Trap Destinations table
                if (_ipParamsInfo.TrapHosts == null)
                {
                    ErrorLogger.addToLog("Empty data received", "Trap destinations table", LogLevel.Low);
                    return;
                }
                // A new list holding the same items lets rows be added or removed in the table
                // without touching the list held by _ipParamsInfo.
                TrapDestView = new List<TrapHosts>(_ipParamsInfo.TrapHosts.Count);
                TrapDestView.AddRange(_ipParamsInfo.TrapHosts);

                if (IsVlanSupported)
                {
                    // IsVlanEnabled is set first. A device ID of 0 leaves VLAN disabled and
                    // _vlanId at 0, and the priority box is then set empty, which stores -1.
                    IsVlanEnabled = _vlanInfo.VlanId > 0;
                    VlanId = _vlanInfo.VlanId.ToString();
                    VlanPriorityId = IsVlanEnabled ? _vlanInfo.VlanPriorityId.ToString() : string.Empty;
                }

                if (IsProtocolSupported)
                {
                    TelnetOn = _protocolStates.TelnetProtocolState;
                }
                if (IsWiProtocolSupported)
                {
                    WebState = _protocolStates.WebProtocolState;
                }

                // Without SNMPv3 support the mode is forced to Disabled, which also keeps
                // IsShe1ForShow false.
                SecurityModel = IsSnmpV3Supported ? _protocolStates.SecutityModel : GlobalConsts.SnmpMode.Disabled;

                if (IsSshSupported)
                {
                    SshProtocol = _protocolStates.SshProtocol;
                }

                if (IsRemoteTrapGeneratingSupportedAndNotNull)
                {
                    IsRemoteTrapGenerationEnabled = ((IGlobalDataBts)_protocolStates).RemoteTrapMode;
                }

                if (_managementData != null && _managementData.SnmpUsers != null)
                {
                    // Capacity is 10 with the new SNMP user management, otherwise MAX_SNMP_USERS;
                    // it is only an initial size.
                    var capacity = m_device.Support.NewSnmpUserManagementSupported ? 10 : MAX_SNMP_USERS;
                    SnmpUsers = new List<ISnmpUser2>(capacity);
                    SnmpUsers.AddRange(_managementData.SnmpUsers);
                }

                if (IsShe1Supported)
                {
                    AuthenticationMode = _protocolStates.AuthenticationMode;
                }

                if (IsStrictHttpsSupported)
                {
                    StrictHttpsState = _protocolStates.StrictHttpsState;
                }
            }
        }
        #endregion

        // Sends the modified values to the Device
        protected override void AddDirtyValuestToSetList()
        {
            if (IpStack != GlobalConsts.IpStack.IPV6)
            {
                if (!m_ipAddress.Equals(_ipParamsInfo.IPAddress) || !m_subnetMask.Equals(_ipParamsInfo.SubnetMask) ||
                    !m_defaultGateway.Equals(_ipParamsInfo.DefaultGateway))
                {
                    string dataToSet = m_ipAddress + "|" + m_subnetMask + "|" + m_defaultGateway + "|";

                    Device.SetAttributeData(MibAttributes.IpAddressSubnetMaskDefaultGateWaty, dataToSet);
                }
            }

            if (IpStack != GlobalConsts.IpStack.IPV4)
            {
                if (!_ipv6Address.Equals(_ipParamsInfo.IPv6Address) || !_ipv6SubnetPrefix.Equals(_ipParamsInfo.IPv6SubnetPrefix) ||
                    !_ipv6DefaultGateway.Equals(_ipParamsInfo.IPv6DefaultGateway))
                {
                    // IPv6 data uses the same form, with the prefix as a number, e.g.
                    // "fd00::9|64|fd00::1|".
                    string dataToSet = _ipv6Address + "|" + _ipv6SubnetPrefix + "|" + _ipv6DefaultGateway + "|";

                    Device.SetAttributeData(MibAttributes.Ipv6AddressSubnetPrefixDefaultGateWaty, dataToSet);
                }
            }

            // The stack is sent as the enum's integer value.
            if (!_ipStack.Equals(_ipParamsInfo.IPStack))
                Device.SetAttributeData(MibAttributes.IPStackMode, (int)_ipStack);

            if (IsConfig)
            {
                if (IsVlanSupported)
                {
                    // While VLAN is enabled, a changed ID is sent. Switching VLAN off sends ID 0,
                    // matching the rule that an ID above 0 means enabled, and also stores 0 in
                    // _vlanId. The priority is sent only while VLAN is enabled.
                    if (IsVlanEnabled && _vlanId != _vlanInfo.VlanId)
                        Device.SetAttributeData(MibAttributes.VlanId, _vlanId);
                    else if (!IsVlanEnabled && IsVlanEnabled != (_vlanInfo.VlanId > 0))
                    {
                        _vlanId = 0;
                        Device.SetAttributeData(MibAttributes.VlanId, _vlanId);
                    }

                    if (_vlanPriorityId != _vlanInfo.VlanPriorityId && IsVlanEnabled)
                        Device.SetAttributeData(MibAttributes.VlanPriority, _vlanPriorityId);
                }
                // Telnet is written only when BLMethods.CanModifyTelnetState allows it for this
                // device, even though IsPageDirty counts the change without that check.
                if (IsProtocolSupported && TelnetOn != _protocolStates.TelnetProtocolState && BLMethods.CanModifyTelnetState(m_device))
                {
                    Device.SetAttributeData(MibAttributes.TelnetProtocol, (int)TelnetOn);
                }
                if (IsWiProtocolSupported && WebState != _protocolStates.WebProtocolState)
                {
                    Device.SetAttributeData(MibAttributes.WebProtocol, (int)WebState);
                }
                // Strict HTTPS is written only while the web state is HTTPS-and-HTTP, the mode in
                // which the option is visible.
                if (IsStrictHttpsSupported && WebState == GlobalConsts.eWISupportState.UlcHttpsAndHTTP &&
                    StrictHttpsState != _protocolStates.StrictHttpsState)
                {
                    Device.SetAttributeData(MibAttributes.GeneralStrictHTTPS, (int)StrictHttpsState);
                }
                if (IsSnmpV3Supported && SecurityModel != _protocolStates.SecutityModel)
                {
                    Device.SetAttributeData(MibAttributes.SecurityModel, (int)SecurityModel);
                }
                if (IsSshSupported && SshProtocol != _protocolStates.SshProtocol)
                {
                    Device.SetAttributeData(MibAttributes.SshProtocol, (int)SshProtocol);
                }
                if (IsRemoteTrapGeneratingSupportedAndNotNull && IsRemoteTrapGenerationEnabled != ((IGlobalDataBts)_protocolStates).RemoteTrapMode)
                {
                    Device.SetAttributeData(MibAttributes.RemoteTrapGenerationMode,
                                            IsRemoteTrapGenerationEnabled ? TRAP_GENERATION_ENABLED : TRAP_GENERATION_DISABLED);
                }
                // Kerberos is sent as 1 and any other mode as 2.
                if (IsShe1ForShow && AuthenticationMode != _protocolStates.AuthenticationMode)
                {
                    Device.SetAttributeData(MibAttributes.OduAgnSNMPV3AuthenticationMode,
                          (GlobalConsts.AuthenticationMode.Kerberos == AuthenticationMode) ? 1 : 2);
                }
            }
        }

        // Requests for confirmations of the unsaved changes
        internal override void CreateWarningMessage()
        {
            // Only the IPv4 fields are compared for the address warning. BTS and direct CPE
            // devices get DEVICE_IP_WARNING, others DEVICE_IP_WARNING_CPE.
            if (!m_ipAddress.Equals(_ipParamsInfo.IPAddress) || !m_subnetMask.Equals(_ipParamsInfo.SubnetMask) ||
                !m_defaultGateway.Equals(_ipParamsInfo.DefaultGateway))
            {
                var alertId = m_device is IBts || m_device is ICpeDirect ?
                    GlobalConsts.eAlertIds.DEVICE_IP_WARNING : GlobalConsts.eAlertIds.DEVICE_IP_WARNING_CPE;

                ConfigurationViewModel.MultipleAlertsManager.AddAlert(alertId, GlobalConsts.eNodeNames.IP, GlobalConsts.eSeverities.Clear, "");
            }

            if (IsVlanSupported)
            {
                // Enabling VLAN gives VLAN_SYNC, disabling gives VLAN_DISABLED, and a new ID while
                // VLAN stays enabled gives VLAN_CHANGE. A change of priority alone raises no
                // alert.
                if (IsVlanEnabled != _vlanInfo.VlanId > 0)
                {
                    if (IsVlanEnabled)
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.VLAN_SYNC,
                                                                              GlobalConsts.eNodeNames.IP,
                                                                              GlobalConsts.eSeverities.Clear, "");
                    else
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.VLAN_DISABLED,
                                                                              GlobalConsts.eNodeNames.IP,
                                                                              GlobalConsts.eSeverities.Clear, "");
                }
                else if (_vlanId != _vlanInfo.VlanId && IsVlanEnabled)
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.VLAN_CHANGE,
                                                                          GlobalConsts.eNodeNames.IP,
                                                                          GlobalConsts.eSeverities.Clear, "");
            }

            {
                bool bModeChanged = false, bAuthValueChanged = false;

                // localy connected UNIT-LANMNGT User need to warn for SnmpMode change only if 
                // new mode is not associated with DEFAULT V1 or V2 user
                if (IsSnmpV3Supported
                    && m_device.IsLocal
                    && SecurityModel != _protocolStates.SecutityModel
                    && SecurityModel != GlobalConsts.SnmpMode.V1_V3_Combined
                )
                {
                    IsLogOffRequired = true;
                    bModeChanged = true;
                }

                // The authentication change needs a local connection too, and likewise sets
                // IsLogOffRequired.
                if (IsShe1Supported
                    && m_device.IsLocal
                    && AuthenticationMode != _protocolStates.AuthenticationMode
                    )
                {
                    IsLogOffRequired = true;
                    bAuthValueChanged = true;
                }

                // One alert covers both changes: the combined ID when both changed, otherwise the
                // one that changed; DEFAULT means no alert.
                GlobalConsts.eAlertIds alertId = GlobalConsts.eAlertIds.DEFAULT;
                if (bModeChanged && bAuthValueChanged)
                    alertId = GlobalConsts.eAlertIds.SNMP_MODE_AND_SHE1_AUTH_CHANGE;
                else if (bModeChanged)
                    alertId = GlobalConsts.eAlertIds.SNMP_MODE_CHANGE;
                else if (bAuthValueChanged)
                    alertId = GlobalConsts.eAlertIds.V3_AUTH_MODE_CHANGE;

                if (alertId != GlobalConsts.eAlertIds.DEFAULT)
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(alertId,
                                                                                  GlobalConsts.eNodeNames.IP,
                                                                                  GlobalConsts.eSeverities.Clear, "");
                }
            }
        }

        /// <summary>
        /// Inclusive range test with the bounds given by the caller, e.g. (-1, 1, 4094) returns
        /// false.
        /// </summary>
        private bool VlanValidation(int val, int min, int max)
        {
            return val >= min && val <= max;
        }

        #region IP setting validation

        /// <summary>
        /// Returns true when an error is found, stopping at the first one. Unless the stack is
        /// IPv6, it checks each IPv4 field's format, the combined parameter check and the ULC Wi-Fi
        /// subnet check. Unless the stack is IPv4, it checks both IPv6 addresses, the prefix range
        /// 2..127, and that the gateway shares the prefix with the address. The prefix check sets
        /// no message.
        /// </summary>
        private bool IpInputValidation(ref string errorMsg, ref int errCounter)
        {
            if (_ipStack != GlobalConsts.IpStack.IPV6)
            {
                if (!CValidateIPs.IpAddressesInputValidation(IpAddressView, ref errorMsg))
                    return true;

                if (!CValidateIPs.IpAddressesInputValidation(SubnetMaskView, ref errorMsg))
                    return true;

                if (!CValidateIPs.IpAddressesInputValidation(DefaultGatewayView, ref errorMsg))
                    return true;

                //SubnetMask wasn't validated that IP isn't COnfFiles.gwDefaultIP
                if (!CValidateIPs.IsIpParamsValid(IpAddressView, string.Empty, SubnetMaskView, DefaultGatewayView, true, ref errorMsg, ref errCounter, false))
                    return true;

                if (!ValidatationIpSubnet(out errorMsg))
                    return true;
            }

            if (_ipStack != GlobalConsts.IpStack.IPV4)
            {
                if (!Ipv6Validation(IPv6AddressView, out errorMsg))
                    return true;

                if (!Ipv6Validation(IPv6DefaultGatewayView, out errorMsg))
                    return true;

                if (IPv6SubnetPrefixView <= 1 || IPv6SubnetPrefixView >= 128)
                    return true;

                // Runs only after both addresses passed Ipv6Validation, since
                // ValidateIpv6DefaultGateway parses them with IPAddress.Parse, which throws on bad
                // text.
                if (!ValidateIpv6DefaultGateway(IPv6AddressView, IPv6DefaultGatewayView, IPv6SubnetPrefixView, out errorMsg))
                    return true;
            }

            return false;
        }

        protected bool Ipv6Validation(string value, out string errMessage)
        {
            errMessage = string.Empty;
            if (string.IsNullOrEmpty(value))
            {
                errMessage = "This field cannot be empty";
                return false;
            }

            IPAddress address;
            if (!IPAddress.TryParse(value, out address) ||
                address.AddressFamily != AddressFamily.InterNetworkV6)
            {
                errMessage = "Incorrect format";
                return false;
            }

            if (address.ToString().Equals("::"))
            {
                errMessage = "Address not valid";
                return false;
            }

            if (address.AddressFamily == AddressFamily.InterNetwork)
            {
                errMessage = "Incorrect format";
                return false;
            }
            // The test runs on the parsed address text, which the framework writes in lower-case
            // hex, so "FEC0::1" is caught as well.
            if (address.ToString().StartsWith("fec0"))
            {
                errMessage = "Incorrect format";
                return false;
            }
            return true;
        }

        /// <summary>
        /// Checks that IP address and Wi-Fi IP Address are not in the same subnet
        /// </summary>
        private bool ValidatationIpSubnet(out string errMessage)
        {
            errMessage = string.Empty;

            // The Wi-Fi subnet rule applies only to ULC products, and not to those that report
            // software capabilities without Wi-Fi support. It fails when IsTheSameSubnet reports
            // that the device address and SharedDataHelper.WifiIpAddress share a subnet under the
            // edited mask.
            if (!m_device.IsUlcProduct) return true;

            if (m_device.Support.SwCapabilitySupported && !m_device.Support.WifiSupported) return true;

            if (CValidateIPs.IsTheSameSubnet(IpAddressView, SharedDataHelper.WifiIpAddress, SubnetMaskView, out errMessage))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Checks that the gateway's first prefix bits equal the address's: whole bytes first, then
        /// a mask over the leading bits of the next byte. E.g. with prefix 60, bytes 0..6 (56 bits)
        /// are compared and 4 bits remain; mask = ~(0xff &gt;&gt; 4) = 0xf0, so only the high
        /// nibble of byte 7 is compared. Prefix 64 compares exactly 8 bytes and skips the mask.
        /// </summary>
        private bool ValidateIpv6DefaultGateway(string ipv6AddressView,
            string ipv6DefaultGatewayView, int ipv6SubnetPrefixView, out string errMessage)
        {
            errMessage = string.Empty;
            var ipAddressBytes = IPAddress.Parse(ipv6AddressView).GetAddressBytes();
            var gatewayBytes = IPAddress.Parse(ipv6DefaultGatewayView).GetAddressBytes();
            var i = 0;
            var bitCounter = ipv6SubnetPrefixView;

            // Callers keep the prefix below 128, so i stays within the 16 address bytes.
            while (bitCounter >= 8)
            {
                if (gatewayBytes[i] != ipAddressBytes[i])
                {
                    errMessage = GlobalConsts.WmuxInvalidGateWayAndIp;
                    return false;
                }

                i++;
                bitCounter -= 8;
            }

            if (bitCounter > 0)
            {
                var mask = (byte)~((0xff) >> bitCounter);

                if ((gatewayBytes[i] & mask) != (ipAddressBytes[i] & mask))
                {
                    errMessage = GlobalConsts.WmuxInvalidGateWayAndIp;
                    return false;
                }
            }

            return true;
        }
        #endregion

        #region Validation

        /// <summary>
        /// Returns the error text for the named property, or empty text when validation is off or
        /// the field is valid. Each IPv4 field first checks its own format; if another field is
        /// malformed it returns empty, so only that field is marked. The combined IsIpParamsValid
        /// result is kept only when errCounter names this field: 0 for the address, 1 for the mask,
        /// 2 for the gateway. Errors set m_isErrorOnPage, which ValidationEnabled reads.
        /// </summary>
        public override string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled) return string.Empty;

                int errCounter = -1;
                bool isError = false;
                string outMsg = string.Empty;

                switch (columnName)
                {
                    //Both SubnetMask and DefaultGateway are empty also
                    //due to Element's reaction
                    case "IpAddressView":
                        outMsg = string.Empty;
                        // In IPv6-only mode the IPv4 boxes never show errors; the IPv6 cases skip
                        // likewise in IPv4-only mode.
                        if (IpStack == GlobalConsts.IpStack.IPV6)
                            break;

                        if (!CValidateIPs.IpAddressesInputValidation(IpAddressView, ref outMsg))
                        {
                            m_isErrorOnPage = true;
                            return outMsg;
                        }
                        if (!CValidateIPs.IpAddressesInputValidation(SubnetMaskView, ref outMsg) ||
                            !CValidateIPs.IpAddressesInputValidation(DefaultGatewayView, ref outMsg))
                            return string.Empty;

                        // The Wi-Fi subnet conflict is shown only on the address box.
                        if (!ValidatationIpSubnet(out outMsg))
                        {
                            m_isErrorOnPage = true;
                            return outMsg;
                        }

                        //SubnetMask wasn't validated that IP isn't DefaultIP
                        isError = CValidateIPs.IsIpParamsValid(IpAddressView, string.Empty, SubnetMaskView, DefaultGatewayView, true, ref outMsg, ref errCounter, false);
                        //Only The IP is in error state
                        if (errCounter == 0)
                        {
                            m_isErrorOnPage = true;
                        }
                        else
                        {
                            outMsg = string.Empty;
                        }
                        break;
                    //IP and DefaultGateway gw are empty and Subnet is empty also
                    //due to Element's reaction
                    case "SubnetMaskView":
                        outMsg = string.Empty;
                        if (IpStack == GlobalConsts.IpStack.IPV6)
                            break;

                        if (!CValidateIPs.IpAddressesInputValidation(SubnetMaskView, ref outMsg))
                        {
                            m_isErrorOnPage = true;
                            return outMsg;
                        }
                        if (!CValidateIPs.IpAddressesInputValidation(IpAddressView, ref outMsg) ||
                            !CValidateIPs.IpAddressesInputValidation(DefaultGatewayView, ref outMsg))
                            return string.Empty;

                        isError = CValidateIPs.IsIpParamsValid(IpAddressView, string.Empty, SubnetMaskView, DefaultGatewayView, true, ref outMsg, ref errCounter, false);
                        //Only The Subnet is Error State
                        if (errCounter == 1)
                        {
                            m_isErrorOnPage = true;
                        }
                        else
                        {
                            outMsg = string.Empty;
                        }
                        break;
                    case "DefaultGatewayView":
                        outMsg = string.Empty;
                        if (IpStack == GlobalConsts.IpStack.IPV6)
                            break;

                        if (!CValidateIPs.IpAddressesInputValidation(DefaultGatewayView, ref outMsg))
                        {
                            m_isErrorOnPage = true;
                            return outMsg;
                        }
                        if (!CValidateIPs.IpAddressesInputValidation(IpAddressView, ref outMsg) ||
                            !CValidateIPs.IpAddressesInputValidation(SubnetMaskView, ref outMsg))
                            return string.Empty;

                        isError = CValidateIPs.IsIpParamsValid(IpAddressView, string.Empty, SubnetMaskView, DefaultGatewayView,
                                                                     true, ref outMsg, ref errCounter, false);

                        // Only The DefaultGateway is Error State
                        if (errCounter == 2)
                        {
                            m_isErrorOnPage = true;
                        }
                        else
                        {
                            outMsg = string.Empty;
                        }
                        break;

                    case "IPv6AddressView":
                        outMsg = string.Empty;
                        if (IpStack == GlobalConsts.IpStack.IPV4 ||
                            Ipv6Validation(IPv6AddressView, out outMsg))
                            break;

                        m_isErrorOnPage = true;
                        return outMsg;

                    case "IPv6SubnetPrefixView":
                        // Accepted prefixes are 2..127, the same range IpInputValidation uses.
                        if (IpStack == GlobalConsts.IpStack.IPV4 ||
                            (IPv6SubnetPrefixView > 1 && IPv6SubnetPrefixView < 128))
                            break;

                        m_isErrorOnPage = true;
                        return "Invalid subnet prefix";

                    case "IPv6DefaultGatewayView":
                        outMsg = string.Empty;
                        if (IpStack == GlobalConsts.IpStack.IPV4)
                            break;

                        if (!Ipv6Validation(IPv6DefaultGatewayView, out outMsg))
                        {
                            m_isErrorOnPage = true;
                            return outMsg;
                        }
                        // If the address or prefix is invalid, the gateway box stays clear while
                        // those fields show their own errors; the prefix comparison needs both to
                        // be valid.
                        if (!Ipv6Validation(IPv6AddressView, out outMsg) ||
                            IPv6SubnetPrefixView <= 1 || IPv6SubnetPrefixView >= 128)
                            return string.Empty;

                        if (ValidateIpv6DefaultGateway(IPv6AddressView, IPv6DefaultGatewayView, IPv6SubnetPrefixView, out outMsg))
                            break;

                        m_isErrorOnPage = true;
                        return outMsg;

                    case "VlanId":
                        // VLAN errors produce text only while VLAN is enabled and, unlike the IP
                        // cases, do not set m_isErrorOnPage; IsErrorOnPage checks the VLAN ranges
                        // itself.
                        if (!VlanValidation(_vlanId, 1, MAX_VLAN_ID_VAL) && IsVlanEnabled)
                            outMsg = VlanIdRangeProblemMessage;
                        break;
                    case "VlanPriorityId":
                        if (!VlanValidation(_vlanPriorityId, 0, 7) && IsVlanEnabled)
                            outMsg = VlanPriorityRangeProblemMessage;
                        break;
                }

                // Writes the combined check's result to the trace output; cases that skip that
                // check report false.
                Trace.WriteLine("Error Status: " + isError);
                return outMsg;
            }
        }

        #endregion
    }
}
