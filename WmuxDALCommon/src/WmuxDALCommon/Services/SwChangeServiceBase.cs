/*
 * Base for the unit's software upgrade, backup and restore services. Progress runs through a
 * passive state machine that subclasses assign to _stateMachine. Scheduler callbacks and HTTP
 * transfer completions turn into event ids through SendEvent, and SchedulerFired keeps re-arming
 * single-shot timer entries while UlcDeviceSwuStatus, set from outside, reports InProccess.
 * Subclasses supply InsertQueryToQueue, which the status action uses to queue a device query. The
 * HTTP helpers obtain access tokens from the unit's /auth endpoint and build transfer headers,
 * whose scheme depends on the agent version.
 */
namespace WmuxDALCommon.Services
{
    using System;
    using System.ComponentModel;
    using System.IO;
    using System.Net;
    using System.Net.Security;
    using System.Security.Cryptography.X509Certificates;

    using Caliburn.Micro;

    using LogoFX.Core;

    using WmuxCommonCS;
    using WmuxDALImpl;

    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Interfaces;
    using WmuxDALCommon.SoftwareUpgrade;
    using System.Linq;

    using JsonConvert = Newtonsoft.Json.JsonConvert;

    public abstract class SwChangeServiceBase
    {
        /// <summary>
        /// Period given to the TimerComponent, and also the delay used when SchedulerFired re-arms
        /// an upgrade, restore or backup check.
        /// </summary>
        protected const int STATE_SAMPLING_INTERVAL = 1000;
        protected const int DOWNLOADING_SAMPLING_INTERVAL = 4000;
        protected const int UPLOADING_SAMPLING_INTERVAL = 4000;
        protected const int VALIDATING_FILE_TIMEOUT = 6000;
        protected const int UPGRADING_TIMEOUT = 10000;
        protected const int RESTORING_TIMEOUT = 7000;
        protected const int BACKUPING_TIMEOUT = 10000;
        protected const int DELETING_FILE_TIMEOUT = 10000;
        protected const int DELETING_FILE_TIMEOUT_DUO = 6000;
        protected const int MAX_SAMPLING_TIMEOUT_COUNT = 150;
        /// <summary>SNMP retries of a state's command (SwChangeService: "Three SNMP retries are used for this state's command").</summary>
        protected const int SNMP_RETIES_3 = 3;

        /// <summary>
        /// Commands are comma-separated fields; those with {n} placeholders are filled by
        /// string.Format. In the ftps URLs, {0}:{1}@{2}:{3} follows URL user-info syntax (user,
        /// password, host, port), and {4}{5} form the path.
        /// </summary>
        protected const string ULC_SWU_COMMAND_VALIDATE_SWU = "1,1";
        protected const string ULC_SWU_COMMAND_VALIDATE_RESTORE = "1,2";
        protected const string ULC_SWU_COMMAND_DELETE_SWU_FILE = "5,1,{0}";
        protected const string ULC_SWU_COMMAND_DOWNLOAD_SWU_FILE = "3,1,ftps://{0}:{1}@{2}:{3}/{4}{5}";
        protected const string ULC_SWU_COMMAND_DOWNLOAD_BACKUP_FILE = "3,2,ftps://{0}:{1}@{2}:{3}/{4}{5}";
        /// <summary>
        /// The DUO backup-download and upload forms add a query string after the path; the upload
        /// form adds a current_timestamp parameter.
        /// </summary>
        protected const string ULC_SWU_COMMAND_DOWNLOAD_BACKUP_FILE_DUO = "3,1,ftps://{0}:{1}@{2}:{3}/{4}{5}?{6}";
        protected const string ULC_SWU_COMMAND_UPLOAD_SWU_FILE = "4,2,ftps://{0}:{1}@{2}:{3}/{4}{5}";
        protected const string ULC_SWU_COMMAND_UPLOAD_SWU_FILE_DUO = "4,1,ftps://{0}:{1}@{2}:{3}/{4}{5}?current_timestamp={6}";
        protected const string ULC_SWU_COMMAND_START_SWU = "2,1";
        protected const string ULC_SWU_COMMAND_START_RESTORE = "2,2,{0}";
        protected const string ULC_SWU_COMMAND_BACKUP = "6,2,{0}";

