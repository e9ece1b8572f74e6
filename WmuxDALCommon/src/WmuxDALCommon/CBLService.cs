/*
 * Queues SNMP read queries for two device sides, sends them through a communication adapter, and
 * routes the asynchronous answers back to UI events or to per-device callbacks. A 100 ms threading
 * timer takes at most one query from each queue per tick and sends it. Large variable lists are
 * split into numbered packets, sized by query type. Callers register a results table and callback
 * under an "address_session" key; response handlers merge returned variables into that table and
 * notify once the packet whose index equals the total arrives, while error, no-response and
 * major-failure events reach the same callbacks by the same key. Writes skip the queues and go
 * straight to the adapter, and the constructor starts everything that StopWork later tears down.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;
using LogoFX.Core;
using WmuxDALIntefaces;
using WmuxCommonCS;
using WmuxDALImpl;
using Caliburn.Micro;
using ZalmeRio;
using System.Threading;

namespace WmuxDALCommon
{
    public class CBLService : IBLService
    {
        /// <summary>
        /// Raised for BLUI responses of any stage but SetConfigParameters, on success and on
        /// no-response alike, and also after every table response whatever its type or outcome.
        /// </summary>
        public event EventHandler<MessageBaseEventArgs> UIResponseArrived;
        /// <summary>
        /// Raised only for BLUI responses of stage SetConfigParameters, both on success and on
        /// no-response; every SetHexData send is of this kind.
        /// </summary>
        public event EventHandler<MessageBaseEventArgs> UISetResponseArrived;
        /// <summary>
        /// Every send goes through this adapter, and every response arrives from it through the
        /// handlers attached in AddEvents.
        /// </summary>
        private readonly ICommunicationAdapter _snmpAdapter;
        /// <summary>
        /// Repeating scheduler created in InitScheduleTimer; actions are registered under their Id,
        /// or their ActionName when Id is null.
        /// </summary>
        private TimerComponent _scheduleTimer;
        /// <summary>
        /// Re-entrancy flag for the repair tick: it stays set while a tick is sending, including
        /// the Thread.Sleep pauses in GetData, so a tick that fires meanwhile returns at once
        /// instead of sending in parallel.
        /// </summary>
        private bool m_repairInUse;
        /// <summary>
        /// Polls the queues every REPAIR_TIMER_INTERVAL ms; null means stopped, which is what
        /// IsRunning reports.
        /// </summary>
        private System.Threading.Timer m_repairTimer;
        /// <summary>
        /// Holds queries for the BTS and Local communities; CleanQueuedQueries may swap in a new
        /// instance.
        /// </summary>
        private Queue<IBLQueryMP> m_btsQueue;
        /// <summary>
        /// Holds queries for the CPE, Remote, RemoteToSlave and FAP_W_Multi communities;
        /// CleanQueuedQueries may swap in a new instance.
        /// </summary>
        private Queue<IBLQueryMP> m_cpeQueue;
        /// <summary>
        /// Read once in the constructor; SnmpAdapterMajorFailure uses it to pick the address part
        /// of the key and falls back to the event's endpoint when it is null.
        /// </summary>
        private IRuntimeSettings m_settings;

        /// <summary>
        /// Registrations keyed by "address_sessionId". ResultsRegistration builds the key from its
        /// string arguments, while the response handlers build it from IPAddress text and
        /// SessionID, so both must produce identical text for a response to find its entry.
        /// </summary>
        private readonly Dictionary<string, CDataUpdateResults<Action<object, MessageBaseEventArgs>>> _results;

        /// <summary>
        /// Serves both as the repair tick period in ms and as the default pause in ms after each
        /// fragment in GetData.
        /// </summary>
        private const int REPAIR_TIMER_INTERVAL = 100;
        /// <summary>
        /// Period handed to the TimerComponent scheduler.
        /// </summary>
        private const int SCHEDULER_TIMER_INTERVAL = 1000;
        public const int SCHEDULER_CHANGES_INTERVAL = 1000;
        public const int SET_BROADCAST_INTEVAL = 35000;

        private readonly object _lockObj = new object();

        /// <summary>
        /// CBLService constructor
        /// </summary>
        public CBLService(ICommunicationAdapter snmpAdapter)
        {
            // Must be set before StartWork runs. With a null adapter, AddEvents throws inside
            // StartWork's catch, the repair timer is never created and IsRunning stays false.
            _snmpAdapter = snmpAdapter;

            m_btsQueue = new Queue<IBLQueryMP>();
            m_cpeQueue = new Queue<IBLQueryMP>();
            _results = new Dictionary<string, CDataUpdateResults<Action<object, MessageBaseEventArgs>>>();
            // Resolved once here and not looked up again.
            m_settings = IoC.Get<IRuntimeSettings>();
            InitScheduleTimer();
            // Starting from the constructor means the service subscribes to the adapter and begins
            // polling the queues as soon as it is built; no separate start call is needed.
            StartWork();
        }
        #region
        /// <summary>
        /// All three asynchronous response events share one handler, and BL and UI no-response
        /// share another. SWU no-response gets its own path, which skips the stage filtering and UI
        /// routing. Table responses have a separate handler.
        /// </summary>
        private void AddEvents()
        {
            _snmpAdapter.BLAsynchronizedResponse += new EventHandler<ResponseEventArgs>(SnmpAdapterAsynchronizedResponse);
            _snmpAdapter.AsynchResponseSWU += new EventHandler<ResponseEventArgs>(SnmpAdapterAsynchronizedResponse);
            _snmpAdapter.AsynchResponseUI += new EventHandler<ResponseEventArgs>(SnmpAdapterAsynchronizedResponse);
            _snmpAdapter.TableAsynchResponse += new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(m_snmpAdapter_TableAsynchResponse);
            _snmpAdapter.BLMajorFailure += new EventHandler<MajorFailureEventArgs>(SnmpAdapterMajorFailure);
            _snmpAdapter.BLNoResponse += new EventHandler<NoResponseEventArgs>(m_snmpAdapter_BLNoResponse);
            _snmpAdapter.NoResponseSWU += new EventHandler<NoResponseEventArgs>(m_snmpAdapter_SwuNoResponse);
            _snmpAdapter.NoResponseUI += new EventHandler<NoResponseEventArgs>(m_snmpAdapter_BLNoResponse);
            
        }
        /// <summary>
        /// Removing with new delegate instances still detaches the handlers, because delegate
        /// equality compares target and method.
        /// </summary>
        private void RemoveEvents()
        {
            if (_snmpAdapter != null)
            {
                _snmpAdapter.BLAsynchronizedResponse -= new EventHandler<ResponseEventArgs>(SnmpAdapterAsynchronizedResponse);
                _snmpAdapter.AsynchResponseSWU -= new EventHandler<ResponseEventArgs>(SnmpAdapterAsynchronizedResponse);
                _snmpAdapter.AsynchResponseUI -= new EventHandler<ResponseEventArgs>(SnmpAdapterAsynchronizedResponse);
                _snmpAdapter.TableAsynchResponse -= new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(m_snmpAdapter_TableAsynchResponse);
                _snmpAdapter.BLMajorFailure -= new EventHandler<MajorFailureEventArgs>(SnmpAdapterMajorFailure);
                _snmpAdapter.BLNoResponse -= new EventHandler<NoResponseEventArgs>(m_snmpAdapter_BLNoResponse);
                _snmpAdapter.NoResponseSWU -= new EventHandler<NoResponseEventArgs>(m_snmpAdapter_SwuNoResponse);
                _snmpAdapter.NoResponseUI -= new EventHandler<NoResponseEventArgs>(m_snmpAdapter_BLNoResponse);
            }
        }
        #endregion
        /// <summary>
        /// A creation failure is only logged. _scheduleTimer then stays null, and the scheduler
        /// calls below would throw NullReferenceException.
        /// </summary>
        private void InitScheduleTimer()
        {
            try
            {
                _scheduleTimer = new TimerComponent(SCHEDULER_TIMER_INTERVAL);
                GlobalMethods.Log("Schedule timer - initiated", true);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Called only from the repair tick, once per dequeued query. delayFregmentedPackets swaps
        /// the 100 ms pause between fragments for the configured longer delay.
        /// </summary>
        private void GetData(IBLQueryMP queryStage, bool delayFregmentedPackets = false)
        {
            try
            {
                // Null input or a missing adapter is dropped silently, without logging.
                if ((queryStage == null) ||
                    (queryStage.Variables == null) ||
                    (_snmpAdapter == null))
                {
                    return;
                }
                GlobalMethods.Log(string.Format("Start GetData... {0}  {1}", queryStage.QueryType, queryStage.Community), false);
                int numOfMaxAttributes = GetNumberOfMaxAttributesPerQuery(queryStage.QueryType);
                // True only when Count > max. For the default limit of 45: 50 variables gives
                // 50/45 = 1 and 50 ≠ 45, so the list is split; 45 gives 1 but is equal, so it is
                // sent whole; 44 gives 0, so it is sent whole. SetObjData uses a different test.
                if ((queryStage.Variables.Count / numOfMaxAttributes > 0) && (queryStage.Variables.Count != numOfMaxAttributes))
                {
                    //Fragment list of OIDs needed 
                    List<string>[] fragmentation = BLMethods.ApplyPacketFragmentation(queryStage.Variables, numOfMaxAttributes);
                    // A null result from the fragmenter means nothing is sent for this query.
                    if (fragmentation != null)
                    {
                        // Each non-empty fragment becomes its own packet, numbered from 1, with
                        // PacketTotal set to the array length. Empty fragments are not sent but
                        // still count in that total and are still followed by a pause.
                        for (int i = 0; i < fragmentation.Length; i++)
                        {
                            if (fragmentation[i].Count > 0)
                            {
                                SSNMPCommunication communication = new SSNMPCommunication
                                {
                                    IsAsinc = true,
                                    Variables = fragmentation[i],
                                    CommunityType = queryStage.Community,
                                    BLType = queryStage.BLype,
                                    QueryStage = queryStage.QueryType,
                                    PacketIndex = i + 1,
                                    PacketTotal = fragmentation.Length,
                                    SessionID = queryStage.SesId,
                                    SnmpMode = queryStage.SnmpMode,
                                    SnmpUserName = queryStage.SnmpUserName,
                                    SnmpPassword = queryStage.SnmpPassword,
                                    AuthMode = queryStage.AuthMode,
                                    PrivacyMode = queryStage.PrivacyMode
                                };
                                // The community string is overridden only when the query supplies
                                // a non-empty one; otherwise SSNMPCommunication keeps its own
                                // value.
                                if ((!string.IsNullOrEmpty(queryStage.CommunityString))
                                    )
                                {
                                    communication.CommunityString = queryStage.CommunityString;
                                }
                                if (!string.IsNullOrEmpty(queryStage.IPAddress))
                                {
                                    // Port 161 is the standard SNMP agent port. A malformed
                                    // address makes IPAddress.Parse throw, the catch below logs
                                    // it, and the remaining fragments are not sent.
                                    communication.RemoteHost = new IPEndPoint(IPAddress.Parse(queryStage.IPAddress), 161);
                                }
                                _snmpAdapter.GetDataAsynch(communication);
                            }
                            // Pauses after every fragment, the last one included. Three fragments
                            // at the 100 ms default hold the repair thread for about 300 ms, and
                            // since m_repairInUse stays set, queue polling stalls for that time
                            // too.
                            System.Threading.Thread.Sleep((queryStage.IsLowTput || delayFregmentedPackets) ? IoC.Get<IRuntimeSettings>().DelayOfFregmentedPackets : REPAIR_TIMER_INTERVAL);
                        }
                    }
                }
                else
                {
                    //Not fragmentation needed 
                    SSNMPCommunication communication = new SSNMPCommunication
                    {
                        IsAsinc = true,
                        Variables = queryStage.Variables,
                        CommunityType = queryStage.Community,
                        BLType = queryStage.BLype,
                        QueryStage = queryStage.QueryType,
                        SessionID = queryStage.SesId,
                        SnmpMode = queryStage.SnmpMode,
                        SnmpUserName = queryStage.SnmpUserName,
                        SnmpPassword = queryStage.SnmpPassword,
                        AuthMode = queryStage.AuthMode,
                        PrivacyMode = queryStage.PrivacyMode
                    };
                    if (!string.IsNullOrEmpty(queryStage.CommunityString))
                    {
                        communication.CommunityString = queryStage.CommunityString;
                    }
                    if (!string.IsNullOrEmpty(queryStage.IPAddress))
                    {
                        communication.RemoteHost = new IPEndPoint(IPAddress.Parse(queryStage.IPAddress), 161);
                    }
                    // Table stages are read as a subtree walk whose reply comes back through
                    // TableAsynchResponse. This list must match the filter in
                    // m_snmpAdapter_TableAsynchResponse, or those replies are ignored. Only
                    // unfragmented queries reach this switch.
                    switch (queryStage.QueryType)
                    {
                        case GlobalConsts.eQueryStages.GetRFInfoNetworksListPerSub:
                        case GlobalConsts.eQueryStages.GetRFInfoNetworksListPerBand:
                        case GlobalConsts.eQueryStages.GetBlackList_D2D:
                        // The devices' interfaces table (009 CMpDeviceBase, SyncDevice: InterfacesTable), read as a table.
                        case GlobalConsts.eQueryStages.INTERFACE:
                        // 009 CMpDeviceBase's active alarms (ActiveAlarmsPre, ActiveAlarms), read as tables.
                        case GlobalConsts.eQueryStages.ACTIVEALARM_ROOT_TABLE:
                        case GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE:
                            {
                                _snmpAdapter.GetSubTreeAsynch(communication);
                                break;
                            }
                        default:
                            {
                                _snmpAdapter.GetDataAsynch(communication);
                                break;
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        
        /// <summary>
        /// Gives the most variables allowed in one packet for a query type, 45 when the type is not
        /// listed. GetData and SetObjData both use it. For example, GetBTSInfo with 20 variables
        /// exceeds its limit of 6, so it is fragmented.
        /// </summary>
        private int GetNumberOfMaxAttributesPerQuery(GlobalConsts.eQueryStages queryStage)
        {
            switch (queryStage)
            {
                case GlobalConsts.eQueryStages.GetMVPower:
                case GlobalConsts.eQueryStages.GetFirmwareVersion:
                    {
                        return 20;
                    }
                case GlobalConsts.eQueryStages.GetL1NBRSignal:
                    {
                        return 10;
                    }
                case GlobalConsts.eQueryStages.GetBTSInfo:
                    {
                        return 6;
                    }
                case GlobalConsts.eQueryStages.GetL1AirStats:
                case GlobalConsts.eQueryStages.GetIPStats:
                case GlobalConsts.eQueryStages.GetInternetDVDUpload:
                    {
                        return 15;
                    }
                case GlobalConsts.eQueryStages.GetCheckSetup:
                case GlobalConsts.eQueryStages.GetDownloadStatus:
                    {
                        return 3;
                    }
                case GlobalConsts.eQueryStages.SetBandScan:
                    {
                        return 25;
                    }
                case GlobalConsts.eQueryStages.GetCurrentPM:
                    {
                        return 25;
                    }
                case GlobalConsts.eQueryStages.GetIPStatsTable:
                case GlobalConsts.eQueryStages.GetBTSInfo2:
                    {
                        return 30;
                    }
                case GlobalConsts.eQueryStages.SetConfigParameters:
                    {
                        return 25;
                    }
                case GlobalConsts.eQueryStages.GetAllPM:
                    {
                        return 25;
                    }
                case GlobalConsts.eQueryStages.GetSystemInfo:
                    {
                        return 15;
                    }
                case GlobalConsts.eQueryStages.SetDataBytes:
                    {
                        return 20;
                    }
                case GlobalConsts.eQueryStages.GetTimeStamp:
                    {
                        return 6;
                    }
                case GlobalConsts.eQueryStages.GetRFInfo:
                case GlobalConsts.eQueryStages.GetL1ServingCode:
                    {
                        return 30;
                    }
                default:
                    {
                        return 45;
                    }
            }
        }
        /// <summary>
        /// Handles successful, NOREPLY and GetTimeStamp-error responses from
        /// SnmpAdapterAsynchronizedResponse. It merges the returned variables into the registered
        /// table, then notifies once the packet numbered last arrives.
        /// </summary>
        private void AnalyzeQueryResults(ResponseEventArgs response)
        {
            try
            {
                if ((response.Results == null) ||
                    (_results == null))
                {
                    return;
                }
                // Same "address_sessionId" format that ResultsRegistration uses to create entries.
                string key = $"{response.RemoteIPEndPoint.Address}_{response.SessionID}";
                if (_results.ContainsKey(key))
                {
                    foreach (SNMPVariable variable in response.Results)
                    {
                        // Takes the index suffix that follows the OID and one separator character.
                        // For OID "a.b" and ID "a.b.7" this gives "7", and the value is stored
                        // under Name + "7". An ID equal to the OID makes Substring throw; the
                        // catch logs it, and the rest of the packet and the notification are
                        // skipped.
                        string id = variable.ID.Substring(variable.OID.Length + 1);
                        if (!_results[key].Results.ContainsKey(variable.Name + id))
                        {
                            _results[key].Results.Add(variable.Name + id, new SNMPVariable());
                        }
                        // Overwrites any earlier value, so a later packet carrying the same Name
                        // and index replaces it.
                        _results[key].Results[variable.Name + id] = variable;
                    }
                }
                else
                {
                    // An unregistered key ends processing here, so no event fires, not even for UI
                    // queries.
                    ErrorLogger.addToLog("ERROR - CBLService::AnalyzeQueryResults", 
                        $"The given key ({key}) is not present");
                    return;
                }

                // Earlier packets only merge data. Notification happens only when the arriving
                // packet's index equals the total, even if some earlier packet never came back.
                if (response.PacketIndex == response.PacketsTotal)
                {
                    if (response.BLType == GlobalConsts.eBusinessLogicTypes.BLUI) //UI
                    {
                        if (response.QueryStage == GlobalConsts.eQueryStages.SetConfigParameters)
                        {
                            if (UISetResponseArrived != null)
                                UISetResponseArrived(this, response);
                        }
                        else if (UIResponseArrived != null)
                            UIResponseArrived(this, response);
                    }
                    else
                    {
                        // BeginInvoke runs the callback asynchronously on a pool thread, so this
                        // method does not wait for it; the no-response paths call their handlers
                        // synchronously instead.
                        var handler = _results[key].EventHandler;
                        if (handler != null)
                            handler.BeginInvoke(this, response, null,null);
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Runs on a thread-pool thread every 100 ms. Each tick sends at most one BTS query and
        /// then one CPE query, so each queue drains at no more than ten queries per second, and
        /// more slowly when fragment pauses lengthen a tick.
        /// </summary>
        private void m_repairTimer_Tick(object sender)
        {
            try
            {
                // m_repairTimer is null after StopWork, so a tick already queued at that moment
                // does nothing.
                if ((m_repairTimer == null) || m_repairInUse)
                {
                    return;
                }
                m_repairInUse = true;

                if ((m_btsQueue.Count > 0))
                {
                    IBLQueryMP queryStage = m_btsQueue.Dequeue();
                    GetData(queryStage);
                }
                if (m_cpeQueue.Count > 0)
                {
                    var query = m_cpeQueue.Dequeue();
                    // CPE queries get the longer fragment delay when the data access service
                    // resolves and the local device is a ULC product; BTS queries never do.
                    bool isUlc = (IoC.Get<IDataAccess>() != null && IoC.Get<IDataAccess>().DataLayer.LocalDevice.IsUlcProduct);
                    GetData(query, isUlc);                    
                }
                // The flag is cleared on both the normal and the exception path, so one failing
                // query does not stop queue draining for good.
                m_repairInUse = false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                m_repairInUse = false;
            }
        }
        /// <summary>
        /// Shared handler for BL, SWU and UI asynchronous responses.
        /// </summary>
        private void SnmpAdapterAsynchronizedResponse(object sender, ResponseEventArgs e)
        {
            try
            {
				
                GlobalMethods.Log(string.Format("SNMP Response ... {0} {1} {2}.", e.QueryStage, e.ErrorStatus, e.Community), false);
                if (e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NOERROR)
                {
                    ErrorLogger.addToLog(e.ErrorStatus + " occurred ", string.Format("QueryStage: {0}, Community: {1}",
                        e.QueryStage, e.Community));


                    // Errors other than NOREPLY go to the no-response path, except for
                    // GetTimeStamp. NOREPLY errors and any GetTimeStamp error fall through to
                    // AnalyzeQueryResults as if they had succeeded.
                    if ((e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NOREPLY)
                        && (e.QueryStage != GlobalConsts.eQueryStages.GetTimeStamp))
                    {
                        m_snmpAdapter_BLNoResponse(sender, new NoResponseEventArgs(
                            e.ErrorStatus, e.Results, e.Community,
                            e.BLType, e.QueryStage, e.RemoteIPEndPoint, e.CommunityString, e.Id, e.SessionID, e.SnmpUserName, e.SnmpPassword));
                        return;
                    }
                }
                AnalyzeQueryResults(e);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Reports a CONNECTION_BROKEN status to one registered callback; only the BTS community is
        /// handled.
        /// </summary>
        private void SnmpAdapterMajorFailure(object sender, MajorFailureEventArgs e)
        {
            if (e.Community != GlobalConsts.eCommunityType.BTS)
                return;
            MessageBaseEventArgs messageData = new MessageBaseEventArgs
                {
                    Community = GlobalConsts.eCommunityType.BTS,
                    ErrorStatus = GlobalConsts.ErrorStatusSNMP.CONNECTION_BROKEN
            };
			string key;
            // The key always uses session "0", so only a registration made with session "0" is
            // told. Its address is the proxy address when WithProxy is set, otherwise the
            // configured IpAddress; the event's endpoint is used only when settings are missing.
            if (m_settings != null)
                key = ((m_settings.WithProxy) ? m_settings.ProxyIpAddress : m_settings.IpAddress ) + "_0";
            else
                key = e.RemoteIPEndPoint.Address + "_0";
                
            if (_results.ContainsKey(key))
            {
                var handler = _results[key].EventHandler;
                // Called synchronously on the caller's thread.
                if (handler != null)
                    handler(this,messageData);
            }
        }

        /// <summary>
        /// Receives BL and UI no-response events, plus error responses forwarded from
        /// SnmpAdapterAsynchronizedResponse.
        /// </summary>
        private void m_snmpAdapter_BLNoResponse(object sender, NoResponseEventArgs e)
        {
            try
            {
                // NONE and ScnDownloadFile are dropped without any notice.
                if ((e.QueryStage == GlobalConsts.eQueryStages.NONE) ||
                    (e.QueryStage == GlobalConsts.eQueryStages.ScnDownloadFile))
                {
                    return;
                }
                // A BTS timeout on SetTimeStamp or SetBandScan is escalated to a major failure.
                // That notice goes to the session "0" registration, not to e.SessionID's.
                if (e.Community == GlobalConsts.eCommunityType.BTS &&
                    (e.QueryStage == GlobalConsts.eQueryStages.SetTimeStamp 
                        || e.QueryStage == GlobalConsts.eQueryStages.SetBandScan))
                {
                    SnmpAdapterMajorFailure(sender, new MajorFailureEventArgs(e.Community, e.RemoteIPEndPoint));
                    return;
                }
                // UI responses are routed exactly as in AnalyzeQueryResults and need no
                // registration.
                if (e.BLType == GlobalConsts.eBusinessLogicTypes.BLUI) //UI
                {
                    if (e.QueryStage == GlobalConsts.eQueryStages.SetConfigParameters)
                    {
                        if (null != UISetResponseArrived)
                            UISetResponseArrived(this, e);
                    }
                    else if (null != UIResponseArrived)
                        UIResponseArrived(this, e);
                }
                else
                {
                    // Non-UI responses reach the registered callback synchronously; an unknown key
                    // is only logged.
                    string key = $"{e.RemoteIPEndPoint.Address}_{e.SessionID}";
                    if (_results.ContainsKey(key))
                    {
                        var handler = _results[key].EventHandler;
                        if (handler != null)
                            handler(this, e);
                    }
                    else
                    {
                        GlobalMethods.Log(string.Format("Not valid SessionId received {0} in query {1}", e.SessionID, e.QueryStage), false);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// SWU no-response skips the stage filter, the BTS escalation and the UI events; only the
        /// registered callback is called.
        /// </summary>
        private void m_snmpAdapter_SwuNoResponse(object sender, NoResponseEventArgs e)
        {
            try
            {
                string key = $"{e.RemoteIPEndPoint.Address}_{e.SessionID}";
                if (_results.ContainsKey(key))
                {
                    var handler = _results[key].EventHandler;
                    if (handler != null)
                        handler(this, e);
                }
                else
                {
                    GlobalMethods.Log(string.Format("Not valid SessionId received {0} in query {1}", e.SessionID, e.QueryStage), false);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Accepts only the six table stages that GetData sends as subtree reads; any other table
        /// response is ignored.
        /// </summary>
        private void m_snmpAdapter_TableAsynchResponse(object sender, ResponseTableEventArgs<Dictionary<int, SNMPVariables>> e)
        {
            if (e.QueryStage == GlobalConsts.eQueryStages.GetRFInfoNetworksListPerSub
                || e.QueryStage == GlobalConsts.eQueryStages.GetRFInfoNetworksListPerBand
                || e.QueryStage == GlobalConsts.eQueryStages.GetBlackList_D2D
                || e.QueryStage == GlobalConsts.eQueryStages.INTERFACE
                || e.QueryStage == GlobalConsts.eQueryStages.ACTIVEALARM_ROOT_TABLE
                || e.QueryStage == GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE)
            {
                AnalyzeTableQueryResults(e);    
            }
        }

        /// <summary>
        /// Merges every variable of every returned row into the registered table, keyed the same
        /// way as AnalyzeQueryResults.
        /// </summary>
        private void AnalyzeTableQueryResults(ResponseTableEventArgs<Dictionary<int, SNMPVariables>> response)
        {
            try
            {
                if ((response.MessageData == null) ||
                    (_results == null))
                {
                    return;
                }

                string key = $"{response.RemoteIPEndPoint.Address}_{response.SessionID}";
                if (_results.ContainsKey(key))
                {
                    // An empty MessageData merges nothing, but the UI event below still fires.
                    if (response.MessageData.Count > 0)
                    {
                        foreach (var variables in response.MessageData.Values)
                        {
                            foreach (SNMPVariable variable in variables)
                            {
                                string id = variable.ID.Substring(variable.OID.Length + 1);
                                if (!_results[key].Results.ContainsKey(variable.Name + id))
                                {
                                    _results[key].Results.Add(variable.Name + id, new SNMPVariable());
                                }
                                _results[key].Results[variable.Name + id] = variable;
                            }
                        }

                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                // Runs in every case, even when MessageData is null, the key is not registered or
                // the merge threw. The table path never calls the registered callback and never
                // checks packet numbers.
                if (UIResponseArrived != null)
                    UIResponseArrived(this, response);
            }
        }

        #region IBLService

        /// <summary>
        /// Adds a query to the BTS (local) queue or, for CPE, a base unit's HSU (RemoteToSlave) and
        /// FAP_W_Multi, to the CPE (remote) queue; the local and remote communities of the devices (Local, Remote and their other
        /// names) go to the same queues. Duplicates are found with Contains, which uses the query's
        /// equality. Any other community falls through to the "already in queue" log and is not
        /// queued.
        /// </summary>
        public void EnqueueQuery(IBLQueryMP query, GlobalConsts.eCommunityType p_community)
        {
            if ((p_community == GlobalConsts.eCommunityType.BTS || p_community == GlobalConsts.eCommunityType.Local) && !m_btsQueue.Contains(query))
            {
                GlobalMethods.Log(string.Format("Added to Local queue - {0}", query.QueryType), true);
                m_btsQueue.Enqueue(query);
            }
            else if ((p_community == GlobalConsts.eCommunityType.CPE || p_community == GlobalConsts.eCommunityType.Remote || p_community == GlobalConsts.eCommunityType.RemoteToSlave) && !m_cpeQueue.Contains(query))
            {
                GlobalMethods.Log(string.Format("Added to Remote queue - {0}", query.QueryType), true);
                m_cpeQueue.Enqueue(query);
            }
            else if (p_community == GlobalConsts.eCommunityType.FAP_W_Multi && !m_cpeQueue.Contains(query))
            {
                GlobalMethods.Log(string.Format("Added to Remote queue - {0} {1}",query.QueryType, query.Key), true);
                m_cpeQueue.Enqueue(query);
            }
            else
            {
                GlobalMethods.Log(string.Format("{0} Already in queue. Key: {1}", 
                    query.QueryType, query.Key), true); 
            }
        }

        /// <summary>
        /// Must run before queries for this address and session are sent, or their responses are
        /// logged and dropped. A duplicate key keeps the first registration; the new table and
        /// callback are discarded, and only an error is logged.
        /// </summary>
        public void ResultsRegistration(Dictionary<string, SNMPVariable> resultsTable, string ipAddress, string sessionId, Action<object, MessageBaseEventArgs> deviceDataUpdated)
        {
            string key = ipAddress + "_" + sessionId;
            if (_results != null &&	 
				!_results.ContainsKey(key))
                {
                    GlobalMethods.Log("Indirect - Results registration to key: " + key, false);
                    System.Diagnostics.Debug.WriteLine(" key = " + key);
                    _results.Add(key, new CDataUpdateResults<Action<object, MessageBaseEventArgs>>
                    {
                        Results = resultsTable,
                        EventHandler = deviceDataUpdated
                    });
                }	
            else
            {
                string reason = _results == null
                                    ? String.Format("Registration failed. Results Dictionary is null")
                                    : String.Format("Registration failed. The given key ({0}) is already exists",
                                                    key);
                ErrorLogger.addToLog("EROROR - CBLService::ResultsRegistration", reason, LogLevel.Error); 
            }
        }

        /// <summary>
        /// A key that is not present is ignored silently. Responses that arrive later for this key
        /// find no entry.
        /// </summary>
        public void ResultsDeRegistration(string ipAddress, string sessionId)
        {
            string key = ipAddress + "_" + sessionId;
            if (_results != null &&
				_results.ContainsKey(key))
            {
                _results.Remove(key);
            }
        }

        /// <summary>
        /// Called only from StopWork, and no method shown starts the scheduler again.
        /// </summary>
        private void StopScheduler()
        {
            _scheduleTimer.Stop();
            GlobalMethods.Log("m_scheduleTimer - stopped", true);
        }
        /// <summary>
        /// Id takes precedence over ActionName as the registration key, and
        /// RemoveActionFromScheduler must be given that same key. Every action repeats until it is
        /// unregistered.
        /// </summary>
        public void AddActionToScheduler(SchedulerData schedulerData, int interval, Action<object> handler)
        {
            GlobalMethods.Log(string.Format("Added to scheduler {0} interval {1}.", schedulerData.ActionName, interval), false);
            if (schedulerData.Id != null)
                _scheduleTimer.Register(schedulerData.Id, schedulerData, interval, TimerModes.Repeat, handler);
            else
                _scheduleTimer.Register(schedulerData.ActionName, schedulerData, interval, TimerModes.Repeat, handler);
        }
                
        /// <summary>
        /// The constructor calls this. Events are subscribed before the timer starts, and a due
        /// time of 0 makes the first tick run at once. An exception is logged, and the timer may
        /// then stay null.
        /// </summary>
        public void StartWork()
        {
            try
            {
                AddEvents();
                m_repairInUse = false;
                m_repairTimer = new System.Threading.Timer(new System.Threading.TimerCallback(m_repairTimer_Tick), null, 0, REPAIR_TIMER_INTERVAL);
                GlobalMethods.Log("m_repairTimer - started",true);
                
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Unsubscribing comes first, so no new responses arrive while registrations are cleared.
        /// Disposing a System.Threading.Timer does not wait for a running callback, so a tick in
        /// progress may still send one query.
        /// </summary>
        public void StopWork()
        {
            RemoveEvents();
            StopScheduler();

            if (m_btsQueue != null)
            {
                m_btsQueue.Clear();
            }
            if (m_cpeQueue != null)
            {
                m_cpeQueue.Clear();
            }
            if (_results != null)
            {
                _results.Clear();
            }
            if (m_repairTimer != null)
            {
                m_repairTimer.Dispose();
                m_repairTimer = null;
            }
        }

       

        /// <summary>
        /// Sends writes at once, without queueing or pauses between fragments. The test is
        /// Count/max &lt;= 0, so the list goes whole only when Count &lt; max. With
        /// SetConfigParameters' limit of 25, 24 variables go as one SetDataAsynch, while 25 gives
        /// 25/25 = 1 and takes the fragmentation path. A null query throws and is logged by the
        /// catch.
        /// </summary>
        public void SetObjData(IBLQueryMP query)
        {
            try
            {
                int numOfMaxAttributes = GetNumberOfMaxAttributesPerQuery(query.QueryType);
                VariablesToLog(query.Variables);
                if ((query.Variables.Count / numOfMaxAttributes <= 0))
                {
                    SSNMPCommunication communication = new SSNMPCommunication
                    {
                        IsAsinc = true,
                        Variables = query.Variables,
                        CommunityType = query.Community,
                        QueryStage = query.QueryType,
                        BLType = query.BLype,
                        SessionID = query.SesId,
                        SnmpMode = query.SnmpMode,
                        SnmpUserName = query.SnmpUserName,
                        SnmpPassword = query.SnmpPassword,
                        AuthMode = query.AuthMode,
                        PrivacyMode = query.PrivacyMode
                    };
                    if (!string.IsNullOrEmpty(query.CommunityString))
                    {
                        communication.CommunityString = query.CommunityString;
                    }
                    if (!string.IsNullOrEmpty(query.IPAddress))
                    {
                        communication.RemoteHost = new IPEndPoint(IPAddress.Parse(query.IPAddress), 161);
                    }
                    _snmpAdapter.SetDataAsynch(communication);

                }
                else
                {
//Fragment list of OIDs needed 
                    List<string>[] fragmentation = BLMethods.ApplyPacketFragmentation(query.Variables, numOfMaxAttributes);
                    if (fragmentation != null)
                    {
                        for (int i = 0; i < fragmentation.Length; i++)
                        {
                            if (fragmentation[i].Count > 0)
                            {
                                SSNMPCommunication communication = new SSNMPCommunication
                                {
                                    IsAsinc = true,
                                    CommunityType = query.Community,
                                    QueryStage = query.QueryType,
                                    BLType = query.BLype,
                                    SessionID = query.SesId,
                                    Variables = fragmentation[i],
                                    PacketIndex = i + 1,
                                    PacketTotal = fragmentation.Length,
                                    SnmpMode = query.SnmpMode,
                                    SnmpUserName = query.SnmpUserName,
                                    SnmpPassword = query.SnmpPassword,
                                    AuthMode = query.AuthMode,
                                    PrivacyMode = query.PrivacyMode
                                };
                                if (!string.IsNullOrEmpty(query.CommunityString))
                                {
                                    communication.CommunityString = query.CommunityString;
                                }
                                if (!string.IsNullOrEmpty(query.IPAddress))
                                {
                                    communication.RemoteHost = new IPEndPoint(IPAddress.Parse(query.IPAddress), 161);
                                }
                                _snmpAdapter.SetDataAsynch(communication);
                            }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void VariablesToLog(List<string> variables)
        {
            if ((variables != null) && 
                 (variables.Count>0))
            {
                // The capacity is only an initial sizing hint; every variable is written on its
                // own line at Debug level.
                StringBuilder variablesStr = new StringBuilder(variables.Count);
                variables.ForEach(a => variablesStr.AppendLine(a));
                ErrorLogger.addToLog("Execute set operation", variablesStr.ToString(), LogLevel.Debug);

            }
        }

        /// <summary>
        /// Writes a raw byte value to one indexed variable, in a single packet. An empty array
        /// sends nothing, and a null array throws and is logged.
        /// </summary>
        public void SetHexData(string variable, int index, byte[] bytesData, GlobalConsts.eCommunityType community, string sessionId)
        {
            try
            {
                if (bytesData.Length > 0)
                {
                    // The variable and its index are combined as "name|index" into a single-entry
                    // list.
                    List<string> variables = new List<string> { variable + "|" + index };
                    // SetConfigParameters with BLUI means the reply comes back through
                    // UISetResponseArrived. No community string, remote host or SNMP credentials
                    // are set here, so the adapter's defaults apply.
                    SSNMPCommunication communication = new SSNMPCommunication
                    {
                        IsAsinc = true,
                        HexBytes = bytesData,
                        Variables = variables,
                        CommunityType = community,
                        QueryStage = GlobalConsts.eQueryStages.SetConfigParameters,
                        BLType = GlobalConsts.eBusinessLogicTypes.BLUI,
                        SessionID = sessionId
                    };
                    _snmpAdapter.SetDataBytesAsynch(communication);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

      

        public GlobalConsts.eProjectType GetMyProjectType(string objectId)
        {
            return _snmpAdapter.GetMyProjectType(objectId);
        }

        /// <summary>
        /// The enum value must equal the key that AddActionToScheduler registered.
        /// </summary>
        public void RemoveActionFromScheduler(BLConsts.eMpScheduleActions actionName)
        {
            _scheduleTimer.Unregister(actionName);
        }
        public void RemoveActionFromScheduler(string id)
        {
            _scheduleTimer.Unregister(id);
        }
        /// <summary>
        /// True from StartWork until StopWork disposes the repair timer, or never if StartWork
        /// failed before creating it.
        /// </summary>
        public bool IsRunning
        {
            get { return m_repairTimer != null; }
        }

        public int ShortDetectorTimeOutInterval
        {
            get { return _snmpAdapter.ShortInterval; }
        }

        /// <summary>
        /// Removes every queued query whose type is listed, from the queues picked by site, and
        /// keeps the others in order. An unknown site touches nothing. Example: a queue of
        /// [GetRFInfo, GetTimeStamp, GetRFInfo] filtered with [GetRFInfo] becomes [GetTimeStamp].
        /// </summary>
        public void CleanQueuedQueries(GlobalConsts.eSites site, List<GlobalConsts.eQueryStages> queries)
        {
            List<Queue<IBLQueryMP>> queues = new List<Queue<IBLQueryMP>>();
            switch (site)
            {
                case GlobalConsts.eSites.BTS:
                    queues.Add(m_btsQueue);
                    break;
                case GlobalConsts.eSites.CPE:
                    queues.Add(m_cpeQueue);
                    break;
                case GlobalConsts.eSites.BTS_AND_CPE:
                    queues.Add(m_btsQueue);
                    queues.Add(m_cpeQueue);
                    break;
                default:
                    break;
            }
          
            for (int i = 0; i < queues.Count; i++)
            {
                // The lock is taken on the queue instance present at the start of this call.
                lock (queues[i])
                {
                    Queue<IBLQueryMP> updatedQueue = new Queue<IBLQueryMP>();

                    // The original queue is emptied while survivors are copied to the new queue,
                    // preserving their order.
                    while (queues[i].Count > 0)
                    {
                        IBLQueryMP query = queues[i].Dequeue();
                        if (!queries.Contains(query.QueryType))
                        {
                            updatedQueue.Enqueue(query);
                        }
                    }
                    // When nothing survives, the field keeps the original queue, which is already
                    // empty, so the effect is the same.
                    if (updatedQueue.Count > 0)
                    {
                        switch (site)
                        {
                            case GlobalConsts.eSites.BTS:
                                m_btsQueue = updatedQueue;
                                break;
                            case GlobalConsts.eSites.CPE:
                                m_cpeQueue = updatedQueue;
                                break;
                            case GlobalConsts.eSites.BTS_AND_CPE:
                                // Index 0 is the BTS queue because it was added to the list first.
                                if (i == 0)
                                    m_btsQueue = updatedQueue;
                                else
                                    m_cpeQueue = updatedQueue;
                                break;
                            default:
                                break;
                        }                     
                    }
                }
            }
        }
        #endregion
    }
}
