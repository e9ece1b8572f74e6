/*
 * Drives the shell from start-up to a device main screen. Loading the view calls InitApplication,
 * and its pre-login callback either shows the login screen or logs in at once with the pre-login
 * values. ProcessLogonCallback may ask about warnings, over-the-air or local connections and
 * read-only access, then goes through ContinueLogin to OnLogonSuccess and ActivateMainScreen. That
 * method picks one main screen by testing the data layers in a fixed order and hooks device events
 * that keep the icon string and read-only title current. The runtime settings hold the login
 * values that Reconnect reuses, and _logginIn blocks overlapping logins.
 */
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Windows;
using System.Windows.Input;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using BraveRo.Dialogs.Views;
using System.ComponentModel;
using System.Linq;
using MessageBox = System.Windows.MessageBox;
using eUserType = WmuxCommonCS.GlobalConsts.eUserType;

namespace WmuxLogin.Shell.ViewModels
{ 
    public class PelveTroViewModel : Conductor<IScreen>, IPelveTroViewModel
    {
        /// <summary>
        /// Runtime settings shared with the rest of the application; login values written here by
        /// UpdateSettings are what Reconnect later reads back, and title and shutdown decisions
        /// read its modes.
        /// </summary>
        private readonly IRuntimeSettings _settings;

        private const string TVWS_PRODUCT_TYPE = "TVWS";

        public Object SiteSurvey
        {
            get
            {
                return _siteSurvey;
            }
            set
            {
                _siteSurvey = value;
                NotifyOfPropertyChange(() => SiteSurvey);
            }
        }
        public PelveTroViewModel()
        {
            // Settings are resolved once from the IoC container, so this view model must be
            // created after IRuntimeSettings is registered.
            _settings = IoC.Get<IRuntimeSettings>();
        }

        /// <summary>
        /// Set when a login request is sent and cleared by LogonCallbackReturn, ActivateLogin or a
        /// cancelled local-connection prompt; while set, ProcessLogon ignores new requests unless
        /// proxy settings changed.
        /// </summary>
        private bool _logginIn;

        /// <summary>
        /// Cached main form shared by every activation of the Link main screen; created on the
        /// first Link activation and reused afterwards, and its trap catcher is closed whenever
        /// another screen type is activated.
        /// </summary>
        private IfrmMDI _oldMain;

        private string _mainIcon;
        /// <summary>
        /// Parameters of the previous ProcessLogon call, compared against the next call to decide
        /// whether an in-progress login may be overridden.
        /// </summary>
        private LoginParams _lastLoginParams;
        private Object _siteSurvey;

        private bool _toActivateSurveyor;
        public bool ToActivateSurveyor
        {
            get { return _toActivateSurveyor; }
            set
            {
                _toActivateSurveyor = value;
                NotifyOfPropertyChange(() => ToActivateSurveyor);
            }
        }

        private bool _toActivateAlignment;

        public bool ToActivateAlignment
        {
            get { return _toActivateAlignment; }
            set
            {
                _toActivateAlignment = value; 
                NotifyOfPropertyChange(() => ToActivateAlignment);
            }
        }

        /// <summary>
        /// Handler hooked onto the active device by ActivateMainScreen; only three property names
        /// matter, and every other change is ignored.
        /// </summary>
        private void DevicePropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            //change main icon according to device
            switch (e.PropertyName)
            {
                case "ReadOnlyModeState":
                    // The device is looked up in the order sector, CPE direct, PTP local device,
                    // so it matches the screen ActivateMainScreen picked for those layers; with
                    // only a Sync or Link layer it stays null and the title is left as is.
                    IDevice device = null;
                    if (IoC.Get<IDataAccess>().Sector != null)
	                {
                        device = IoC.Get<IDataAccess>().Sector.Bts;
	                }
                    else if (IoC.Get<IDataAccess>().CpeDataLayer != null)
                    {
                        device = IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect;
                    }
                    else if (IoC.Get<IDataAccess>().PtpDataLayer != null)
                    {
                        device = IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice;
                    }
                    UpdateReadOnlyStateTitle(device);
                    break;
                // Status and LinkState both feed the icon string, so either change rebuilds it.
                case "Status":
                case "LinkState":
                    CheckIcon();
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Builds MainIcon as a key=value string for the active screen, for example "Status=X" for
        /// a sector or "Status=X|LinkState=Y" for CPE direct and PTP; the checks are independent
        /// ifs, and an active screen matching none of them leaves the icon unchanged.
        /// </summary>
        private void CheckIcon()
        {
            if (base.ActiveItem is IMainScreenPtMp && IoC.Get<IDataAccess>().Sector != null)
            {
                MainIcon = "Status=" + IoC.Get<IDataAccess>().Sector.Bts.Status;
            }
            if (base.ActiveItem is IMainScreenSync && IoC.Get<IDataAccess>().SyncDataLayer.SyncDevice != null)
            {
                MainIcon = "Status=" + IoC.Get<IDataAccess>().SyncDataLayer.SyncDevice.Status;
            }
            if (base.ActiveItem is IMainScreenPtMpDirect && IoC.Get<IDataAccess>().CpeDataLayer != null)
            {
                MainIcon = String.Format("Status={0}|LinkState={1}", IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect.Status, IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect.LinkState);
            }
            if (base.ActiveItem is IPointToPointScreenView && IoC.Get<IDataAccess>().PtpDataLayer != null)
            {
                // For PTP the status comes from the local device but the link state from the Cpe
                // object of the same layer.
                MainIcon = String.Format("Status={0}|LinkState={1}", IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice.Status, IoC.Get<IDataAccess>().PtpDataLayer.Cpe.LinkState);
            }
        }

        protected override void OnViewLoaded(object view)
        {
            // Starts the whole flow: initialisation reports back through PreLoginCallback, which
            // decides between the login screen and a direct login.
            IoC.Get<IDataAccess>().InitApplication(Environment.GetCommandLineArgs(), PreLoginCallback);
            DisplayName = _settings.ManagerName;        
            base.OnViewLoaded(view);
        }

        /// <summary>
        /// Returns only a suffix to append to the title, never the full title. With read-only mode
        /// on the broadcast address it adds the read-only caption unless name already has it; in
        /// Alternate SNMP mode with a user name it adds "   User: name". Example: name "Mgr", both
        /// conditions true, user admin gives " &lt;caption&gt;   User: admin".
        /// </summary>
        private string UserTypeTitleCaption(string name)
        {
            string title = string.Empty;

            if (_settings.IsReadOnlyMode && _settings.IpAddress.Equals(GlobalConsts.BROADCAST_IP_ADDRESS))
            {
                title = name.Contains(GlobalConsts.ReadOnlyCaption) ? string.Empty : " " + GlobalConsts.ReadOnlyCaption;
            }
            // The "User:" test looks at DisplayName rather than the name argument, so a title that
            // already shows the user is not given a second one.
            if (_settings.SnmpWorkingMode == GlobalConsts.SnmpMode.Alternate && !string.IsNullOrEmpty(_settings.SnmpUserName) && !DisplayName.Contains("User:"))
            {
                title += "   User: " + _settings.SnmpUserName;
            }
            return title;
        }


        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(InvokeClose); }
        }