        protected const string ULC_DUO_SWU_COMMAND_DOWNLOAD_SWU_FILE = "3,1,ftps://{0}:{1}@{2}:{3}/{4}{5}";

        /// <summary>
        /// Stays null until a subclass assigns it; SendEvent drops events while it is null.
        /// </summary>
        protected IPassiveStateMachine _stateMachine;
        private readonly TimerComponent _scheduleTimer;
        protected int _samplingTimeOutCount;

        protected ISwuSettings _settings;

        /// <summary>
        /// Agent-version threshold for FillHttpHeaders: at or above it the Bearer scheme and the
        /// clientId header are used, and below it the JWT scheme.
        /// </summary>
        protected const int AV_4_9_75 = 3315;

        /// <summary>
        /// Resolves ISwuSettings from IoC once; SwuIndirectMode reads it.
        /// </summary>
        protected SwChangeServiceBase()
        {
            _scheduleTimer = new TimerComponent(STATE_SAMPLING_INTERVAL);
            _settings = IoC.Get<ISwuSettings>();
            ServicePointManager.ServerCertificateValidationCallback += ServerCertificateValidationCallback;
        }

        private bool ServerCertificateValidationCallback(
            object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return true;
        }

        /// <summary>
        /// Wraps any address containing a colon in brackets so that an IPv6 literal can sit in a
        /// URL authority; IPv4 addresses and host names pass unchanged. A null address throws.
        /// </summary>
        public string FormatIpAddressString(string ipAddress)
        {
            if (ipAddress.Contains(':'))
                return "[" + ipAddress + "]";

            return ipAddress;
        }

        internal string GetHttpPrefix(bool isHttps)
        {
            return (isHttps) ? "https" : "http";
        }

        /// <summary>
        /// Path suffix "/Indirect" when the settings ask for an indirect upgrade, otherwise empty.
        /// </summary>
        public string SwuIndirectMode
        {
            get 
            { 
                return _settings.IndirectSoftwareUpgrade ? "/Indirect" : "";
            }
        }

        protected void StopScheduler()
        {
            _scheduleTimer.Stop();

            GlobalMethods.Log("_scheduleTimer - stopped", true);
        }

        /// <summary>
        /// Registers a single-shot entry keyed by the data's Id when it has one, otherwise by its
        /// action name. A repeating check must therefore re-register after each firing, as
        /// SchedulerFired does.
        /// </summary>
        protected void AddActionToScheduler(SchedulerData schedulerData, int interval, Action<object> handler)
        {
            GlobalMethods.Log(string.Format("ULC SWU DEBUG: Added to scheduler {0} interval {1}.",
                                schedulerData.ActionName, interval), false);
            
            if (schedulerData.Id != null)
            {
                _scheduleTimer.Register(schedulerData.Id, schedulerData, interval, TimerModes.SingleShot, handler);
            }
            else
            {
                _scheduleTimer.Register(schedulerData.ActionName, schedulerData, interval, TimerModes.SingleShot, handler);
            }
        }

        /// <summary>
        /// Unregisters by action name, the key AddActionToScheduler uses for data without an Id.
        /// </summary>
        protected void RemoveActionFromScheduler(BLConsts.eMpScheduleActions actionName)
        {
            GlobalMethods.Log(string.Format("ULC SWU DEBUG: Remove from scheduler {0}.", actionName), false);
            _scheduleTimer.Unregister(actionName);
        }

        protected abstract void InsertQueryToQueue(GlobalConsts.eQueryStages query);

