/*
 * Backs the login screen. When activated it fills its bindable fields from the shared runtime
 * settings, or Init fills them from a pre-login result. The user edits them, and the login command
 * packs them into a LoginParams that goes to the parent view model's ProcessLogon. Property
 * setters raise change notifications and also update dependent state: choosing an SNMP version
 * resets the user type, the user type decides whether read-write is enabled, and the proxy and
 * RADIUS switches block each other. RADIUS choices are written straight back into the shared
 * IRuntimeSettings object. An encrypted community file, when present, overrides the communities
 * taken from settings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media.Imaging;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using BraveRo;
using System.Drawing;
using System.IO;
using BraveRo.Dialogs.Views;



namespace WmuxLogin.Shell.ViewModels
{
    public class LoginScreenViewModel : Screen, IDataErrorInfo
    {
        private string m_ipAddress;
        private string m_password;
        private GlobalConsts.eUserType m_userType;
        private GlobalConsts.SnmpMode m_loginSnmpVersion;
        private string m_readOnlyCommunity;
        private string m_readWriteCommunity;
        private string _snmpUserName;
        private string _snmpPassword;
        private string m_rnmsIpAddress;
        private string m_version;
        private readonly IList<string> m_users;
        private readonly IList<string> m_snmpv;
        private IList<string> m_ips;
        private bool m_isRwEnabled;
        /// <summary>
        /// Proxy and RADIUS exclude each other: ViaRadius ignores writes while this is true, and
        /// ViaProxy ignores writes while _viaRadius is true.
        /// </summary>
        private bool m_viaProxy;
        private bool m_isExpanded;
        /// <summary>
        /// While false, the IDataErrorInfo indexer reports no error, whatever m_validationErrorMsg
        /// holds.
        /// </summary>
        private bool m_isErrorOnPage;
        private string m_validationErrorMsg;
        private bool m_isProxySupported;
        bool _isChangeSnmpParametersVisible;
        private String _trapPassword;
        private bool _validationEnabled;
        GlobalConsts.AuthenticationMode _authenticationMode;
        GlobalConsts.SnmpV3PrivacyMode _privacyMode;
        bool _viaRadius;
        bool _isUserTypeEnabled;
        GlobalConsts.RadiusAuthenticationProtocols _radiusAuthenticationProtocol;

        public LoginScreenViewModel()
        {
            // The runtime settings come from the IoC container, and every later read and every
            // RADIUS write-back goes through this one instance.
            Settings = IoC.Get<IRuntimeSettings>();
            // Caption lists exposed as Users and SnmpVersion; the fields are readonly, so these
            // lists are built once here.
            m_users = new List<string> { GlobalResource.genMsg_OperatorCaption, GlobalResource.genMsg_InstallerCaption, GlobalResource.genMsg_ObserverCaption };
            m_snmpv = new List<string> { GlobalResource.genMsg_V1Caption, GlobalResource.genMsg_V3Caption };
            m_isErrorOnPage = false;
            m_validationErrorMsg = string.Empty;
            // Starting value only; OnActivate or Init overwrite it.
            m_userType = GlobalConsts.eUserType.utOperator;
        }

        /// <summary>
        /// Each read of the property builds a new command object; this one shuts down the whole
        /// application, not just this screen.
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand<object>.When(a => true).Do(_ => Application.Current.Shutdown());
            }
        }
        public ICommand OptionsCommand
        {
            get
            {
                // Toggles the options panel; collapsing it also hides the SNMP parameters through
                // the IsExpanded setter.
                return ActionCommand<bool>.When(a => true).Do(_ => IsExpanded = !m_isExpanded);
            }
        }

        public ICommand PerformLoginCommand
        {
            get
            {
                return ActionCommand.Do(Login);
            }
        }

        public ICommand ChangeSnmpCommand
        {
            get
            {
                return ActionCommand.Do(() => IsChangeSnmpParametersVisible = !IsChangeSnmpParametersVisible);
            }
        }

        public ICommand CloseSnmpParametersCommand
        {
            get
            {
                return ActionCommand.Do(() => IsChangeSnmpParametersVisible = false);
            }
        }

        /// <summary>
        /// Parent must be a PelveTroViewModel. The cast throws if it is another type, and a null
        /// parent throws too.
        /// </summary>
        private void Login()
        {
            LoginParams loginParams = GetParams();
            ((PelveTroViewModel) Parent).ProcessLogon(loginParams);
        }

        /// <summary>
        /// Snapshots the current field values into a new LoginParams, with WithLogin always true.
        /// m_ipAddress must not be null, since ToLower is called on it.
        /// </summary>
        private LoginParams GetParams()
        {
            var loginParams = new LoginParams
                                 {
                                     IpAddress = m_ipAddress.ToLower(),
                                     Password = m_password,
                                     ReadOnlyCommunity = m_readOnlyCommunity,
                                     ReadWriteCommunity = m_readWriteCommunity,
                                     SnmpUserName = _snmpUserName,
                                     SnmpPassword = _snmpPassword,
                                     UserType = m_userType,
                                     LoginSnmpVersion = m_loginSnmpVersion,
                                     WithProxy = m_viaProxy,
                                     ProxyIpAddress = RnmsIpAddress,
                                     WithLogin = true,
                                     TrapUser = TrapUser,
                                     TrapPassword = TrapPassword,
                                     AuthenticationMode = _authenticationMode,
                                     PrivacyMode = _privacyMode

                                 };

            // The address was lowercased above, so an entry that matches the broadcast constant in
            // any letter case is put back in the constant's exact form. IslocalConnection compares
            // against that same form, case-sensitively.
            if (loginParams.IpAddress.Equals(GlobalConsts.WmuxBroadcast.ToLower())) // In case user will select broadcast
                loginParams.IpAddress = GlobalConsts.WmuxBroadcast;

            return loginParams;
        }

        /// <summary>
        /// Order matters here. LoginSnmpVersion must be set before UserType, because its setter
        /// resets the user type to operator. ViaProxy must precede InitRadiusFromRuntimeSettings,
        /// because ViaRadius ignores writes while the proxy is on. CheckCommunityFile runs after
        /// the communities are copied, so the file's values win.
        /// </summary>
        protected override void OnActivate()
        {
            // The password is not restored from settings; it is cleared on every activation.
            Password = string.Empty;
            // The recent list is shown newest first, and its most recent entry becomes the
            // selected address; Last throws if RecentIpAddresses is empty.
            Ips = Settings.RecentIpAddresses.Reverse().ToList();
            IpAddress = Settings.RecentIpAddresses.Last();
            LoginSnmpVersion = Settings.LoginSnmpVersion;
            UserType = Settings.UserType;
            ReadOnlyCommunity = Settings.ReadOnlyCommunity;
            ReadWriteCommunity = Settings.ReadWriteCommunity;
            SnmpUserName = Settings.SnmpUserName;
            SnmpPassword = Settings.SnmpPassword;
            IsProxyVisible = Settings.IsProxySopported;
            RnmsIpAddress = Settings.ProxyIpAddress;
            ViaProxy = Settings.WithProxy;
            Version = string.Format("{0} (Build {1})", Settings.Version, Settings.Build);
            TrapUser = Settings.TrapUser;
            TrapPassword = Settings.TrapPassword;
            IsChangeSnmpParametersVisible = Settings.IsChangeSnmpParametersVisible;
            IsExpanded = Settings.IsExpanded;
            AuthenticationMode = Settings.AuthenticationMode;
            PrivacyMode = Settings.PrivacyMode;

            InitRadiusFromRuntimeSettings();

            CheckCommunityFile();

            base.OnActivate();
        }

        /// <summary>
        /// RADIUS is only offered for SNMPv3. For other versions ViaRadius is set false, which also
        /// clears both RADIUS flags in Settings unless the proxy is on.
        /// </summary>
        private void InitRadiusFromRuntimeSettings()
        {
            if (Settings.LoginSnmpVersion != GlobalConsts.SnmpMode.SnmpV3)
            {
                ViaRadius = false;
                return;
            }

            // Turning RADIUS on selects the SNMPV3 protocol, which rewrites both flags. For
            // example, telnet=true and snmp=false become snmp=true and telnet=false after this
            // line.
            ViaRadius = Settings.IsTelnetAuthenticationRequired || Settings.IsSnmpRadiusAuthenticationRequired;
        }
        /// <summary>
        /// If an encrypted community file exists beside the executable, both communities are
        /// replaced with its values.
        /// </summary>
        private void CheckCommunityFile()
        {
            string tempCommunityFile = GlobalConsts.NmsTempFolderPath + "\\Files\\community.txt";
            string communityFile = System.AppDomain.CurrentDomain.BaseDirectory + "\\Files\\community.dat";
            if (File.Exists(communityFile))
            {
                try
                {
                    // The key is the app setting "communityfilekey", the one 016 EncryptCommunityViewModel writes with.
                    CAESCryptoNEW.DecryptFile(communityFile, tempCommunityFile, GlobalMethods.GetAppSettingsKey("communityfilekey"));

                    string wcom;
                    string rcom;

                    // The first line must hold the read-write community and the second the
                    // read-only one, each after a fixed label. The label's length is skipped
                    // without checking its text, so "Read-WriteComm:abc" yields "abc". A missing
                    // line makes ReadLine return null, and the Substring call throws into the
                    // catch.
                    using (StreamReader sr = new StreamReader(tempCommunityFile, true))
                    {
                        wcom = sr.ReadLine().Substring("Read-WriteComm:".Length);
                        rcom = sr.ReadLine().Substring("Read-OnlyComm:".Length);

                        // Both values are read before either is assigned, so a read failure
                        // changes neither community.
                        ReadWriteCommunity = wcom;
                        ReadOnlyCommunity = rcom;
                    }

                    // The decrypted plain copy is deleted once both values are assigned.
                    File.Delete(tempCommunityFile);
                }
                catch (Exception ex)
                {
                    // Any failure in decrypting, reading or deleting is logged and shown to the
                    // user as a corrupt-file message.
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    MessageBoxViewModel.Show(GlobalResource.frmLoginMsg_CorruptFile,"", MessageBoxButton.OKCancel, MessageBoxImage.None, false);
                }
            }

        }

        /// <summary>
        /// Clears the panel flags in the shared settings, so the next OnActivate starts with the
        /// options and SNMP panels closed.
        /// </summary>
        protected override void OnDeactivate(bool close)
        {	    
            Settings.IsExpanded = false;
            Settings.IsChangeSnmpParametersVisible = false;
            base.OnDeactivate(close);
        }

        /// <summary>
        /// Copies values from a pre-login result instead of from settings, and closes both panels.
        /// LoginSnmpVersion is not touched, so UserType keeps the result's value. The RADIUS state
        /// is still derived from Settings, not from the result.
        /// </summary>
        internal void Init(IPreLoginResult result)
        {
            IpAddress = result.IpAddresss;
            UserType = result.UserType;
            ReadOnlyCommunity = result.ReadOnlyCommunity;
            ReadWriteCommunity = result.ReadWriteCommunity;
            SnmpUserName = result.SnmpUserName;
            SnmpPassword = result.SnmpPassword;
            RnmsIpAddress = result.ProxyIpAddress;
            ViaProxy = result.WithProxy;
            IsProxyVisible = result.IsProxySopported;
            IsExpanded = false;
            IsChangeSnmpParametersVisible = false;
            
            InitRadiusFromRuntimeSettings();
        }



        public string Version
        {
            get { return m_version; }
            set
            {
                m_version = value;
                NotifyOfPropertyChange(() => Version);
            }
        }

        public string IpAddress
        {
            get { return m_ipAddress; }
            set
            {
                // The setter also re-notifies IslocalConnection and MinWidthComboIp, because both
                // are computed from this value.
                m_ipAddress = value;
                NotifyOfPropertyChange(() => IpAddress);
                NotifyOfPropertyChange(() => IslocalConnection);
                NotifyOfPropertyChange(()=>MinWidthComboIp);
            }
        }


        public string Password
        {
            get { return m_password; }
            set
            {
                m_password = value;
                NotifyOfPropertyChange(() => Password);
            }
        }

        public bool IsUserTypeEnabled
        {
            get { return _isUserTypeEnabled; }
            private set
            {
                _isUserTypeEnabled = value;
                NotifyOfPropertyChange(() => IsUserTypeEnabled);
            }
        }
        public GlobalConsts.eUserType UserType
        {
            get { return m_userType; }
            set
            {
                m_userType = value;
                // Observers get read-write disabled; every other user type enables it.
                IsRwEnabled = (m_userType == GlobalConsts.eUserType.utObserver) ? false : true;
                NotifyOfPropertyChange(() => UserType);
            }
        }

        public GlobalConsts.SnmpMode LoginSnmpVersion
        {
            get { return m_loginSnmpVersion; }
            set
            {
                m_loginSnmpVersion = value;
                NotifyOfPropertyChange(() => LoginSnmpVersion);
                NotifyOfPropertyChange(() => IsShe1Supported);
                // Any version change forces the operator user type, and under SNMPv3 the user type
                // selector is disabled as well.
                UserType = GlobalConsts.eUserType.utOperator;
                IsUserTypeEnabled = !(m_loginSnmpVersion == GlobalConsts.SnmpMode.SnmpV3);
            }
        }

        public IList<string> Users { get { return m_users; } }

        public IList<string> Ips
        {
            get { return m_ips; }
            set
            {
                m_ips = value;
                NotifyOfPropertyChange(() => Ips);
            }
        }

        public IList<string> SnmpVersion { get { return m_snmpv; } }



        public string ReadOnlyCommunity
        {
            get { return m_readOnlyCommunity; }
            set
            {
                m_readOnlyCommunity = value;
                NotifyOfPropertyChange(() => ReadOnlyCommunity);
            }
        }

        public string ReadWriteCommunity
        {
            get { return m_readWriteCommunity; }
            set
            {
                m_readWriteCommunity = value;
                NotifyOfPropertyChange(() => ReadWriteCommunity);
            }
        }

        public string SnmpUserName
        {
            get { return _snmpUserName; }
            set
            {
                _snmpUserName = value;
                NotifyOfPropertyChange(() => SnmpUserName);
            }
        }

        public string SnmpPassword
        {
            get { return _snmpPassword; }
            set
            {
                _snmpPassword = value;
                NotifyOfPropertyChange(() => SnmpPassword);
            }
        }

        public bool IsRwEnabled
        {
            get { return m_isRwEnabled; }
            set
            {
                m_isRwEnabled = value;
                NotifyOfPropertyChange(() => IsRwEnabled);
            }
        }


        public bool ViaProxy
        {
            get { return m_viaProxy; }
            set
            {
                // While RADIUS is on the value is dropped and no notification is raised.
                if (ViaRadius)
                    return;

                m_viaProxy = value;
                NotifyOfPropertyChange(() => ViaProxy);
            }
        }

        public string RnmsIpAddress
        {
            get { return m_rnmsIpAddress; }
            set
            {
                m_rnmsIpAddress = value;
                NotifyOfPropertyChange(() => RnmsIpAddress);
            }
        }

        public bool IsExpanded
        {
            get { return m_isExpanded; }
            set
            {
                m_isExpanded = value;
                // Collapsing the options also hides the SNMP parameters panel; expanding leaves
                // that panel as it was.
                if (!m_isExpanded)
                    IsChangeSnmpParametersVisible = false;

                NotifyOfPropertyChange(() => IsExpanded);
                NotifyOfPropertyChange(() => OptionsButtonText);                
            }
        }

        public string OptionsButtonText
        {
            get
            {
                return IsExpanded ? GlobalResource.frmLoginMsg_OpenedDialog : GlobalResource.frmLoginMsg_ClosedDialog;
            }
        }

        public string SnmpSettingsButtonText
        {
            // The text follows IsChangeSnmpParametersVisible, whose setter raises the notification
            // for this property.
            get { return IsChangeSnmpParametersVisible ? GlobalResource.OpenChangeSnmpSettings : GlobalResource.CloseChangeSnmpSettings; }
        }

        public IRuntimeSettings Settings
        {
            get;
            private set;
        }

        public bool IsProxyVisible
        {
            get { return m_isProxySupported; }
            private set
            {
                m_isProxySupported = value;
                NotifyOfPropertyChange(() => IsProxyVisible);
            }
        }

        public bool IslocalConnection
        {
            get
            {
                // Exact, case-sensitive comparison with the broadcast constant; IpAddress must be
                // non-null here.
                if (IpAddress.Equals(GlobalConsts.WmuxBroadcast))
                    return true;
                return false;
            }
        }
        public string MinWidthComboIp
        {
            get
            {
                // Width returned as a string: "150" for any other address, "130" for the broadcast
                // address.
                if (IslocalConnection == false)
                    return "150";
                else
                    return "130";
            }
        }
        public BitmapSource ImageToDisplay
        {
            get
            {
                // Each read builds a new BitmapSource from the handle of the system warning icon;
                // ImageInfoToDisplay does the same with the information icon.
                Icon icon = SystemIcons.Warning;               
                return Imaging.CreateBitmapSourceFromHIcon(icon.Handle, Int32Rect.Empty,
                                                                BitmapSizeOptions.FromEmptyOptions());
            }
        }
        public BitmapSource ImageInfoToDisplay
        {
            get
            {
                Icon icon = SystemIcons.Information;               
                return Imaging.CreateBitmapSourceFromHIcon(icon.Handle, Int32Rect.Empty,
                                                                BitmapSizeOptions.FromEmptyOptions());
            }
        }

        public string TrapUser { get; set; }

        public string TrapPassword
        {
            get
            {
                return _trapPassword;
            }
            set
            {
                _trapPassword = value;
                NotifyOfPropertyChange(() => TrapPassword);
            }
        }

        public bool IsChangeSnmpParametersVisible
        {
            get { return _isChangeSnmpParametersVisible; }
            set
            {
                _isChangeSnmpParametersVisible = value;
                NotifyOfPropertyChange(() => IsChangeSnmpParametersVisible);
                NotifyOfPropertyChange(() => SnmpSettingsButtonText);
            }
        }

        public bool ViaRadius
        {
            get { return _viaRadius; }
            set
            {
                // Ignored while the proxy is on.
                if (m_viaProxy)
                    return;
                _viaRadius = value;
                // Enabling selects SNMPV3 as the RADIUS protocol, which updates Settings through
                // RadiusAuthenticationProtocol; disabling clears both RADIUS flags in Settings.
                if (_viaRadius)
                {
                    RadiusAuthenticationProtocol = GlobalConsts.RadiusAuthenticationProtocols.SNMPV3;
                }
                else
                {
                    DisableRadiusRuntime();                    
                }
                NotifyOfPropertyChange(() => ViaRadius);
            }
        }

        private void DisableRadiusRuntime()
        {
            Settings.IsSnmpRadiusAuthenticationRequired = Settings.IsTelnetAuthenticationRequired = false;
        }
        
        public List<String> RadiusAuthenticationProtocolList
        {
            get
            {
                return GlobalConsts.RadiusAuthenticationProtocolList;
            }
        }

        public GlobalConsts.RadiusAuthenticationProtocols RadiusAuthenticationProtocol
        {
            get
            {
                return _radiusAuthenticationProtocol;
            }
            set
            {
                _radiusAuthenticationProtocol = value;
                UpdateRuntimeSettingsForRadius();
                NotifyOfPropertyChange(() => RadiusAuthenticationProtocol);
            }
        }

        private void UpdateRuntimeSettingsForRadius()
        {
            // SNMPV3 sets only the SNMP flag and SSH sets only the telnet flag; any other protocol
            // value clears both.
            Settings.IsSnmpRadiusAuthenticationRequired = _radiusAuthenticationProtocol == GlobalConsts.RadiusAuthenticationProtocols.SNMPV3 ? true : false;
            Settings.IsTelnetAuthenticationRequired = _radiusAuthenticationProtocol == GlobalConsts.RadiusAuthenticationProtocols.SSH ? true : false;
        }

        public List<String> AuthenticationModeList
        {
            get
            {
                return GlobalConsts.AuthenticationModeList;
            }
        }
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

        public GlobalConsts.SnmpV3PrivacyMode PrivacyMode
        {
            get
            {
                return _privacyMode;
            }
            set
            {
                _privacyMode = value;
                NotifyOfPropertyChange(() => PrivacyMode);
            }
        }

        public List<String> PrivacyModeList
        {
            get
            {
                return GlobalConsts.PrivacyModeList;
            }
        }

        public bool IsShe1Supported
        {
            get
            {
                // True for SNMPv1 and SNMPv3, false for any other mode.
                return (GlobalConsts.SnmpMode.SnmpV1 == (LoginSnmpVersion)|| GlobalConsts.SnmpMode.SnmpV3 == (LoginSnmpVersion));
            }
        }

        public bool IsPrivacyModeSupported
        {
            get
            {
                return GlobalConsts.SnmpMode.SnmpV3 == (LoginSnmpVersion);
            }
        }

        #region IDataErrorInfo Members

        public string Error
        {
            get { return string.Empty; }
        }

        /// <summary>
        /// Returns the same page-wide message for every column name, and only while m_isErrorOnPage
        /// is set.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if (m_isErrorOnPage == false)
                    return string.Empty;
                return m_validationErrorMsg; 
            }
        }

        public bool ValidationEnabled
        {
            get { return _validationEnabled; }
            set
            {
                // Any assignment, true or false, clears the page error and its message, without
                // raising a change notification.
                _validationEnabled = value;
                m_isErrorOnPage = false;
                m_validationErrorMsg = string.Empty;
            }
        }

        #endregion

        public string HelpID
        {
            // The full type name serves as the help identifier.
            get { return this.GetType().ToString(); }
        }
    }
}
