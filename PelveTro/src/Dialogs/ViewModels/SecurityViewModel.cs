/*
 * Holds a device's security settings for one settings page: AES-256, security mode, the 802.1X
 * authenticator with its re-authentication period, accounting mode and NAS identifier, and
 * commands that open the link password and community dialogs. The InitialValues setter stores the
 * Security page model as a baseline snapshot. It copies that snapshot into the bindable properties
 * through InitPageFields and, when an Authorization entry is present and 802.1X is supported,
 * through InitAthenticator8021xFields, which also loads the RADIUS server lists. IsPageDirty
 * compares the bindable values with the snapshot, and SetDirtyAttributes writes only the changed
 * attributes, requests a save to RAM and, after a successful response, calls UpdateInitialValues
 * so the snapshot matches what was saved. The secure-mode flag, the 802.1X state and the NAS
 * identifier are shared with other pages through SharedDataHelper. A separate SNMPv3 login gate is
 * recomputed on construction and on each activation.
 */
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo;
using WmuxDALCommon;
using System.Linq.Expressions;
using static WmuxCommonCS.BLConsts;
using System.Windows.Input;
using WmuxDALIntefaces.Interfaces;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.Data;
using LogoFX.Async;
using PelveTro.Dialogs.Views;
using BraveRo.Helpers;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Represents the security modes within the device configuration.
    /// </summary>
    class SecurityViewModel : PageViewModel
    {
        /// <summary>
        /// Backing for IsAes256Enabled. It is loaded from the snapshot only when the device is an
        /// IBts with AES-256 feature support.
        /// </summary>
        private bool _aes256Enabled;        
        private bool _isOnlySnmp3;
        private bool _isLoginSecurityModeVisible;
        /// <summary>
        /// Set to true only by SecurityModeLogic after a matching user name and password. Once it
        /// is true, InitializeCurrentMode keeps the login panel hidden on later activations.
        /// </summary>
        private bool _isUserNameAndPasswordCorrect;
        private string _secutiyModeNote;
        private string _errorMessage;
        private string _moveSnmpModeMessage;
        private bool _isErrorMessage;

        /// <summary>
        /// Baseline snapshot of the values last loaded from or saved to the device. IsPageDirty,
        /// CreateWarningMessage, IsErrorOnPage, SetDirtyAttributes and the NasIdentifier getter all
        /// read it. It stays null until InitialValues receives a Security entry.
        /// </summary>
        private ISecurityBts _mInitialValues;
        /// <summary>
        /// RADIUS snapshot taken from the Radius entry when it exists. When it is null,
        /// InitAthenticator8021xFields leaves both server lists as they are.
        /// </summary>
        private IRadiusBase _mRradiusInitialValues;

        /// <summary>
        /// Authentication server list, created with the MAIN type. Its error flag is cleared
        /// whenever IsAuthenticator8021x is set, and it is validated in IsErrorOnPage.
        /// </summary>
        public RadiusServersPresenterViewModel RadiusServersComponent { get; private set; }
        /// <summary>
        /// Accounting server list, created with the ACCOUNTING type. It is validated or cleared by
        /// the AccountingMode8021x setter.
        /// </summary>
        public RadiusServersPresenterViewModel RadiusAccountServersComponent { get; private set; }

        /// <summary>
        /// Backing for SecurityMode. The setter writes it even when the new value equals the old
        /// one.
        /// </summary>
        private SecurityMode _securityMode;

        /// <summary>
        /// Backing for Athenticator8021x. That property raises no change notification, so the view
        /// learns of changes through IsAuthenticator8021x.
        /// </summary>
        private Authenticator8021X _athenticator8021X;
        /// <summary>
        /// Re-authentication period. SetDirtyAttributes sends it to the device exactly as held,
        /// with no range check in this class.
        /// </summary>
        private int _servicedotXReAuthenticatePeriod;

        /// <summary>
        /// Display strings for the three security levels, in the order Standard, High, Very High.
        /// </summary>
        private readonly IList<string> _secureModeList;

        private bool _AccountingMode8021x;


        /// <summary>
        /// True when 802.1X is Off while filtering is configured on some CPE in the sector. It is
        /// computed in InitPageFields. It blocks IsAthenticator8021xAllowed unless 802.1X is
        /// already on.
        /// </summary>
        private bool _conflict8021XAndFilteringConfiguration;
        /// <summary>
        /// True when 802.1X is Out_Band while filtering is configured on some CPE in the sector. It
        /// is computed in InitPageFields.
        /// </summary>
        private bool _invalid8021XAndFilteringConfiguration;

        /// <summary>
        /// Initializes a new instance of the <see cref="SecurityViewModel"/> class.
        /// </summary>
        /// <param name="device">The device.</param>
        public SecurityViewModel(IDevice device)
            : base(device)
        {
            Name = "Security";

            _secureModeList = new List<string>
                {
                    GlobalResource.SecureModeStandard,
                    GlobalResource.SecureModeHigh,
                    GlobalResource.SecureModeVeryHigh,
                };

            // Bindable choices for the NAS identifier convention, exposed through
            // NasIdentifierList.
            _nasIdentifierList = new List<string>
                {
                    GlobalResource.NasIdentifierDeviceName,
                    GlobalResource.NasIdentifierDeviceLocation
                };

            InitializeCurrentMode();

            RadiusServersComponent = new RadiusServersPresenterViewModel(device, RadiusServerType.MAIN);
            RadiusAccountServersComponent = new RadiusServersPresenterViewModel(device, RadiusServerType.ACCOUNTING);
            // Only the Admin user type may see the login panel. InitializeCurrentMode reads this
            // flag.
            IsCurrentUserAdmin = (m_settings.UserType == GlobalConsts.eUserType.Admin);
        }

        /// <summary>
        /// Changes the link password
        /// </summary>
        public ICommand ChangeLinkPasswordCommand
        {
            get
            {
                // Has no enable condition, and each read of the property builds a new command. The
                // window manager is resolved from IoC and opens the dialog modally for the current
                // device.
                return ActionCommand<object>.When(p => true).Do(a =>
                {
                    var wm = IoC.Get<IWindowManager>();
                    wm.ShowDialog(new ChangeLinkPasswordViewModel(m_device), null);
                });
            }
        }

        /// <summary>
        /// Changes the community
        /// </summary>
        public ICommand ChangeCommunityCommand
        {
            get
            {
                // Same pattern as ChangeLinkPasswordCommand, but it opens the community dialog.
                return ActionCommand<object>.When(p => true).Do(a =>
                {
                    var wm = IoC.Get<IWindowManager>();
                    wm.ShowDialog(new CommunityViewModel(m_device), null);
                });
            }
        }

        /// <summary>
        /// Encrypts the community
        /// </summary>
        public ICommand EncriptionCommunityCommand
        {
            get
            {
                // Same pattern, but it opens the community encryption dialog.
                return ActionCommand<object>.When(p => true).Do(a =>
                {
                    var wm = IoC.Get<IWindowManager>();
                    wm.ShowDialog(new EncryptCommunityViewModel(m_device), null);
                });
            }
        }

        /// <summary>
        /// Check the username and the password for the snmp3  
        /// </summary>
        public ICommand CheckSnmpDetails
        {
            get
            {
                // Runs the credential check with no enable condition.
                return ActionCommand.Do(SecurityModeLogic);
            }
        }

        /// <summary>
        /// Fires this page's Activation event
        /// *** Note: Valid ONLY in ScreenConductor which implements IActivate
        /// </summary>
        public override void OnActivate()
        {
            //-->this is called on every time we switch tabs <--//
            base.OnActivate();
            // Recomputed on every tab switch because the SNMP working mode, the device security
            // model and the credential result can change between visits.
            InitializeCurrentMode();
        }

        /// <summary>
        /// Sets IsOnlySnmp3, MoveSnmpModeMessage and IsLoginSecurityModeVisible. SNMPv3-only
        /// requires SNMPv3 support plus both the app's SNMP working mode and the device security
        /// model equal to v3_LocalDeliverAndWireless. The login panel additionally requires
        /// unverified credentials and an admin user. For example, an admin on a v3 device sees the
        /// panel until SecurityModeLogic succeeds, after which the next call hides it.
        /// </summary>
        private void InitializeCurrentMode()
        {
            // A remote CPE gets the same tests as other devices, but its message also asks for
            // SNMPv3 on its HBS unit.
            if (m_device is ICpeRemote)
            {
                //CPE must be in Snmp V3-only mode in order to switch between snmp security modes. 

                if (m_device.Support.SnmpV3Supported && GlobalConsts.SnmpMode.v3_LocalDeliverAndWireless == m_settings.SnmpWorkingMode
                    && GlobalConsts.SnmpMode.v3_LocalDeliverAndWireless == m_device.GlobalData.SecutityModel)
                {
                    IsOnlySnmp3 = true;
                    MoveSnmpModeMessage = "";
                }
                else
                {
                    IsOnlySnmp3 = false;
                    MoveSnmpModeMessage = "To use this feature, SNMPv3 mode must be activated \non this unit in addition to its HBS unit";
                }

                if (m_device.Support.SnmpV3Supported && GlobalConsts.SnmpMode.v3_LocalDeliverAndWireless == m_settings.SnmpWorkingMode
                    && GlobalConsts.SnmpMode.v3_LocalDeliverAndWireless == m_device.GlobalData.SecutityModel
                    && !IsUserNameAndPasswordCorrect && IsCurrentUserAdmin)
                {
                    IsLoginSecurityModeVisible = true;
                }
                else
                {
                    IsLoginSecurityModeVisible = false;
                }

            }
            else
            {
                // Non-remote devices use the same condition with a shorter message.
                if (m_device.Support.SnmpV3Supported && GlobalConsts.SnmpMode.v3_LocalDeliverAndWireless == m_settings.SnmpWorkingMode
                   && GlobalConsts.SnmpMode.v3_LocalDeliverAndWireless == m_device.GlobalData.SecutityModel)
                {
                    IsOnlySnmp3 = true;
                    MoveSnmpModeMessage = "";
                }
                else
                {
                    IsOnlySnmp3 = false;
                    MoveSnmpModeMessage = "To use this feature, SNMPv3 mode must be activated.";
                }

                //In case we are on Hub & CPE children of the wireless HUB    
                if (m_device.Support.SnmpV3Supported && GlobalConsts.SnmpMode.v3_LocalDeliverAndWireless == m_settings.SnmpWorkingMode
                    && !IsUserNameAndPasswordCorrect && IsCurrentUserAdmin
                    && m_device.GlobalData.SecutityModel == GlobalConsts.SnmpMode.v3_LocalDeliverAndWireless)
                {
                    IsLoginSecurityModeVisible = true;
                }
                else
                {
                    IsLoginSecurityModeVisible = false;
                }

            }


        }

        /// <summary>
        /// Applies only to an IBtsSector with 802.1X support. Any change of authenticator mode
        /// flags a resync, while a change of period or accounting flags one only under Out_Band.
        /// For example, changing the period from 3600 to 1800 while Off flags nothing, but under
        /// Out_Band it sets IsResyncRequired. The flag is never cleared here.
        /// </summary>
        internal override void CreateWarningMessage()
        {
            var btsSec = m_device as IBtsSector;
            if (btsSec != null && btsSec.Support.Athenticator8021XSupported)
            {
                if (_mInitialValues.Authenticator8021X != Athenticator8021x)
                {
                    IsResyncRequired = true;
                }

                if (_mInitialValues.ServicedotXReAuthenticatePeriod != ServicedotXReAuthenticatePeriod && Authenticator8021X.Out_Band == Athenticator8021x)
                {
                    IsResyncRequired = true;
                }

                if (_mInitialValues.AccountingMode8021x != AccountingMode8021x && Authenticator8021X.Out_Band == Athenticator8021x)
                {
                    IsResyncRequired = true;
                }
            }
        }

 
        /// <summary>
        /// Check the username and the password for the snmp3  
        /// </summary>
        private void SecurityModeLogic()
        {
            // Compares the credentials stored in the app settings with the values entered on this
            // page, using exact string equality. The user name is checked first, so when both are
            // wrong only the user-name error is shown. A failure leaves
            // IsUserNameAndPasswordCorrect unchanged.
            var userName = m_settings.SnmpUserName;
            var password = m_settings.SnmpPassword;

            if (userName == Snmp3UserName)
            {
                if (password == Snmp3Password)
                {
                    //Display user password front
                    IsUserNameAndPasswordCorrect = true;
                    //Hide the delivery credentials.
                    IsLoginSecurityModeVisible = false;
                    ErrorMessage = "";
                    IsErrorMessage = false;
                }
                else
                {
                    ErrorMessage = "Password is not Valid";
                    IsErrorMessage = true;
                }
            }
            else
            {
                ErrorMessage = "User name is not Valid";
                IsErrorMessage = true;
            }
        }

        /// <summary>
        /// Gets a value indicating whether is link password visible.
        /// </summary>
        /// <value><c>true</c> if is link password visible; otherwise, <c>false</c>.</value>
        public bool IsLinkPasswordVisibile
        {
            // Visible for any IBts or ICpeDirect device. A remote CPE qualifies only while its
            // link state is operational.
            get { return (m_device is IBts) || (m_device is ICpeDirect) || (m_device is ICpeRemote && (m_device as ICpeRemote).LinkState == eCpeStates.operational); }
        }

        /// <summary>
        /// Gets a value indicating whether is link password enabled.
        /// </summary>
        /// <value><c>true</c> if is link password enabled; otherwise, <c>false</c>.</value>
        public bool IsLinkPasswordEnabled
        {
            // Enabled for any IBts or remote CPE. A direct CPE qualifies only in the
            // pendingNetworkID or operational state. StateChanged re-raises this property after
            // transitions.
            get { return (m_device is IBts) || (m_device is ICpeRemote) || (m_device is ICpeDirect && ((m_device as ICpeDirect).LinkState == eCpeStates.pendingNetworkID || (m_device as ICpeDirect).LinkState == eCpeStates.operational)); }
        }

        /// <summary>
        /// Gets a value indicating whether is BTS aes256 visible.
        /// </summary>
        /// <value><c>true</c> if is BTS aes256 visible; otherwise, <c>false</c>.</value>
        public bool IsBtsAes256Visible
        {
            // Needs three things at once: the device is an IBts, it has feature support, and its
            // security object reports AES-256 support.
            get { return (m_device is IBts && (m_device as IBts).Support.Aes256FeatureSupported && ((ISecurityBts)m_device.Security).Aes256Supported); }
        }

        /// <summary>
        /// Gets a value indicating whether is cpe aes256 visible.
        /// </summary>
        /// <value><c>true</c> if is cpe aes256 visible; otherwise, <c>false</c>.</value>
        public bool IsCpeAes256Visible
        {
            // Shown only for a remote CPE whose support flags include the AES-256 feature.
            get { return (m_device is ICpeRemote && m_device.Support.Aes256FeatureSupported); }
        }

        /// <summary>
        /// Gets or sets a value indicating whether is aes256 enabled.
        /// </summary>
        /// <value><c>true</c> if is aes256 enabled; otherwise, <c>false</c>.</value>
        public bool IsAes256Enabled
        {
            get
            {
                return _aes256Enabled;
            }
            set
            {
                _aes256Enabled = value;
                NotifyOfPropertyChange(() => IsAes256Enabled);
            }
        }

        /// <summary>
        /// Gets a value indicating whether security mode supported.
        /// </summary>
        /// <value><c>true</c> if security mode supported; otherwise, <c>false</c>.</value>
        public bool SecurityModeSupported
        {
            get
            {
                // When software capability reporting is supported, the device's flag decides.
                // Otherwise products with IsUlcProduct set are excluded, and all others fall back
                // to the same flag.
                if (m_device.Support.SwCapabilitySupported)
                {
                    return m_device.Support.SecurityModeSupported;
                }

                if (m_device.IsUlcProduct)
                {
                    return false;
                }

                return m_device.Support.SecurityModeSupported;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the 802.1X authenticator is supported.
        /// </summary>
        /// <value><c>true</c> if the 802.1X authenticator is supported; otherwise, <c>false</c>.</value>
        public bool Authenticator8021XSupported
        {
            get
            {
                // Only sectors qualify, and the result also requires IsAthenticator8021xEnabled.
                // That getter is false while the mode is In_Band, so an In_Band sector reports no
                // support. Its 802.1X values are then skipped by IsPageDirty and InitPageFields.
                var btsSector = m_device as IBtsSector;
                if (btsSector == null)
                {
                    return false;
                }
                
                return m_device.Support.Athenticator8021XSupported && IsAthenticator8021xEnabled;
            }
        }

        /// <summary>
        /// Gets or sets the security mode.
        /// </summary>
        /// <value>The security mode.</value>
        public SecurityMode SecurityMode
        {
            get { return _securityMode; }
            set
            {
                // The note is rebuilt only when the mode actually changes. A value other than the
                // three listed leaves the previous note in place.
                if (value != _securityMode)
                {
                    if (value == SecurityMode.Standard)
                    {
                        SecutiyModeNote = "";
                    }
                    else if (SecurityMode.High == value)
                    {
                        // The general message, chosen by IsUlcProduct, is appended after a blank
                        // line to the level-specific text.
                        var general = m_device.IsUlcProduct ? GlobalResource.SecureModeGlobalMessageUlc : GlobalResource.SecureModeGlobalMessage;

                        SecutiyModeNote = GlobalResource.SecureModeHighMessage + "\n\n" + general;
                    }
                    else if (SecurityMode.Very_High == value)
                    {
                        var general = m_device.IsUlcProduct ? GlobalResource.SecureModeGlobalMessageUlc : GlobalResource.SecureModeGlobalMessage;

                        SecutiyModeNote = GlobalResource.SecureModeVeryHighMessage + "\n\n" + general;
                    }    
                }

                _securityMode = value;

                // The shared secure flag is written on every assignment, including unchanged
                // values. It is true for High and Very_High.
                SharedDataHelper.IsSecureMode = (SecurityMode.High == value || SecurityMode.Very_High == value);

                NotifyOfPropertyChange(() => SecurityMode);
            }
        }

        /// <summary>
        /// Plain storage with no notification. Dirty checks, warnings and writes compare it against
        /// the snapshot.
        /// </summary>
        public Authenticator8021X Athenticator8021x
        {
            get { return _athenticator8021X; }
            set { _athenticator8021X = value; }
        }

        /// <summary>
        /// Plain storage with no notification, loaded from the snapshot in
        /// InitAthenticator8021xFields.
        /// </summary>
        public int ServicedotXReAuthenticatePeriod
        {
            get { return _servicedotXReAuthenticatePeriod; }
            set { _servicedotXReAuthenticatePeriod = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether is athenticator8021X.
        /// </summary>
        /// <value><c>true</c> if is athenticator8021X; otherwise, <c>false</c>.</value>
        public bool IsAuthenticator8021x
        {
            get
            {
                // Only Out_Band yields true; Off and any other value, such as In_Band, yield
                // false. Every read also pushes the result into
                // SharedDataHelper.IsAuthenticator8021X.
                bool isVisible = false;

                switch (Athenticator8021x)
                {
                    case Authenticator8021X.Off:
                        isVisible = false;
                        break;
                    case Authenticator8021X.Out_Band:
                        isVisible = true;
                        break;
                }

                SharedDataHelper.IsAuthenticator8021X = isVisible;

                return isVisible;
            }
            set
            {
                // True selects Out_Band. False selects Off and turns accounting off, which in turn
                // clears the accounting server error flag. Either way the authentication server
                // error flag is cleared and the NAS warning is re-evaluated.
                if (value)
                {
                    Athenticator8021x = Authenticator8021X.Out_Band;
                }
                else
                {
                    Athenticator8021x = Authenticator8021X.Off;
                    AccountingMode8021x = false;
                }

                SharedDataHelper.IsAuthenticator8021X = value;

                RadiusServersComponent.IsErrorOnServerConfig = false;

                NotifyOfPropertyChange(() => IsAuthenticator8021x);
                NotifyOfPropertyChange(() => IsNasIdentifierChangeWarningNeeded);
            }
        }

        public bool IsNasIdentifierChangeWarningNeeded
        {
            get
            {
                // The warning needs four things: 802.1X on, an IBts device, NAS identifier
                // support, and either authorization selected or RADIUS authentication active
                // according to the shared flags. The setter ignores its value and only re-raises
                // the notification.
                return IsAuthenticator8021x && 
                    m_device is IBts && 
                    ((ISupportBts)m_device.Support).NasIdetifierSupported &&
                    (SharedDataHelper.IsAuthorizaionSelected 
                    || SharedDataHelper.IsRadiusAuthenticationActive);
            }
            set
            {
                NotifyOfPropertyChange(() => IsNasIdentifierChangeWarningNeeded);
            }
        }

        public bool IsAthenticator8021xAllowed
        {
            get
            {
                // Because && binds tighter than ||, this reads as enabled AND (no RADIUS conflict
                // AND no filtering conflict, OR 802.1X already on). For example, with a filtering
                // conflict and mode Off the result is false, while under Out_Band it is true.
                return IsAthenticator8021xEnabled && (!ConflictRadiusAnd8021XConfiguration && !Conflict8021XAndFilteringConfiguration || IsAuthenticator8021x);
            }
        }

        public bool IsAthenticator8021xEnabled
        {
            get
            {
                // In Band is not supported on BTSsector and should always be disabled.
                if (Authenticator8021X.In_Band == Athenticator8021x && m_device as IBtsSector != null)
                    return false;

                return true;
            }
            // The assigned value is ignored. The setter only re-raises
            // Authenticator8021XSupported, whose getter depends on this one.
            set
            {
                NotifyOfPropertyChange(() => Authenticator8021XSupported);
            }
        }

        public bool ConflictRadiusAnd8021XConfiguration
        {
            // Both flags come from SharedDataHelper, so this reflects choices made on other pages.
            get { return SharedDataHelper.IsAuthorizaionSelected && SharedDataHelper.IsServiceCategoryFilteringConfigured; }
        }

        public bool Conflict8021XAndFilteringConfiguration
        {
            get
            {
                return _conflict8021XAndFilteringConfiguration;
            }
            set
            {
                _conflict8021XAndFilteringConfiguration = value;
                NotifyOfPropertyChange(() => Conflict8021XAndFilteringConfiguration);
            }
        }

        public bool Invalid8021XAndFilteringConfiguration
        {
            get
            {
                return _invalid8021XAndFilteringConfiguration;
            }
            set
            {
                _invalid8021XAndFilteringConfiguration = value;
                NotifyOfPropertyChange(() => Invalid8021XAndFilteringConfiguration);
            }
        }
        public bool VisibilityAuthenticator8021x
        {
            get
            {
                // Shown for sectors only.
                if (m_device as IBtsSector != null)
                {
                    return true;
                }
                return false;
            }
        }

        public bool VisibilityAccounting8021x
        {
            get
            {
                // Shown only for sectors that also support enhanced security authorization.
                if (m_device as IBtsSector != null && m_device.Support.EnhancedSecurityAuthorizationSupported)
                {
                    return true;
                }
                return false;
            }
        }

        public bool IsVoipAthenticator8021xEnabled
        {
            get
            {
                // Constant false regardless of device or mode.
                return false;
            }
        }

        #region Private Members
        /// <summary>
        /// Unknown marks "not loaded yet". Both the NasIdentifier getter and
        /// InitAthenticator8021xFields treat an Unknown shared value as absent.
        /// </summary>
        NasIdentifierConvention _nasIdentifier = NasIdentifierConvention.Unknown;
        readonly IList<string> _nasIdentifierList;
        #endregion
        
        #region Public Properties
        /// <summary>
        /// Gets or sets an enum NasIdentifierConvention, which is the value of NAS_Identifier element in Access-Request and Accounting packets
        /// </summary>
        public NasIdentifierConvention NasIdentifier
        {
            get 
            {
                // A known shared value wins over the local one. Adopting it also overwrites the
                // snapshot, so a value chosen elsewhere does not make this page dirty. For
                // example, if the shared value is DeviceLocation and the local one is DeviceName,
                // both local and snapshot become DeviceLocation before it is returned.
                if (SharedDataHelper.NasIdentifier != NasIdentifierConvention.Unknown)
                {
                    if (_nasIdentifier != SharedDataHelper.NasIdentifier)
                    {
                        _nasIdentifier = SharedDataHelper.NasIdentifier;
                        _mInitialValues.NasIdentifier = SharedDataHelper.NasIdentifier;
                    }    
                }

                return _nasIdentifier; 
            }
            set 
            { 
                _nasIdentifier = value;
                // Publishing to the shared helper lets other pages, and later reads of this
                // getter, see the user's choice.
                SharedDataHelper.NasIdentifier = _nasIdentifier;
                NotifyOfPropertyChange(() => NasIdentifier);
            }
        }

        /// <summary>
        /// Hub: Display the correct values for login and security 
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                return _errorMessage;
            }
            set
            {
                _errorMessage = value;
                NotifyOfPropertyChange(() => ErrorMessage);
            }
        }

        /// <summary>
        /// Hub: Display the correct values for login and security 
        /// </summary>
        public bool IsErrorMessage
        {
            get
            {
                return _isErrorMessage;
            }
            set
            {
                _isErrorMessage = value;
                NotifyOfPropertyChange(() => IsErrorMessage);
            }
        }
        
        /// <summary>
        /// Hub: In case the SNMP mode is not 3,  we must alert!
        /// </summary>
        public string MoveSnmpModeMessage
        {
            get
            {
                return _moveSnmpModeMessage;
            }
            set
            {
                _moveSnmpModeMessage = value;
                NotifyOfPropertyChange(() => MoveSnmpModeMessage);
            }
        }

        /// <summary>
        /// Gets or sets the secuity mode note.
        /// </summary>
        /// <value>The secuity mode note.</value>
        public string SecutiyModeNote
        {
            get
            {
                return _secutiyModeNote;
            }
            set
            {
                _secutiyModeNote = value;
                NotifyOfPropertyChange(() => SecutiyModeNote);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether is only SNMP3 mode.
        /// </summary>
        /// <value>
        /// <c>true</c> if is only SNMP3 mode; otherwise, <c>false</c>.
        /// </value>
        public bool IsOnlySnmp3
        {
            get
            {
                return _isOnlySnmp3;
            }
            set
            {
                _isOnlySnmp3 = value;
                NotifyOfPropertyChange(() => IsOnlySnmp3);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether is login SecurityMode display.
        /// </summary>
        /// <value><c>true</c> if is login SecurityMode Visible; otherwise, <c>false</c>.</value>
        public bool IsLoginSecurityModeVisible
        {
            get
            {
                return _isLoginSecurityModeVisible;
            }
            set
            {
                _isLoginSecurityModeVisible = value;
                NotifyOfPropertyChange(() => IsLoginSecurityModeVisible);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether is user name and password correct.
        /// </summary>
        /// <value>
        /// <c>true</c> if is user name and password correct; otherwise, <c>false</c>.
        /// </value>
        public bool IsUserNameAndPasswordCorrect
        {
            get
            {
                return _isUserNameAndPasswordCorrect;
            }
            set
            {
                _isUserNameAndPasswordCorrect = value;
                NotifyOfPropertyChange(() => IsUserNameAndPasswordCorrect);
            }
        }

        /// <summary>
        /// Gets or sets the Snmp 3 Username.
        /// </summary>
        /// <value>
        /// The Username.
        /// </value>
        public string Snmp3UserName { get; set; }

        /// <summary>
        /// Gets or sets the Snmp 3 password.
        /// </summary>
        /// <value>
        /// The Password.
        /// </value>
        public string Snmp3Password { get; set; }
        #endregion

        #region Public Collections
        /// <summary>
        /// Gets the items source.
        /// </summary>
        /// <value>The items source.</value>
        public IList<string> SecureModeList
        {
            get
            {
                return _secureModeList;
            }
        }
        #endregion

        internal override void StateChanged(object sender, TransitionCompletedEventArgs e)
        {
            // Link state transitions can change the computed IsLinkPasswordEnabled, so it is
            // re-raised here.
            NotifyOfPropertyChange(() => IsLinkPasswordEnabled);
        }

        /// <summary>
        /// If not admin, user can't see the 'Login Security Mode' button
        /// </summary>
        public bool IsCurrentUserAdmin
        {
            get
            {
                return _isCurrentUserAdmin;
            }
            set
            {
                _isCurrentUserAdmin = value;
                NotifyOfPropertyChange(() => IsCurrentUserAdmin);
            }
        }

        public bool IsNasConventionIdentifierVisible
        {
            // Shown only for an IBts whose support object reports NAS identifier support.
            get { return m_device is IBts && ((ISupportBts)m_device.Support).NasIdetifierSupported; }
        }

        public bool IsCommunitEncryptionAvailable
        {
            get
            {
                // True only for an IBts whose support object reports community file support.
                if (m_device is IBts && ((ISupportBts)m_device.Support).CommunityFileSupported)
                    return true;
                else
                    return false;
            }
        }

        public int MaxNumericUpDown
        {
            // Fixed upper bound exposed for a numeric input. The lower bound below is 0.
            get { return 65535; }
        }

        public int MinNumericUpDown
        {
            get { return 0; }
        }

        #region Public Dirty Pattern Members
        internal override bool IsPageDirty
        {
            get
            {
                // Dirty when any group differs from the snapshot. These are AES-256 (IBts with the
                // feature), security mode (when supported), or, with 802.1X supported, the
                // authenticator, period, accounting or NAS identifier. Reading NasIdentifier may
                // first sync the snapshot with the shared value. For example, a sector in Off mode
                // with only the period changed from 3600 to 1800 is dirty.
                if ((m_device is IBts && (m_device as IBts).Support.Aes256FeatureSupported && _mInitialValues.Aes256Enabled != IsAes256Enabled) ||
                    (SecurityModeSupported && _mInitialValues.SecurityMode != SecurityMode) ||
                    (Authenticator8021XSupported && (Athenticator8021x != _mInitialValues.Authenticator8021X ||
                        ServicedotXReAuthenticatePeriod != _mInitialValues.ServicedotXReAuthenticatePeriod
                    || AccountingMode8021x != _mInitialValues.AccountingMode8021x
                    || NasIdentifier != _mInitialValues.NasIdentifier)))
                {
                    return true;
                }

                return false;
            }

        }
        /// <summary>
        /// Returns whether the AccountingMode is enabled
        /// Default:true is currently enabled
        /// </summary>
        public bool AccountingMode8021x
        {
            get
            {
                return _AccountingMode8021x;
            }
            set
            {
                // Enabling accounting re-validates the accounting servers. Disabling it clears
                // their error flag, so a switched-off section cannot keep the page in error.
                _AccountingMode8021x = value;

                NotifyOfPropertyChange(() => AccountingMode8021x);

                if (_AccountingMode8021x)
                {
                    RadiusAccountServersComponent.IsConfigError();
                }
                else
                {
                    RadiusAccountServersComponent.IsErrorOnServerConfig = false;
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether is accounting supported.
        /// </summary>
        public bool IsAccountingSupported
        {
            get
            {
                // True only for an IBts whose support object reports RADIUS accounting support.
                return m_device is IBts && ((ISupportBts)m_device.Support).RadiusAccountingSupported;
            }
        }

        internal override bool IsErrorOnPage
        {
            get
            {
                bool isAuthenticationConfigError = false;

                // Servers are validated only when 802.1X is on and its mode differs from the
                // snapshot. For example, moving from Off to Out_Band with valid authentication
                // servers but accounting on and an invalid accounting server returns true.
                if (IsAuthenticator8021x && Athenticator8021x != _mInitialValues.Authenticator8021X)
                {
                    isAuthenticationConfigError = RadiusServersComponent.IsConfigError();

                    // Accounting servers are checked only when accounting is on and enhanced
                    // security authorization is supported; the two results are then combined.
                    if (AccountingMode8021x && m_device.Support.EnhancedSecurityAuthorizationSupported)
                    {
                        var config = RadiusAccountServersComponent.IsConfigError();
                        return isAuthenticationConfigError | config;
                    }
                }

                return isAuthenticationConfigError;
            }
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // When nothing changed, the method returns without sending a request and without
            // invoking the callback.
            if (!IsPageDirty)
            {
                return;
            }

            if (m_device as IBts != null && (m_device as IBts).Support.Aes256FeatureSupported && _mInitialValues.Aes256Enabled != IsAes256Enabled)
            {
                // AES-256 is sent as the string "2" when enabled and "1" when disabled.
                var key = IsAes256Enabled ? "2" : "1";
                m_device.SetAttributeData(MibAttributes.Aes256Enabled, key);
            }

            if (SecurityModeSupported && _mInitialValues.SecurityMode != SecurityMode)
            {
                // The security mode is sent as its integer enum value.
                m_device.SetAttributeData(MibAttributes.SecurityMode, (int)SecurityMode);
            }

            if (m_device as IBtsSector != null && (m_device as IBtsSector).Support.Athenticator8021XSupported)
            {
                if (_mInitialValues.Authenticator8021X != Athenticator8021x)
                {
                    // The mode is sent as its integer value. Any mode change requires a resync,
                    // and the device's security object is updated at once.
                    m_device.SetAttributeData(MibAttributes.HbsServicedotXEnable, (int)Athenticator8021x);
                    IsResyncRequired = true;
                    ((ISecurityBts)m_device.Security).Authenticator8021X = Athenticator8021x;
                }

                if (_mInitialValues.ServicedotXReAuthenticatePeriod != ServicedotXReAuthenticatePeriod)
                {
                    // The period is written whatever the mode, but a resync is flagged only under
                    // Out_Band.
                    m_device.SetAttributeData(MibAttributes.HbsServicedotXReAuthenticatePeriod, ServicedotXReAuthenticatePeriod);
                    if (Authenticator8021X.Out_Band == Athenticator8021x)
                        IsResyncRequired = true;
                }

                if (AccountingMode8021x != _mInitialValues.AccountingMode8021x)
                {
                    // Accounting is sent as 2 when on and 1 when off. The device's security object
                    // is updated at once.
                    m_device.SetAttributeData(MibAttributes.HbsServiceRadiusDotXAccountingMode, AccountingMode8021x? 2:1);
                    ((ISecurityBts)m_device.Security).AccountingMode8021x = AccountingMode8021x;

                    if (Authenticator8021X.Out_Band == Athenticator8021x)
                        IsResyncRequired = true;
                }

                if (NasIdentifier != _mInitialValues.NasIdentifier)
                {
                    // DeviceName is sent as 1, and every other convention, including Unknown, as
                    // 2.
                    m_device.SetAttributeData(MibAttributes.HbsServiceRadiusHsuNasIdentifierConvention,
                        NasIdentifier == NasIdentifierConvention.DeviceName ? 1 : 2);

                    // Depends on the shared 802.1X flag, which holds the value from the last read
                    // or write of IsAuthenticator8021x.
                    if(SharedDataHelper.IsAuthenticator8021X)
                        IsResyncRequired = true;
                }
            }

            // All queued writes are followed by a save-to-RAM request. The snapshot is refreshed
            // only for a non-null response without error, so a failed save leaves the page dirty.
            // The callback receives the response in both cases.
            m_device.SetDataRequest(eMPBLInterrupts.InterlacedSaveToRAM, response =>
            {
                if (response != null && response.Error == null)
                {
                    UpdateInitialValues();
                }

                callback(response);
            });
        }

        internal override void UpdateInitialValues()
        {
            // Uses the same group conditions as SetDirtyAttributes so that each written group
            // becomes the new baseline.
            if (m_device as IBts != null && (m_device as IBts).Support.Aes256FeatureSupported)
            {
                _mInitialValues.Aes256Enabled = IsAes256Enabled;
            }

            if (SecurityModeSupported)
            {
                _mInitialValues.SecurityMode = SecurityMode;
                // The device's security object is kept in step with the saved security mode.
                m_device.Security.SecurityMode = SecurityMode;
            }

            // The 802.1X group is keyed on sector support, not on Authenticator8021XSupported, so
            // it is refreshed even for an In_Band sector.
            if (m_device as IBtsSector != null && (m_device as IBtsSector).Support.Athenticator8021XSupported)
            {
                _mInitialValues.Authenticator8021X = Athenticator8021x;
                _mInitialValues.ServicedotXReAuthenticatePeriod = ServicedotXReAuthenticatePeriod;
                _mInitialValues.AccountingMode8021x = AccountingMode8021x;
                _mInitialValues.NasIdentifier = NasIdentifier;
                SharedDataHelper.NasIdentifier = NasIdentifier;
            }
        }

        internal override Dictionary<eConfigPages, IModel> InitialValues
        {
            set
            {
                // The setter is ignored unless a Security entry exists and it is an ISecurityBts.
                // Only then are the snapshot replaced and the fields reloaded.
                if (!value.ContainsKey(eConfigPages.Security))
                {
                    return;
                }

                var tmpSecurity = value[eConfigPages.Security] as ISecurityBts;

                if (tmpSecurity == null)
                {
                    return;
                }

                _mInitialValues = tmpSecurity;

                InitPageFields();

                // 802.1X fields load only when an Authorization entry exists and 802.1X is
                // supported; the Radius entry is optional. Otherwise the shared NAS identifier is
                // seeded from the snapshot if it is still Unknown.
                if (value.ContainsKey(eConfigPages.Authorization) && Authenticator8021XSupported)
                {
                    // Authenticator8021X
                    if (m_device as IBtsSector != null && value.ContainsKey(eConfigPages.Authorization))
                    {
                        var tmpRadius = value.ContainsKey(eConfigPages.Radius) ? value[eConfigPages.Radius] as IRadiusBase : null;
                        _mRradiusInitialValues = tmpRadius;

                        InitAthenticator8021xFields();
                    }
                }
                else
                {
                    //IUT: Test Case 2.5.7 Config NAS Identifier - Test Purpose
                    //Success: Value of the "NAS Identifier" matches the device’s packet on the unencrypted interface(Radius DUT) 
                    if (SharedDataHelper.NasIdentifier == NasIdentifierConvention.Unknown)
                        SharedDataHelper.NasIdentifier = _mInitialValues.NasIdentifier;
                }
            }
        }

        /// <summary>
        /// Init page Dialog members
        /// </summary>
        protected override void InitPageFields()
        {
            // Copies each supported group from the snapshot through its property setter, which
            // raises notifications. The SecurityMode setter also rebuilds the note and the shared
            // secure flag.
            if (m_device as IBts != null && (m_device as IBts).Support.Aes256FeatureSupported)
            {
                IsAes256Enabled = _mInitialValues.Aes256Enabled;
            }

            if (SecurityModeSupported)
            {
                SecurityMode = _mInitialValues.SecurityMode;
            }

            if (Authenticator8021XSupported)
            {
                Athenticator8021x = _mInitialValues.Authenticator8021X;
            }

            if (IsAccountingSupported)
            {
                AccountingMode8021x = _mInitialValues.AccountingMode8021x;
            }

            if (m_device as IBtsSector != null)
            {
                // Scans the sector's CPEs that support PPPoE and DHCP filtering. The list counts
                // as configured when some CPE has DHCP filtering neither Disabled nor Enabled with
                // PPPoE set to Pppoe. For example, one CPE with DHCP Enabled and another PPPoE
                // value counts. An empty list means not configured, because All is true on an
                // empty sequence.
                var networkCpes = IoC.Get<IDataAccess>().Sector.Cpes;

                bool isFilteringConfigured = !networkCpes.Where(a => a.Support.PppoeAndDhcpFilteringSupported).All(a => ((IEthernetCpe)a.Ethernet).DhcpFiltering == DhcpPpoeFiltering.Disabled ||
                                    (((IEthernetCpe)a.Ethernet).DhcpFiltering == DhcpPpoeFiltering.Enabled && PpoeFiltering.Pppoe == ((IEthernetCpe)a.Ethernet).PppoeFiltering));

                Invalid8021XAndFilteringConfiguration = Authenticator8021X.Out_Band == Athenticator8021x && isFilteringConfigured;

                Conflict8021XAndFilteringConfiguration = Authenticator8021X.Off == Athenticator8021x && isFilteringConfigured;
            }
        }

        /// <summary>
        /// Init Athenticator8021x members
        /// </summary>
        protected void InitAthenticator8021xFields()
        {
            // Assigning IsAuthenticator8021x rewrites the mode: Out_Band stays, and any other
            // value becomes Off with accounting cleared and the server error flag reset.
            Athenticator8021x = _mInitialValues.Authenticator8021X;

            IsAuthenticator8021x = Athenticator8021x == Authenticator8021X.Out_Band;

            if (IsAthenticator8021xEnabled)
            {
                ServicedotXReAuthenticatePeriod = _mInitialValues.ServicedotXReAuthenticatePeriod;

                if (_mRradiusInitialValues != null)
                {
                    // Each list is cleared before it is refilled, so repeated loads do not
                    // duplicate servers.
                    RadiusServersComponent.Servers.Clear();
                    RadiusServersComponent.AddServers(_mRradiusInitialValues.Servers);

                    RadiusAccountServersComponent.Servers.Clear();
                    RadiusAccountServersComponent.AddServers(_mRradiusInitialValues.AccountingServers);
                }
            }

            // A shared NAS value already known from another page wins over the snapshot. Otherwise
            // the snapshot value is adopted and published.
            if (SharedDataHelper.NasIdentifier == NasIdentifierConvention.Unknown)
            {
                NasIdentifier = _mInitialValues.NasIdentifier;
                SharedDataHelper.NasIdentifier = NasIdentifier;
            }
            else
            {
                NasIdentifier = SharedDataHelper.NasIdentifier;
            }
        }
        #endregion

        #region Data Bind


        /// <summary>
        /// Backing for IsCurrentUserAdmin, assigned once in the constructor from the user type in
        /// the settings.
        /// </summary>
        private bool _isCurrentUserAdmin;

        public IList<string> NasIdentifierList
        {
            get { return _nasIdentifierList; }
        }
        #endregion
    }
}
