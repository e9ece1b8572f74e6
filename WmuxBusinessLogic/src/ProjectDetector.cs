/*
 * Works out which kind of radio unit answers at the login address by driving a chain of SNMP
 * reads, then reports success or a specific failure through events and public properties. A login
 * normally starts at PerformInitialHandshakeAndContinue. It reads the agent version, CPU and
 * product type, rejects some units, may read the local connection mode, and then runs RADIUS SNMP
 * authentication or DetectProjectType. DetectProjectType either asks the proxy to register or
 * queues the PROJECT_TYPE read. Error responses are routed by RetrieveError, and stage data lands
 * in UpdateInternalData, which either handles the detector's own stages or hands the stage to a
 * per-type DetectionDeviceBase until that device calls back for the read-write probe and then
 * ProjectDetected. Shared state is the base class's Results table, the _queries catalogue,
 * m_settings and _detectionInProcess; CleanUp stops the SNMP service and rebuilds the catalogue,
 * so each new detection re-registers first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WmuxDALImpl;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxCommonCS;
using Caliburn.Micro;
using WmuxDALCommon;
using System.ComponentModel;
using System.Threading;
using LogoFX.Async;
using WmuxDALCommon.Services;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Builds on the base device class, which supplies the SNMP service (m_service), the settings
    /// (m_settings), the Results table, the query helper and the dirty-attribute list used by
    /// SetDataRequest.
    /// </summary>
    public class ProjectDetector : CMpDeviceBase, IProjectDetect, IDisposable
    {
        #region Private Members

        /// <summary>
        /// Milliseconds the calling thread is blocked after SetBroadCast when the target is the
        /// broadcast address, before registering with the SNMP service.
        /// </summary>
        private const int DETECTION_INTERVAL = 1000;
        /// <summary>
        /// Text written to sysDescription by the read-write probe; the probe is judged only by the
        /// SNMP status that comes back, not by what is stored.
        /// </summary>
        private const string DESCRIPTION = "Description";
        /// <summary>
        /// Log format: {0} receives IsProjectDetected and {1} the detected project type.
        /// </summary>
        private const string DETECTION_SUCCEEDED = "   ********   Project detection status... succeed: {0} - {1}";
        private const string DETECTION_FAILED_NO_RESPONCE = "   ********   Project detection failed - No response from target.";
        private const string DETECTION_FAILED_NOT_SUPPORTED = "   ********   Project detection failed - Not supported product";
        private const string DETECTION_FAILED_ULC_NOT_SUPPORTED = "   ********   Project detection failed - ULC is not supported product";
        private const string DETECTION_FAILED_NOT_RECONGNIZED = "   ********   Project detection failed - Not recognized product";
        private const string DETECTION_FAILED_SERVER_IS_BUSY = "   ********   Project detection failed - Server is busy";
        private const string DETECTION_FAILED_SERVER_UNREACHABLE = "   ********   Project detection failed - Server is unreachable";
        private const string DETECTION_FAILED_OEM_NOT_SUPPORTS_EVNELIA5K = "   ********   Project detection failed - OEM not support this 5K product";
        private const string DETECTION_FAILED_RADIUS_AUTHENTICATION_FALED = "   ********   Project detection failed - Radius authentication";
        private const string DETECTION_FAILED_RADIUS_CONNECTION_LIMIT_REACHED = "   ********   Project detection failed - Radius connection limit reached";
        private const string DETECTION_FAILED_RADIUS_USERS_LIMIT_REACHED = "   ********   Project detection failed - Radius users limit reached";
        private const string DETECTION_FAILED_RADIUS_PROXY_DETECTED = "   ********   Project detection failed - Radius not allowed with proxy";
        /// <summary>
        /// Matched case-insensitively as a substring (ToUpper then Contains), so any product type
        /// containing this text is rejected at the handshake.
        /// </summary>
        private const string TVWS_PRODUCT_TYPE = "TVWS";

        /// <summary>
        /// Set when a detection starts and cleared by the failure paths and CleanUp; the
        /// READ_PROJECT_TYPE timer only starts a new detection while this is false and nothing is
        /// detected, which keeps detections from overlapping.
        /// </summary>
        private bool _detectionInProcess;
        /// <summary>
        /// Replaced on every PROJECT_TYPE answer by CreateDeviceDetector and left null for types
        /// that are rejected; it owns the follow-up stages specific to the unit type.
        /// </summary>
        private DetectionDeviceBase _detectionDevice;
        /// <summary>
        /// Created fresh for each detection and handed to the detection device, which fills it;
        /// UpdaterRetrievedData copies the results out on success.
        /// </summary>
        private DetectionDataHolder _dataHolder;
        /// <summary>
        /// Minor and major parts combine as major * 100 + minor in _agentVersion; a part that does
        /// not arrive keeps its earlier value (zero before the first read).
        /// </summary>
        private int _minorVersion;
        private int _majorVersion;
        /// <summary>
        /// Compared with 3305 and 3315 to gate rejection, new user profiles and the local
        /// connection mode read.
        /// </summary>
        private int _agentVersion;
        /// <summary>
        /// Holds the enum's default until the handshake returns a CPU type.
        /// </summary>
        GlobalConsts.eCPUId _cpuIdValue;
        /// <summary>
        /// Null until the handshake returns a product type; an empty value is stored as empty.
        /// </summary>
        private string _productType;
        #endregion

        /// <summary>
        /// The detector of the unit at the login address: it reads through the given SNMP service
        /// on the local community, with the detection stages of the query catalogue.
        /// </summary>
        public ProjectDetector(IBLService blService)
            : base(blService)
        {
            // Session ids key this detector's result registration in the SNMP service; both ids
            // are deregistered in CleanUp and Dispose.
            SessionId = "0";
            RemoteDevicesessionId = "1";
            // Community used by every query queued through the protected InsertQueryToQueue
            // override.
            m_communityType = GlobalConsts.eCommunityType.LOCAL;
            // Selects the MIB set from which FillQueriesForDetection builds the detector's stage
            // queries.
            _mibDeviceType = MibDeviceTypes.Detector;
            // ErrorMessage has to start empty, because DetectionFailed only builds its generic
            // hint text when no earlier message is set.
            ClearErrors();
            // The catalogue must be filled before any BuildVariablesList call; a stage with no
            // entries yields an empty variable list and nothing is sent.
            FillQueriesForDetection();
        }

        /// <summary>
        /// The SNMP service hands the responses of this detector's session at the login address
        /// to its result table; the service runs again after a detection that stopped it.
        /// </summary>
        private void RegisterToSnmpServiceIfRequired()
        {
            // CleanUp calls StopWork, so without this a detection repeated on the same instance
            // would queue queries to a stopped service.
            if (!m_service.IsRunning)
            {
                m_service.StartWork();
            }
            // Every detection path calls this, sometimes twice in one login (handshake, then
            // DetectProjectType); deregistering before registering lets those repeated calls
            // replace the earlier registration.
            m_service.ResultsDeRegistration(IpParams.IPAddress, SessionId);
            // Keyed by the current IpParams.IPAddress, which may be the proxy's address or the
            // login address, so callers set IPAddress before calling this.
            m_service.ResultsRegistration(Results, IpParams.IPAddress, SessionId, DeviceDataUpdated);
        }

        /// <summary>
        /// The address a query names: none for the unit of the login, so that the SNMP service
        /// sends it to the adapter's endpoint (the login's address and port); the proxy's or the
        /// broadcast address otherwise, which the service reaches on the SNMP port.
        /// </summary>
        private string QueryAddress
        {
            // Example: without a proxy and with IpParams equal to the login address, queries carry
            // null; with a proxy configured they always carry IpParams.IPAddress, even when that
            // equals the login address.
            get { return !m_settings.WithProxy && IpParams.IPAddress == m_settings.IpAddress ? null : IpParams.IPAddress; }
        }

        /// <summary>Detection again on the same detector (CBLController's repeated login).</summary>
        public void DetectProject()
        {
            // Clearing first stops a message from a previous failure from replacing
            // DetectionFailed's generic text on this attempt.
            ClearErrors();
            DetectProjectType(checkProxy: true);
        }

        #region IProjectDetect Interface Implementation

        /// <summary>
        /// Set true only in ProjectDetected; UpdateDetection and every failure path set it false.
        /// </summary>
        public bool IsProjectDetected { get; set; }

        public string ErrorMessage { get; set; }

        public ConnectionToDeviceErrors ConnectionErrorType { get; private set; }

        public GlobalConsts.eNotifyIcon ErrorIcon { get; private set; }

        public string EncryptedMACAddress { get; private set; }
        public string MACAddress { get; private set; }
        public GlobalConsts.SubProjectTypes SubProjectType { get; private set; }
        public GlobalConsts.eConnectionTypes ConnectionType { get; private set; }

        public GlobalConsts.eOduSetModes OduSetMode { get; private set; }
        
        public string LocalOduIpAddress { get; private set; }
        
        /// <summary>
        /// The setter discards values, so the base class cannot mark the detector as inaccessible.
        /// </summary>
        public override bool IsAccessible
        {
            get { return true; }
            protected set { }
        }

        public GlobalConsts.LocalConnectionModes LocalConnectionMode { get; private set; }

        public bool ToRejectConnection { get; private set; }

        /// <summary>
        /// Only an info-file value of exactly "0" disables the 5K types; any other value, or any
        /// exception while reading the key, leaves them supported, and the exception is logged.
        /// </summary>
        private bool IsEvnelia5KSupported
        {
            get
            {
                bool isSupported = true;
                try
                {
                    isSupported = !GlobalConsts.m_Info.GetKey("RW5KSupported").Equals("0");
                    return isSupported;
                }
                catch (Exception)
                {
                    ErrorLogger.addToLog("info file error.", "RW5KSupported", LogLevel.Error);
                    return isSupported;
                }
            }
        }

        public event Action ReadOnlyModeActivated;
        /// <summary>
        /// Raised once write access is confirmed or skipped, immediately before ProjectDetected
        /// runs.
        /// </summary>
        public event Action ReadOnlyModeDeactivated;
        /// <summary>
        /// Raised after CleanUp, once the result fields have been copied from the detection device.
        /// </summary>
        public event Action OnProjectDetected;
        /// <summary>
        /// Raised from RaiseDetectionFailedToLoginScreen; whether any handler is attached also
        /// decides whether the full CleanUp runs.
        /// </summary>
        public event Action ProjectDetectionFailed;
        #endregion

        /// <summary>
        /// checkProxy is false only for the SNMP version fallback retry in RetrieveError, which
        /// then queries PROJECT_TYPE directly instead of registering with the proxy again.
        /// </summary>
        public void DetectProjectType(bool checkProxy)
        {
            // The target becomes the proxy when one is configured, otherwise the login address;
            // registration and queries below use this value.
            IpParams.IPAddress = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;
            // An address that does not parse ends the call silently, with no failure event and
            // _detectionInProcess unchanged.
            if (GlobalMethods.GetIpValue(IpParams.IPAddress) == null)
            {
                return;
            }
            _detectionInProcess = true;
            if (IpParams.IPAddress.Equals(GlobalConsts.BROADCAST_IP_ADDRESS))
            {
                SetBroadCast();
                Thread.Sleep(DETECTION_INTERVAL);
            }
            RegisterToSnmpServiceIfRequired();
            // With a proxy, PROJECT_TYPE is queued only after a successful registration answer
            // reaches UpdateProxyRegistrationRequest.
            if (checkProxy && m_settings.WithProxy)
            {
                SendProxyRegistrationRequest();
                return;
            }
            // The answer arrives in UpdateDetection, or in RetrieveError if it carries an SNMP
            // error.
            InsertQueryToQueue(GlobalConsts.eQueryStages.PROJECT_TYPE, SessionId);
        }

        public  void TelnetAuthentication()
        {
            // Telnet RADIUS is refused when a proxy is configured; the failure event fires at
            // once.
            if (m_settings.WithProxy)
            {
                RaiseRadiusAuthentificationProxyError();
                return;
            }
            IpParams.IPAddress = m_settings.IpAddress;
            _detectionInProcess = true;
            // The result comes back asynchronously in RadiusResponceReceived, and SNMP
            // registration happens there only on success.
            var service = new TelnetAuthentificationService();
            service.SendTelnetRequest(RadiusResponceReceived);
        }

        protected override void UpdateIndexesLists()
        {
            // These three user-profile attributes get their row indexes from the list built below.
            var namesList = new List<string>(){MibAttributes.SnmpUserName, MibAttributes.SnmpProfile,MibAttributes.SnmpLastAccessTime};
            var isSupported = true;
            // With isSupported set to true the list is built for 10 rows, the row count
            // UpdateUserProfilesReceivedData scans on agents at 3315 or later.
            var length = isSupported ? 10 : 7;
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.SNMP_USER_PROFILE_1, namesList, CreateIndexesList(length));            
        }

        public void RadiusSnmpAuthenticate()
        {
            IpParams.IPAddress = m_settings.IpAddress;
            // Makes SNMP RADIUS failures end in the access-denied message; CleanUp clears this
            // handler again.
            RadiusSnmpConnectionErrorHandler = RaiseRadiusAuthentificationError; 
            RegisterToSnmpServiceIfRequired();
            // On success, ContinueAfterRadiusAuthenticationPassed below queues PROJECT_TYPE.
            HandleRadiusSnmpAuthentication();
        }

        public void PerformInitialHandshakeAndContinue()
        {
            // The handshake always targets the login address, even when a proxy is configured.
            IpParams.IPAddress = m_settings.IpAddress;
            if (IpParams.IPAddress.Equals(GlobalConsts.BROADCAST_IP_ADDRESS))
            {
                SetBroadCast();
                Thread.Sleep(DETECTION_INTERVAL);
            }
            RegisterToSnmpServiceIfRequired();
            // The callback ignores its argument, so detection continues even if the handshake read
            // failed, with the version, CPU and product fields keeping their earlier values.
            GetDataRequest(BLConsts.eMPBLInterrupts.INITIAL_HANDSHAKING, e => ContinueAfterHandshake());
        }

        private void ProceedWithAuthentiocationAndDetection()
        {
            GlobalMethods.Log("ProceedWithAuthentiocationAndDetection enter");
            // With SNMP RADIUS required, PROJECT_TYPE is queued only after authentication passes.
            if (m_settings.IsSnmpRadiusAuthenticationRequired)
            {
                GlobalMethods.Log("ProceedWithAuthentiocationAndDetection - RadiusSnmpAuthenticate");
                RadiusSnmpAuthenticate();
                return;
            }
            GlobalMethods.Log("ProceedWithAuthentiocationAndDetection -  DetectProjectType");
            DetectProjectType(checkProxy: true);
        }

        private void ContinueAfterHandshake()
        {
            // Stored in the public property so callers can tell a rejection from other failures.
            ToRejectConnection = ToRejectConnectionInternal();
            if (ToRejectConnection)
            {
                RaiseNotSupportedDeviceMessage();
                // RaiseNotSupportedDeviceMessage has already raised the failure event; nothing
                // further is queued.
                IsProjectDetected = false;
                return;
            }

            // The local connection mode is read only for broadcast logins on agents at 3315 or
            // later; all other logins go straight on.
            if (IpParams.IPAddress == GlobalConsts.BROADCAST_IP_ADDRESS && IsLocalConnectionModesFromAttributeSupported)
            {
                // If the mode read fails or gets no response, ProcessLocalConnectionMode only logs
                // it, and this path goes no further.
                ProcessLocalConnectionMode(() => ProceedWithAuthentiocationAndDetection());
                return;
            }
            ProceedWithAuthentiocationAndDetection();            
        }

        private void ProcessLocalConnectionMode(Action handleSucceeded)
        {
            GlobalMethods.Log("ProcessLocalConnectionMode enter");
            GetDataRequest(BLConsts.eMPBLInterrupts.LOCAL_CONNECTION_MODE, e =>
                {
                    // A null argument means no response arrived at all; a non-null Error means the
                    // read failed.
                    var isError = e == null || e.Error != null;
                    if (isError)
                    {
                        GlobalMethods.Log(string.Format("Response with error {0}", e == null ? "no response" : e.Error.Description));
                        return; 
                    }
                    handleSucceeded();
                }
            );
        }

        /// <summary>
        /// Rejects a TVWS product regardless of version, or either of two CPU types once the agent
        /// version is 3305 or higher.
        /// </summary>
        private bool ToRejectConnectionInternal()
        {
            if (IsTvwsdevice())
                return true;
            // Example: major 33 and minor 5 give 3305, so a 5400 CPU is rejected; major 33 and
            // minor 4 give 3304, and the same CPU is accepted.
            var isSupportedAgent = _agentVersion >= 3305; //3.05.00
            var isNotSupportedCpuId = _cpuIdValue == GlobalConsts.eCPUId.EVNELIA_5250_PO 
                || _cpuIdValue == GlobalConsts.eCPUId.EVNELIA_5400;
            return isSupportedAgent && isNotSupportedCpuId;
        }

        private bool IsTvwsdevice()
        {
            // A null or empty product type never matches.
            return !string.IsNullOrEmpty(_productType) && _productType.ToUpper().Contains(TVWS_PRODUCT_TYPE);
        }

        /// <summary>
        /// Sends all pending dirty attributes as one SET and calls back once, on the context that
        /// made the request, with the response or with an error.
        /// </summary>
        public override void SetDataRequest(BLConsts.eMPBLInterrupts type, ResultCallback<IUIResponse> callback)
        {
            // The AsyncOperation captures the current SynchronizationContext, so Post runs the
            // callback there (the UI thread when called from it) instead of on the SNMP service's
            // thread.
            var operation = AsyncOperationManager.CreateOperation(null);
            // Declared null first so the lambda can refer to itself to unsubscribe.
            EventHandler<MessageBaseEventArgs> eh = null;
            AsyncResponceEventArgs<IUIResponse> resp = null;
            eh = (o, e) =>
            {
                // Responses for other sessions are ignored, and the handler stays subscribed for a
                // matching one.
                if (!IsMyResponse(e.SessionID)) return;
                // Unsubscribing on the first matching response makes the handler one-shot.
                m_service.UISetResponseArrived -= eh;

                resp = new AsyncResponceEventArgs<IUIResponse>(
                    new UIResponse(null, e.Community, type,
                    e.SessionID, e.ErrorStatus));

                
                // Any non-success status, READ_ONLY included, sets Error;
                // CheckReadWriteCommunityCallBack tests the status itself, not Error.
                if (e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NO_ERROR)
                {
                    resp.Error = new Error("Set Data request", new Exception("Failed to set data"));
                }

                if (callback != null)
                {
                    operation.Post(state =>
                    {
                        callback(resp);

                    }, null);
                }
            };


            if (m_dirtyAttributes != null && m_dirtyAttributes.Count > 0)
            {
                var varBinds = new List<string>(m_dirtyAttributes.Count);
                foreach (var attribute in m_dirtyAttributes)
                {
                    string varPath = BLMethods.BuildAttribute(attribute, true);
                    // Attributes whose path builds to empty are dropped from the SET.
                    if (!string.IsNullOrEmpty(varPath))
                        varBinds.Add(varPath);
                }

                // If every path comes back empty, nothing is subscribed or sent and the callback
                // is never called.
                if (varBinds.Count > 0)
                {
                    // Subscribed before sending, so a fast response cannot arrive before the
                    // handler exists.
                    m_service.UISetResponseArrived += eh;

                    var query = new BLQueryMP(GlobalConsts.eQueryStages.UI_SET_MULTI, m_communityType, varBinds, SessionId,
                        GlobalConsts.eBusinessLogicTypes.BL_SET_REQUEST) { 
                                                                             IPAddress = QueryAddress,
                                                                             CommunityString = m_settings.ReadWriteCommunity
                    };
                    m_service.SetObjData(query);
                    // Clearing after the send keeps the same attributes from going out again on
                    // the next SET.
                    m_dirtyAttributes.Clear();
                }
            }
            else
            {
                // With nothing to set, the callback still runs once, posted with an error
                // response.
                resp = new AsyncResponceEventArgs<IUIResponse>("Set Data request", new Exception("Not valid set parameters"));

                if (callback != null)
                {
                    operation.Post(state =>
                        {
                            callback(resp);

                        }, null);
                }
            }
        }

        #region
        protected override void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
            // Error responses never reach the base handling; RetrieveError decides between
            // retrying and failing.
            if (e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NO_ERROR)
            {
                GlobalMethods.Log(string.Format("Response with error {0} Query stage: {1}", e.ErrorStatus, e.QueryStage));
                RetrieveError(e);
                return;
            }
            base.DeviceDataUpdated(sender, e);
        }

        private void RetrieveError(MessageBaseEventArgs e)
        {
            switch (e.QueryStage)
            {
                case GlobalConsts.eQueryStages.PROJECT_TYPE:
                    // Example: login over SNMPv1 while working in V3 gets a PROJECT_TYPE error, so
                    // the mode drops to V2 and PROJECT_TYPE is retried once; if V2 fails as well,
                    // the condition is false and detection fails.
                    var isVersion3Limited = m_settings.SnmpWorkingMode == GlobalConsts.SnmpMode.V3 &&
                                            m_settings.LoginSnmpVersion == GlobalConsts.SnmpMode.V1;
                    if (isVersion3Limited)
                    {
                        m_settings.SnmpWorkingMode = GlobalConsts.SnmpMode.V2;
                        DetectProjectType(checkProxy: false);
                    }
                    else
                    {
                        DetectionFailed();
                    }
                    break;
                // Proxy registration errors map to unreachable or busy messages instead of the
                // generic hints.
                case GlobalConsts.eQueryStages.PROXY_REGISTRATION:
                    ProxyRegistrationFailed(e);
                    break;

                // An error on any other stage, the detection device's chain included, ends the
                // whole detection.
                default:
                    DetectionFailed();
                    break;
            }
        }

        private  void RadiusResponceReceived(TesnetAuthentificationResponce responce)
        {
            // Statuses not listed here are ignored and nothing more happens for this attempt.
            switch (responce.Status)
            {
                case TesnetAuthentificationStatus.Succeeded:
                    // Runtime settings record the RADIUS session and timeout before the SNMP reads
                    // begin.
                    IoC.Get<IRuntimeSettings>().RadiusSessionTimeOut = responce.SessionTimeOut;
                    IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive = true;
                    // Registration happens only now, because TelnetAuthentication did not
                    // register.
                    RegisterToSnmpServiceIfRequired();
                    InsertQueryToQueue(GlobalConsts.eQueryStages.PROJECT_TYPE, SessionId);
                    break;
                case TesnetAuthentificationStatus.Fail:
                    RaiseRadiusAuthentificationError();
                    break;
                case TesnetAuthentificationStatus.GeneralUserLogedIn:
                    // A general user is downgraded to internet permissions and the read-write
                    // community is emptied before detection continues.
                    IoC.Get<IRuntimeSettings>().UserType = GlobalConsts.eUserType.USER_PERMISSIONS_INTERNET;
                    IoC.Get<IRuntimeSettings>().ReadWriteCommunity = string.Empty;
                    IoC.Get<IRuntimeSettings>().RadiusSessionTimeOut = responce.SessionTimeOut;
                    IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive = true;
                    RegisterToSnmpServiceIfRequired();
                    InsertQueryToQueue(GlobalConsts.eQueryStages.PROJECT_TYPE, SessionId);
                    break;
                case TesnetAuthentificationStatus.ConnectionLimitReached:
                    RaiseRadiusConnectionsLimitReachedError();
                    break;
                case TesnetAuthentificationStatus.UsersLimitReached:
                    RaiseRadiusUsersLimitReachedError();
                    break;
            }
        }

        private  void ProxyRegistrationFailed(MessageBaseEventArgs e)
        {
            // Maps the SNMP status of the failed registration to an error message.
            switch (e.ErrorStatus)
            {
                // The no-response code is cast into the SNMP status enum so that it can sit beside
                // the real statuses.
                case (GlobalConsts.ErrorStatusSNMP)GlobalConsts.Noresponse:
                    RaiseProxyServerUnreachableError();
                    break;
                case GlobalConsts.ErrorStatusSNMP.ERROR_STATUS_GEN:
                    RaiseProxyServerBusyError();
                    break;
                // Unexpected statuses are shown as unreachable and logged with their value.
                default:
                    RaiseProxyServerUnreachableError();
                    ErrorLogger.addToLog("ProxyRegistrationFailed", string.Format("Unexpected Proxy registration reason ({0})", e.ErrorStatus));
                    break;
            }
            // RaiseDetectionFailedToLoginScreen may already have run CleanUp; these flags are set
            // either way.
            IsProjectDetected = false;
            _detectionInProcess = false;
        }

        protected override void InsertQueryToQueue(GlobalConsts.eQueryStages queryStage, string sessionId, GlobalConsts.eBusinessLogicTypes type = GlobalConsts.eBusinessLogicTypes.BL_GET_REQUEST)
        {
            // Queries from the base or from this class without an explicit community use the local
            // community set in the constructor.
            InsertQueryToQueue(queryStage, sessionId, m_communityType, type);
        }

        private void InsertQueryToQueue(GlobalConsts.eQueryStages queryStage, string sessionId, GlobalConsts.eCommunityType communityType, GlobalConsts.eBusinessLogicTypes type = GlobalConsts.eBusinessLogicTypes.BL_GET_REQUEST)
        {
            // An empty variable list for the stage sends nothing, so no answer will come back for
            // that stage.
            List<string> varBinds = BuildVariablesList(queryStage);

            if (varBinds.Count > 0)
            {
                var query = new BLQueryMP(queryStage, communityType, varBinds, sessionId, type) {IPAddress = QueryAddress };
                m_service.EnqueueQuery(query, GlobalConsts.eCommunityType.WMUX_COMM_TYPE_PROXY);
            }

        }

        /// <summary>
        /// The detector's own reads, each one stage of the detection queries: the handshake (agent
        /// version, CPU, product type), the local connection mode and the SNMPv3 user profiles. A
        /// stage the unit's queries leave empty sends nothing and is answered at once.
        /// </summary>
        protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
        {
            GlobalConsts.eQueryStages stage;
            switch (type)
            {
                case BLConsts.eMPBLInterrupts.INITIAL_HANDSHAKING:
                    stage = GlobalConsts.eQueryStages.INITIAL_HANDSHAKING_DATA;
                    break;
                case BLConsts.eMPBLInterrupts.LOCAL_CONNECTION_MODE:
                    stage = GlobalConsts.eQueryStages.LOCAL_CONNECTION_MODE_DATA;
                    break;
                case BLConsts.eMPBLInterrupts.UPDATE_V3_SNMP_USER_PROFILES:
                    stage = GlobalConsts.eQueryStages.SNMP_USER_PROFILE_1;
                    break;
                default:
                    base.GetDataRequestSwitch(type, out queriesCounter);
                    return;
            }
            // One query per stage when it has variables; the count tells the base how many answers
            // to wait for.
            queriesCounter = BuildVariablesList(stage).Count > 0 ? 1 : 0;
            if (queriesCounter > 0)
            {
                // The UI kind: the SNMP service hands its answer to the waiting request
                // (UIResponseArrived), not only to the result table.
                InsertQueryToQueue(stage, SessionId, GlobalConsts.eBusinessLogicTypes.BLUI);
            }
        }

        private void SendProxyRegistrationRequest()
        {
            // The registration request carries no variables; the request itself and its community
            // string carry the meaning.
            var attrs = new List<string> { };

            var query = new BLQueryMP(GlobalConsts.eQueryStages.PROXY_REGISTRATION,
                GlobalConsts.eCommunityType.WMUX_COMM_TYPE_PROXY, attrs, SessionId, GlobalConsts.eBusinessLogicTypes.BL_GET_REQUEST)
                {
                    IPAddress = m_settings.ProxyIpAddress,
                    CommunityString = string.Format("@v1:IP={0}@",m_settings.IpAddress)
                };
            m_service.EnqueueQuery(query, GlobalConsts.eCommunityType.WMUX_COMM_TYPE_PROXY);
        }

        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.NO_MB_INTERRUPT, int index = 0)
        {
            try
            {
                // The detector's own stages are handled here and return; any other stage belongs
                // to the detection device below.
                switch (e.QueryStage)
                {
                    case GlobalConsts.eQueryStages.PROJECT_TYPE:
                        UpdateDetection();
                        return;
                    case GlobalConsts.eQueryStages.PROXY_REGISTRATION:
                        UpdateProxyRegistrationRequest();
                        return;
                    case GlobalConsts.eQueryStages.SNMP_USER_PROFILE_1:
                        UpdateUserProfilesReceivedData();
                        return;
                    case GlobalConsts.eQueryStages.RADIUS_USER_AUTHENTICATION_ACCESS:
                        UpdateRadiusAthenticationAccessResponse();
                        return;
                    case GlobalConsts.eQueryStages.INITIAL_HANDSHAKING_DATA:
                        UpdateInitialHandshakingData();
                        return;
                    case GlobalConsts.eQueryStages.LOCAL_CONNECTION_MODE_DATA:
                        UpdateLocalConnectionMode();
                        return;
                }
            }
            catch (Exception exception)
            {
                // An exception in a stage handler is logged and that response is dropped; no
                // failure event is raised for it.
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
                return;
            }

            // The detection device reads its stage's values from the shared Results table and
            // decides whether it needs another stage.
            _detectionDevice.UpdateInternalData(e.QueryStage, Results);
            if (_detectionDevice.SnmpRequestRequired)
            {
                // Each answer queues the next stage the device asks for, so the chain runs until
                // the device stops asking or calls one of its callbacks.
                InsertQueryToQueue(_detectionDevice.QueryStage, _detectionDevice.SessionId, _detectionDevice.CommunityType);
            }
        }

        private void UpdateLocalConnectionMode()
        {
            int modeValue;
            // Scalar attributes are keyed as name plus instance "0"; a value that does not parse
            // leaves the previous mode in place.
            if (int.TryParse(Results[MibAttributes.OduAgnGenLocalConnectionMode + "0"].Value, out modeValue))
            {
                LocalConnectionMode = (GlobalConsts.LocalConnectionModes)modeValue;
            }
        }

        private void UpdateInitialHandshakingData()
        {
            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.MajorAgentVersion + "0", out intVal))
            {
                _majorVersion = intVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.MinorAgentversion + "0", out intVal))
            {
                _minorVersion = intVal;
            }
            // Recomputed even when neither part arrived; on a first login with no version data
            // this gives 0, which is below every threshold.
            _agentVersion = _majorVersion * 100 + _minorVersion;
            if (TryExtractIntVal(Results, MibAttributes.OduCpuType + "0", out intVal))
            {
                _cpuIdValue = (GlobalConsts.eCPUId)intVal;
            }

            string productType;
            // An empty product type is accepted and stored, and it then never counts as TVWS.
            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.OduAdmProductType + "0", out productType))
            {
                _productType = productType;
            }
        }

        protected bool IsNewSnmpUserProfilesSupported
        {
            get
            {
                // Example: major 33, minor 15 give 3315, which enables the ten-row user profile
                // table.
                var ret = _agentVersion >= 3315; //3.15
                return ret;
            }
        }

        public bool IsLocalConnectionModesFromAttributeSupported
        {
            get
            {
                // Same threshold as IsNewSnmpUserProfilesSupported, computed from the same
                // _agentVersion.
                var ret = _agentVersion >= 3315; //3.15
                return ret;
            }
        }

        /// <summary>
        /// Finds the profile row whose user name equals the runtime SNMP user name and sets the
        /// runtime user type from that row's profile.
        /// </summary>
        private  void UpdateUserProfilesReceivedData()
        {
            GlobalMethods.Log("UpdateUserProfilesReceivedData enter");
            try
            {
                var expectedUserName = IoC.Get<IRuntimeSettings>().SnmpUserName;
                var isSupported = IsNewSnmpUserProfilesSupported;
                var length = isSupported ? 10 : 7;
                // Rows are numbered from 1: ten rows on agents at 3315 or later, seven otherwise.
                for (int i = 1; i <= length; i++)
                {
                    var userNameMibName = MibAttributes.SnmpUserName + i;
                    var profileMibName = MibAttributes.SnmpProfile + i;
                    // Rows that did not come back are skipped.
                    if (
                        Results.ContainsKey(userNameMibName))
                    {
                        int profileVal = 0;
                        var userName = string.Empty;
                        // A row with an empty name keeps profile 0 and an empty user name, so it
                        // matches only when the expected name is also empty.
                        if (!string.IsNullOrEmpty(Results[userNameMibName].Value))
                        {
                            // A profile that does not parse maps as 0.
                            profileVal = int.TryParse(Results[profileMibName].Value, out profileVal) ? profileVal : 0;
                            userName = Results[userNameMibName].Value;
                        }

                        if (userName == expectedUserName)
                        {
                            IoC.Get<IRuntimeSettings>().UserType = UserProfileToManagerUserType(profileVal);
                            // The first matching row wins; with no match the runtime user type is
                            // left unchanged.
                            break;
                        }

                    }
                }
            }
            catch (Exception e)
            {
                // Any exception here is logged and swallowed, leaving the user type as it was.
                GlobalMethods.Log("UpdateUserProfilesReceivedData failed with exception");
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        protected override void ContinueAfterRadiusAuthenticationPassed()
        {
            // PROJECT_TYPE follows once SNMP RADIUS authentication has passed, as it does after
            // the telnet path.
            InsertQueryToQueue(GlobalConsts.eQueryStages.PROJECT_TYPE, SessionId);
        }

        private  void UpdateProxyRegistrationRequest()
        {
            // A successful proxy registration is followed by the PROJECT_TYPE read through the
            // proxy.
            InsertQueryToQueue(GlobalConsts.eQueryStages.PROJECT_TYPE, SessionId);
        }

        private  void UpdateDetection()
        {
            // Starts pessimistic: only ProjectDetected later sets detection true.
            IsProjectDetected = false;
            ErrorIcon = GlobalConsts.eNotifyIcon.ERROR;

            string sysObjsectId;
            if (TryExtractStringVal(Results, MibAttributes.SysObjectID + "0", out sysObjsectId))
            {
                // The sysObjectID maps to a project type; without it ProjectType keeps its earlier
                // value and CreateDeviceDetector switches on that.
                m_settings.ProjectType = m_service.GetMyProjectType(sysObjsectId);
            }

            int intVal;

            if (TryExtractIntVal(Results, MibAttributes.MajorAgentVersion + "0", out intVal))
            {
                _majorVersion = intVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.MinorAgentversion + "0", out intVal))
            {
                _minorVersion = intVal;
            }
            _agentVersion = _majorVersion * 100 + _minorVersion;
            // The profile read is queued and handled separately in UpdateUserProfilesReceivedData;
            // detection does not wait for it.
            UpdateUserProfilesIfNeed();
            var created = CreateDeviceDetector();
            if (created)
            {
                // Starts the per-type chain with the first stage the new device asks for.
                InsertQueryToQueue(_detectionDevice.QueryStage, _detectionDevice.SessionId, _detectionDevice.CommunityType);
            }
        }

        private void UpdateUserProfilesIfNeed()
        {
            GlobalMethods.Log("UpdateUserProfilesIfNeed enter");
            // Runs only for SNMPv3 on agents at 3315 or later; otherwise the user type is left as
            // it is.
            if (
                !IsNewSnmpUserProfilesSupported ||
                IoC.Get<IRuntimeSettings>().SnmpWorkingMode != GlobalConsts.SnmpMode.V3)
                return;
            UpdateIndexesLists();
            GetDataRequest(BLConsts.eMPBLInterrupts.UPDATE_V3_SNMP_USER_PROFILES, e =>
                {
                    // Failures are only logged; they do not stop the detection running alongside.
                    var isError = e == null || e.Error != null;
                    if (isError)
                    {
                        GlobalMethods.Log(string.Format("Response with error {0}", e == null ? "no response" : e.Error.Description));
                        return; 
                    }
                }
            );
        }

        private bool CreateDeviceDetector()
        {
            _dataHolder = new DetectionDataHolder();
            // Reset first, so that a rejected or unlisted project type leaves it null for the
            // check below.
            _detectionDevice = null;
            switch (m_settings.ProjectType)
            {
                case GlobalConsts.eProjectType.BH_FDD:
                    _detectionDevice = new DetectionDeviceBase(_dataHolder, IpParams.IPAddress);
                    break;
                case GlobalConsts.eProjectType.BH_TDD:
                    _detectionDevice = new DetectionDeviceBase(_dataHolder, IpParams.IPAddress);
                    break;
                case GlobalConsts.eProjectType.BH_TDD_V2:
                case GlobalConsts.eProjectType.SyncUnit:
                case GlobalConsts.eProjectType.GeoSynchronizationUnit:
                case GlobalConsts.eProjectType.Gss:
                    _detectionDevice = new DetectionDeviceBase(_dataHolder, IpParams.IPAddress);
                    break;

                case GlobalConsts.eProjectType.BTS_FDD:
                case GlobalConsts.eProjectType.EVNELIA_5378_BTS:
                case GlobalConsts.eProjectType.BTS_UNKNOWN:
                case GlobalConsts.eProjectType.TypeBTS:
                    // These BTS types need the 5K key; without it the OEM error fires and no
                    // device is created.
                    if (IsEvnelia5KSupported)
                    {
                        _detectionDevice = new DetectionDeviceBts(_dataHolder, IpParams.IPAddress);
                    }
                    else
                    {
                        RaiseEvnelia5KNotSupportedError();
                        IsProjectDetected = false;
                    }
                    break;
                
                case GlobalConsts.eProjectType.CPE_WOD:
                case GlobalConsts.eProjectType.TypeCPE:
                    if (IsEvnelia5KSupported)
                    {
                        _detectionDevice = new DetectionDeviceCpe(_dataHolder, IpParams.IPAddress);
                    }
                    else
                    {
                        RaiseEvnelia5KNotSupportedError();
                        IsProjectDetected = false;
                    }
                    break;

                // An unrecognised type reports the unknown-device message.
                case GlobalConsts.eProjectType.UNKNOWN:
                    RaiseUnrecongnizedError();
                    IsProjectDetected = false;
                    break;

                case GlobalConsts.eProjectType.ULC_HIGH:
                case GlobalConsts.eProjectType.ULC_MIDDLE:
                case GlobalConsts.eProjectType.ULC_LOW:
                    RaiseNotSupportedError();
                    IsProjectDetected = false;
					break;

                // These two types are created without consulting the 5K key.
                case GlobalConsts.eProjectType.EVNELIA_5250:
                    _detectionDevice = new DetectionDeviceCpe(_dataHolder, IpParams.IPAddress);
                    break;

                case GlobalConsts.eProjectType.BH_EVNELIA_5100:
                    _detectionDevice = new DetectionDeviceBts(_dataHolder, IpParams.IPAddress);
                    break;
            }

            // Project types not listed in the switch also arrive here, with no error message and
            // no event.
            if (_detectionDevice == null)
            {
                _detectionInProcess = false;
                return false;
            }

            // The device shares this detector's query catalogue, which CleanUpQeries later
            // rebuilds.
            _detectionDevice.Queries = _queries;
            // Once its stages finish, the device calls FinalRequest for the read-write probe, and
            // it completes through ProjectDetected.
            _detectionDevice.FinalRequest = CheckReadWriteCommunityValidityIfNeed;
            _detectionDevice.DetectionComplited = ProjectDetected;
            // Init runs after the callbacks are wired, so the device can rely on them.
            _detectionDevice.Init();
            return true;
        }

        private void RaiseNotSupportedError()
        {
            // Each Raise method sets the message and error type before raising, so listeners read
            // the final values.
            ErrorMessage = string.Format("{0}{1}{2}",GlobalConsts.WmuxDeviceUnreachable, "\r\n",GlobalConsts.WmuxDeviceUnsupported);
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_UNSUPPORTED;
            GlobalMethods.Log(DETECTION_FAILED_NOT_SUPPORTED);
            RaiseDetectionFailedToLoginScreen();
        }

        private void RaiseNotSupportedDeviceMessage()
        {
            ErrorMessage = string.Format("{0}{1}{2}",GlobalResource.UnsupportedVersionMessage, "\r\n",GlobalConsts.WmuxDeviceUnsupported);
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_UNSUPPORTED;
            GlobalMethods.Log("RaiseNotSupportedDeviceMessage enter");
            RaiseDetectionFailedToLoginScreen();
        }

        private void RaiseEvnelia5KNotSupportedError()
        {
            // Same text as the unsupported message; only the error type tells the 5K case apart.
            ErrorMessage = GlobalConsts.WmuxDeviceUnreachable + "\r\n" + GlobalConsts.WmuxDeviceUnsupported;
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_EVNELIA5K_NOT_SUPPORTED;
            GlobalMethods.Log(DETECTION_FAILED_OEM_NOT_SUPPORTS_EVNELIA5K);
            RaiseDetectionFailedToLoginScreen();
        }

        private void RaiseUnrecongnizedError()
        {
            ErrorMessage = string.Format("{0}{1}{2}",GlobalConsts.WmuxDeviceUnreachable, "\r\n",GlobalConsts.WmuxDeviceUnknown);
            ConnectionErrorType =  ConnectionToDeviceErrors.WMUX_UNKNOWN;
            GlobalMethods.Log(DETECTION_FAILED_NOT_RECONGNIZED);
            RaiseDetectionFailedToLoginScreen();
        }

        private void RaiseProxyServerUnreachableError()
        {
            // Proxy failures also reset the icon, since the caller may show it with the message.
            ErrorMessage = string.Format("Server is unreachable.\r\n");
            ErrorIcon = GlobalConsts.eNotifyIcon.ERROR;
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_PROXY_SERVER_UNREACHABLE;
            GlobalMethods.Log(DETECTION_FAILED_SERVER_UNREACHABLE);
            RaiseDetectionFailedToLoginScreen();
        }

        private void RaiseProxyServerBusyError()
        {
            ErrorMessage = string.Format("Server is busy.\r\n");
            ErrorIcon = GlobalConsts.eNotifyIcon.ERROR;
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_PROXY_SERVER_BUSY;
            GlobalMethods.Log(DETECTION_FAILED_SERVER_IS_BUSY);
            RaiseDetectionFailedToLoginScreen();
        }

        private void RaiseUlcNotSupportedError()
        {
            ErrorMessage = string.Format("{0}{1}{2}",GlobalConsts.WmuxDeviceUnreachable, "\r\n", string.Format(GlobalResource.UnsupportedUlcDevice,m_settings.IpAddress));
            ConnectionErrorType =  ConnectionToDeviceErrors.WMUX_UNSUPPORTED;
            GlobalMethods.Log(DETECTION_FAILED_ULC_NOT_SUPPORTED);
            RaiseDetectionFailedToLoginScreen();
        }
        private void RaiseRadiusAuthentificationError()
        {
            // Restores the RADIUS server credentials and clears the busy flag, so a later SNMP
            // request is not blocked by this failed attempt.
            RestoreRadiusServerCredentials();
            ErrorMessage = string.Format("{0}{1}{2}",GlobalConsts.WmuxDeviceUnreachable, "\r\n", "Access denied for user " + m_settings.SnmpUserName);
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_UNSUPPORTED;
            GlobalMethods.Log(DETECTION_FAILED_RADIUS_AUTHENTICATION_FALED);
            IsProjectDetected = false;
            _detectionInProcess = false;
            _isSnmpBusy = false;
            RaiseDetectionFailedToLoginScreen();
        }
        private void RaiseRadiusAuthentificationProxyError()
        {
            // Raised before any address is set or query is sent, so nothing needs to be undone.
            ErrorMessage = string.Format("{0}{1}{2}", GlobalConsts.WmuxDeviceUnreachable, "\r\n",
                "No RADIUS authentication is available proxy server is configured");
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_UNSUPPORTED;
            GlobalMethods.Log(DETECTION_FAILED_RADIUS_PROXY_DETECTED);
            RaiseDetectionFailedToLoginScreen();
        }
        private void RaiseRadiusConnectionsLimitReachedError()
        {
            ErrorMessage = string.Format("{0}{1}{2}", GlobalConsts.WmuxDeviceUnreachable, "\r\n",
                "Connection limit reached");
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_UNSUPPORTED;
            GlobalMethods.Log(DETECTION_FAILED_RADIUS_CONNECTION_LIMIT_REACHED);
            RaiseDetectionFailedToLoginScreen();
        }
        private void RaiseRadiusUsersLimitReachedError()
        {
            ErrorMessage = string.Format("{0}{1}{2}", GlobalConsts.WmuxDeviceUnreachable, "\r\n",
                "Maximal number of users reached");
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_UNSUPPORTED;
            GlobalMethods.Log(DETECTION_FAILED_RADIUS_USERS_LIMIT_REACHED);
            RaiseDetectionFailedToLoginScreen();
        }

        private  void DetectionFailed()
        {
            // A specific message already set (for example the invalid read-write community text)
            // is kept; only an empty message gets the generic unreachable text with hints.
            if (string.IsNullOrEmpty(ErrorMessage))
            {
                var sb = new StringBuilder();
                // Hint 5 is placed last, after a blank line, following hints 1 to 4 and 6 to 8.
                sb.Append(GlobalConsts.WmuxDeviceUnreachable).Append("\r\n")
                  .Append("\r\n").Append(GlobalConsts.WmuxDeviceUnreachableHints1)
                  .Append("\r\n").Append(GlobalConsts.WmuxDeviceUnreachableHints2)
                  .Append("\r\n").Append(GlobalConsts.WmuxDeviceUnreachableHints3)
                  .Append("\r\n").Append(GlobalConsts.WmuxDeviceUnreachableHints4)
                  .Append("\r\n").Append(GlobalConsts.WmuxDeviceUnreachableHints6)
                  .Append("\r\n").Append(GlobalConsts.WmuxDeviceUnreachableHints7)
                  .Append("\r\n").Append(GlobalConsts.WmuxDeviceUnreachableHints8)
                  .Append("\r\n")
                  .Append("\r\n").Append(GlobalConsts.WmuxDeviceUnreachableHints5);
                ErrorMessage = sb.ToString();
                ErrorIcon = GlobalConsts.eNotifyIcon.ERROR;
            }

            IsProjectDetected = false;
            _detectionInProcess = false;
            // The error type is always NOT_FOUND here, whatever message is kept.
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_NOT_FOUND;
            GlobalMethods.Log(DETECTION_FAILED_NO_RESPONCE);
            RaiseDetectionFailedToLoginScreen();
        }

        private void RaiseDetectionFailedToLoginScreen()
        {
            // With a listener attached, the service is stopped and the schedule removed before the
            // event; with none, only the catalogue is rebuilt, leaving the READ_PROJECT_TYPE timer
            // free to retry.
            if (ProjectDetectionFailed != null)
            {
                CleanUp();
                ProjectDetectionFailed();
            }
            else
            {
                CleanUpQeries();
            }
        }

        protected override void ServiceScheduleTimerFired(object data)
        {
            base.ServiceScheduleTimerFired(data);
            SchedulerData fired = data as SchedulerData;
            if (fired != null)
            {
                switch (fired.ActionName)
                {
                    case BLConsts.eMpScheduleActions.READ_PROJECT_TYPE:
                        // The timer retries only while idle and undetected, so it never stacks a
                        // second detection on a running one.
                        if (!IsProjectDetected && !_detectionInProcess)
                        {
                            if (m_settings.LoginSnmpVersion == GlobalConsts.SnmpMode.V1)
                            {
                                // Resets to V3 on each round, so RetrieveError's V2 fallback can
                                // happen again.
                                m_settings.SnmpWorkingMode = GlobalConsts.SnmpMode.V3;
                            }
                            DetectProjectType(checkProxy: true);
                        }
                        break;
                    default:
                        ErrorLogger.addToLog("ERROR::ServiceScheduleTimerFired", string.Format("Incorrect Interrupt received ({0})", fired.ActionName));
                        break;
                }
            }

        }

        public void ClearProjectType()
        {
            try
            {
                IsProjectDetected = false;
                m_settings.ProjectType = GlobalConsts.eProjectType.UNKNOWN;
                // Removing the scheduled read stops the timer from starting a new detection.
                m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.READ_PROJECT_TYPE);
            }
            catch (Exception ex)
            {
                // Exceptions are logged and the rest of the reset is skipped.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void ProjectDetected()
        {
            // A device that completes while the type is still UNKNOWN is treated as a failure.
            if (m_settings.ProjectType == GlobalConsts.eProjectType.UNKNOWN)
            {
                DetectionFailed();
                return;
            }

            IsProjectDetected = true;
            // Results are copied before CleanUp; the detection device stays set until the next
            // PROJECT_TYPE answer.
            UpdaterRetrievedData();
            GlobalMethods.Log(string.Format(DETECTION_SUCCEEDED, IsProjectDetected, m_settings.ProjectType));

            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_CONNECTED;


            // Cleaning up before the event means listeners see the scheduler action removed, the
            // registrations gone and the service stopped.
            CleanUp();
            if (OnProjectDetected != null)
            {
                OnProjectDetected();
            }
        }

        private void UpdaterRetrievedData()
        {
            EncryptedMACAddress = _detectionDevice.DataHolder.EncryptedMACAddress;
            MACAddress = _detectionDevice.DataHolder.MACAddress;
            SubProjectType = _detectionDevice.DataHolder.SubProjectType;
            ConnectionType = _detectionDevice.DataHolder.ConnectionType;
            OduSetMode = _detectionDevice.DataHolder.OduSetMode;
            LocalOduIpAddress = _detectionDevice.DataHolder.LocalOduIpAddress;
        }

        private  void CleanUp()
        {
            // Removes the retry timer first, so it cannot start a detection while the rest is torn
            // down.
            m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.READ_PROJECT_TYPE);
            m_service.ResultsDeRegistration(IpParams.IPAddress, SessionId);
            m_service.ResultsDeRegistration(IpParams.IPAddress, RemoteDevicesessionId);
            _detectionInProcess = false;
            // RegisterToSnmpServiceIfRequired restarts the service on the next detection.
            m_service.StopWork();
            RadiusSnmpConnectionErrorHandler = null;
            CleanUpQeries();
        }

        private void CleanUpQeries()
        {
            // Clearing and refilling drops anything added to the shared catalogue during detection
            // and restores the five detector stages.
            _queries.Clear();
            FillQueriesForDetection();
        }

        private void FillQueriesForDetection()
        {
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.PROJECT_TYPE, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.RADIUS_USER_AUTHENTICATION_ACCESS, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.SNMP_USER_PROFILE_1, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.INITIAL_HANDSHAKING_DATA, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.LOCAL_CONNECTION_MODE_DATA, _mibDeviceType);
        }

        private void ClearErrors()
        {
            // The icon stays ERROR until a path sets something else.
            ErrorIcon = GlobalConsts.eNotifyIcon.ERROR;
            ErrorMessage = string.Empty;
            ConnectionErrorType = ConnectionToDeviceErrors.WMUX_NOT_CONNECTED;
        }

        private void CheckReadWriteCommunityValidityIfNeed()
        {
            // A broadcast login in rescue-link mode skips the write probe and passes directly.
            if (IpParams.IPAddress.Equals(GlobalConsts.BROADCAST_IP_ADDRESS) && LocalConnectionMode == GlobalConsts.LocalConnectionModes.LOCAL_RESCUE_LINK)
            {
                HandleCheckReadWriteCommunityPassed();
            }
            else
            {
                // Queues one dirty attribute so that SetDataRequest has a SET to send.
                this.SetAttributeData(MibAttributes.SysDescription, DESCRIPTION);
                SetDataRequest(BLConsts.eMPBLInterrupts.NO_MB_INTERRUPT, CheckReadWriteCommunityCallBack);
            }
        }

        private void HandleCheckReadWriteCommunityPassed()
        {
            if (ReadOnlyModeDeactivated != null)
            {
                ReadOnlyModeDeactivated();
            }
            ProjectDetected();
        }

        private void CheckReadWriteCommunityCallBack(AsyncResponceEventArgs<IUIResponse> ev)
        {
            // The check passes only on a response whose status is READ_ONLY; every other outcome
            // ends detection with the read-write community message.
            if (ev != null && ev.Responce != null && ev.Responce.ErrorStatus == GlobalConsts.ErrorStatusSNMP.READ_ONLY)
            {
                HandleCheckReadWriteCommunityPassed();
            }
            else
            {
                ErrorMessage = GlobalConsts.WmuxInValidReadWriteCommunity;
                ErrorIcon = GlobalConsts.eNotifyIcon.ERROR;
                IsProjectDetected = false;
                _detectionInProcess = false;
                RaiseDetectionFailedToLoginScreen();
            }
        }

        #endregion
        #region IDisposable Interface Implementation

        public void Dispose()
        {

            // Dispose only clears queries and registrations; it leaves the SNMP service in
            // whatever running state it had.
            _queries.Clear();

            if (m_service != null)
            {
                m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.READ_PROJECT_TYPE);
                m_service.ResultsDeRegistration(IpParams.IPAddress, SessionId);
                m_service.ResultsDeRegistration(IpParams.IPAddress, RemoteDevicesessionId);
            }
        }

        #endregion
    }
}