        /// <summary>
        /// Closing is refused while either kind of SWU window is open; the user is told to close it
        /// first and the shell stays open.
        /// </summary>
        private void InvokeClose()
        {
            if (IoC.Get<IWindowFactory>().IsWindowOpened<IWFHostScreenViewModel>(null, "SWU")
                || IoC.Get<IWindowFactory>().IsWindowOpened<ISwuMainWindow>(null, "SWU"))
            {
                MessageBoxViewModel.Show(GlobalResource.frmMDIMsg_CloseSWUwindow, _settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.Asterisk, false);
                return;
            }
            TryClose();
        }

        /// <summary>
        /// If the data layer is ready the main screen opens at once. Otherwise the handler is
        /// subscribed and readiness is tested again, because initialisation may finish between the
        /// first test and the subscription; in that case the handler is removed and called directly
        /// so it does not run twice.
        /// </summary>
        public void OnLogonSuccess()
        {
            if (IoC.Get<IDataAccess>().DataLayer.IsInitialized)
            {
                ActivateMainScreen();
            }
            else
            {
                // Shows the initialising state until ActivateMainScreen clears it.
                IsDataInitializing = true;
                IoC.Get<IDataAccess>().DataLayer.OnInitialized += ActivateMainScreen;
                if (IoC.Get<IDataAccess>().DataLayer.IsInitialized)
                {
                    IoC.Get<IDataAccess>().DataLayer.OnInitialized -= ActivateMainScreen;
                    ActivateMainScreen();
                } 
            }
        }

        /// <summary>
        /// Static guard against re-entry while the main screen is being built, for example when the
        /// OnInitialized event and a direct call arrive together; being static, it is shared by all
        /// instances.
        /// </summary>
        private static bool _isUiInitializationInProcess;

