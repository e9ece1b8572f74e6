/*
 * Drives the field-test application's lifecycle. UI calls and data-layer callbacks become events
 * for an FtaStateMachine, which calls back into the On...Active methods; those set
 * ApplicationState, the working mode and the connection states in the shared data service. The
 * device is reached through an IDataAccess login, with a two-second retry loop for one-time logins
 * and a full reconnect when the data layer drops; the device counts as connected only once monitor
 * data arrives. Working orders are read from a local file first and then refreshed from the
 * server, and a scheduler timer repeats that refresh while orders are shown or after the app
 * stops. Results are serialized to files and handed to the HTTP helper for upload.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Windows.Threading;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALImpl.Classes.Fta.Helpers;
using WmuxDALImpl.Fta.Data;
using WmuxDALImpl.Fta.Helpers;
using WmuxDALImpl.StateMachines;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.SiteSurveyor;
using VelmeVan.Util;
using System.Timers;
using BLConsts = WmuxCommonCS.BLConsts;
using IoC = Caliburn.Micro.IoC;

namespace WmuxDALImpl.Fta
{
    public class FtaProcessController : Model, IFtaProcessController, IDisposable, IFtaStateMachineOwner
    {
        // The unit's address when the settings hold none: app setting "ftadeviceip" (192.168.1.1 on the field units).
        private static readonly string DEFAULT_IP_ADDRESS = GlobalMethods.GetAppSettingsKey("ftadeviceip");
        private const int ONLINE_RETRY_INTERVAL = 5000;
        /// <summary>
        /// Refresh period while orders are shown: every 30000 ms TryConnectToServer reloads the
        /// orders and then uploads pending results.
        /// </summary>
        private const int UPLOAD_FILES_INTERVAL = 30000;
        /// <summary>
        /// One-time login retries wait a fifth of this: 10000 * 0.2 = 2000 ms.
        /// </summary>
        private const int TRY_CONNECT_TO_DEVICE = 10000;
        private const int TRY_CONNECT_TO_SERVER_SHORT = 30000;
        /// <summary>
        /// Refresh period after the app stops with a project loaded: 300000 ms, five minutes.
        /// </summary>
        private const int TRY_CONNECT_TO_SERVER_LONG = 300000;
        private readonly IFtaSharedDataService _sharedData;
        private readonly IRuntimeSettings _settings;
        private readonly FtaSerializationHelper _parceHelper;
        private readonly IFtaStateMachine _stateMachine;
        private Action _initAppCallBack;
        private ILocalDevice _localDevice;
        private IUserDataLayer _dataLayer;
        private readonly HttpCommunicationHelper _httpHelper;
        private IWorkingOrdersCollection _internalWorkingOrders;
        private BLConsts.eBtsStates _linkState;
        private readonly TimerComponent _scheduleTimer;
        /// <summary>
        /// Registry debug switches read in Init; when set they replace the mode detected from the
        /// product in the state callbacks.
        /// </summary>
        private bool _forceSiteSurvey;
        private bool _forceCommission;
        /// <summary>
        /// Set by OpenProject and cleared once a local orders file is found or the first error has
        /// been reported, so ServerCommunicationError fires at most once per opening and only when
        /// there was no local copy.
        /// </summary>
        private bool _notifyServerError;
        private FtaApplicationStates _applicationState;
        /// <summary>
        /// Gate for AggregateConnectionState: set when the user picks manual mode or orders are
        /// first loaded, cleared when the app stops.
        /// </summary>
        private bool _isUserInputDone;
        private readonly FtaConfigHelper _configHelper;
        private bool _isAnyTestRunning;
        private readonly ITilesDownloadHelper _tilesHelper;
        /// <summary>
        /// True while a login started by app login or an IP change has not yet succeeded; failed
        /// logins in this state are retried by _oneTimeConnectionTimer.
        /// </summary>
        private bool _oneTimeConnection;
        private Timer _oneTimeConnectionTimer;

        public event Action<FtaApplicationStates> ApplicationStateChanged;
        public event Action<WorkingOrderDownloadStatus> ServerCommunicationError;
        public event Action<NavigationItems> NavigationItemChanged;

        public BLConsts.eBtsStates LinkState
        {
            get { return _linkState; }
            set
            {
                _linkState = value;
                NotifyOfPropertyChange(() => LinkState);
            }
        }

        public IFtaConfigHelper ConfigHelper { get { return _configHelper; } }

        public FtaApplicationStates ApplicationState
        {
            get { return _applicationState; }
            set
            {
                _applicationState = value;

                if (ApplicationStateChanged != null)
                {
                    // The event is raised on the UI thread with the captured value, while the
                    // property-change notification below is raised on the caller's thread.
                    Dispatch.OnUiThread(() => ApplicationStateChanged(value));
                }
                NotifyOfPropertyChange(() => ApplicationState);
            }
        }

        public IWorkingOrdersCollection WorkingOrders { get { return _internalWorkingOrders; } }

        public string DefaultIpAddress
        {
            get { return DEFAULT_IP_ADDRESS; }
        }

        public bool IsSkipAlignmentAllowed
        {
            get
            {
                // Before login _localDevice is null, so only the registry switch counts.
                return FtaRegistryReaderHelper.DebugNoAlignmentAllowedViaReg() ||
                       (_localDevice as IBts) != null;
            }
        }

        public bool IsDebugModeActive
        {
            get { return FtaRegistryReaderHelper.IsDebugModeActiveViaReg();  }
        }

        public bool IsAnyTestRunning
        {
            get { return _isAnyTestRunning; }
            set
            {
                _isAnyTestRunning = value;
                NotifyOfPropertyChange(() => IsAnyTestRunning);
            }
        }

        public FtaProcessController()
        {
            _stateMachine = new FtaStateMachine(this);
            _scheduleTimer = new TimerComponent(ONLINE_RETRY_INTERVAL);
            _parceHelper = new FtaSerializationHelper();
            _httpHelper = new HttpCommunicationHelper();

            _tilesHelper = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ITilesDownloadHelper>();

            _configHelper = new FtaConfigHelper();

            _sharedData = IoC.Get<IFtaSharedDataService>();
            _settings = IoC.Get<IRuntimeSettings>();
        }

        public void Init(Action act)
        {
            _initAppCallBack = act;

            // Must be copied before any orders are read, because the orders file name is built
            // from ProjectId.
            _sharedData.ProjectId = _settings.FtaProjectId;
            // The folders the HTTP helper writes the orders files into and lists the results of.
            System.IO.Directory.CreateDirectory(_sharedData.WorkingOrdersPath);
            System.IO.Directory.CreateDirectory(_sharedData.ResultsPath);

            // Pre-login initialisation with the process's command-line arguments; its completion
            // only runs the callback stored above, on the UI thread, whatever the result.
            IoC.Get<IDataAccess>().InitApplication(Environment.GetCommandLineArgs(), InitAppCallback);

            UnPackMapTilesZip();

            _forceSiteSurvey = FtaRegistryReaderHelper.DebugFtaForceSiteSurveyProductViaReg();
            _forceCommission = FtaRegistryReaderHelper.DebugFtaForceCommissionProductViaReg();
        }

        public void StoreSiteWalkOutputData(List<ITputChannelData> dataList)
        {
            // The current order is marked as having results before the file is written, then the
            // HTTP helper is asked to upload pending files; CurrentOrder must be set, since its ID
            // goes into both the results and the file name.
            Results results = new Results();
            results.SiteWalkResults.InitData(dataList, _sharedData.CurrentOrder.ID);
            _parceHelper.UpdateCurrentOrderStatus();
            _parceHelper.StoreDataToFile(results);
            _httpHelper.CheckFilesToSend();
        }

        public void StoreInstallationOutputData(ICommissionOutputData outputData)
        {
            // Unlike the site-walk path, the current order is not marked as having results here.
            Results results = new Results();
            results.CommissioningResults.InitData(outputData);
            _parceHelper.StoreDataToFile(results);
            _httpHelper.CheckFilesToSend();
        }

        public void InitConfigHelper(Action iniCbwCallBack)
        {
            (IoC.Get<IDataAccess>().DataLayer.LocalDevice).GetDataRequest(BLConsts.eMPBLInterrupts.FTA_CBW_First_Config_Request, (e) =>
            {
                // Only a response with no error and SNMP status ERR_NONE runs the callback,
                // marshalled to the UI thread; on failure the error is logged and the callback
                // never runs.
                if (e.Error == null && e.Responce != null && e.Responce.ErrorStatus == GlobalConsts.ErrorStatusSNMP.ERR_NONE)
                {
                    if (iniCbwCallBack != null)
                    {
                        Dispatch.OnUiThread(iniCbwCallBack);
                    }
                }
                else
                {
                    ErrorLogger.AddToLog("WinTouch ERROR: ChannelBandwidthInitData returned with error");
                }
            });
        }

        public void ChangeIp(string ipAddress)
        {
            GlobalMethods.Log("IP changed " + ipAddress, true);
            // A connected device is disconnected first; otherwise a pending one-time retry timer
            // is stopped so it does not start a second login alongside the one below.
            if (_sharedData.DeviceConnectionState == ConnectionStates.CONNECTED)
            {
                Disconnect();
                GlobalMethods.Log("device connected - Logout out " + ipAddress, true);
            }
            else
            {
                KillConnectionTimer();
            }

            IoC.Get<IDataAccess>().Logout();
            // The login below reads the address from _settings.IpAddress, not from the parameter;
            // as a one-time login, a failure keeps retrying every 2000 ms until it succeeds.
            _oneTimeConnection = true;
            Reconnect(_oneTimeConnection);
        }

        /// <summary>
        /// Chooses the state-machine event from two facts: whether a local project exists and
        /// whether the device is connected. For example, a loaded project with the device
        /// disconnected sends OrderSelectionWhenAnyConnected.
        /// </summary>
        public void AggregateConnectionState()
        {
            // Nothing is sent until the user has chosen manual mode or opened a project.
            if (!_isUserInputDone)
            {
                return;
            }

            //skip loading only if project not exists on local directory and server connection is still pending
            if (!_sharedData.IsProjectExists &&
                _sharedData.ServerConnectionState == ConnectionStates.CONNECTING)
            {
                return;
            }

            // project exists and connected to device
            //WorkingMode: Online (blue)		
            if (_sharedData.IsProjectExists && _sharedData.DeviceConnectionState == ConnectionStates.CONNECTED)
            {
                SendEvent(FtaEventIds.ManualSelectionWhenAnyConnected);
                return;
            }

            // project exists and not connected to device
            //WorkingMode: Logged user
            if (_sharedData.IsProjectExists && _sharedData.DeviceConnectionState != ConnectionStates.CONNECTED)
            {
                SendEvent(FtaEventIds.OrderSelectionWhenAnyConnected);
                return;
            }

            // project not exists and not connected to device
            //WorkingMode: Logged user
            if (!_sharedData.IsProjectExists && _sharedData.DeviceConnectionState != ConnectionStates.CONNECTED)
            {
                SendEvent(FtaEventIds.OnlyNotExistProjectWhenDeviceDisConnected);
                return;
            }

            // project not exists and connected to device
            //WorkingMode: Manual
            if (!_sharedData.IsProjectExists && _sharedData.DeviceConnectionState == ConnectionStates.CONNECTED)
            {
                SendEvent(FtaEventIds.ManualSelectionWhenOnlyNotExistDeviceConnected);
            }
        }

        /// <summary>
        /// Exact, case-sensitive comparison with the configured PIN; a null password throws. Only a
        /// match sends PasswordValidated.
        /// </summary>
        public bool PasswordValidation(string password)
        {
            if (password.Equals(_settings.FtaPinCode))
            {
                SendEvent(FtaEventIds.PasswordValidated);
                return true;
            }
            return false;
        }

        public void BackToStartRequest()
        {
            SendEvent(FtaEventIds.BackToStart);
        }

        public void ChangeProjectRequest()
        {
            SendEvent(FtaEventIds.ChangeProject);
        }

        // open project 
        //(“Open project” button after project code approved)
        public void OpenProject()
        {
            // Marks the server as connecting and arms a one-time error notification before loading
            // orders.
            _sharedData.UpdateServerConnectionState(ConnectionStates.CONNECTING);
            _notifyServerError = true;
            _sharedData.IsManualMode = false;
            GetWorkingOrderData();
        }

        public void StartTest()
        {
            // The flag is set before the event is sent, so the state callbacks run by SendEvent
            // already see a running test.
            IsAnyTestRunning = true;
            SendEvent(FtaEventIds.StartProcessing);
        }

        public void FinishTest()
        {
            IsAnyTestRunning = false;
        }

        public void ManualModeSelected()
        {
            // Setting the gate first lets later connection changes get through
            // AggregateConnectionState.
            _isUserInputDone = true;
            SendEvent(FtaEventIds.ManualSelection);
        }

        public void StopApplication()
        {
            SendEvent(FtaEventIds.UserAppLogOut);
        }

        public void StartApplication()
        {
            // UserAppLogIn send and process
            GlobalMethods.Log("Sent event user Logged in. ", true);
            SendEvent(FtaEventIds.UserAppLogIn);
        }

        public void IvokeNavigationItemChange(NavigationItems item)
        {
            if (NavigationItemChanged != null)
            {
                Dispatch.OnUiThread(() => NavigationItemChanged(item));
            }
        }

        /// <summary>
        /// Runs when a login started by Reconnect completes. A failure marks the device
        /// disconnected and, for one-time logins, schedules a retry. Success subscribes to the new
        /// data layer's events.
        /// </summary>
        private void ProcessLogonCallback(AsyncResponceEventArgs<ILoginResult> result)
        {
            if (result.Error != null)
            {
                GlobalMethods.Log("Login failed ", true);
                _sharedData.UpdateDeviceConnectionState(ConnectionStates.DISCONNECTED);
                if (_oneTimeConnection)
                {
                    // Retry after 10000 * 0.2 = 2000 ms. The handler runs on a thread-pool thread
                    // and disposes the timer first, so it fires once. It then logs in again with
                    // the flag still set, repeating until a login succeeds or the timer is killed.
                    _oneTimeConnectionTimer = new Timer(TRY_CONNECT_TO_DEVICE*0.2);
                    _oneTimeConnectionTimer.Elapsed += (sender, args) =>
                    {
                        KillConnectionTimer();
                        Reconnect(_oneTimeConnection);
                    };
                    _oneTimeConnectionTimer.Start();
                   
                }
                return;
            }
            // A successful login ends the one-time retry loop.
            _oneTimeConnection = false;
            _dataLayer = IoC.Get<IDataAccess>().DataLayer;

            if (_dataLayer != null)
            {
                _localDevice = IoC.Get<IDataAccess>().DataLayer.LocalDevice;
                // The device is marked CONNECTED only by the first monitor update, not here;
                // Disconnect removes these handlers again.
                _dataLayer.OnDisconnected += DataLayerOnDisconnected;
                _dataLayer.MoitorDataUpdated += DataLayerOnMoitorDataUpdated;
                GlobalMethods.Log("Login succeed ", true);
            }
            else
            {
                ErrorLogger.addToLog("Data layer not created!", "ProcessLogonCallback()", LogLevel.DEBUG_ERROR);
                _sharedData.UpdateDeviceConnectionState(ConnectionStates.DISCONNECTED);
                GlobalMethods.Log("Data layer not created!", true);
            }
        }

        /// <summary>
        /// Does nothing when no retry timer exists; otherwise stops and disposes it so no further
        /// retry fires.
        /// </summary>
        private void KillConnectionTimer()
        {
            if (_oneTimeConnectionTimer != null)
            {
                _oneTimeConnectionTimer.Enabled = false;
                _oneTimeConnectionTimer.Dispose();
                _oneTimeConnectionTimer = null;
            }
        }

        private void DataLayerOnDisconnected(object sender, EventArgs eventArgs)
        {
            GlobalMethods.Log("Data layer disconnected!", true);
            //when SNMP connection lost, FTA mode change to online mode
            _sharedData.FtaWorkingMode = FtaModes.Online;
            // Reconnects with oneTime false, so a failed login after a dropped link is not retried
            // by the timer.
            Disconnect();
            Reconnect(false);
        }

        /// <summary>
        /// Runs on every monitor update, so the working mode and link state are re-derived each
        /// time.
        /// </summary>
        private void DataLayerOnMoitorDataUpdated(ILocalDeviceMonitorData localDeviceMonitorData)
        {
            // Forced modes skip this detection; they are applied in the state callbacks instead.
            if (!_forceSiteSurvey && !_forceCommission)
            {
                // The mode is SiteWalk when the product ID contains any of the four listed IDs,
                // otherwise Commission. Commission is then turned into SiteWalk when the device
                // reports an active site survey.
                _sharedData.FtaWorkingMode = _localDevice.Product.ProductId.Contains("5KJ/F58/PTP/FCC/INT/BSA") ||
                                  _localDevice.Product.ProductId.Contains("5KJ/F54/PTP/ETSI/INT/BSA") ||
                                  _localDevice.Product.ProductId.Contains("5KJ/F35/PTP/FCC/INT/BSA") ||
                                  _localDevice.Product.ProductId.Contains("5KJ/F35/PTP/ETSI/INT/BSA")
                                      ? FtaModes.SiteWalk
                                      : FtaModes.Commission;
                //when user logged from another location, site surbey status may be changed
                if (_sharedData.FtaWorkingMode != FtaModes.SiteWalk)
                {
                    ILocalDevice localDevice = IoC.Get<IDataAccess>().DataLayer.LocalDevice;
                    if (localDevice != null && localDevice.GlobalData != null)
                    {
                        _sharedData.FtaWorkingMode = localDevice.GlobalData.IsSiteSurveyActive ? FtaModes.SiteWalk : FtaModes.Commission;
                    }
                }
            }
            _sharedData.UpdateDeviceConnectionState(ConnectionStates.CONNECTED);

            LinkState = localDeviceMonitorData.LinkState;
        }

        private void InitAppCallback(AsyncResponceEventArgs<IPreLoginResult> ev)
        {
            if (_initAppCallBack != null)
            {
                Dispatch.OnUiThread(_initAppCallBack);
            }
        }

        /// <summary>
        /// Loads orders in two stages. The local file is read first, so an existing project can be
        /// used at once. A server request follows, and its callback refreshes the orders.
        /// </summary>
        private void GetWorkingOrderData()
        {
            _isUserInputDone = true;
            // IsProjectExists starts false and turns true only when the local file reads;
            // isUpdateRequired reports a changed project or order count, which sends
            // ChangeProject.
            _sharedData.IsProjectExists = false;
            bool isUpdateRequired = false;

            _internalWorkingOrders = _parceHelper.ReadWorkingOrder(out isUpdateRequired);
            if (_internalWorkingOrders != null)
            {
                _notifyServerError = false;
                _sharedData.IsProjectExists = true;
                AggregateConnectionState();
                if (isUpdateRequired)
                {
                    ChangeProjectRequest();
                }
            }

            // With no local copy, the server state goes back to CONNECTING, so
            // AggregateConnectionState waits for the response.
            if (_internalWorkingOrders == null)
            {
                _sharedData.UpdateServerConnectionState(ConnectionStates.CONNECTING);
            }

            //connect to server
            _httpHelper.SendHttpRequestToServer((respOrder) =>
            {
                // Reset because the lambda shares this variable with the local read above; only
                // the re-read below may set it.
                isUpdateRequired = false;

                // A new download is re-read from the file; ContentNotModified keeps the current
                // orders; other statuses leave the orders as they are and start no tile download.
                switch (respOrder)
                {
                    case WorkingOrderDownloadStatus.WorkingOrderRetrived:
                        _internalWorkingOrders = _parceHelper.ReadWorkingOrder(out isUpdateRequired);
                        _tilesHelper.DownloadTiles(_internalWorkingOrders, _sharedData.ProjectId);
                        break;
                    case WorkingOrderDownloadStatus.ContentNotModified:
                        _tilesHelper.DownloadTiles(_internalWorkingOrders, _sharedData.ProjectId);
                        break;
                }

                _sharedData.IsProjectExists = _internalWorkingOrders != null;

                // Only the three network-unreachable statuses mean DISCONNECTED; every other
                // status, including ones that returned no orders, counts as CONNECTED.
                switch (respOrder)
                {
                    case WorkingOrderDownloadStatus.MobileNetworkNotConnected:
                    case WorkingOrderDownloadStatus.WifiNetworkNotConnected:
                    case WorkingOrderDownloadStatus.CannotReachHost:
                        _sharedData.UpdateServerConnectionState(ConnectionStates.DISCONNECTED);
                        break;
                    default:
                        _sharedData.UpdateServerConnectionState(ConnectionStates.CONNECTED);
                        break;
                }

                if (isUpdateRequired)
                {
                    ChangeProjectRequest();
                }

                // A fresh download plays a sound. Otherwise the armed error event fires once; for
                // example, opening a project with no local file while the host cannot be reached
                // raises ServerCommunicationError(CannotReachHost).
                if (_sharedData.IsProjectExists && respOrder == WorkingOrderDownloadStatus.WorkingOrderRetrived)
                {
                    SoundHelper.PlayInputSound();
                }
                else if (_notifyServerError)
                {
                    if (ServerCommunicationError != null)
                    {
                        Dispatch.OnUiThread(() => ServerCommunicationError(respOrder));
                    }
                    _notifyServerError = false;
                }

                // Pending results are uploaded only while the server counts as reachable.
                if (_sharedData.ServerConnectionState == ConnectionStates.CONNECTED)
                {
                    _httpHelper.CheckFilesToSend();
                }
            });
        }

        // start timer right after loading complete
        // no need to execute immediately
        private void OnConnectedToServer()
        {
            // Removing first keeps a single registration; the refresh then repeats every 30000 ms.
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.OnlineGetRespondError);
            AddActionToScheduler(
                new SchedulerData(BLConsts.eMpScheduleActions.OnlineGetRespondError),
                UPLOAD_FILES_INTERVAL, WeakDelegate.From<object>(TryConnectToServer));
        }

        private void OnNoConnectionToServer()
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.OnlineGetRespondError);
            AddActionToScheduler(
                new SchedulerData(BLConsts.eMpScheduleActions.OnlineGetRespondError),
                TRY_CONNECT_TO_SERVER_LONG, WeakDelegate.From<object>(TryConnectToServer));
        }

        /// <summary>
        /// Scheduler handler; its argument is ignored, and each run repeats the full orders load
        /// and upload check.
        /// </summary>
        private void TryConnectToServer(object obj)
        {
            GetWorkingOrderData();
        }

        private void UnPackMapTilesZip()
        {
        }

        /// <summary>
        /// Always drops the current data-layer subscription and the singleton services before a new
        /// login, which is built entirely from the runtime settings.
        /// </summary>
        private void Reconnect(bool oneTime)
        {
            GlobalMethods.Log("Reconnect activated with " + oneTime, true);
            Disconnect();

            LoginParams login = new LoginParams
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
                //GUI doesn't provide login SNMP version
                LoginSnmpVersion = _settings.LoginSnmpVersion
            };
            GlobalMethods.Log("Login... ", true);
            // oneTime is passed to the data access and also kept in _oneTimeConnection for the
            // retry logic; the callback is wrapped by WeakDelegate.From.
            IoC.Get<IDataAccess>().Login(login, oneTime, WeakDelegate.From<AsyncResponceEventArgs<ILoginResult>>(ProcessLogonCallback));
        }

        /// <summary>
        /// Subscriptions are removed only when a data layer is held, so repeated calls are
        /// harmless. Each call marks the device DISCONNECTED and removes every service from the
        /// singleton factory.
        /// </summary>
        private void Disconnect()
        {
            //unsubscribe events
            if (_dataLayer != null)
            {
                GlobalMethods.Log("Disconnected from DAL", true);
                _dataLayer.OnDisconnected -= DataLayerOnDisconnected;
                _dataLayer.MoitorDataUpdated -= DataLayerOnMoitorDataUpdated;
                _dataLayer = null;
            }

            _sharedData.UpdateDeviceConnectionState(ConnectionStates.DISCONNECTED);
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().RemoveAllServices();
        }

        private void StopScheduler()
        {
            _scheduleTimer.Stop();
            GlobalMethods.Log("m_scheduleTimer - stopped", true);
        }

        private void AddActionToScheduler(SchedulerData schedulerData, int interval, Action<object> handler)
        {
            GlobalMethods.Log(
                String.Format("WinTouch DEBUG: Added to scheduler {0} interval {1}.", schedulerData.ActionName, interval), false);
            // The registration key is the data's Id when set, else its action name;
            // RemoveActionFromScheduler unregisters by action name.
            if (schedulerData.Id != null)
            {
                _scheduleTimer.Register(schedulerData.Id, schedulerData, interval,
                    (TimerModes.Continuous | TimerModes.Blocking), handler);
            }
            else
            {
                _scheduleTimer.Register(schedulerData.ActionName, schedulerData,
                    interval, (TimerModes.Continuous | TimerModes.Blocking), handler);
            }
        }

        private void RemoveActionFromScheduler(BLConsts.eMpScheduleActions actionName)
        {
            if (_scheduleTimer.Unregister(actionName))
            {
                GlobalMethods.Log(
                    String.Format("WinTouch DEBUG: Removed from scheduler {0}.", actionName), false);
            }
        }

        protected void SendEvent(FtaEventIds eventId)
        {
            SendEvent(eventId, null);
        }

        /// <summary>
        /// Through the single-argument overload, args arrives as null rather than as an array
        /// holding null. Each event is sent and executed at once, so the state machine's
        /// On...Active callbacks run before this returns. Any exception is logged and not rethrown.
        /// </summary>
        protected void SendEvent(FtaEventIds eventId, params Object[] args)
        {
            try
            {
                if (_stateMachine != null)
                {
                    GlobalMethods.Log(String.Format("Event - {0}  Sent to WinTouch StateMachine state machine",eventId), false);
                    _stateMachine.Send((int)eventId, args);
                    _stateMachine.Execute();
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        #region Interface based methods

        //State Machine State methods
        public void OnUserAppLogInActive()
        {
            GlobalMethods.Log("App login", true);
            // Falls back to the default address only when none is stored; a one-time login
            // follows, retried every 2000 ms on failure.
            _settings.IpAddress = _settings.IpAddress ?? DEFAULT_IP_ADDRESS;
            _oneTimeConnection = true;
            Reconnect(_oneTimeConnection);
            ApplicationState = FtaApplicationStates.Login;
        }

        public void OnProjectCodeInputActive()
        {
            ApplicationState = FtaApplicationStates.ProjectCodeInput;
        }

        public void OnViewerModeActive()
        {
            _sharedData.FtaWorkingMode = FtaModes.Viewer;
            ApplicationState = FtaApplicationStates.ViewerMode;
            // Records the project name under its ID only once; an existing entry is kept.
            if (!_settings.FtaProjectNames.ContainsKey(_settings.FtaProjectId.ToString()))
            {
                _settings.FtaProjectNames.Add(_settings.FtaProjectId.ToString(), _sharedData.ProjectName);
            }
        }

        public void OnOrdersSelectionActive()
        {
            // If both forced flags are set, Commission is applied last and wins.
            if (_forceSiteSurvey)
            {
                _sharedData.FtaWorkingMode = FtaModes.SiteWalk;
            }
            if (_forceCommission)
            {
                _sharedData.FtaWorkingMode = FtaModes.Commission;
            }
            ApplicationState = FtaApplicationStates.OrdersSelection;

            // Starts the 30-second orders refresh while orders are shown.
            OnConnectedToServer();
        }

        public void OnOrdersSelectionRecreation()
        {
            Dispatch.OnUiThread(() => ApplicationState = FtaApplicationStates.OrdersSelection);
        }

        public void OnBackToTaskTableActive()
        {
            if (_forceSiteSurvey)
            {
                _sharedData.FtaWorkingMode = FtaModes.SiteWalk;
            }
            if (_forceCommission)
            {
                _sharedData.FtaWorkingMode = FtaModes.Commission;
            }
            ApplicationState = FtaApplicationStates.OrdersSelection;
        }

        public void OnOrderProcessingStarted()
        {
            if (_forceSiteSurvey)
            {
                _sharedData.FtaWorkingMode = FtaModes.SiteWalk;
            }
            if (_forceCommission)
            {
                _sharedData.FtaWorkingMode = FtaModes.Commission;
            }
        }

        public void OnManualModeActive()
        {
            if (_forceSiteSurvey)
            {
                _sharedData.FtaWorkingMode = FtaModes.SiteWalk;
            }
            if (_forceCommission)
            {
                _sharedData.FtaWorkingMode = FtaModes.Commission;
            }
            ApplicationState = FtaApplicationStates.ManualSelection;

            // Manual mode stops the periodic orders refresh.
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.OnlineGetRespondError);
        }

        public void OnApplicationStopped()
        {
            GlobalMethods.Log("App stopped", true);
            ApplicationState = FtaApplicationStates.AppTermination;
            // Clearing the gate makes AggregateConnectionState ignore connection changes until the
            // user acts again.
            _isUserInputDone = false;
            _sharedData.FtaWorkingMode = FtaModes.Online;

            // With a project loaded, the refresh keeps running at five-minute intervals after the
            // app stops.
            if (_sharedData.IsProjectExists)
            {
                RemoveActionFromScheduler(BLConsts.eMpScheduleActions.OnlineGetRespondError);
                AddActionToScheduler(
                    new SchedulerData(BLConsts.eMpScheduleActions.OnlineGetRespondError),
                    TRY_CONNECT_TO_SERVER_LONG, WeakDelegate.From<object>(TryConnectToServer));
            }
            // After disconnecting, any retry timer is stopped so no login restarts after the
            // logout below.
            Disconnect();
            KillConnectionTimer();
            IoC.Get<IDataAccess>().Logout();
        }

        #endregion

        #region IDispose

        /// <summary>
        /// Stops the scheduler timer, ending any periodic orders refresh.
        /// </summary>
        public void Dispose()
        {
            StopScheduler();
        }

        #endregion
    }
}