        /// <summary>
        /// Ignores payloads that are not SchedulerData and any action not listed. The status action
        /// only queues a device query. The other actions unregister their spent entry, then either
        /// re-arm after STATE_SAMPLING_INTERVAL while the device reports InProccess or send a final
        /// event. For example, an upgrading check that sees InProccess re-arms; if the next check
        /// sees PendingReset it sends COMMAND_SENT, and any other status sends
        /// VALIDATING_FILE_FAILED.
        /// </summary>
        protected virtual void SchedulerFired(object data)
        {
            var schedulerData = data as SchedulerData;
            if (schedulerData == null)
            {
                return;
            }

            switch (schedulerData.ActionName)
            {
                case BLConsts.eMpScheduleActions.ulcSwuStatus:
                    GlobalMethods.Log("SWU SchedulerFired - ulcSwuStatus");
                    InsertQueryToQueue(GlobalConsts.eQueryStages.UlcSwuStatus);
                    break;
                case BLConsts.eMpScheduleActions.ulcSwuDeletingFile:
                    GlobalMethods.Log("SWU SchedulerFired - ulcSwuDeletingFile");
                    RemoveActionFromScheduler(schedulerData.ActionName);
                    // Deletion has no in-progress poll: one check after the delay, where Error
                    // means failure and any other status means success.
                    SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.Error
                                         ? SwuUlcEventIds.VALIDATING_FILE_FAILED
                                         : SwuUlcEventIds.UPGRADING_SUCCEEDED);
                    break;
                case BLConsts.eMpScheduleActions.ulcSwuUpgrading:
                    GlobalMethods.Log("SWU SchedulerFired - ulcSwuUpgrading");
                    RemoveActionFromScheduler(schedulerData.ActionName);
                    if (UlcDeviceSwuStatus == UlcSmStatuses.InProccess)
                    {
                        AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuUpgrading), STATE_SAMPLING_INTERVAL, SchedulerFired);
                    }
                    else
                    {
                        SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.PendingReset
                                  ? SwuUlcEventIds.COMMAND_SENT
                                  : SwuUlcEventIds.VALIDATING_FILE_FAILED);
                    }
                    break;
                case BLConsts.eMpScheduleActions.ulcSwuRestoring:
                    GlobalMethods.Log("SWU SchedulerFired - ulcSwuRestoring");
                    RemoveActionFromScheduler(schedulerData.ActionName);
                    if (UlcDeviceSwuStatus == UlcSmStatuses.InProccess)
                    {
                        AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuRestoring), STATE_SAMPLING_INTERVAL, SchedulerFired);
                    }
                    else
                    {
                        SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.PendingReset
                                  ? SwuUlcEventIds.COMMAND_SENT
                                  : SwuUlcEventIds.VALIDATING_FILE_FAILED);
                    }
                    break;
                case BLConsts.eMpScheduleActions.ulcSwuBackuping:
                    GlobalMethods.Log("SWU SchedulerFired - ulcSwuBackuping");
                    RemoveActionFromScheduler(schedulerData.ActionName);
                    if (UlcDeviceSwuStatus == UlcSmStatuses.InProccess)
                    {
                        AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuBackuping), STATE_SAMPLING_INTERVAL, SchedulerFired);
                    }
                    else
                    {
                        // Backup treats every status other than Error and InProccess as success,
                        // while upgrade and restore need PendingReset.
                        SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.Error
                                                  ? SwuUlcEventIds.VALIDATING_FILE_FAILED
                                                  : SwuUlcEventIds.BACKUPING_SUCCEEDED);
                    }
                    break;
            }
        }

        /// <summary>
        /// Cancels the transfer-timeout entry first so it cannot fire after completion. A transfer
        /// error then fails the flow; on success the event sent depends on whether this service
        /// implements IBackupService.
        /// </summary>
        protected void HttpDownloadFileComplited(object sender, AsyncCompletedEventArgs e)
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.ulcSwuFTPTimeout);

            ErrorLogger.addToLog("HTTP Command", "HTTP file download completed!");

            if (e.Error != null)
            {
                ErrorLogger.addToLog("HTTP file upload failed! " + e.Error.Message, e.Error.StackTrace);
                SendEvent(SwuUlcEventIds.VALIDATING_FILE_FAILED);
                return;
            }

            if (this is IBackupService)
            {
                SendEvent(SwuUlcEventIds.BACKUP_DOWNLOAD_SUCCEEDED);
            }
            else
            {
                SendEvent(SwuUlcEventIds.FILE_TRANSFER_SUCCEEDED);
            }
        }

        public void HttpUploadFileComplited(object sender, UploadFileCompletedEventArgs e)
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.ulcSwuFTPTimeout);

            ErrorLogger.addToLog("HTTP Command", "HTTP file upload completed!");

            if (e.Error != null)
            {
                ErrorLogger.addToLog("HTTP file upload failed! " + e.Error.Message, e.Error.StackTrace);
                // The extra SwuStatus argument reaches the state machine together with the failure
                // event.
                SendEvent(SwuUlcEventIds.VALIDATING_FILE_FAILED, SwuStatus.FtpChangeTimeout);
                return;
            }

            SendEvent(SwuUlcEventIds.FILE_TRANSFER_SUCCEEDED);                    
        }

        /// <summary>
        /// Passing null to the params overload makes args itself null, not a one-element array.
        /// </summary>
        public void SendEvent(SwuUlcEventIds eventId)
        {
            SendEvent(eventId, null);
        }

        /// <summary>
        /// Each event is sent and then Execute is called; exceptions from either are logged and
        /// swallowed, so callers never see them.
        /// </summary>
        public void SendEvent(SwuUlcEventIds eventId, params object[] args)
        {
            try
            {
                if (_stateMachine != null)
                {
                    GlobalMethods.Log(string.Format("Event - {0}  Sent to ULC SWU state machine", eventId));
                    _stateMachine.Send((int)eventId, args);
                    _stateMachine.Execute();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Public setter, protected getter: outside code reports the device status, and
        /// SchedulerFired reads the last value set.
        /// </summary>
        public UlcSmStatuses UlcDeviceSwuStatus
        {
            protected get;
            set;
        }

        public void Dispose()
        {
            StopScheduler();
        }

        public virtual void MetadataUpdated() { }
        public virtual void ProcessSamePackage() { }
        public virtual void ProcessEmptyMetadata() { }

        /// <summary>
        /// POSTs {username: "admin", community} as JSON to http(s)://&lt;address&gt;/auth and
        /// returns access_token from the reply; a null or empty community is replaced by a default.
        /// Any failure, including a non-success HTTP status, which makes GetResponse throw, is
        /// logged and yields null.
        /// </summary>
        protected string GetHttpToken(string ipAddress, bool https, string community)
        {
            string token = null;
            try
            {
                var authenticationRequest =
                    (HttpWebRequest)
                    WebRequest.Create(string.Format("{0}://{1}/auth", GetHttpPrefix(https), FormatIpAddressString(ipAddress)));
                authenticationRequest.ContentType = "application/json";
                authenticationRequest.Method = "POST";
                authenticationRequest.UserAgent = ".NET Framework Test Client";

                using (var sw = new StreamWriter(authenticationRequest.GetRequestStream()))
                {
                    string json = JsonConvert.SerializeObject(new
                    {
                        username = "admin",
                        community = string.IsNullOrEmpty(community) ? "<DEFAULT_COMMUNITY>" : community
                    });

                    sw.Write(json);
                }

                var webResponse = (HttpWebResponse)authenticationRequest.GetResponse();
                using (var sr = new StreamReader(webResponse.GetResponseStream()))
                {
                    var accessTokenParsed = JsonConvert.DeserializeObject<AccessToken>(sr.ReadToEnd());
                    token = accessTokenParsed.access_token;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog("HTTP file upload failed!" + ex.Message, ex.StackTrace);
            }

            return token;
        }

        /// <summary>
        /// Works like GetHttpToken but sends the payload from GetHttpRequestPayload and returns the
        /// data object of the wrapped reply, or null after a logged failure. It first sets
        /// process-wide ServicePointManager options, TLS 1.2 for https and Tls for http, and these
        /// stay in force for later requests.
        /// </summary>
        protected AccessTokenExt GeExtendedHttpToken(string ipAddress, bool https, string userName, string password)
        {
            AccessTokenExt token = null;
            try
            {
                if (https)
                {
                    ServicePointManager.Expect100Continue = true;
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                }
                else
                {
                    ServicePointManager.Expect100Continue = true;
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls;
                }

                var authenticationRequest =
                    (HttpWebRequest)
                    WebRequest.Create(string.Format("{0}://{1}/auth", GetHttpPrefix(https), FormatIpAddressString(ipAddress)));
                authenticationRequest.ContentType = "application/json";
                authenticationRequest.Method = "POST";
                authenticationRequest.UserAgent = ".NET Framework Test Client";

                using (var sw = new StreamWriter(authenticationRequest.GetRequestStream()))
                {
                    var payload = GetHttpRequestPayload(userName, password);

                    string json = JsonConvert.SerializeObject(payload);

                    sw.Write(json);
                }

                var webResponse = (HttpWebResponse)authenticationRequest.GetResponse();
                using (var sr = new StreamReader(webResponse.GetResponseStream()))
                {
                    var accessToken = JsonConvert.DeserializeObject<AccessTokenWrapper>(sr.ReadToEnd());
                    token = accessToken.data;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog("HTTP file upload failed!" + ex.Message, ex.StackTrace);
            }

            return token;
        }

        /// <summary>
        /// Runtime settings take precedence when IoC returns them: their SNMP user name and
        /// password are sent and the arguments are ignored. Otherwise a null argument falls back to
        /// admin or a default password.
        /// </summary>
        protected object GetHttpRequestPayload(string user, string pass)
        {
            var deviceDetails = IoC.Get<IRuntimeSettings>();
            if (deviceDetails != null)
            {
                return new
                {
                    username = deviceDetails.SnmpUserName,
                    password = deviceDetails.SnmpPassword,
                    clientId = "local"
                };
            }

            return new
            {
                username = user ?? "admin",
                password = pass ?? "<DEFAULT_PASSWORD>",
                clientId = "local"
            };
        }

        /// <summary>
        /// Authorization headers of the unit's HTTP API. isUpload (the firmware and backup
        /// transfers; the default) adds the Accept and user headers; doKeepAlive asks the unit to
        /// keep the connection for a long transfer (the request keeps it open anyway).
        /// </summary>
        protected void FillHttpHeaders(WebHeaderCollection webHeaders, int agentVersion, string accessToken, string clientId, bool isUpload = true, bool doKeepAlive = false)
        {
            // Keep-Alive is added independently of the version and isUpload branches below.
            if (doKeepAlive)
            {
                webHeaders.Add("Keep-Alive", "timeout=600");
            }
            // For example, agentVersion 3315 with isUpload false yields only Authorization: Bearer
            // <token> and clientId. Agent version 3314 with isUpload true yields Authorization:
            // JWT <token>, Accept and Un: admin.
            if (agentVersion >= AV_4_9_75)
            {
                var deviceDetails = IoC.Get<IRuntimeSettings>();
                webHeaders.Add("Authorization", "Bearer " + accessToken);
                webHeaders.Add("clientId", clientId);
                if (isUpload)
                {
                    webHeaders.Add("Accept", "application/json, text/plain, */*");
                    if (deviceDetails != null)
                    {
                        webHeaders.Add("Un", deviceDetails.SnmpUserName);
                    }
                    else 
                    {
                        webHeaders.Add("Un", "admin");
                    }
                }
            }
            else
            {
                webHeaders.Add("Authorization", "JWT " + accessToken);
                if (isUpload)
                {
                    webHeaders.Add("Accept", "application/json, text/plain, */*");
                    webHeaders.Add("Un", "admin");
                }
            }
        }
    }
}