        public void ActivateMainScreen()
        {
            IsDataInitializing = false;
            // Unsubscribing here covers the path where this method was reached through the
            // OnInitialized event, so a later initialisation does not activate the screen again.
            IoC.Get<IDataAccess>().DataLayer.OnInitialized -= ActivateMainScreen;
            if (_isUiInitializationInProcess)
            {
                return;
            }
            _isUiInitializationInProcess = true;
            // Watches IsConnected for the rest of the session; when it changes and the old value
            // was false, a new login is run through Reconnect. Disconnect removes this watch.
            BindNotifier.NotifyOn<IDataAccess>(IoC.Get<IDataAccess>(), "IsConnected", (oldValue, newValue) =>
            {
                if (!(bool)oldValue)
                {
                    Reconnect();
                }
            });
            String encMac = IoC.Get<IDataAccess>().ProjectDetector.EncryptedMACAddress;
            // The community dialogs below are offered only when the ODU set mode is MAC based.
            bool toAlert = IoC.Get<IDataAccess>().ProjectDetector.OduSetMode == GlobalConsts.eOduSetModes.MacBased;
            bool isWriteCommunity = encMac != null && ( encMac.Equals(_settings.ReadWriteCommunity));
            // The two flags exclude each other: a MAC value matching the read-write community
            // takes priority, so at most one of the two dialogs can be shown for a device.
            bool isSnmpWriteCommunity = !isWriteCommunity && encMac != null && ( encMac.Equals(_settings.SnmpPassword));
            // The suffix is appended to the current title; if the title already carries a user
            // caption while SNMP is in Regular mode, it is rebuilt from the manager name so the
            // stale "User:" part is dropped.
            DisplayName += UserTypeTitleCaption(DisplayName);

            if (_settings.SnmpWorkingMode == GlobalConsts.SnmpMode.Regular && DisplayName.Contains("User:"))
            {
                DisplayName = _settings.ManagerName;
                DisplayName += UserTypeTitleCaption(DisplayName);
            }
            // Data layers are tested in a fixed order (sector, CPE direct, PTP, Sync, Link) and
            // only the first non-null one chooses the main screen.
            if (IoC.Get<IDataAccess>().Sector != null)
            {
                Clear2KObjects();
                ActivateItem(IoC.Get<IPelveTroProvider>().GetMainScreenWindow<IMainScreenPtMp>(this));
                var bts = IoC.Get<IDataAccess>().Sector.Bts;
                //notify on device settings changes
                bts.PropertyChanged -= DevicePropertyChanged;
                bts.PropertyChanged += DevicePropertyChanged;
                CheckIcon();
                // The community dialog appears only while the device reports no read-only state,
                // since the change it offers needs write access.
                if (isWriteCommunity && bts.ReadOnlyModeState == eReadOnlyStates.NoReadOnly && toAlert)
                {
                    IoC.Get<IWindowManager>().ShowDialog(IoC.Get<IPelveTroProvider>().GetCommunityWindow(bts, _settings.ReadWriteCommunity));
                }
                if (isSnmpWriteCommunity && bts.ReadOnlyModeState == eReadOnlyStates.NoReadOnly && toAlert)
                {
                    IoC.Get<IWindowManager>().ShowDialog(IoC.Get<IPelveTroProvider>().GetEditSnmpUserWindow(bts, _settings.SnmpPassword));
                }
            }
            else if (IoC.Get<IDataAccess>().CpeDataLayer != null)
            {
                Clear2KObjects();
                ActivateItem(IoC.Get<IPelveTroProvider>().GetMainScreenWindow<IMainScreenPtMpDirect>(this));

                var cpeDirect = IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect;
                cpeDirect.PropertyChanged -= DevicePropertyChanged;
                cpeDirect.PropertyChanged += DevicePropertyChanged;
                CheckIcon();
                if (isWriteCommunity && cpeDirect.ReadOnlyModeState == eReadOnlyStates.NoReadOnly && toAlert)
                {
                    IoC.Get<IWindowManager>().ShowDialog(IoC.Get<IPelveTroProvider>().GetCommunityWindow(cpeDirect, _settings.ReadWriteCommunity));
                }                
                if (isSnmpWriteCommunity && cpeDirect.ReadOnlyModeState == eReadOnlyStates.NoReadOnly && toAlert)
                {
                    IoC.Get<IWindowManager>().ShowDialog(IoC.Get<IPelveTroProvider>().GetEditSnmpUserWindow(cpeDirect, _settings.SnmpPassword));
                }
            }
            else if (IoC.Get<IDataAccess>().PtpDataLayer != null)
            {
                Clear2KObjects();
                ActivateItem(IoC.Get<IPelveTroProvider>().GetMainScreenWindow<IPointToPointScreenView>(this));

                var localDevice = IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice;
                localDevice.PropertyChanged -= DevicePropertyChanged;
                localDevice.PropertyChanged += DevicePropertyChanged;
                CheckIcon();
                if (isWriteCommunity && localDevice.ReadOnlyModeState == eReadOnlyStates.NoReadOnly && toAlert)
                {
                    IoC.Get<IWindowManager>().ShowDialog(IoC.Get<IPelveTroProvider>().GetCommunityWindow(localDevice, _settings.ReadWriteCommunity));
                }                
                if (isSnmpWriteCommunity && localDevice.ReadOnlyModeState == eReadOnlyStates.NoReadOnly && toAlert)
                {
                    IoC.Get<IWindowManager>().ShowDialog(IoC.Get<IPelveTroProvider>().GetEditSnmpUserWindow(localDevice, _settings.SnmpPassword));
                }
            }
            else if (IoC.Get<IDataAccess>().SyncDataLayer != null)
            {
                Clear2KObjects();
                ActivateItem(IoC.Get<IPelveTroProvider>().GetMainScreenWindow<IMainScreenSync>(this));

                var syncDevice = IoC.Get<IDataAccess>().SyncDataLayer.SyncDevice;
                syncDevice.PropertyChanged -= DevicePropertyChanged;
                syncDevice.PropertyChanged += DevicePropertyChanged;
                CheckIcon();
                if (isWriteCommunity && syncDevice.ReadOnlyModeState == eReadOnlyStates.NoReadOnly && toAlert)
                {
                    IoC.Get<IWindowManager>().ShowDialog(IoC.Get<IPelveTroProvider>().GetCommunityWindow(syncDevice, _settings.ReadWriteCommunity));
                }
                if (isSnmpWriteCommunity && syncDevice.ReadOnlyModeState == eReadOnlyStates.NoReadOnly && toAlert)
                {
                    IoC.Get<IWindowManager>().ShowDialog(IoC.Get<IPelveTroProvider>().GetEditSnmpUserWindow(syncDevice, _settings.SnmpPassword));
                }
            }
            else if (IoC.Get<IDataAccess>().Link != null)
            {
                // The Link screen hosts the cached main form instead of a fresh one; the SWU
                // callback is wired only when that form is first created.
                IScreen mainScreenPtp = IoC.Get<IPelveTroProvider>().GetMainScreenWindow<IMainScreenPtp>(this);
                if (_oldMain == null)
                {
                    _oldMain = IoC.Get<IPtp2KStandAloneProvider>().MainForm;
                    _oldMain.OnSwuButtonPressed = OpenSwuWindow;
                }
                ((IMainScreenPtp)mainScreenPtp).MainForm = _oldMain;
                ActivateItem(mainScreenPtp);
                // Only the read-write community case is handled for Link, and it does not depend
                // on the ODU set mode.
                if (isWriteCommunity)
                {
                    ((IMainScreenPtp) mainScreenPtp).MainForm.OpenChangeCommunityDialog(_settings.ReadWriteCommunity);
                }
            }
            Application.Current.MainWindow.InvalidateVisual();
            // Cleared only at the end, so a second call that arrives while the screen is being
            // built returns early.
            _isUiInitializationInProcess = false;
        }

