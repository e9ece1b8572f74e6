/*
 * Runs SNMP get, get-next and set exchanges with one unit through Dart.Snmp and turns the replies
 * into ResponseEventArgs raised on RequestResponse or RequestFailure. The GetData, GetNextData and
 * SetData overloads build each request, tag it with a RequestInfo and store it in
 * m_requestMessages under its request id. They then hand it to a Dart worker that sends it on the
 * one shared m_dartManagerSlave socket. Replies come back from that worker (detection and proxy
 * exchanges) or from the background ReceiveResponses loop, and both paths pass them through
 * Marshal into DartManager_Response. A 100 ms timer sweeps m_requestMessages and reports stale
 * entries as timeouts, so each id is settled by whichever of response or timeout removes it first
 * under _lockObject. StartManager must run before any request, since it creates the socket, the
 * dictionary and the timer; the receive loop stays parked on _mre until the first sysObjectID
 * detection exchange finishes.
 */
using System.Linq;
using Dart.Snmp;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System;
using Caliburn.Micro;

namespace WmuxSnmpMng
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Net;
    using System.Net.Sockets;
    using System.Text;
    using System.Threading;
    using System.Timers;

    using Dart.Snmp.SimpleType;

    /// <summary>
    ///     Manages a single unit at a time. Since SNMP sessions sometimes remain open after use, each user must handle his own session.
    /// </summary>
    internal class CLSNMPManager : IDisposable
    {
        // One a manager (it was static): it keeps this manager's receive loop off its socket until the
        // detection exchange, so another manager's earlier detection must not open it.
        private readonly ManualResetEvent _mre = new ManualResetEvent(false);
        #region Consts

        /// <summary>
        /// The remote_ postfix.
        /// </summary>
        protected const string REMOTE_POSTFIX = "-remote";

        /// <summary>
        /// The remote.
        /// </summary>
        protected const string REMOTE = "remote";

        /// <summary>
        /// The minus_ separator.
        /// </summary>
        private const string MINUS_SEPARATOR = "-";

        /// <summary>
        /// The timeou t_ short.
        /// </summary>
        private const int TIMEOUT_SHORT = 3000;

        /// <summary>
        /// The timeou t_ background.
        /// </summary>
        private const int TIMEOUT_BACKGROUND = 1000;

        /// <summary>
        /// The ma x_ number o f_ retries.
        /// </summary>
        private const int MAX_NUMBER_OF_SNMP_RETRIES = 3;

        /// <summary>
        /// The numbe r_ o f_ simultaneou s_ packets.
        /// </summary>
        private const int NUMBER_OF_SIMULTANEOUS_PACKETS = 4;

        #endregion

        #region Fields

        /// <summary>
        /// The m_request counter.
        /// </summary>
        private static int m_requestCounter = DateTime.Now.Millisecond;

        /// <summary>
        /// Guards the requests timer against reentrancy.
        /// </summary>
        private static int syncPoint = 0;

        /// <summary>
        /// The lock object of the request messages.
        /// </summary>
        protected object _lockObject = new object();

        /// <summary>
        /// The short timeout.
        /// </summary>
        protected int m_TimeOutShort = TIMEOUT_SHORT;

        /// <summary>
        /// The background timeout interval.
        /// </summary>
        private int m_TimeOutBackgroundInterval = TIMEOUT_BACKGROUND;

        /// <summary>
        /// The max number of retries.
        /// </summary>
        private int m_maxNumberOfRetries = MAX_NUMBER_OF_SNMP_RETRIES;

        /// <summary>
        /// The number of simultaneous packets.
        /// </summary>
        private int m_numberOfSimultaneousPackets = NUMBER_OF_SIMULTANEOUS_PACKETS;

        /// <summary>
        /// The m_monitor failor counter local.
        /// </summary>
        private int m_monitorFailorCounterLocal;

        /// <summary>
        /// The m_monitor failor counter remote.
        /// </summary>
        private int m_monitorFailorCounterRemote;

        /// <summary>
        /// The dart manager.
        /// </summary>
        protected Manager m_dartManager;

        /// <summary>
        /// The _dart manager slave.
        /// </summary>
        private ManagerSlave m_dartManagerSlave;

        /// <summary>
        /// The m_request messages.
        /// </summary>
        protected Dictionary<int, RequestEntry> m_requestMessages;
        /// <summary>
        ///     Represents a CLSNMPManager instance full name in order to wrap CLMib.
        /// </summary>
        private MIBServices m_CLMib;
        /// <summary>
        ///     _remoteIPEndPoint.
        /// </summary>
        private IPEndPoint m_ODUIPEndPoint;

        /// <summary>
        ///     _remoteIPEndPoint.
        /// </summary>
        private IPEndPoint m_originalRemoteIPEndPoint;
        /// <summary>
        ///     _remoteIPEndPoint.
        /// </summary>
        protected IPEndPoint m_remoteIPEndPoint;
        /// <summary>
        ///     _localEndPoint.
        /// </summary>
        private Dart.Snmp.IPEndPoint _localEndPoint;
        /// <summary>
        ///     Read-only community (usually public).
        /// </summary>
        private string m_ReadOnlyCommunityLocal;
        /// <summary>
        ///     Read-write community (usually private).
        /// </summary>
        private string m_ReadWriteCommunityLocal;
        /// <summary>
        ///     Read-only community (usually public-remote).
        /// </summary>
        private string m_ReadOnlyCommunityRemote;
        /// <summary>
        ///     Read-write community (usually private-remote).
        /// </summary>
        private string m_ReadWriteCommunityRemote;
        /// <summary>
        ///     Trap community (usually public).
        /// </summary>
        private string m_TrapCommunity;
        /// <summary>
        ///     Local port
        /// </summary>
        private int m_localPort;
        /// <summary>
        ///     When true indicates that the communication of this manager is read only.
        /// </summary>
        private bool m_tempReadOnly;
        /// <summary>
        ///     Manager's Project Type
        /// </summary>
        private WmuxCommonCS.GlobalConsts.eProjectType m_ProjectType;

        /// <summary>
        ///     mib-2.
        /// </summary>
        private string m_ObjectID2K;
        /// <summary>
        ///     ObjectID String.
        /// </summary>
        private string m_ObjectID;
        /// <summary>
        ///     ObjectID String for project GSS.
        /// </summary>
        private string m_ObjectIDGSS;
        /// <summary>
        ///     Product Prefix.
        /// </summary>
        private string m_Prefix;

        /// <summary>
        /// Object id searched as a substring of a returned value by GetMyProjectType to recognise
        /// TypeBTS; set from the controller params in UpdateControllerParams.
        /// </summary>
        private string m_ObjectIDBts;

        /// <summary>
        /// Object id searched by GetMyProjectType for the CPE types; a value that contains it and
        /// ends in ".3" is classed TypeCPE_SLAVE, any other TypeCPE.
        /// </summary>
        private string m_ObjectIDCpe;

        /// <summary>
        /// Object id searched by GetMyProjectType to recognise TypeISU; checked after the BTS and
        /// CPE ids, so an earlier match wins.
        /// </summary>
        private string m_ObjectIDIsu;

        /// <summary>
        /// Object id searched by GetMyProjectType to recognise TypeGSU; it is the last object id
        /// checked before the product prefix fallback.
        /// </summary>
        private string m_ObjectIDGsu;
        /// <summary>
        ///     Alarms ID.
        /// </summary>
        private ArrayList m_AlarmsIDs;

        /// <summary>
        ///     _requestsTimer.
        /// </summary>
        protected System.Timers.Timer m_requestsTimer;

        /// <summary>
        ///     Indicate hosting object already destructed.
        /// </summary>
        private bool m_disposed;

        /// <summary>
        /// Runtime settings resolved once in the constructor; null when the IoC lookup throws.
        /// Every SNMPv3 path reads credentials from it, and those paths are only reached when
        /// SnmpWorkingMode reports snmp_v3, which needs a non-null value here.
        /// </summary>
        private IRuntimeSettings _settings;

        /// <summary>
        /// The SNMP mode of the runtime settings; without settings (none registered, or under Mono, where
        /// IRuntimeSettings cannot load because it names WPF types) the settings' default, SNMPv1.
        /// </summary>
        private GlobalConsts.SnmpMode SnmpWorkingMode
        {
            // Read on every request and on every pass of the receive loop, so a change in the
            // settings' SNMP mode takes effect on the next message without restarting the manager.
            get { return _settings == null ? default(GlobalConsts.SnmpMode) : _settings.SnmpWorkingMode; }
        }
        #endregion

        #region Variables

        /// <summary>
        /// Template message handed to Receive in SNMPv3 mode so the slave can decode incoming v3
        /// packets; GetResponses copies each outgoing request's Security into it, which makes the
        /// receive loop decode with the user of the most recent send.
        /// </summary>
        private RequestMessage _receiveMessageDummy;
        #endregion

        #region Ctor

        /// <summary>
        ///     Initializes a new instance of the <see cref="CLSNMPManager" /> class.
        /// </summary>
        /// <param name="blControllerParams">
        ///     The bl Controller Params.
        /// </param>
        // ReSharper disable NotNullMemberIsNotInitialized
        public CLSNMPManager(SBLControllerParams blControllerParams)
        {
            // Runs first so the endpoints, communities, MIB instance and intervals exist before
            // anything else; its property setters only accept values at or above the class floors,
            // so a low value in the params leaves the default.
            UpdateControllerParams(blControllerParams);
            // The Dart manager is created here but not started; StartManager starts the receive
            // loop and wires the events later.
            this.m_dartManager = new Manager();
            try
            {
                // The settings come from the Caliburn.Micro container; any failure of the lookup
                // leaves the manager in the default SNMP mode rather than failing construction.
                _settings = Caliburn.Micro.IoC.Get<IRuntimeSettings>();
            }
            catch (Exception)
            {
                _settings = null;   // no container or no settings in it: SNMPv1, see SnmpWorkingMode
            }
            // A GetMessage is used only as a receive template; its Security and Version are
            // overwritten by GetResponses before each normal send.
            _receiveMessageDummy = new GetMessage();
            // Applied after UpdateControllerParams, so the short timeout is 5000 ms after
            // construction whatever the params carried; a later UpdateControllerParams call
            // applies the params value again if it is at least 3000.
            this.ShortInterval = 5000;
        }

        /// <summary>
        /// The start manager.
        /// </summary>
        public virtual void StartManager()
        {
            // IPv4 is the fallback when no remote endpoint is configured; otherwise the local
            // socket follows the remote's family so an IPv6 unit gets an IPv6 socket.
            var addressFamily = AddressFamily.InterNetwork;

            if (m_remoteIPEndPoint != null)
            {
                addressFamily = m_remoteIPEndPoint.AddressFamily;
            }

            // m_localPort comes from the params' ManagerPort; the same endpoint object is passed
            // to every later Start call, so requests and the receive loop share this local
            // binding.
            this._localEndPoint = new Dart.Snmp.IPEndPoint(addressFamily) { Port = this.m_localPort };
            this.m_dartManagerSlave = new ManagerSlave(this.m_dartManager, this._localEndPoint);
            // Send and receive timeouts equal the short interval; the receive timeout also makes a
            // blocking Receive in the receive loop return periodically, so the loop can re-check
            // its exit condition.
            this.m_dartManagerSlave.Socket.ReceiveTimeout = m_TimeOutShort;
            this.m_dartManagerSlave.Socket.SendTimeout = m_TimeOutShort;
            // Starts ReceiveResponses on a Dart worker with no state; it blocks on _mre until a
            // detection exchange sets it, so responses for requests sent before that are read only
            // by GetResponse calls.
            this.m_dartManager.Start(this.ReceiveResponses, this._localEndPoint, null);

            // Handlers are added after the receive loop starts; any Marshal before this point
            // would raise events with no subscriber here.
            this.addHandlers();

            // Reads the two alarm trap ids from the MIB; a failure there is logged and leaves
            // AlarmsIDs empty or partly filled but does not stop the start.
            this.InitAlarmsIDArray();

            // Must exist before the first request, since GetResponses, ProxyRegistration and the
            // timer all use it without a null check.
            this.m_requestMessages = new Dictionary<int, RequestEntry>();

            // The 100 ms tick sets the resolution of timeouts: a request is reported between its
            // threshold and roughly one tick later.
            this.m_requestsTimer = new System.Timers.Timer(100);
            this.m_requestsTimer.Elapsed += new ElapsedEventHandler(m_requestsTimer_Elapsed);
            this.m_requestsTimer.Start();
        }

        /// <summary>
        /// The add handlers.
        /// </summary>
        protected void addHandlers()
        {
            // Dispose clears m_dartManager, so this guard keeps a call after disposal from
            // failing.
            if (this.m_dartManager == null)
            {
                return;
            }

            this.m_dartManager.Error += this.DartManager_Exception;
            this.m_dartManager.Message += this.DartManager_Response;
        }

        /// <summary>
        /// The remove handlers.
        /// </summary>
        private void removeHandlers()
        {
            // Same guard as addHandlers; Dispose calls this before it nulls the manager.
            if (this.m_dartManager == null)
            {
                return;
            }

            this.m_dartManager.Error -= this.DartManager_Exception;
            this.m_dartManager.Message -= this.DartManager_Response;
        }
        #endregion

        #region DartEvents

        /// <summary>
        /// The dart_ manager_ response.
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void DartManager_Response(object sender, Dart.Snmp.MessageEventArgs e)
        {
            // Runs for every marshalled message; any exception is logged and swallowed, so one bad
            // reply never stops later replies from being handled.
            try
            {
                // Sets the thread culture so later conversions of values to strings follow
                // GlobalConsts.DefaultCulture on whatever thread raised the event.
                Thread.CurrentThread.CurrentCulture = GlobalConsts.DefaultCulture;

                // An empty batch or a non-response message (for example a trap) cannot be matched
                // to a request id, so it is reported as a generic failure with no request id.
                if (e.Messages.Length == 0 || !(e.Messages[0] is ResponseMessage))
                {
                    if (this.RequestFailure != null)
                    {
                        this.RequestFailure(this, ResponseEventArgs.CreateErrorInstance());
                    }

                    return;
                }

                var response = (ResponseMessage)e.Messages[0];

                RequestEntry requestEntry = null;

                // Learns the agent's SNMPv3 engine parameters for reuse by GetV3Security in
                // broadcast mode: the engine id is taken from the first reply only, boots from
                // every reply.
                if (response.Version == SnmpVersion.Ver3)
                {
                    _engineId = _engineId.Length == 0 ? response.Security.EngineId : _engineId;
                    _engineBoots = response.Security.EngineBoots;
                    // The engine time is accepted when none is stored yet or when it is within 100
                    // of the stored value, otherwise the stored time is kept; with 5000 stored, a
                    // reply of 5080 replaces it, one of 5200 does not.
                    _engineTime = (_engineTime == 0) || (Math.Abs(response.Security.EngineTime - _engineTime) <= 100)
                                      ? response.Security.EngineTime
                                      : _engineTime;
                    GlobalMethods.Log("response received: " + response.Id,true);
                }
                // Replies whose id is not registered (for example ones arriving after the timer
                // already reported the request) are dropped with no event.
                if (this.m_requestMessages.ContainsKey(response.Id))
                {
                    requestEntry = this.m_requestMessages[response.Id];

                    lock (this._lockObject)
                    {
                        // The lookup above runs outside the lock, so the timeout path may remove
                        // the same id in between; only the caller whose Remove succeeds goes on,
                        // so a request is reported once as a response or as a timeout, never both.
                        if (!this.m_requestMessages.Remove(response.Id))
                        {
                            return;
                        }
                    }

                    // Runs outside the lock so subscribers to RequestResponse and RequestFailure
                    // cannot block request registration or the timeout sweep.
                    this.AnalyzeResponse(response, requestEntry);
                }
            }
            catch (Exception x)
            {
                ErrorLogger.addToLog(x.StackTrace, x.Message);
            }
        }

        /// <summary>
        /// The dart_ manager_ exception.
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void DartManager_Exception(object sender, Dart.Snmp.ErrorEventArgs e)
        {
            // Non-socket failures on the Dart worker threads are marshalled as exceptions and
            // arrive here; they are only logged and never turned into a request failure.
            ErrorLogger.addToLog(string.Empty, e.GetException().Message);
        }

        /// <summary>
        /// The timeout handler.
        /// </summary>
        /// <param name="p_ID">
        /// The p_ id.
        /// </param>
        private void TimeoutHandler(int p_ID)
        {
            // Defaults used if the entry has no RequestInfo tag; sessionId stays "-1" in the log
            // line below when no session can be read.
            RequestInfo requestInfo = null;
            RequestEntry requestEntry = null;
            var sessionId = "-1";

            // The entry may already be gone because a reply was processed after the sweep
            // snapshot; then nothing is reported.
            if (!this.m_requestMessages.TryGetValue(p_ID, out requestEntry))
            {
                return;
            }

            try
            {
                // The tag is set by every request builder in this class, but an entry built
                // elsewhere may carry another tag, so the cast is checked.
                requestInfo = requestEntry.SNMPRequestMessage.Tag as RequestInfo;
                
                if (requestInfo != null)
                {
                    // Passed by ref, so a RemoteToSlave community stored in RequestInfo is cut
                    // back to the bare remote community and the session suffix goes into
                    // sessionId. A community that matches neither remote string throws, which
                    // skips all reporting below; the finally block still logs and removes the
                    // entry.
                    sessionId = this.GetSessionIdFromCommunity(requestInfo.Community, ref requestInfo.CommunityString);
                }

                // The request's own variable ids are converted so subscribers can see which OIDs
                // went unanswered.
                var snmpVariables = this.ConvertSNMPVariables(requestEntry.SNMPRequestMessage.Variables);

                if (requestInfo == null)
                {
                    if (this.RequestFailure != null)
                    {
                        RequestFailure(
                            this, 
                            new ResponseEventArgs(
                                GlobalConsts.ErrorStatusSNMP.Timeout,
                                snmpVariables,
                                GlobalConsts.eCommunityType.NotValid,
                                GlobalConsts.eBusinessLogicTypes.Other,
                                default(GlobalConsts.eQueryStages),
                                false,
                                0,
                                0,
                                requestEntry.RemoteIPEndPoint,
                                string.Empty,
                                p_ID,
                                default(GlobalConsts.eFails),
                                sessionId,
                                string.Empty,
                                string.Empty));
                    }
                    return;
                }

                var stage = requestInfo.QueryStage;
                // Alarm polling and keepalive timeouts are counted instead of reported one by one,
                // so a single lost poll does not mark the unit as failed.
                if (stage == GlobalConsts.eQueryStages.AlarmsGet || stage == GlobalConsts.eQueryStages.Keepalive)
                {
                    
                    var _isFail = false;
                    if (requestInfo.Community == GlobalConsts.eCommunityType.Local)
                    {
                        // The local counter must pass MAX_NUMBER_OF_SNMP_RETRIES + 1, i.e. 4, so
                        // the fifth consecutive timeout raises the failure and resets the count;
                        // any reply in AnalyzeResponse also resets it. The constant is used, not
                        // the configurable m_maxNumberOfRetries.
                        if (++this.m_monitorFailorCounterLocal > CLSNMPManager.MAX_NUMBER_OF_SNMP_RETRIES + 1)
                        {
                            // A local link failure also clears the detected project type, so it
                            // has to be detected again once the unit answers.
                            this.m_ProjectType = default(GlobalConsts.eProjectType);

                            _isFail = true;
                            this.m_monitorFailorCounterLocal = 0;
                        }
                    }
                    else
                    {
                        // Every non-local community shares this one counter, with the same
                        // fifth-timeout threshold as the local one.
                        if (++this.m_monitorFailorCounterRemote > CLSNMPManager.MAX_NUMBER_OF_SNMP_RETRIES + 1)
                        {
                            _isFail = true;
                            this.m_monitorFailorCounterRemote = 0;
                        }
                    }

                    // The failure is raised with stage Keepalive and eFails.Response whichever of
                    // the two polling stages timed out.
                    if (_isFail && this.RequestFailure != null)
                    {
                        this.RequestFailure(
                            this,
                            new ResponseEventArgs(
                                GlobalConsts.ErrorStatusSNMP.Timeout,
                                snmpVariables,
                                requestInfo.Community,
                                requestInfo.BLType,
                                GlobalConsts.eQueryStages.Keepalive,
                                requestInfo.IsAsynch,
                                requestInfo.PacketIndex,
                                requestInfo.PacketTotal,
                                requestEntry.RemoteIPEndPoint,
                                requestInfo.CommunityString,
                                p_ID,
                                GlobalConsts.eFails.Response,
                                sessionId,
                                requestInfo.SnmpUserName,
                                requestInfo.SnmpPassword));
                    }
                }
                else
                {
                    // Every timeout outside the polling stages is reported at once with its own
                    // stage, so callers can retry or give up per request.
                    if (this.RequestFailure != null)
                    {
                        ResponseEventArgs args = new ResponseEventArgs(
                            GlobalConsts.ErrorStatusSNMP.Timeout,
                            snmpVariables,
                            requestInfo.Community,
                            requestInfo.BLType,
                            requestInfo.QueryStage,
                            requestInfo.IsAsynch,
                            requestInfo.PacketIndex,
                            requestInfo.PacketTotal,
                            requestEntry.RemoteIPEndPoint,
                            requestInfo.CommunityString,
                            p_ID,
                            default(GlobalConsts.eFails),
                            sessionId,
                            requestInfo.SnmpUserName,
                            requestInfo.SnmpPassword);
                        // The SNMP mode reported is that of the request sent, which may differ
                        // from the current working mode if the settings changed meanwhile.
                        args.SnmpMode = SnmpVersionConverter.FromDartToNms(requestEntry.SNMPRequestMessage.Version);
                        this.RequestFailure(
                            this,
                            args);
                    }
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
            finally
            {
                // In proxy mode the ODU address is logged instead of the proxy's, since RemoteHost
                // then points at the proxy.
                var remoteIp = string.Empty;

                if (ODUIPAddress == null)
                {
                    if (RemoteHost != null)
                    {
                        remoteIp = RemoteHost.Address.ToString();
                    }
                }
                else
                {
                    remoteIp = ODUIPAddress.Address.ToString();
                }

                StringBuilder sb = new StringBuilder();
                // The log entry is written for every id that reaches this point, including ones
                // with no RequestInfo or whose community parsing threw.
                sb.Append(" Timeout ==>>>  Request ID = ")
                    .Append(requestEntry.SNMPRequestMessage.Id)
                    .Append(" Query Stage = ")
                    .Append(requestInfo == null ? "null" : requestInfo.QueryStage.ToString())
                    .Append(" SessionId = ")
                    .Append(sessionId)
                    .Append(" Community : ")
                    .Append(requestInfo == null ? "null" : requestInfo.CommunityString)
                    .Append(" ODU IP: ")
                    .Append(remoteIp);
                ErrorLogger.addToLog(string.Empty, sb.ToString(), LogLevel.APP_TRACE);

                // Removal is in finally so a failing subscriber or community parse can never leave
                // the entry behind to be reported again on the next tick.
                lock (this._lockObject)
                {
                    this.m_requestMessages.Remove(p_ID);
                }
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        ///     Disposes the CLSNMPManager instance.
        /// </summary>
        public void Dispose()
        {
            // Runs once: the flag is set first, and it is also what ends the receive loop's
            // do-while.
            try
            {
                if (!this.m_disposed)
                {
                    this.m_disposed = true;

                    // Handlers go first so replies or errors marshalled during shutdown raise no
                    // events on this instance.
                    this.removeHandlers();

                    if (this.m_requestsTimer != null)
                    {
                        // The timer is stopped before the sockets close, so no sweep starts while
                        // the manager is being torn down.
                        this.m_requestsTimer.Enabled = false;
                        this.m_requestsTimer.Elapsed -= this.m_requestsTimer_Elapsed;
                        this.m_requestsTimer.Dispose();
                    }

                    // dispose socket 
                    if (this.m_dartManagerSlave != null && this.m_dartManagerSlave.Socket != null)
                    {
                        // Closing the shared socket makes a blocking Receive or GetResponse fail
                        // with a SocketException, which the worker loops log without
                        // re-marshalling; the loop then sees the flags below and exits.
                        this.m_dartManagerSlave.Socket.Close();
                    }

                    if (this.m_dartManager != null)
                    {
                        this.m_dartManager.Close();
                        this.m_dartManager.Mib.Clear();
                        this.m_dartManager.Dispose();
                    }

                    // Nulling both lets the running worker callbacks and the receive loop
                    // condition detect shutdown.
                    this.m_dartManager = null;
                    this.m_dartManagerSlave = null;
                    // The MIB instance comes from MIBServices.GetInstance with this manager's
                    // prefix and is disposed with the manager.
                    m_CLMib.Dispose();
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }
        #endregion

        #region Protected Methods

        /// <summary>
        ///     Handle requests queue times.
        /// </summary>
        /// <param name="sender">
        ///     Timer_ Elapsed Handler.
        /// </param>
        /// <param name="e">
        ///     The e.
        /// </param>
        protected void m_requestsTimer_Elapsed(
            object sender, 
            ElapsedEventArgs e)
        {
            // Raised on a thread-pool thread every 100 ms; exceptions are logged so the timer
            // keeps running.
            try
            {
                // syncPoint is static, so one flag covers every manager: while any instance's
                // sweep runs, a tick of this or another instance returns at once.
                int ReentrancyCounter = Interlocked.CompareExchange(ref CLSNMPManager.syncPoint, 1, 0);
                if (ReentrancyCounter != 0)
                {
                    GlobalMethods.Log("m_requestsTimer_Elapsed - Reentrancy occurred!!! ", true);
                    return;
                }
                var timedOutRequests = new List<int>();
                int[] requestKeys = null;
                lock (this._lockObject)
                {
                    // The keys are copied under the lock because senders add entries from Dart
                    // worker threads; the values are read afterwards without it, and entries
                    // removed in between are skipped by TryGetValue.
                    requestKeys = new int[m_requestMessages.Count];
                    m_requestMessages.Keys.CopyTo(requestKeys, 0);
                }
                foreach (var requestKey in requestKeys)
                {
                    RequestEntry requestValue = null;
                    
                    if (this.m_requestMessages.TryGetValue(requestKey, out requestValue))
                    {
                        var timeOut = (DateTime.Now - requestValue.TimeStamp).TotalMilliseconds;
                        
                        // The threshold is the short interval plus TIMEOUT_SHORT / 15 = 200 ms;
                        // with ShortInterval 5000 a request is reported once 5200 ms have passed
                        // since it was registered.
                        if (timeOut >= m_TimeOutShort + CLSNMPManager.TIMEOUT_SHORT / 15)
                        {
                            timedOutRequests.Add(requestKey);
                            ErrorLogger.addToLog(string.Empty, string.Format(">>>> Timeout {0} id : {1}>>>>", timeOut, requestKey),
                                                 LogLevel.APP_TRACE);
                        }
                    }
                }

                // Timeouts are handled after the scan so TimeoutHandler can remove entries without
                // touching the snapshot being iterated.
                foreach (var t in timedOutRequests)
                {
                    this.TimeoutHandler(t);
                }
                timedOutRequests.Clear();
                // Reset on both the normal and the exception path; if it stayed 1, no manager
                // would sweep again and no request would ever time out.
                CLSNMPManager.syncPoint = 0;
                
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // The flag is also cleared when the sweep throws, so later ticks still run.
                CLSNMPManager.syncPoint = 0;
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// The manager_ exception.
        /// </summary>
        /// <param name="p_requestInfo">
        /// The p_request info.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void Manager_Exception(RequestInfo p_requestInfo, Exception e)
        {
            // Only logs; a null p_requestInfo makes the message build throw, which the catch logs
            // instead.
            try
            {
                ErrorLogger.addToLog(
                                     "Manager_Exception() -  **********    Failed to retrieve : " 
                                     + p_requestInfo.QueryStage
                                     + " -- " 
                                     + p_requestInfo.Community.ToString(), e.Message + " " + e.StackTrace);
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        ///     The analyze response.
        /// </summary>
        /// <param name="response">
        ///     The response.
        /// </param>
        /// <param name="requestEntry">
        ///     The request entry.
        /// </param>
        private void AnalyzeResponse(ResponseMessage response, RequestEntry requestEntry)
        {
            RequestInfo requestInfo = null;
            SNMPVariables snmpVars = null;
            var sessionId = "-1";

            try
            {
                // A request without a tag has no stage or community to report, so its reply is
                // consumed with no event.
                if (requestEntry.SNMPRequestMessage != null && requestEntry.SNMPRequestMessage.Tag != null)
                {
                    requestInfo = (RequestInfo)requestEntry.SNMPRequestMessage.Tag;
                    snmpVars = ConvertSNMPVariables(response.Variables);

                    // Strips a RemoteToSlave session suffix from the stored community, as in
                    // TimeoutHandler; a community that matches no remote string throws into the
                    // catch below and is reported as ProgramError.
                    sessionId = this.GetSessionIdFromCommunity(requestInfo.Community, ref requestInfo.CommunityString);
                    // Any reply, including an error reply, resets the matching keepalive failure
                    // counter, so TimeoutHandler needs consecutive timeouts to raise a failure.
                    if (requestInfo.Community == GlobalConsts.eCommunityType.Local)
                    {
                        this.m_monitorFailorCounterLocal = 0;
                    }
                    else
                    {
                        this.m_monitorFailorCounterRemote = 0;
                    }

                    // With no RequestResponse subscriber nothing is raised at all, including the
                    // GenErr failure below.
                    if (this.RequestResponse != null)
                    {
                        var error = response.ErrorStatus;
                        // A genErr reply is reported as a keepalive failure with Timeout status,
                        // the same shape as five missed polls, except during the static-variables
                        // stage, where it is passed on as a normal response.
                        if (error == ErrorStatus.GenErr && requestInfo.QueryStage != GlobalConsts.eQueryStages.eSTATICVARIABLES)
                        {
                            if (RequestFailure != null)
                            {
                                RequestFailure(
                                    this,
                                    new ResponseEventArgs(
                                        GlobalConsts.ErrorStatusSNMP.Timeout,
                                        snmpVars,
                                        requestInfo.Community,
                                        requestInfo.BLType,
                                        GlobalConsts.eQueryStages.Keepalive,
                                        requestInfo.IsAsynch,
                                        requestInfo.PacketIndex,
                                        requestInfo.PacketTotal,
                                        requestEntry.RemoteIPEndPoint,
                                        requestInfo.CommunityString,
                                        response.Id,
                                        GlobalConsts.eFails.Response,
                                        sessionId,
                                        requestInfo.SnmpUserName,
                                        requestInfo.SnmpPassword));
                            }
                            return;
                        }

                        // The Dart ErrorStatus is cast directly to the local ErrorStatusSNMP enum,
                        // so the two enums' numeric values must line up.
                        var args = new ResponseEventArgs(
                            (GlobalConsts.ErrorStatusSNMP)response.ErrorStatus,
                            snmpVars,
                            requestInfo.Community,
                            requestInfo.BLType,
                            requestInfo.QueryStage,
                            requestInfo.IsAsynch,
                            requestInfo.PacketIndex,
                            requestInfo.PacketTotal,
                            requestEntry.RemoteIPEndPoint,
                            response.Version != SnmpVersion.Ver3 ? requestInfo.CommunityString : response.Community,
                            response.Id,
                            sessionId,
                            requestInfo.SnmpUserName,
                            requestInfo.SnmpPassword);
                        args.SnmpMode = SnmpVersionConverter.FromDartToNms(response.Version);
                        args.AuthMode = requestInfo.AuthMode;
                        args.PrivacyMode = requestInfo.PrivacyMode;
                        this.RequestResponse(
                            this,
                            args);
                    }
                }
            }
            catch (Exception exp)
            {
                // Exceptions from parsing or from a RequestResponse subscriber end here and are
                // reported as ProgramError with the request's own stage.
                if (this.RequestFailure != null)
                {
                    this.RequestFailure(
                        this,
                        new ResponseEventArgs(
                            GlobalConsts.ErrorStatusSNMP.ProgramError,
                            snmpVars,
                            requestInfo.Community,
                            requestInfo.BLType,
                            requestInfo.QueryStage,
                            requestInfo.IsAsynch,
                            requestInfo.PacketIndex,
                            requestInfo.PacketTotal,
                            requestEntry.RemoteIPEndPoint,
                            requestInfo.CommunityString,
                            response.Id,
                            default(GlobalConsts.eFails),
                            sessionId,
                            requestInfo.SnmpUserName,
                            requestInfo.SnmpPassword));
                }
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }

        }
        #endregion

        #region Internal Methods

        /// <summary>
        ///     Converts received Dart response variables to generic collection.
        /// </summary>
        /// <param name="p_snmpVariables">
        ///     The p_snmp variables.
        /// </param>
        /// <returns>
        ///     The convert_ snm p_ variables.
        /// </returns>
        internal SNMPVariables ConvertSNMPVariables(VariableCollection p_snmpVariables)
        {
            // Returns the variables converted so far when an error or an empty MIB stops the loop,
            // so callers may get fewer entries than were sent.
            SNMPVariables snmpVariables = new SNMPVariables();
            var opaque = default(byte[]);
            var name = string.Empty;
            var syntax = string.Empty;
            var node = default(MibNode);

            try
            {
                foreach (Variable variable in p_snmpVariables)
                {
                    // Opaque values also pass their raw bytes to SNMPVariable next to the string
                    // form.
                    if (variable.Value is Opaque)
                    {
                        opaque = ((Opaque)variable.Value).Value;
                    }

                    // If the id minus its last arc is a known node, the full id is an instance of
                    // it and GetByIid resolves that; e.g. "1.3.6.1.2.1.1.2.0" is tried as the
                    // instance of "1.3.6.1.2.1.1.2". Otherwise the parent id is looked up
                    // directly. An id with no dot makes Substring throw, and the catch ends the
                    // loop.
                    if (m_CLMib.MibReflector.MibNodesByOid.ContainsKey(variable.Id.Substring(0, variable.Id.LastIndexOf("."))))
                    {
                        node = m_CLMib.MibReflector.GetByIid(variable.Id);
                    }
                    else if (m_CLMib.MibReflector.Count > 0)
                    {
                        node = m_CLMib.MibReflector.GetByIid(variable.Id.Substring(0, variable.Id.LastIndexOf(".")));
                    }
                    else
                    {
                        // An empty MIB can resolve nothing, so conversion stops and returns what
                        // was collected.
                        return snmpVariables;
                    }

                    name = node.Name;
                    // Ids under the "1.3.6.1.4.1.4458" prefix keep the node's own name; any other
                    // id gets its name from MIBServices.GetName for the node's OID.
                    if (!variable.Id.StartsWith("1.3.6.1.4.1.4458"))
                    {
                        name = m_CLMib.GetName(node.Oid);
                    }

                    // The syntax string of the node decides the variable type: String, Integer or
                    // NONE, see ConvertSyntaxToVarType.
                    snmpVariables.Add(new SNMPVariable(name, node.Oid, variable.Id, variable.Value.ToString()
                                                       , opaque, this.ConvertSyntaxToVarType(node.Syntax)));
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }

            return snmpVariables;
        }

        /// <summary>
        /// Copies the delegate first so a subscriber removed on another thread between the check
        /// and the call cannot cause a null invocation.
        /// </summary>
        protected virtual void OnRequestFailure(ResponseEventArgs e)
        {
            EventHandler<ResponseEventArgs> handler = this.RequestFailure;
            if (handler != null) handler(this, e);
        }
        #endregion

        #region Methods

        /// <summary>
        ///     Gets the manager's Project Type.
        /// </summary>
        /// <param name="p_var">
        ///     Returned from Control Unit.
        /// </param>
        /// <returns>
        ///     The get my project type.
        /// </returns>
        public WmuxCommonCS.GlobalConsts.eProjectType GetMyProjectType(string p_var)
        {
            // Checks the ids in a fixed order and returns the first that occurs anywhere in p_var,
            // so if one configured id contains another, the one checked first wins.
            try
            {
                // A null value yields the enum default, the same result as no match.
                if (p_var == null)
                {
                    return default(WmuxCommonCS.GlobalConsts.eProjectType);
                }

                // IndexOf throws when a configured id is null; the catch then logs and returns the
                // default type.
                if (p_var.IndexOf(m_ObjectID) != -1)
                {
                    return WmuxCommonCS.GlobalConsts.eProjectType.TypeUGS;
                }
                else if (p_var.IndexOf(m_ObjectID2K) != -1)
                {
                    return WmuxCommonCS.GlobalConsts.eProjectType.Type2K;
                }

                if (p_var.IndexOf(m_ObjectIDGSS) != -1)
                {
                    return WmuxCommonCS.GlobalConsts.eProjectType.TypeGSS;
                }

                if (p_var.IndexOf(m_ObjectIDBts) != -1)
                {
                    return WmuxCommonCS.GlobalConsts.eProjectType.TypeBTS;
                }

                if (p_var.IndexOf(m_ObjectIDCpe) != -1)
                {
                    // A CPE id with a trailing ".3" arc is classed as the slave variant; any other
                    // value that contains the CPE id is the plain CPE type.
                    if (p_var.EndsWith(".3"))
                    {
                        return WmuxCommonCS.GlobalConsts.eProjectType.TypeCPE_SLAVE;
                    }
                    else
                    {
                        return WmuxCommonCS.GlobalConsts.eProjectType.TypeCPE;
                    }
                }

                if (p_var.IndexOf(m_ObjectIDIsu) != -1)
                {
                    return WmuxCommonCS.GlobalConsts.eProjectType.TypeISU;
                }

                if (p_var.IndexOf(m_ObjectIDGsu) != -1)
                {
                    return WmuxCommonCS.GlobalConsts.eProjectType.TypeGSU;
                }

                // The product prefix is the last fallback, tried only after every object id
                // missed.
                if (p_var.IndexOf(m_Prefix) != -1)
                {
                    return WmuxCommonCS.GlobalConsts.eProjectType.TypeCPEt;
                }

                return default(WmuxCommonCS.GlobalConsts.eProjectType);
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                return default(WmuxCommonCS.GlobalConsts.eProjectType);
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// The update controller params.
        /// </summary>
        /// <param name="blControllerParams">
        /// The bl controller params.
        /// </param>
        public void UpdateControllerParams(SBLControllerParams blControllerParams)
        {
            // The proxy InerpAddress has a valid address only in case of InerpAddress to proxy
            // situation and in this case the proxy will be used as RemoteHost (the ODU IP will be
            // used as id in proxy).
            if (blControllerParams.ProxyIPENDPoint == null)
            {
                // Without a proxy the ODU is addressed directly and no ODU address is kept, so
                // TimeoutHandler logs RemoteHost instead.
                this.m_remoteIPEndPoint = blControllerParams.ODUIPENDPoint;
                m_ODUIPEndPoint = null;
            }
            else
            {
                // With a proxy, requests go to the proxy while the ODU endpoint is kept for
                // logging and ODUIPAddress.
                this.m_remoteIPEndPoint = blControllerParams.ProxyIPENDPoint;
                m_ODUIPEndPoint = blControllerParams.ODUIPENDPoint;
            }

            // Keeps the configured target so callers can restore it after changing RemoteHost.
            this.m_originalRemoteIPEndPoint = this.m_remoteIPEndPoint;
            // Each configured community is stored in a local and a remote form; see
            // GetActualCommunity for how "-remote" is added or removed.
            this.m_ReadOnlyCommunityLocal = this.GetActualCommunity(
                blControllerParams.ReadOnlyCommunity,
                GlobalConsts.eCommunityType.Local);
            this.m_ReadWriteCommunityLocal = this.GetActualCommunity(
                blControllerParams.ReadWriteCommunity,
                GlobalConsts.eCommunityType.Local);
            this.m_ReadOnlyCommunityRemote = this.GetActualCommunity(
                blControllerParams.ReadOnlyCommunity,
                GlobalConsts.eCommunityType.Remote);
            this.m_ReadWriteCommunityRemote = this.GetActualCommunity(
                blControllerParams.ReadWriteCommunity,
                GlobalConsts.eCommunityType.Remote);
            this.m_localPort = blControllerParams.ManagerPort;
            // These setters ignore values below their floors (3000 ms, 1000 ms, more than 3
            // retries, more than 4 packets) and keep the previous value; e.g.
            // MaxNumberOfSNMPRetries 2 leaves 3.
            this.ShortInterval = blControllerParams.ShortInterval;
            this.BackgroundInterval = blControllerParams.BackgroundInterval;
            this.MaxNumberOfRetries = blControllerParams.MaxNumberOfSNMPRetries;
            this.NumberOfSimultaneousPackets = blControllerParams.NumberOfSimultaneousPackets;
            this.m_Prefix = blControllerParams.Prefix;
            this.m_ObjectID2K = blControllerParams.ObjectID2K;
            this.m_ObjectID = blControllerParams.ObjectID;
            this.m_ObjectIDGSS = blControllerParams.ObjectIDGSS;
            this.m_ObjectIDBts = blControllerParams.ObjectIdBts;
            this.m_ObjectIDCpe = blControllerParams.ObjectIdCpe;
            this.m_ObjectIDIsu = blControllerParams.ObjectIDISU;
            this.m_ObjectIDGsu = blControllerParams.ObjectIDGSU;
            // The MIB instance is fetched by prefix; ConvertSNMPVariables, InitAlarmsIDArray and
            // the detection check in GetResponses all read it.
            this.m_CLMib = MIBServices.GetInstance(blControllerParams.Prefix);
        }

        /// <summary>
        /// The get read community string.
        /// </summary>
        /// <param name="communityType">
        /// The community type.
        /// </param>
        /// <param name="sessionId">
        /// The session id.
        /// </param>
        /// <returns>
        /// The get read community string.
        /// </returns>
        internal string GetReadCommunityString(GlobalConsts.eCommunityType communityType, string sessionId)
        {
            // An unhandled community type such as NotValid returns an empty string.
            var communityString = string.Empty;
            switch (communityType)
            {
                case GlobalConsts.eCommunityType.Local:
                    communityString = this.m_ReadOnlyCommunityLocal;
                    break;
                case GlobalConsts.eCommunityType.Remote:
                    communityString = this.m_ReadOnlyCommunityRemote;
                    break;
                case GlobalConsts.eCommunityType.RemoteToSlave:
                    // The session id is appended directly; with a remote community "public-remote"
                    // and session "7" the result is "public-remote7", which
                    // GetSessionIdFromCommunity splits back apart.
                    communityString = this.m_ReadOnlyCommunityRemote + sessionId;
                    break;
            }
            return communityString;
        }

        /// <summary>
        /// The get read community type.
        /// </summary>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        /// <returns>
        /// The get read community type.
        /// </returns>
        internal GlobalConsts.eCommunityType GetReadCommunityType(string p_community)
        {
            // The checks run in order and the last match wins, so a string that equals the remote
            // community also satisfies Contains and ends as RemoteToSlave; Remote is never
            // returned here.
            GlobalConsts.eCommunityType communityType = GlobalConsts.eCommunityType.NotValid;

            // A null p_community throws here; callers in this class catch it and report a
            // ProgramError.
            if (p_community.Equals(this.m_ReadOnlyCommunityLocal))
            {
                communityType = GlobalConsts.eCommunityType.Local;
            }

            if (p_community.Equals(this.m_ReadOnlyCommunityRemote))
            {
                communityType = GlobalConsts.eCommunityType.Remote;
            }

            if (p_community.Contains(this.m_ReadOnlyCommunityRemote))
            {
                communityType = GlobalConsts.eCommunityType.RemoteToSlave;
            }

            return communityType;
        }

        /// <summary>
        /// The get write community string.
        /// </summary>
        /// <param name="communityType">
        /// The community type.
        /// </param>
        /// <param name="sessionId">
        /// The session id.
        /// </param>
        /// <returns>
        /// The get write community string.
        /// </returns>
        protected string GetWriteCommunityString(GlobalConsts.eCommunityType communityType, string sessionId)
        {
            // Same mapping as GetReadCommunityString but with the read-write communities.
            var communityString = string.Empty;
            switch (communityType)
            {
                case GlobalConsts.eCommunityType.Local:
                    communityString = this.m_ReadWriteCommunityLocal;
                    break;
                case GlobalConsts.eCommunityType.Remote:
                    communityString = this.m_ReadWriteCommunityRemote;
                    break;
                case GlobalConsts.eCommunityType.RemoteToSlave:
                    communityString = this.m_ReadWriteCommunityRemote + sessionId;
                    break;
            }

            return communityString;
        }

        /// <summary>
        /// The get write community type.
        /// </summary>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        /// <returns>
        /// The get write community type.
        /// </returns>
        protected GlobalConsts.eCommunityType GetWriteCommunityType(string p_community)
        {
            // Unlike the read variant this only matches exact strings, so a session-suffixed write
            // community stays NotValid here.
            GlobalConsts.eCommunityType communityType = GlobalConsts.eCommunityType.NotValid;

            if (p_community.Equals(this.m_ReadWriteCommunityLocal))
            {
                communityType = GlobalConsts.eCommunityType.Local;
            }

            if (p_community.Equals(this.m_ReadWriteCommunityRemote))
            {
                communityType = GlobalConsts.eCommunityType.Remote;
            }

            return communityType;
        }

        /// <summary>
        ///     The get actual community.
        /// </summary>
        /// <param name="communityString">
        ///     The community string.
        /// </param>
        /// <param name="communityType">
        ///     The community type.
        /// </param>
        /// <returns>
        ///     The get actual community.
        /// </returns>
        private string GetActualCommunity(string communityString, GlobalConsts.eCommunityType communityType)
        {
            try
            {
                // Community types other than Local and Remote fall out of the switch and get an
                // empty string.
                switch (communityType)
                {
                    case GlobalConsts.eCommunityType.Local:

                        // This exact string is swapped for its local counterpart; the Remote case
                        // does the reverse swap.
                        if (communityString.Equals("public-bru4097"))
                        {
                            return "public-bru1";
                        }

                        // A "-remote" community is cut back to what precedes its last '-', but
                        // only when that '-' is at index 5 or later: "public-remote" has it at 6
                        // and gives "public", while "ab-remote" stays unchanged.
                        if (communityString.EndsWith(CLSNMPManager.REMOTE_POSTFIX))
                        {
                            var returnValue = communityString;
                            var minusIndex = communityString.LastIndexOf(CLSNMPManager.MINUS_SEPARATOR, StringComparison.Ordinal);

                            if (minusIndex >= int.Parse("5"))
                            {
                                returnValue = communityString.Substring(0, minusIndex);
                            }

                            return returnValue;
                        }

                        return communityString;
                    // A plain community gets "-remote" appended ("public" becomes
                    // "public-remote"), a "-remote" one is kept, and the two bru strings are
                    // swapped or kept as shown.
                    case GlobalConsts.eCommunityType.Remote:
                        if (communityString.Equals("public-bru1"))
                        {
                            return "public-bru4097";
                        }

                        if (communityString.Equals("public-bru4097"))
                        {
                            return communityString;
                        }

                        if (communityString.EndsWith(CLSNMPManager.REMOTE_POSTFIX))
                        {
                            return communityString;
                        }

                        return communityString + CLSNMPManager.REMOTE_POSTFIX;
                }
            }
            catch (Exception exp)
            {
                // A null community throws in Equals; it is logged and the empty string below is
                // returned.
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
            return string.Empty;
        }
        #endregion

        #region Proxy registration function

        /// <summary>
        /// The proxy registration.
        /// </summary>
        /// <param name="snmpRequest">
        /// The snmp request.
        /// </param>
        private void ProxyRegistration(RequestEntry snmpRequest)
        {
            // Both are null only after Dispose; the request is then dropped with no event and
            // never registered.
            if (m_dartManager == null || m_dartManagerSlave == null)
            {
                return;
            }

            try
            {
                // Registered before the send so the timer measures from now and
                // DartManager_Response can find the id when the reply is marshalled.
                snmpRequest.TimeStamp = DateTime.Now;
                lock (this._lockObject)
                {
                    this.m_requestMessages.Add(snmpRequest.SNMPRequestMessage.Id, snmpRequest);
                }
                GlobalMethods.Log("Send message(proxy) Id: " + snmpRequest.SNMPRequestMessage.Id, true);
                // Runs on the caller's thread and blocks until the reply or the socket receive
                // timeout; a timeout throws into the catch, and the registered entry is later
                // reported by the timer.
                var dartResponse = m_dartManagerSlave.GetResponse(
                        snmpRequest.SNMPRequestMessage, snmpRequest.RemoteIPEndPoint);
                // The reply is marshalled like any other, so it reaches DartManager_Response and
                // is matched by its id.
                m_dartManager.Marshal(new MessageBase[] { dartResponse }, null, snmpRequest);
            }
            catch (Exception exp)
            {
                // Workaround to fix High CPU issue - during the close of the application, the Snmp method that are still active throws exceptions, sometimes
                if (m_dartManager != null
                    && !(exp is System.Net.Sockets.SocketException))
                {
                    // Socket errors, seen on shutdown, are only logged; other errors are
                    // marshalled so the Error event logs them through DartManager_Exception.
                    m_dartManager.Marshal(
                        new Exception("Error in dart occurred: " + exp.Message, exp));
                }
                GlobalMethods.Log("Error in dart occurred: " + exp.Message, false);
            }    
        }
        #endregion

        #region Dart memebrs' functions

        /// <summary>
        ///     The dart_ s_ send_ request.
        /// </summary>
        /// <param name="slave">
        ///     The slave.
        /// </param>
        /// <param name="state">
        ///     The state.
        /// </param>
        private void GetResponses(ManagerSlave slave, object state)
        {
            // Runs on a Dart worker with the RequestEntry as state; the slave argument is not
            // used, every send goes through the shared m_dartManagerSlave.
            try
            {
                if (this.m_dartManager == null || m_dartManagerSlave == null)
                {
                    return;
                }

                var requestEntry = state as RequestEntry;
                // Registration happens before sending so a fast reply read by the receive loop
                // always finds its entry.
                requestEntry.TimeStamp = DateTime.Now;
                lock (this._lockObject)
                {
                    this.m_requestMessages.Add(requestEntry.SNMPRequestMessage.Id, requestEntry);
                }
                GlobalMethods.Log("Send message Id: " + requestEntry.SNMPRequestMessage.Id, true);

                // Takes the synchronous path only while _mre is unset, i.e. before the first
                // detection or after a proxy exchange reset it, and only when the first variable
                // is sysObjectID.0, given either as the standard MIB-2 instance or as the MIB's
                // SysObjectID plus ".0".
                if (!_mre.WaitOne(0) && requestEntry.SNMPRequestMessage.Variables.Count > 0 && (requestEntry.SNMPRequestMessage.Variables[0].Id.Equals("1.3.6.1.2.1.1.2.0") || requestEntry.SNMPRequestMessage.Variables[0].Id.Equals(this.m_CLMib.GetOID("SysObjectID") + ".0")))
                {
                    // Reset keeps the receive loop from entering its next WaitOne while this
                    // thread reads the reply itself on the same socket.
                    _mre.Reset();
                    ResponseMessage response;
                    try
                    {
                        response = m_dartManagerSlave.GetResponse
                            (requestEntry.SNMPRequestMessage, requestEntry.RemoteIPEndPoint);
                    }
                    finally
                    {
                        // Also when no reply came here (the receive loop, already past the event,
                        // may have taken it): otherwise the loop would stay blocked for good.
                        _mre.Set();
                    }
                    GlobalMethods.Log("Send message Id(detection received): "+requestEntry.SNMPRequestMessage.Id, true);
                    // The detection reply is marshalled here with the request as state, then
                    // handled by DartManager_Response like a reply from the receive loop.
                    this.m_dartManager.Marshal(new MessageBase[] { response }, null, state);
                }
                else
                {
                    // The receive loop decodes SNMPv3 with _receiveMessageDummy, so the security
                    // of the latest send is copied in first; the version is set to Ver3 even in v1
                    // mode, where the loop passes null instead.
                    _receiveMessageDummy.Security = requestEntry.SNMPRequestMessage.Security;
                    _receiveMessageDummy.Version = SnmpVersion.Ver3;
                    // Send only writes the packet; the reply is read by ReceiveResponses and
                    // matched by id in DartManager_Response.
                    this.m_dartManagerSlave.Send(requestEntry.SNMPRequestMessage, requestEntry.RemoteIPEndPoint);
                }
            }
            catch (Exception exp)
            {
                // Workaround to fix High CPU issue - during the close of the application, the Snmp method that are still active throws exceptions, sometimes
                if (this.m_dartManager != null
                    && !(exp is System.Net.Sockets.SocketException))
                {
                    // Same error routing as ProxyRegistration: socket errors are only logged, all
                    // others go to the Error event.
                    this.m_dartManager.Marshal(
                        new Exception("Error in dart occurred: " + exp.Message, exp));
                }
                GlobalMethods.Log("Error in dart occurred: " + exp.Message, false);
            }
        }

        /// <summary>
        /// Compares the reply's engine id byte by byte with the first engine id learned in
        /// DartManager_Response; used in broadcast v3 mode to drop replies from other agents.
        /// </summary>
        private  bool IsMyResponse(ResponseMessage response)
        {
            return response.Security.EngineId.SequenceEqual(_engineId);
        }
        /// <summary>
        /// The recieve responses.
        /// </summary>
        /// <param name="slave">
        /// The slave.
        /// </param>
        /// <param name="state">
        /// The state.
        /// </param>
        private void ReceiveResponses(ManagerSlave slave, object state)
        {
            // The socket of the slave handed to this callback is closed at once, and all receiving
            // is done on the shared slave created in StartManager.
            slave.Socket.Close();
            // Without this, on Windows an ICMP port-unreachable caused by an earlier send would
            // make the next UDP receive fail with a connection reset.
            IgnoreICMPPortUnreachable(m_dartManagerSlave.Socket);

            do
            {
                try
                {
                    // Blocks until a detection exchange sets _mre; once set it stays set unless a
                    // proxy request or another detection resets it.
                    _mre.WaitOne();
                    // Dispose nulls the manager, so a loop released after disposal exits here.
                    if (this.m_dartManager == null)
                    {
                        break;
                    }

                    ResponseMessage dartResponse;
                    // In SNMPv3 mode a reply can only be decoded with a template that carries a
                    // user name; while no send has supplied one, continue goes straight to the
                    // loop condition and polls again.
                    if (SnmpWorkingMode == GlobalConsts.SnmpMode.snmp_v3)
                    {
                        // workaround to fix issue. Missing SNMP v3 credentials cause to lock.
                        if (String.IsNullOrEmpty(_receiveMessageDummy.Security.Username))
                            continue;
                        dartResponse = this.m_dartManagerSlave.Receive(_receiveMessageDummy);
                    }
                    else
                    {
                        dartResponse = this.m_dartManagerSlave.Receive(null);
                    }
                    // In broadcast mode several agents may answer; once an engine id is known,
                    // replies from any other engine are discarded.
                    if (IsLocalMode && SnmpWorkingMode == GlobalConsts.SnmpMode.snmp_v3 &&
                        _engineId.Length != 0 && !IsMyResponse(dartResponse))
                    {
                       
                        continue;
                    }
                
                    // Marshalled with no state; DartManager_Response matches the reply by its id
                    // only.
                    this.m_dartManager.Marshal(new MessageBase[] { dartResponse }, null, state);
                }
                catch (Exception exp)
                {
                    // Workaround to fix High CPU issue - during the close of the application, the Snmp method that are still active throws exceptions, sometimes
                    if (this.m_dartManager != null
                        && !(exp is SocketException))
                    {
                        // A receive timeout or a closed socket throws a SocketException, which is
                        // only logged so the loop can go round and re-check its exit condition.
                        this.m_dartManager.Marshal(
                            new Exception("Error in dart occurred: " + exp.Message, exp));
                    }
                    GlobalMethods.Log("Error in dart occurred: " + exp.Message, false);
                }
            }
            while (!this.m_disposed && this.m_dartManager != null && this.m_dartManagerSlave != null && this.m_dartManagerSlave.Socket != null);
        }
        #endregion

        #region Requests Functions

        /// <summary>
        /// The get data.
        /// </summary>
        /// <param name="p_variables">
        /// The p_variables.
        /// </param>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        /// <param name="p_BLType">
        /// The p_bl type.
        /// </param>
        /// <param name="p_queryStage">
        /// The p_query stage.
        /// </param>
        /// <param name="p_isAsynch">
        /// The p_is asynch.
        /// </param>
        /// <param name="p_packetIndex">
        /// The p_packet index.
        /// </param>
        /// <param name="p_packetsTotal">
        /// The p_packets total.
        /// </param>
        /// <returns>
        /// The get data.
        /// </returns>
        internal int GetData(
            List<string> p_variables, 
            GlobalConsts.eCommunityType p_community, 
            GlobalConsts.eBusinessLogicTypes p_BLType, 
            GlobalConsts.eQueryStages p_queryStage, 
            bool p_isAsynch, 
            int p_packetIndex, 
            int p_packetsTotal)
        {
            // Session "-1" is used, so a RemoteToSlave request here gets "-1" appended to the
            // remote read community.
            var communityString = this.GetReadCommunityString(p_community, "-1");

            return this.GetData(
                p_variables, 
                communityString, 
                p_BLType, 
                p_queryStage, 
                p_isAsynch, 
                m_remoteIPEndPoint, 
                p_packetIndex, 
                p_packetsTotal);
        }

        /// <summary>
        /// The get data.
        /// </summary>
        /// <param name="p_variables">
        /// The p_variables.
        /// </param>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        /// <param name="p_BLType">
        /// The p_bl type.
        /// </param>
        /// <param name="p_queryStage">
        /// The p_query stage.
        /// </param>
        /// <param name="p_isAsynch">
        /// The p_is asynch.
        /// </param>
        /// <param name="p_remoteHost">
        /// The p_remote host.
        /// </param>
        /// <param name="p_packetIndex">
        /// The p_packet index.
        /// </param>
        /// <param name="p_packetsTotal">
        /// The p_packets total.
        /// </param>
        /// <returns>
        /// The get data.
        /// </returns>
        internal int GetData(
            List<string> p_variables,
            string p_community, 
            GlobalConsts.eBusinessLogicTypes p_BLType, 
            GlobalConsts.eQueryStages p_queryStage, 
            bool p_isAsynch, 
            IPEndPoint p_remoteHost, 
            int p_packetIndex, 
            int p_packetsTotal)
        {
            // The type is derived from the string (see GetReadCommunityType), so a string equal to
            // the remote community is tagged RemoteToSlave.
            var communityType = this.GetReadCommunityType(p_community);

            var snmpRequest = new GetMessage();

            try
            {
                RequestEntry requestEntry;

              
                // SNMPv1 unless the settings select v3; no v2c is ever sent from here.
                var version = SnmpVersion.Ver1;
                if (SnmpWorkingMode == GlobalConsts.SnmpMode.snmp_v3)
                {

                    version = SnmpVersion.Ver3;
                    snmpRequest.Security = GetV3Security(p_community, communityType);
                }
                // Each send takes the next value of the static counter shared by all managers, and
                // that id is also the key in m_requestMessages.
                snmpRequest.Id = RequestCounter;
                snmpRequest.Version = version;
                // The tag travels with the message and is read back by AnalyzeResponse and
                // TimeoutHandler to rebuild the event args.
                snmpRequest.Tag = new RequestInfo(
                    communityType, 
                    p_community,
                    p_BLType, 
                    p_queryStage, 
                    p_isAsynch, 
                    p_packetIndex, 
                    p_packetsTotal, 
                    "-1");
                snmpRequest.Community = p_community;
                foreach (var variable in p_variables)
                {
                    snmpRequest.Variables.Add(new Variable(variable));
                }
                requestEntry = new RequestEntry(snmpRequest, p_remoteHost);
                // Sending happens on a Dart worker, so the id returned below is known before the
                // packet is written and before any reply.
                this.m_dartManager.Start(this.GetResponses, this._localEndPoint, requestEntry);

                
                return requestEntry.SNMPRequestMessage.Id;
            }
            catch (Exception exp)
            {
                // The request never reached the wire, so it is reported at once as ProgramError
                // and -1 is returned instead of an id.
                this.OnRequestFailure(new ResponseEventArgs(
                    GlobalConsts.ErrorStatusSNMP.ProgramError,
                    null,
                    communityType,
                    GlobalConsts.eBusinessLogicTypes.Other,
                    default(GlobalConsts.eQueryStages),
                    p_isAsynch,
                    p_packetIndex,
                    p_packetsTotal,
                    p_remoteHost,
                    p_community,
                    snmpRequest.Id,
                    default(GlobalConsts.eFails),
                    string.Empty,
                    string.Empty));
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                return -1;
            }
        }

        /// <summary>
        ///     The get data.
        /// </summary>
        /// <param name="communicationVars">
        ///     The communication vars.
        /// </param>
        /// <returns>
        ///     The get data.
        /// </returns>
        internal virtual int GetData(SSNMPCommunication communicationVars)
        {
            var snmpRequestMessage = new GetMessage();

            try
            {
                // The structure's own validation runs first; anything it throws is reported
                // through the catch as ProgramError.
                communicationVars.IsValid();
                if (communicationVars.CommunityType == GlobalConsts.eCommunityType.NotValid)
                {
                    communicationVars.CommunityType = this.GetReadCommunityType(communicationVars.CommunityString);
                }

                // An empty community, or any RemoteToSlave one, is rebuilt from the type and the
                // session id, so a RemoteToSlave caller's string is replaced by remote read
                // community plus SessionID.
                if (string.IsNullOrEmpty(communicationVars.CommunityString) || communicationVars.CommunityType == GlobalConsts.eCommunityType.RemoteToSlave)
                {
                    var sessionId = communicationVars.SessionID;
                    communicationVars.CommunityString = this.GetReadCommunityString(communicationVars.CommunityType,
                                                                                    sessionId);
                }

                // A missing target falls back to the current RemoteHost, which in proxy mode is
                // the proxy.
                if (communicationVars.RemoteHost == null)
                {
                    communicationVars.RemoteHost = this.m_remoteIPEndPoint;
                }
                var version = SnmpVersion.Ver1;
                // A community containing the "@v1:IP=" marker is always sent as SNMPv1, even when
                // the settings select v3.
                if (SnmpWorkingMode == GlobalConsts.SnmpMode.snmp_v3 &&
                    !communicationVars.CommunityString.Contains("@v1:IP="))
                {
                    version = SnmpVersion.Ver3;
                    snmpRequestMessage.Security = GetV3Security(communicationVars.CommunityString,
                                                                communicationVars.CommunityType);
                }

                snmpRequestMessage.Id = RequestCounter;
                snmpRequestMessage.Version = version;
                snmpRequestMessage.Tag = new RequestInfo(communicationVars);
                snmpRequestMessage.Community = communicationVars.CommunityString;
                foreach (var variable in communicationVars.Variables)
                {
                    snmpRequestMessage.Variables.Add(new Variable(variable));
                }

                var requestValue = new RequestEntry(snmpRequestMessage, communicationVars.RemoteHost);

                // Marker communities take the proxy path: _mre is reset to hold the receive loop
                // and the exchange runs synchronously on this thread, so the id is returned only
                // after the reply or the timeout.
                if (communicationVars.CommunityString.Contains("@v1:IP="))
                {
                    _mre.Reset();
                    this.ProxyRegistration(requestValue);
                    return requestValue.SNMPRequestMessage.Id;
                }

                // Every other request is sent asynchronously by GetResponses.
                this.m_dartManager.Start(this.GetResponses, this._localEndPoint, requestValue);
                return requestValue.SNMPRequestMessage.Id;
            }
            catch (Exception exp)
            {
                // Reported as asynchronous with the caller's packet numbers; the request id is
                // whatever the counter gave, or 0 if the failure came before it was assigned.
                this.OnRequestFailure(new ResponseEventArgs(
                    GlobalConsts.ErrorStatusSNMP.ProgramError,
                    null,
                    communicationVars.CommunityType,
                    GlobalConsts.eBusinessLogicTypes.Other,
                    default(GlobalConsts.eQueryStages),
                    true,
                    communicationVars.PacketIndex,
                    communicationVars.PacketTotal,
                    communicationVars.RemoteHost,
                    communicationVars.CommunityString,
                    snmpRequestMessage.Id,
                    default(GlobalConsts.eFails),
                    communicationVars.SessionID,
                    communicationVars.SnmpUserName,
                    communicationVars.SnmpPassword));
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                return -1;
            }
        }

        /// <summary>
        ///     The get data.
        /// </summary>
        /// <param name="p_snmpRequest">
        ///     The p_snmp request.
        /// </param>
        /// <returns>
        ///     The get data.
        /// </returns>
        internal int GetData(RequestEntry p_snmpRequest)
        {
            try
            {
                // Used to resend an existing entry: in v3 the security is rebuilt from the stored
                // community with type NotValid, so no context name is derived from a RemoteToSlave
                // type.
                if (SnmpWorkingMode == GlobalConsts.SnmpMode.snmp_v3)
                {
                    p_snmpRequest.SNMPRequestMessage.Version = SnmpVersion.Ver3;
                    p_snmpRequest.SNMPRequestMessage.Security = GetV3Security(p_snmpRequest.SNMPRequestMessage.Community,
                        GlobalConsts.eCommunityType.NotValid);
                }
                // A fresh id is taken for each resend, so a late reply to the previous attempt no
                // longer matches any entry and is dropped.
                p_snmpRequest.SNMPRequestMessage.Id = RequestCounter;
                // Counts attempts on the entry itself; the tag, variables and target are reused
                // unchanged.
                p_snmpRequest.RetriesNumber++;

                this.m_dartManager.Start(this.GetResponses, this._localEndPoint, p_snmpRequest);
                return p_snmpRequest.SNMPRequestMessage.Id;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                return -1;
            }
        }

        /// <summary>
        ///     The get next data.
        /// </summary>
        /// <param name="communicationVars">
        ///     The communication vars.
        /// </param>
        internal void GetNextData(SSNMPCommunication communicationVars)
        {
            var snmpRequest = new GetNextMessage();
            // Unlike GetData, the community is always rebuilt from the type and session id, so a
            // community string given by the caller is ignored.
            communicationVars.CommunityString = this.GetReadCommunityString(communicationVars.CommunityType, communicationVars.SessionID);

            try
            {
                var version = SnmpVersion.Ver1;
                if (SnmpWorkingMode == GlobalConsts.SnmpMode.snmp_v3)
                {
                    version = SnmpVersion.Ver3;
                    snmpRequest.Security = GetV3Security(communicationVars.CommunityString, communicationVars.CommunityType);
                }
                snmpRequest.Id = RequestCounter;
                snmpRequest.Version = version;
                snmpRequest.Tag = new RequestInfo(
                    communicationVars.CommunityType,
                    communicationVars.CommunityString,
                    communicationVars.BLType,
                    communicationVars.QueryStage,
                    communicationVars.IsAsinc,
                    communicationVars.PacketIndex,
                    communicationVars.PacketTotal,
                    communicationVars.SessionID);
                snmpRequest.Community = communicationVars.CommunityString;

                foreach (var variable in communicationVars.Variables)
                {
                    snmpRequest.Variables.Add(new Variable(variable));
                }

                // Always sent to the current RemoteHost; any RemoteHost set on communicationVars
                // is not used here.
                var requestValue = new RequestEntry(snmpRequest, this.m_remoteIPEndPoint);
                this.m_dartManager.Start(this.GetResponses, this._localEndPoint, requestValue);
            }
            catch (Exception exp)
            {
                // The failure carries NotValid, stage default and packet numbers 0, whatever the
                // caller asked for.
                this.OnRequestFailure(new ResponseEventArgs(
                    GlobalConsts.ErrorStatusSNMP.ProgramError,
                    this.ConvertSNMPVariables(snmpRequest.Variables),
                    GlobalConsts.eCommunityType.NotValid,
                    GlobalConsts.eBusinessLogicTypes.Other,
                    default(GlobalConsts.eQueryStages),
                    false,
                    0,
                    0,
                    this.m_remoteIPEndPoint,
                    communicationVars.CommunityString,
                    snmpRequest.Id,
                    default(GlobalConsts.eFails),
                    communicationVars.SessionID,
                    communicationVars.SnmpUserName,
                    communicationVars.SnmpPassword));
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// The set data.
        /// </summary>
        /// <param name="p_variables">
        /// The p_variables.
        /// </param>
        /// <param name="p_communityType">
        /// The p_community type.
        /// </param>
        /// <param name="p_BLType">
        /// The p_bl type.
        /// </param>
        /// <param name="p_isAsynch">
        /// The p_is asynch.
        /// </param>
        internal void SetData(
            List<string> p_variables, 
            GlobalConsts.eCommunityType p_communityType, 
            GlobalConsts.eBusinessLogicTypes p_BLType, 
            bool p_isAsynch)
        {
            // Builds a write request with session "-1" and no remote host, so the other overload
            // fills the target from RemoteHost.
            var communicationVars = new SSNMPCommunication
                {
                    Variables = p_variables, 
                    CommunityType = p_communityType, 
                    CommunityString = this.GetWriteCommunityString(p_communityType, "-1"), 
                    BLType = p_BLType, 
                    IsAsinc = p_isAsynch
                };

            this.SetData(communicationVars);
        }

        /// <summary>
        ///     The set data.
        /// </summary>
        /// <param name="communicationVars">
        ///     The communication vars.
        /// </param>
        internal virtual void SetData(SSNMPCommunication communicationVars)
        {
            var message = new SetMessage();
            try
            {
                communicationVars.IsValid();
                // The type is inferred from exact write-community matches only; an unmatched
                // string stays NotValid.
                if (communicationVars.CommunityType == GlobalConsts.eCommunityType.NotValid)
                {
                    communicationVars.CommunityType = this.GetWriteCommunityType(communicationVars.CommunityString);
                }

                // An empty or RemoteToSlave community is rebuilt from the write community plus
                // SessionID; an unmatched NotValid one gives an empty community.
                if (string.IsNullOrEmpty(communicationVars.CommunityString) 
                    || communicationVars.CommunityType == GlobalConsts.eCommunityType.RemoteToSlave)
                {
                    communicationVars.CommunityString = this.GetWriteCommunityString(communicationVars.CommunityType, communicationVars.SessionID);
                }

                if (communicationVars.RemoteHost == null)
                {
                    communicationVars.RemoteHost = this.m_remoteIPEndPoint;
                }

                var version = SnmpVersion.Ver1;
                // Sets use SNMPv3 whenever the settings select it; there is no proxy marker check
                // here as in GetData.
                if (SnmpWorkingMode == GlobalConsts.SnmpMode.snmp_v3)
                {
                    version = SnmpVersion.Ver3;
                    message.Security = GetV3Security(communicationVars.CommunityString, communicationVars.CommunityType);
                }
                message.Id = RequestCounter;
                message.Version = version;
                message.Tag = new RequestInfo(communicationVars);
                message.Community = communicationVars.CommunityString;

                // The values are parsed from the "oid|value|type" strings; see FillSetVariables.
                FillSetVariables(communicationVars, message);

                var snmpRequest = new RequestEntry(message, communicationVars.RemoteHost);
                this.m_dartManager.Start(this.GetResponses, this._localEndPoint, snmpRequest);
            }
            catch (Exception exp)
            {
                this.OnRequestFailure(new ResponseEventArgs(
                    GlobalConsts.ErrorStatusSNMP.ProgramError,
                    this.ConvertSNMPVariables(message.Variables),
                    communicationVars.CommunityType,
                    GlobalConsts.eBusinessLogicTypes.Other,
                    default(GlobalConsts.eQueryStages),
                    communicationVars.IsAsinc,
                    communicationVars.PacketIndex,
                    communicationVars.PacketTotal,
                    communicationVars.RemoteHost,
                    communicationVars.CommunityString,
                    message.Id,
                    default(GlobalConsts.eFails),
                    communicationVars.SessionID,
                    communicationVars.SnmpUserName,
                    communicationVars.SnmpPassword));
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// The fill set variables.
        /// </summary>
        /// <param name="communicationVars">
        /// The communication vars.
        /// </param>
        /// <param name="message">
        /// The message.
        /// </param>
        protected static void FillSetVariables(SSNMPCommunication communicationVars, SetMessage message)
        {
            // Each item is split on '|': part 0 is the OID, the last part names the type, and the
            // parts between hold the value.
            foreach (var item in communicationVars.Variables)
            {
                var splittedItem = item.Split('|');
                var setVariable = new Variable(splittedItem[0]);

                // Non-empty HexBytes gives every variable in the request the same OctetString of
                // those bytes; a type word checked further down still replaces it.
                if (communicationVars.HexBytes != null && communicationVars.HexBytes.Length != 0)
                {
                    setVariable.Value = new OctetString(communicationVars.HexBytes);
                }
                else if (splittedItem[splittedItem.Length - 1].Contains("String"))
                {
                    // A string value may itself contain '|', so the parts between the OID and the
                    // type are joined again: "1.2.3|a|b|String" splits into four parts and gives
                    // "a|b".
                    var sValue = splittedItem[1];
                    for (var j = 3; j < splittedItem.Length; j++)
                    {
                        sValue += "|" + splittedItem[j - 1];
                    }
                    setVariable.Value = new OctetString(sValue);
                }

                // These checks are separate ifs, so a matching type word replaces any value set
                // above; a value that does not parse as an integer is sent as 0 and logged.
                if (splittedItem[splittedItem.Length - 1].Contains("Integer"))
                {
                    try
                    {
                        setVariable.Value = new Dart.Snmp.SimpleType.Integer(splittedItem[1]);
                    }
                    catch (Exception e)
                    {
                        setVariable.Value = new Dart.Snmp.SimpleType.Integer("0");
                        ErrorLogger.addToLog(e.StackTrace,e.Message);
                    }
                }

                if (splittedItem[splittedItem.Length - 1].Contains("Gauge"))
                {
                    // Gauge and IpAddress values take part 1 only; a parse failure in these
                    // constructors is not caught here and reaches the caller's catch.
                    setVariable.Value = new Gauge(splittedItem[1]);
                }

                if (splittedItem[splittedItem.Length - 1].Contains("IpAddress"))
                {
                    setVariable.Value = new IpAddress(splittedItem[1]);
                }

                // A variable whose type word matches none of the checks and with no HexBytes is
                // added with no value set.
                message.Variables.Add(setVariable);
            }
        }
        #endregion

        #region Syntax Convertor

        /// <summary>
        ///     The convert syntax to var type.
        /// </summary>
        /// <param name="p_syntax">
        ///     The p_syntax.
        /// </param>
        /// <returns>
        ///     The convert syntax to var type.
        /// </returns>
        private WmuxCommonCS.GlobalConsts.VariableTypeConstants ConvertSyntaxToVarType(string p_syntax)
        {
            // A null or empty syntax maps to NONE.
            if (p_syntax == null || p_syntax.Equals(string.Empty))
            {
                return WmuxCommonCS.GlobalConsts.VariableTypeConstants.VariableTypeNONE;
            }

            // "String" is tested before "Integer", so a syntax containing both words counts as a
            // string; e.g. "OctetString" gives String, "Integer32" Integer, and "Gauge" NONE.
            if (p_syntax.Contains("String"))
            {
                return WmuxCommonCS.GlobalConsts.VariableTypeConstants.VariableTypeString;
            }
            else if (p_syntax.Contains("Integer"))
            {
                return WmuxCommonCS.GlobalConsts.VariableTypeConstants.VariableTypeInteger;
            }
            else
            {
                return WmuxCommonCS.GlobalConsts.VariableTypeConstants.VariableTypeNONE;
            }
        }

        /// <summary>
        ///     Initialisze the array of alamrs ID.
        /// </summary>
        /// <returns>
        ///     The True if managed to populate the alarms ID array, else otherwise.
        /// </returns>
        private bool InitAlarmsIDArray()
        {
            try
            {
                // The list object is reused when present, so references handed out through
                // AlarmsIDs stay valid across calls.
                if (this.m_AlarmsIDs != null)
                {
                    this.m_AlarmsIDs.Clear();
                }
                else
                {
                    this.m_AlarmsIDs = new ArrayList();
                }

                // The specific trap numbers of the two alarms come from the MIB; if either trap is
                // unknown the lookup throws and the method returns false.
                m_AlarmsIDs.Add(m_CLMib.MibReflector.Traps.GetByTrapName(Mib.TrapName.bitFailedAlarm).SpecificTrap);
                m_AlarmsIDs.Add(m_CLMib.MibReflector.Traps.GetByTrapName(Mib.TrapName.wrongConfigurationLoadedAlarm).SpecificTrap);

                // After two successful adds the count is at least 2, so reaching this check means
                // true.
                if (this.m_AlarmsIDs != null && this.m_AlarmsIDs.Count > 0)
                {
                    return true;
                }

                return false;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                return false;
            }
        }

        /// <summary>
        ///     Extracts the session id from the community string and strips it from the community.
        /// </summary>
        /// <param name="p_communityType">
        ///     The community type.
        /// </param>
        /// <param name="p_communityString">
        ///     The community string.
        /// </param>
        /// <returns>
        ///     The session id.
        /// </returns>
        protected virtual string GetSessionIdFromCommunity(GlobalConsts.eCommunityType p_communityType, ref string p_communityString)
        {
            // Local requests carry session "0" and every other non-slave type "-1"; only
            // RemoteToSlave communities are split.
            var sessionId = "-1";

            if (p_communityType == GlobalConsts.eCommunityType.Local)
            {
                sessionId = "0";
            }
            else if (p_communityType != GlobalConsts.eCommunityType.RemoteToSlave)
            {
                sessionId = "-1";
            }
            else if (p_communityString.Contains(this.m_ReadOnlyCommunityRemote))
            {
                sessionId = p_communityString.Substring(this.m_ReadOnlyCommunityRemote.Length);
                p_communityString = this.m_ReadOnlyCommunityRemote;
            }
            else if (p_communityString.Contains(this.m_ReadWriteCommunityRemote))
            {
                sessionId = p_communityString.Substring(this.m_ReadWriteCommunityRemote.Length);
                p_communityString = this.m_ReadWriteCommunityRemote;
            }
            else
            {
                // Propagates to the caller: TimeoutHandler then only logs and removes the entry,
                // AnalyzeResponse reports ProgramError.
                throw new Exception("Incorrect community received.");
            }

            return sessionId;
        }

        /// <summary>
        ///     Makes the socket ignore ICMP port unreachable messages.
        /// </summary>
        /// <param name="p_socket">
        ///     The socket.
        /// </param>
        private static void IgnoreICMPPortUnreachable(System.Net.Sockets.Socket p_socket)
        {
            try
            {
                // SIO_UDP_CONNRESET is built from its Winsock parts, and passing false turns off
                // the connection-reset report for ICMP port-unreachable on this UDP socket.
                uint IOC_IN = 0x80000000;
                uint IOC_VENDOR = 0x18000000;
                uint SIO_UDP_CONNRESET = IOC_IN | IOC_VENDOR | 12;
                p_socket.IOControl(unchecked((int)SIO_UDP_CONNRESET), new byte[] { Convert.ToByte(false) }, null);
            }
            catch (Exception exp)
            {
                // Where the control code is not supported the call throws; the error is logged and
                // the socket is used as it is.
                ErrorLogger.addToLog(exp.Message, exp.StackTrace);
            }
        }
        #endregion

        #region Public properties

        /// <summary>
        /// The request response.
        /// </summary>
        public event EventHandler<ResponseEventArgs> RequestResponse;

        /// <summary>
        /// The request failure.
        /// </summary>
        public event EventHandler<ResponseEventArgs> RequestFailure;
        #endregion

        #region Public Properties

        /// <summary>
        ///     The cl mib.
        /// </summary>
        public MIBServices CLMib
        {
            // The MIBServices instance fetched by prefix in UpdateControllerParams; it is replaced
            // on each update and disposed with the manager.
            get { return m_CLMib; }
        }

        /// <summary>
        ///     The prefix.
        /// </summary>
        public string Prefix
        {
            get
            {
                // The product prefix from the last UpdateControllerParams; GetMyProjectType uses
                // it as its last fallback.
                return m_Prefix;
            }
        }

        /// <summary>
        ///     The alarms ID's.
        /// </summary>
        public ArrayList AlarmsIDs
        {
            get
            {
                // Filled by InitAlarmsIDArray during StartManager; null before that.
                return this.m_AlarmsIDs;
            }
        }

        /// <summary>
        ///     The remote host.
        /// </summary>
        public IPEndPoint RemoteHost
        {
            get
            {
                // The endpoint requests go to when no other target is given: the ODU directly, or
                // the proxy in proxy mode.
                return this.m_remoteIPEndPoint;
            }

            set
            {
                // Changing it redirects later requests and the IsLocalMode test; the configured
                // target stays in OriginalRemoteHost.
                this.m_remoteIPEndPoint = value;
            }
        }

        /// <summary>
        ///     The original remote host.
        /// </summary>
        public IPEndPoint OriginalRemoteHost
        {
            get
            {
                // Set from the configured target in UpdateControllerParams; the manager itself
                // never reads it back.
                return this.m_originalRemoteIPEndPoint;
            }

            set
            {
                this.m_originalRemoteIPEndPoint = value;
            }
        }

        /// <summary>
        /// Forces ReadOnlyMode to true while set, without changing the communities.
        /// </summary>
        public bool TempReadOnly
        {
            get { return m_tempReadOnly; }
            set { m_tempReadOnly = value; }
        }

        /// <summary>
        /// The short interval.
        /// </summary>
        public int ShortInterval
        {
            get
            {
                return this.m_TimeOutShort;
            }

            set
            {
                // Values under 3000 ms are ignored and the previous timeout stays; the value also
                // sets the socket timeouts at StartManager and the sweep threshold.
                if (value >= CLSNMPManager.TIMEOUT_SHORT)
                {
                    this.m_TimeOutShort = value;
                }
            }
        }

        /// <summary>
        ///     The m_ time out background interval.
        /// </summary>
        public int BackgroundInterval
        {
            get
            {
                return this.m_TimeOutBackgroundInterval;
            }

            set
            {
                // Values under 1000 ms are ignored and the previous value stays.
                if (value >= CLSNMPManager.TIMEOUT_BACKGROUND)
                {
                    this.m_TimeOutBackgroundInterval = value;
                }
            }
        }

        /// <summary>
        ///     Gets or sets the max number of SNMP retries.
        /// </summary>
        public int MaxNumberOfRetries
        {
            get
            {
                return this.m_maxNumberOfRetries;
            }

            set
            {
                // Only values above 3 are accepted; 3 or less leaves the current value.
                if (value > CLSNMPManager.MAX_NUMBER_OF_SNMP_RETRIES)
                {
                    this.m_maxNumberOfRetries = value;
                }
            }
        }

        /// <summary>
        ///     Gets or sets the number of simultaneous packets.
        /// </summary>
        public int NumberOfSimultaneousPackets
        {
            get
            {
                return this.m_numberOfSimultaneousPackets;
            }

            set
            {
                // Only values above 4 are accepted; 4 or less leaves the current value.
                if (value > CLSNMPManager.NUMBER_OF_SIMULTANEOUS_PACKETS)
                {
                    this.m_numberOfSimultaneousPackets = value;
                }
            }
        }

        /// <summary>
        /// The object id 2k.
        /// </summary>
        public string ObjectID2K
        {
            get
            {
                return m_ObjectID2K;
            }
        }

        /// <summary>
        /// The project type.
        /// </summary>
        public WmuxCommonCS.GlobalConsts.eProjectType ProjectType
        {
            // Cleared to the default by TimeoutHandler when the local keepalive fails; set by
            // callers otherwise.
            get { return m_ProjectType; }
            set { m_ProjectType = value; }
        }

        /// <summary>
        ///     Gets or sets the read only community.
        /// </summary>
        public string ReadOnlyCommunity
        {
            get
            {
                return this.m_ReadOnlyCommunityLocal;
            }

            set
            {
                // One assignment fills both the local and the remote form, as
                // UpdateControllerParams does; the getter returns only the local one.
                this.m_ReadOnlyCommunityLocal = this.GetActualCommunity(value, GlobalConsts.eCommunityType.Local);
                this.m_ReadOnlyCommunityRemote = this.GetActualCommunity(value, GlobalConsts.eCommunityType.Remote);
            }
        }

        /// <summary>
        /// The read only mode.
        /// </summary>
        public bool ReadOnlyMode
        {
            get
            {
                // Read-only when forced by TempReadOnly or when no local read-write community is
                // configured.
                return this.m_tempReadOnly || this.m_ReadWriteCommunityLocal.Equals(string.Empty);
            }
        }

        /// <summary>
        ///     Gets or sets the read write community.
        /// </summary>
        public string ReadWriteCommunity
        {
            get
            {
                return this.m_ReadWriteCommunityLocal;
            }

            set
            {
                // Sets the local and remote write communities together, with the same mapping as
                // the read setter.
                this.m_ReadWriteCommunityLocal = this.GetActualCommunity(value, GlobalConsts.eCommunityType.Local);
                this.m_ReadWriteCommunityRemote = this.GetActualCommunity(value, GlobalConsts.eCommunityType.Remote);
            }
        }

        /// <summary>
        ///     Gets or sets the trap community.
        /// </summary>
        public string TrapCommunity
        {
            get
            {
                return this.m_TrapCommunity;
            }

            set
            {
                this.m_TrapCommunity = value;
            }
        }

        /// <summary>
        ///     Gets RequestCounter.
        /// </summary>
        public static int RequestCounter
        {
            get
            {
                try
                {
                    // The counter is static, so ids from all managers come from one sequence,
                    // starting after the millisecond part (0 to 999) of the time the class was
                    // first used.
                    System.Threading.Interlocked.Increment(ref CLSNMPManager.m_requestCounter);
                }
                catch (Exception exp)
                {
                    CLSNMPManager.m_requestCounter = 1;
                    ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                }

                return CLSNMPManager.m_requestCounter;
            }
        }

        /// <summary>
        /// Holds the ODU endpoint only in proxy mode; TimeoutHandler logs it instead of RemoteHost
        /// when it is set.
        /// </summary>
        public IPEndPoint ODUIPAddress { get { return this.m_ODUIPEndPoint; } set { this.m_ODUIPEndPoint = value; } }


        #endregion

        /// <summary>
        /// Empty until the first SNMPv3 reply; while empty, broadcast mode accepts replies from any
        /// engine and requests carry an empty engine id.
        /// </summary>
        private byte[] _engineId = new byte[0];

        /// <summary>
        /// Taken from every SNMPv3 reply and sent back in broadcast-mode requests.
        /// </summary>
        private int _engineBoots;

        /// <summary>
        /// Zero until the first SNMPv3 reply; later replies replace it only within 100 of the
        /// stored value, see DartManager_Response.
        /// </summary>
        private int _engineTime;

        /// <summary>
        /// Broadcast mode is when the target address equals GlobalConsts.BROADCAST_IP_ADDRESS; it
        /// switches on engine-id filtering in the receive loop and the learned engine values in
        /// GetV3Security.
        /// </summary>
        private  bool IsLocalMode
        {
            get
            {
                return this.m_remoteIPEndPoint != null &&
                       m_remoteIPEndPoint.Address.ToString().Equals(GlobalConsts.BROADCAST_IP_ADDRESS);
            }
        }
        #region Client For UE Request

        #region Operators

        /// <summary>
        /// Converts the privacy mode from the settings to the Dart privacy protocol.
        /// </summary>
        /// <param name="valueFromSettings">
        /// The privacy mode from the settings.
        /// </param>
        /// <returns>
        /// The Dart privacy protocol.
        /// </returns>
        private Dart.Snmp.PrivacyProtocol GetPrivacyProtocolFromSettingsValue(GlobalConsts.SnmpV3PrivacyMode valueFromSettings)
        {
            // Any privacy setting not listed falls back to AES.
            switch (valueFromSettings)
            {
                case GlobalConsts.SnmpV3PrivacyMode.aes:
                    return Dart.Snmp.PrivacyProtocol.Aes;
                case GlobalConsts.SnmpV3PrivacyMode.aes192:
                    return Dart.Snmp.PrivacyProtocol.Aes192;
                case GlobalConsts.SnmpV3PrivacyMode.DES:
                    return Dart.Snmp.PrivacyProtocol.Des;
                default:
                    return Dart.Snmp.PrivacyProtocol.Aes;
            }
        }

        /// <summary>
        /// Builds SNMPv3 security from the runtime settings: the one password is used for both
        /// authentication and privacy, and authentication is DES when so set, MD5 otherwise; only
        /// reached in v3 mode, where the settings exist.
        /// </summary>
        private Dart.Snmp.Security GetV3Security(string community, GlobalConsts.eCommunityType communityType )
        {
            // In broadcast mode the engine id, boots and time learned from earlier replies are
            // added, so requests are authenticated against the first engine that answered.
            if (IsLocalMode)
            {
                var _security = new Dart.Snmp.Security()
                                    {
                                        Username = _settings.SnmpUserName,
                                        AuthenticationPassword = _settings.SnmpPassword,
                                        AuthenticationProtocol =
                                            GlobalConsts.AuthenticationMode.DES ==
                                            _settings.AuthenticationMode
                                                ? Dart.Snmp.AuthenticationProtocol.Des
                                                : Dart.Snmp.AuthenticationProtocol.MD5,
                                        PrivacyPassword = _settings.SnmpPassword,
                                        PrivacyProtocol =
                                            GetPrivacyProtocolFromSettingsValue(_settings.PrivacyMode),
                                        ContextName = GetContextName(community, communityType),
                                        EngineId = _engineId,
                                        EngineBoots = _engineBoots,
                                        EngineTime = _engineTime
                                    };

                return _security;
            }
            // Outside broadcast mode no engine values are set here and the Dart library is left to
            // obtain them.
            var security = new Dart.Snmp.Security()
                               {
                                   Username = _settings.SnmpUserName,
                                   AuthenticationPassword = _settings.SnmpPassword,
                                   AuthenticationProtocol =
                                       GlobalConsts.AuthenticationMode.DES == _settings.AuthenticationMode
                                           ? Dart.Snmp.AuthenticationProtocol.Des
                                           : Dart.Snmp.AuthenticationProtocol.MD5,
                                   PrivacyPassword = _settings.SnmpPassword,
                                   PrivacyProtocol = GetPrivacyProtocolFromSettingsValue(_settings.PrivacyMode),
                                   ContextName = GetContextName(community, communityType)
                               };

            return security;
        }

        /// <summary>
        /// Derives the SNMPv3 context from the community: "public-remote" gives "remote", a
        /// RemoteToSlave "public-remote7" gives the text after the '-', "remote7", and any other
        /// community an empty context.
        /// </summary>
        private byte[] GetContextName(string community, GlobalConsts.eCommunityType communityType)
        {
            var ctx = new byte[0];
            if (community.EndsWith(REMOTE_POSTFIX))
            {
                ctx = Encoding.ASCII.GetBytes(REMOTE);
            }
            else if (communityType == GlobalConsts.eCommunityType.RemoteToSlave)
            {
                // IndexOf finds the first "-remote"; if the community lacks it, IndexOf gives -1,
                // the +1 makes it 0, and the whole community becomes the context.
                ctx = Encoding.ASCII.GetBytes(community.Substring(community.IndexOf(REMOTE_POSTFIX)+1));
            }
            return ctx;
        }

        #endregion
        #endregion
    }
}