        /// <summary>
        /// Closes the trap catcher of the cached Link main form, if one exists, before a different
        /// kind of main screen takes over.
        /// </summary>
        private void Clear2KObjects()
        {
            if (_oldMain != null)
            {
                _oldMain.CloseTrapCatcher();
            }
        }

        /// <summary>
        /// Callback given to the Link main form; it returns null after showing a not-supported
        /// message when no connection exists, otherwise it opens the SWU window inside a host
        /// window and returns it as the manager.
        /// </summary>
        private ISwuManager OpenSwuWindow(List<string> ips)
        {
            if (!IoC.Get<IDataAccess>().IsConnected)
            {
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported,
                    _settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
                return null;
            }
            var dialog = IoC.Get<IPelveTroProvider>().GetOldSwuWindow(ips);
            IoC.Get<IWindowManager>().ShowWindow(IoC.Get<IPelveTroProvider>().GetWfHostWindow(dialog));
            return (ISwuManager)dialog;
        }
        
        /// <summary>
        /// Resets the title and switches the shell back to a new login screen; clearing _logginIn
        /// here lets the next ProcessLogon go through.
        /// </summary>
        public void ActivateLogin(bool firstTime)
        {
            DisplayName = _settings.ManagerName;
            _settings.WithLoginMode = true;
            var loginViewModel = new LoginScreenViewModel { Parent = this };
            if (firstTime)
            {
                // Only the first login screen is seeded with the pre-login result; later ones
                // start empty.
                loginViewModel.Init(LastPreloginResult);
            }
            _logginIn = false;
            ActivateItem(loginViewModel);
            MainIcon = "login";
        }

        /// <summary>
        /// Tears down the current session and logs in again with the values held in the runtime
        /// settings, so they must already have been filled by UpdateSettings or the login screen.
        /// </summary>
        private void Reconnect()
        {
            Disconnect();

            var loginParams = new LoginParams
            {
                IpAddress = _settings.IpAddress,               
                UserType = _settings.UserType,
                ReadOnlyCommunity = _settings.ReadOnlyCommunity,
                ReadWriteCommunity = _settings.ReadWriteCommunity,
                SnmpUserName = _settings.SnmpUserName,
                SnmpPassword = _settings.SnmpPassword,
                WithProxy = _settings.WithProxy,
                ProxyIpAddress = _settings.ProxyIpAddress,
                TrapUser = _settings.TrapUser,
                TrapPassword = _settings.TrapPassword,
                LoginSnmpVersion = _settings.LoginSnmpVersion,
                AuthenticationMode = _settings.AuthenticationMode,
                PrivacyMode = _settings.PrivacyMode
            };
            // A weak delegate is passed so the pending login does not keep this view model alive;
            // the result goes through the same ProcessLogonCallback as a normal login.
            IoC.Get<IDataAccess>().Login(loginParams, false, WeakDelegate.From<AsyncResponceEventArgs<ILoginResult>>(ProcessLogonCallback));
        }

        public void Disconnect()
        {
            // Failure to remove the IsConnected watch is only logged, so the services are still
            // removed afterwards.
            try
            {
                BindNotifier.UnNotifyOn<IDataAccess>(IoC.Get<IDataAccess>(), "IsConnected");
            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().RemoveAllServices();
        }

        /// <summary>
        /// The proxy comparison is made against the previous parameters before they are replaced. A
        /// login already in progress blocks this call unless the proxy address, proxy flag or proxy
        /// port changed, in which case a new login is sent anyway.
        /// </summary>
        internal void ProcessLogon(LoginParams loginParams)
        {
            bool afterAddressChange = ToPerformLoginAfterParamsChange(loginParams);
            _lastLoginParams = loginParams;
            if (_logginIn && !afterAddressChange)
            {
                return;
            }
            _logginIn = true;
            // Settings are written before Login so that Reconnect and the title logic later see
            // the values of this attempt.
            UpdateSettings(loginParams);
            IoC.Get<IDataAccess>().Login(loginParams, true, WeakDelegate.From<AsyncResponceEventArgs<ILoginResult>>(ProcessLogonCallback));
        }

        private bool _isDataInitializing;

        public bool IsDataInitializing
        {
            get
            {
                return _isDataInitializing;
            }
            set
            {
                _isDataInitializing = value;
                NotifyOfPropertyChange(() => IsDataInitializing);
            }
        }
        /// <summary>
        /// Copies the address, user type, SNMP credentials, proxy and security modes into the
        /// runtime settings; the community strings are not copied here.
        /// </summary>
        private void UpdateSettings(LoginParams loginParams)
        {
            _settings.IpAddress = loginParams.IpAddress;
            _settings.UserType = loginParams.UserType;
            _settings.LoginSnmpVersion = loginParams.LoginSnmpVersion;
            _settings.SnmpUserName = loginParams.SnmpUserName;
            _settings.SnmpPassword = loginParams.SnmpPassword;
            _settings.WithProxy = loginParams.WithProxy;
            _settings.ProxyIpAddress = loginParams.ProxyIpAddress;
            _settings.AuthenticationMode = loginParams.AuthenticationMode;
            _settings.PrivacyMode = loginParams.PrivacyMode;
        }

        /// <summary>
        /// On the login screen closing proceeds normally. On a main screen the callback runs only
        /// after the exit question is answered yes, and all other windows are closed first. A Link
        /// screen that reports it cannot be closed leaves the callback unanswered, so the shell
        /// stays open.
        /// </summary>
        public override void CanClose(Action<bool> callback)
        {
            if (ActiveItem is IMainScreenPtp && !((IMainScreenPtp)ActiveItem).CanBeClosed)
            {
                return;
            }
            if (ActiveItem is LoginScreenViewModel)
            {
                base.CanClose(callback);
            }
            else
            {
                if (WantToExit)
                {
                    IoC.Get<IWindowFactory>().CloseAllWindows();
                    base.CanClose(callback);
                }
            }
        }

        /// <summary>
        /// Asks whether to exit, and shows a dialog as a side effect of reading it. Only sector and
        /// CPE direct devices are checked for an open SWU window, which blocks the exit with a
        /// message and returns false.
        /// </summary>
        public bool WantToExit
        {
            get
            {
                var datalayer = IoC.Get<IDataAccess>().DataLayer;
                IDevice device = null;
                if (datalayer is ISector)
                {
                    device = IoC.Get<IDataAccess>().Sector.Bts;
                }
                if (datalayer is ICpeDataLayer)
                {
                    device = IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect;
                }
                if (device != null && IoC.Get<IWindowFactory>().IsWindowOpened<IWFHostScreenViewModel>(device, "SWU"))
                {
                    MessageBoxViewModel.Show(GlobalResource.frmMDIMsg_CloseSWUwindow, _settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.Asterisk, false);
                    return false;
                }

                string msg = string.Format(GlobalResource.frmMDIMsg_WantToExit + " {0}?", _settings.ManagerName);
                // A Wi-Fi warning is added only when the local device is accessible and its
                // Ethernet Wi-Fi power mode is Enabled or Service.
                if (datalayer != null && datalayer.LocalDevice != null)
                {
                    if (datalayer.LocalDevice.IsAccessible)
                    {
                        var bts = datalayer.LocalDevice;
                        if (bts.Ethernet.WiFiPowerMode == WiFiPowerModes.Enabled || bts.Ethernet.WiFiPowerMode == WiFiPowerModes.Service)
                        {
                            msg += Environment.NewLine + GlobalResource.WifiEnabledWarning;
                        }
                    }
                }
                // A Link data layer gets the system message box; the other data layers use
                // MessageBoxViewModel.
                if (IoC.Get<IDataAccess>().DataLayer is ILink)
                {
                    return ExitQuestionWinForm(msg);
                }
                return ExitQuestionWpf(msg);
            }
        }

        public void DeactivateItem<T>(T item, bool close)
        {
            // The item is cast with as, so a value that is not an IScreen reaches the base class
            // as null.
            base.DeactivateItem(item as IScreen, close);
        }

        private static bool ExitQuestionWpf(string msg)
        {
            MessageBoxResult ret = MessageBoxViewModel.Show(msg, IoC.Get<IRuntimeSettings>().ManagerName, MessageBoxButton.YesNo, MessageBoxImage.Question);
            // A box closed without a choice (None) counts as yes, so the application exits.
            return ret == MessageBoxResult.Yes || ret == MessageBoxResult.None;
        }

        private static bool ExitQuestionWinForm(string msg)
        {
            // Only an explicit Yes allows exit here.
            return (MessageBox.Show(msg, IoC.Get<IRuntimeSettings>().ManagerName, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes);
        }

        public string MainIcon
        {
            get
            {
                return _mainIcon;
            }
            set
            {
                // Equal values are skipped so the view is not notified again for unchanged status
                // strings, which CheckIcon can produce on each Status or LinkState event.
                if (_mainIcon == value)
                {
                    return;
                }
                _mainIcon = value;
                NotifyOfPropertyChange(() => MainIcon);
            }
        }

        /// <summary>
        /// True when the proxy address, proxy flag or proxy port differs from the previous login;
        /// other fields such as the IP address do not count.
        /// </summary>
        private bool ToPerformLoginAfterParamsChange(LoginParams paramsToCompare)
        {
            return paramsToCompare.ProxyIpAddress != _lastLoginParams.ProxyIpAddress ||
                    paramsToCompare.WithProxy != _lastLoginParams.WithProxy || paramsToCompare.ProxyPort != _lastLoginParams.ProxyPort;
        }

        /// <summary>
        /// Handles the first login reply. Errors either continue read-only, show a version dialog
        /// or end the attempt; a reply passes the local-connection check, then any warnings are
        /// shown and answered, and success reaches OnLogonSuccess directly or through
        /// ContinueLogin.
        /// </summary>
        private void ProcessLogonCallback(AsyncResponceEventArgs<ILoginResult> e)
        {
            MessageBoxResult result = MessageBoxResult.None;

            ContinueLoginParams cparams = new ContinueLoginParams();
            if (e.Error != null)
            {
                // Error messages and the read-only fallback apply only while no data layer exists;
                // with a data layer the error just ends the attempt through LogonCallbackReturn.
                if (IoC.Get<IDataAccess>().DataLayer == null)
                {
                    if (e.Error.Description.Equals(GlobalConsts.WmuxInValidReadWriteCommunity))
                    {
                        // In Alternate SNMP mode with a user name the invalid write community is
                        // accepted silently and the login continues read-only, with no question to
                        // the user.
                        if (_settings.SnmpWorkingMode == GlobalConsts.SnmpMode.Alternate && !string.IsNullOrEmpty(_settings.SnmpUserName))
                        {
                            cparams.ReadOnly = true;
                            _settings.UserType = eUserType.READ_ONLY;
                            if (!DisplayName.Contains(GlobalConsts.ReadOnlyCaption))
                            {
                                DisplayName = DisplayName + " " + GlobalConsts.ReadOnlyCaption;
                            }
                            IoC.Get<IDataAccess>().ContinueLogin(cparams, WeakDelegate.From<AsyncResponceEventArgs<ILoginResult>>(ProcessContinueLogonCallback));
                            return;
                        }

                        // Otherwise the user chooses: Yes continues read-only, No ends the
                        // attempt, and any other result returns with _logginIn still set.
                        result = MessageBoxViewModel.Show(GlobalConsts.WmuxInValidReadWriteCommunity + Environment.NewLine +
                            GlobalResource.genMsg_IF_CONTINUE, GlobalResource.frmLoginTitle, MessageBoxButton.YesNo, MessageBoxImage.None);
                        if (result == MessageBoxResult.Yes)
                        {
                            cparams.ReadOnly = true;
                            _settings.UserType = eUserType.READ_ONLY;
                            if (!DisplayName.Contains(GlobalConsts.ReadOnlyCaption))
                            {
                                DisplayName = DisplayName + " " + GlobalConsts.ReadOnlyCaption;
                            }
                            IoC.Get<IDataAccess>().ContinueLogin(cparams, WeakDelegate.From<AsyncResponceEventArgs<ILoginResult>>(ProcessContinueLogonCallback));
                        }
                        else if (result == MessageBoxResult.No)
                        {
                            LogonCallbackReturn();
                        }
                        return;
                        
                    }

                    // A reply naming an unsupported version opens the version dialog instead of an
                    // error box, and LogonCallbackReturn is not called on this path.
                    if(e.Error.Description.Contains(GlobalResource.UnsupportedVersionMessage))
                    {
                        HandleRejectableConnection();
                        return;
                    }

                    MessageBoxViewModel.Show(e.Error.Description, GlobalResource.frmLoginTitle, MessageBoxButton.OK, MessageBoxImage.None);
                }
                LogonCallbackReturn();
                return;
            }

            // A cancelled local-connection prompt stops here; ToProceedWithLocalConnection has
            // already cleared _logginIn.
            if (e.Responce != null && !ToProceedWithLocalConnection(e.Responce.LocalConnectionMode))
            {
                return;
            }

            if (e.Responce != null && e.Responce.Warnings != null && e.Responce.Warnings.Count > 0)
            {
                // The number passed is only the initial capacity of the builder; each warning is
                // preceded by an empty line.
                var sb = new System.Text.StringBuilder(e.Responce.Warnings.Count);
                foreach (string reason in e.Responce.Warnings)
                {
                    sb.AppendLine().AppendLine(reason);
                }
                if (e.Responce.IsOtaConnection)
                {
                    // The always option is offered for projects other than Safran, SKYEDGE_II and
                    // PTP25600 when a login screen exists; Safran and SKYEDGE_II get it only for
                    // the Conversion sub-project, whatever the login mode.
                    bool addAlways = _settings.ProjectType != GlobalConsts.eProjectType.Safran &&
                                     _settings.ProjectType != GlobalConsts.eProjectType.SKYEDGE_II &&
                                     _settings.ProjectType != GlobalConsts.eProjectType.PTP25600 && _settings.WithLoginMode;

                    if( _settings.ProjectType == GlobalConsts.eProjectType.Safran 
                        || _settings.ProjectType == GlobalConsts.eProjectType.SKYEDGE_II )
                    {
                        if( _settings.SubProjectType == GlobalConsts.SubProjectTypes.Conversion )
                        {
                            addAlways = true;
                        }
                    }

                    var register = false;
                    // A stored answer is reused without asking; register then stays false, so the
                    // answer is never added to the dictionary a second time.
                    if (!_settings.SavedMessages.ContainsKey(GlobalConsts.eSavedMessages.OtaConnectDialogResult))
                    {
                        result = MessageBoxViewModel.ShowOtaMessage(sb.ToString(),
                                                                    GlobalResource.genTxtOverTheAir + " - " +
                                                                    _settings.IpAddress,
                                                                    MessageBoxImage.Warning,
                                                                    GlobalResource.genTxtResponseText,
                                                                    addAlways, _settings.WithLoginMode,
                                                                    out register);
                    }
                    else
                    {
                        result = _settings.SavedMessages[GlobalConsts.eSavedMessages.OtaConnectDialogResult];
                    }
                    // Cancel ends the attempt, Yes continues read-only, No puts the reply's local
                    // IP address into the login screen and ends the attempt; any other answer
                    // continues with read-write access unless the community check below forces
                    // read-only.
                    if (result == MessageBoxResult.Cancel)
                    {
                        LogonCallbackReturn();
                        return;
                    }
                    if (result == MessageBoxResult.Yes)
                    {
                        cparams.ReadOnly = true;
                        if (!DisplayName.Contains(GlobalConsts.ReadOnlyCaption))
                        {
                            DisplayName = DisplayName + " " + GlobalConsts.ReadOnlyCaption;
                        }
                    }
                    else if (result == MessageBoxResult.No)
                    {
                        if (_settings.WithLoginMode && ActiveItem is LoginScreenViewModel)
                        {
                            ((LoginScreenViewModel)ActiveItem).IpAddress = e.Responce.LocalIpAddress;
                        }
                        LogonCallbackReturn();
                        return;
                    }
                    if (register)
                    {
                        _settings.SavedMessages.Add(GlobalConsts.eSavedMessages.OtaConnectDialogResult, result);
                    }
                    // Even after a read-write answer, a reply that marks the read-write community
                    // invalid forces read-only.
                    if (!e.Responce.IsReadWriteCommunityValid)
                    {
                        cparams.ReadOnly = true;
                        if (!DisplayName.Contains(GlobalConsts.ReadOnlyCaption))
                        {
                            DisplayName = DisplayName + " " + GlobalConsts.ReadOnlyCaption;
                        }
                    }
                    IoC.Get<IDataAccess>().ContinueLogin(cparams, WeakDelegate.From<AsyncResponceEventArgs<ILoginResult>>(ProcessContinueLogonCallback));
                }
                else
                {
                    MessageBoxButton btns;
                    // Only the Error_6 type lets the user choose: the continue question is added,
                    // Yes continues read-only and No ends the attempt; with the OK button the
                    // login finishes as it stands, without ContinueLogin.
                    if (e.Responce.ErrorType == GlobalConsts.eNotifyIcon.Error_6)
                    {
                        btns = MessageBoxButton.YesNo;
                        sb.AppendLine().AppendLine(GlobalResource.genMsg_IF_CONTINUE);
                    }
                    else
                    {
                        btns = MessageBoxButton.OK;
                    }
                    result = MessageBoxViewModel.Show(sb.ToString(), GlobalResource.frmLoginTitle, btns, MessageBoxImage.Asterisk);
                    if (result == MessageBoxResult.No)
                    {
                        LogonCallbackReturn();
                        return;
                    }
                    if (result == MessageBoxResult.Yes)
                    {
                        cparams.ReadOnly = true;
                        if (!DisplayName.Contains(GlobalConsts.ReadOnlyCaption))
                        {
                            DisplayName = DisplayName + " " + GlobalConsts.ReadOnlyCaption;
                        }
                        IoC.Get<IDataAccess>().ContinueLogin(cparams, WeakDelegate.From<AsyncResponceEventArgs<ILoginResult>>(ProcessContinueLogonCallback));
                        return;
                    }
                    //if user press OK
                    OnLogonSuccess();
                }
                return;
            }

            OnLogonSuccess();
        }

        /// <summary>
        /// Only broadcast addresses prompt the user. A ReadOnly connection mode turns on read-only
        /// mode before asking; otherwise a read-write permission message is shown with an option
        /// the user can clear. Cancel clears _logginIn and returns false without shutting down.
        /// </summary>
        private bool ToProceedWithLocalConnection(GlobalConsts.LocalConnectionModes connectionMode)
        {
            bool isReadWrite = true;
            if (_settings.IpAddress.Equals(GlobalConsts.WmuxBroadcast) || _settings.IpAddress.Equals(GlobalConsts.BROADCAST_IP_ADDRESS))
            {
                string readOnlyMessage;
                if (connectionMode == GlobalConsts.LocalConnectionModes.ReadOnly)
                {
                    _settings.IsReadOnlyMode = true;
                    readOnlyMessage = string.Empty;
                }
                else
                {
                    readOnlyMessage = GlobalResource.LocalConnectionReadWritePermission;
                }
                if (MessageBoxViewModel.Show(GlobalResource.frmLoginMsg_UseLocal, out isReadWrite, readOnlyMessage,
                    GlobalResource.frmLoginTitle, MessageBoxButton.OKCancel, MessageBoxImage.Exclamation) == MessageBoxResult.Cancel)
                {
                    _logginIn = false;
                    return false;
                }
            }

            // For other addresses isReadWrite stays true, so read-only mode is changed only when
            // the user cleared read-write in the prompt.
            if (!isReadWrite && !_settings.IsReadOnlyMode)
            {
                _settings.IsReadOnlyMode = true;
            }
            
            return true;
        }

        /// <summary>
        /// Handles the reply to ContinueLogin; a reply without an error is still rejected unless
        /// one of the five data layers exists.
        /// </summary>
        private void ProcessContinueLogonCallback(AsyncResponceEventArgs<ILoginResult> e)
        {
            if (e.Error != null)
            {
                if (IoC.Get<IDataAccess>().DataLayer == null)
                {
                    MessageBoxViewModel.Show(e.Error.Description, GlobalResource.frmLoginTitle, MessageBoxButton.OK, MessageBoxImage.None);
                }
                LogonCallbackReturn();
                return;
            }
            if (IoC.Get<IDataAccess>().Sector == null && IoC.Get<IDataAccess>().Link == null &&
                IoC.Get<IDataAccess>().CpeDataLayer == null && IoC.Get<IDataAccess>().PtpDataLayer == null && IoC.Get<IDataAccess>().SyncDataLayer == null)
            {
                MessageBoxViewModel.Show("Data layer not created", GlobalResource.frmLoginTitle, MessageBoxButton.OK, MessageBoxImage.None);
                LogonCallbackReturn();
                return;
            }
            OnLogonSuccess();
        }

        /// <summary>
        /// Ends a login attempt. Without a login screen there is nothing to return to, so the
        /// application shuts down.
        /// </summary>
        private void LogonCallbackReturn()
        {
            _logginIn = false;
            if (!_settings.WithLoginMode)
            {
                Application.Current.Shutdown();
            }
        }

        private void UpdateReadOnlyStateTitle(IDevice device)
        {
            if (device == null)
            {
                return;
            }
            // Any state above NoReadOnly counts as read-only, so this relies on the enum order.
            // The caption is added or removed only when the title does not already match, so the
            // trap catcher logs one entry per actual change.
            if (device.ReadOnlyModeState > eReadOnlyStates.NoReadOnly)
            {
                if (!DisplayName.Contains(GlobalConsts.ReadOnlyCaption))
                {
                    DisplayName = DisplayName + " " + GlobalConsts.ReadOnlyCaption;
                    if (IoC.Get<IDataAccess>().MpTrapCatcherManager != null)
                    {
                        IoC.Get<IDataAccess>().MpTrapCatcherManager.AddTrapToList(GlobalResource.frmMDIMsg_ReadOnlyActivated, GlobalConsts.eTrapType.Information, "", GlobalResource.frmLoggerMsg_Internal, "");
                    }
                }
            }
            else
            {
                if (DisplayName.Contains(GlobalConsts.ReadOnlyCaption))
                {
                    DisplayName = DisplayName.Replace(" " + GlobalConsts.ReadOnlyCaption, "");
                    if (IoC.Get<IDataAccess>().MpTrapCatcherManager != null)
                    {
                        IoC.Get<IDataAccess>().MpTrapCatcherManager.AddTrapToList(GlobalResource.frmMDIMsg_ReadOnlyDeactivated, GlobalConsts.eTrapType.Information, "", GlobalResource.frmLoggerMsg_Internal, "");
                    }
                }
            }
            
        }

        /// <summary>
        /// Kept so that the first login screen can be initialised from it in ActivateLogin.
        /// </summary>
        IPreLoginResult LastPreloginResult { get; set; }
        private void PreLoginCallback(AsyncResponceEventArgs<IPreLoginResult> e)
        {
            // Stored before the error checks, so it may hold null or the result of a failed
            // pre-login.
            LastPreloginResult = e.Responce;
            if (e.Error != null)
            {
                MessageBoxViewModel.Show(e.Error.Description, String.Empty,
                                        MessageBoxButton.OK, MessageBoxImage.Exclamation);
                // A pre-login failure or an empty result is fatal: a message is shown and the
                // application shuts down.
                Application.Current.Shutdown();
                return;
            }
            
            if (e.Responce == null)
            {
                MessageBoxViewModel.Show("General Error", String.Empty,
                                        MessageBoxButton.OK, MessageBoxImage.Exclamation);
                Application.Current.Shutdown();
                return;
            }

            InitVersion();
            // Without a login screen the pre-login values are used for an immediate login, and the
            // trap user, SNMP version and security modes are taken from the runtime settings.
            if (e.Responce.WithLogin)
            {
                ActivateLogin(true);
            }
            else
            {
                _settings.WithLoginMode = false;
                ProcessLogon(new LoginParams
                {
                    IpAddress = e.Responce.IpAddresss,                   
                    UserType = e.Responce.UserType,
                    ReadOnlyCommunity = e.Responce.ReadOnlyCommunity,
                    ReadWriteCommunity = e.Responce.ReadWriteCommunity,
                    SnmpUserName = e.Responce.SnmpUserName,
                    SnmpPassword = e.Responce.SnmpPassword,
                    WithProxy = e.Responce.WithProxy,
                    ProxyIpAddress = e.Responce.ProxyIpAddress,
                    ProxyPort = e.Responce.ProxyPort,
                    WithLogin = e.Responce.WithLogin,
                    OduEndPointPort = e.Responce.EndPointPort,
                    TrapUser = _settings.TrapUser,
                    TrapPassword = _settings.TrapPassword,
                    LoginSnmpVersion = _settings.LoginSnmpVersion,
                    AuthenticationMode = _settings.AuthenticationMode,
                    PrivacyMode = _settings.PrivacyMode
                });
            }
        }

        private void InitVersion()
        {
            var version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString().Split('.');
            if (version.Length != 4)
            {
                return;
            }
            if (version[2].Length == 1)
            {
                version[2] = "0" + version[2];
            }
            _settings.Version = version[0] + "." + version[1] + "." + version[2];
            _settings.Build = version[3];
        }

        /// <summary>
        /// IPv4 text becomes an http URL; IPv6 text is wrapped in square brackets as URLs require.
        /// Unparsable text and other address families give the text "Invalid address" rather than
        /// an exception.
        /// </summary>
        private string GetUrlToNavigate(String addressString)
        {
            IPAddress ipAddress;
            if(!IPAddress.TryParse(addressString, out ipAddress))
            {
                return "Invalid address";
            }
            switch(ipAddress.AddressFamily)
            {
                case AddressFamily.InterNetwork:
                    return string.Format("http://{0}", addressString);
                case AddressFamily.InterNetworkV6:
                    return string.Format("http://[{0}]", addressString);
            }

            return "Invalid address";
        }


        private void HandleRejectableConnection()
        {
            var vm = new UnsupportedVersionViewModel(GetUrlToNavigate(_settings.IpAddress));            
            // The dialog returns a nullable bool; any value, true or false, shuts the application
            // down, and only a null result leaves it running.
            var urlActivated = IoC.Get<Caliburn.Micro.IWindowManager>().ShowDialog(vm, null);
            if(urlActivated.HasValue)
            {
                Application.Current.Shutdown();
            }
        }
    }
}
