/*
 * Runs a batch of SNMP v1 GET requests for one client call. GetMultiRequest builds one GetMessage
 * per client index and stores it in a shared dictionary. It sends the first few messages through
 * the manager and keeps an enumerator over the rest. SNMP_Response and SNMP_Failure are called
 * back for each packet: they store the returned values in place, retry or give up on a packet, and
 * send the next entry. When every packet is done, or a stop has been requested, SendResponse turns
 * all variables into one result dictionary, resets state through ClearAll and raises
 * MultiRequestsResponse.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Dart.Snmp;
using System.Net;
using IPEndPoint = System.Net.IPEndPoint;
using WmuxCommonCS;

namespace WmuxSnmpMng
{
    /// <summary>
    /// Class used to manager the Multi Request from the client.
    /// It implement bulk mode that sends several Snmp query at the same
    /// time at the same packet.
    /// Like GET_ALL in WMUX
    /// </summary>
    internal class CMultiRequestsController : IDisposable
    {
        /// <summary>
        /// Keyed by the client's request index. Each value's message is filled in place with the
        /// returned values, and SendResponse reads them back from here.
        /// </summary>
        private Dictionary<int, RequestEntry> m_multiRequestDict;
        /// <summary>
        /// Shared cursor over m_multiRequestDict. GetMultiRequest advances it for the first batch,
        /// and each packet that is answered or abandoned advances it once more to send the next
        /// entry.
        /// </summary>
        private Dictionary<int, RequestEntry>.Enumerator m_multiEnumerator;
        private CLSNMPManager m_clManager;
        private bool m_isBusy;
        /// <summary>
        /// Counts packets that were answered or given up; it is compared with the dictionary count
        /// to decide when the batch is complete.
        /// </summary>
        private int m_numberOfPacketsDone;
        /// <summary>
        /// Community of the current batch. ClearAll does not reset it, so SendResponse can still
        /// copy it into the event args after clearing.
        /// </summary>
        private GlobalConsts.eCommunityType m_community = GlobalConsts.eCommunityType.NA;
        internal bool IsBusy { get { return m_isBusy; } }
        /// <summary>
        /// Set by StopRunning. The next response or failure callback then ends the batch with
        /// whatever values have arrived so far.
        /// </summary>
        private bool m_multiForceStop;

        public event EventHandler MultiReportProgress;
        public event EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>> MultiRequestsResponse;
        public event EventHandler MultiResponseFailureEvent;

        /// <summary>
        /// Ctor
        /// </summary>
        /// <param name="p_clManager"></param>
        public CMultiRequestsController(CLSNMPManager p_clManager)
        {
            m_clManager = p_clManager;
        }
        /// <summary>
        /// Returns false when the request list is null or empty, or when a batch is already
        /// running. It also returns false when building or sending throws; in that case state is
        /// cleared and the error is logged.
        /// </summary>
        internal bool GetMultiRequest(SSNMPMultiCommunication communicationVars)
        {
            try
            {
                if (communicationVars.ListOfRequests == null || communicationVars.ListOfRequests.Count <= 0)
                    return false;

                // m_isBusy stays true until ClearAll runs, so a second call during a running batch
                // is refused instead of overwriting the shared dictionary and enumerator.
                if (m_isBusy)
                    return false;

                m_isBusy = true;
                m_community = communicationVars.CommunityType;
                m_multiForceStop = false;
                
                // The dictionary is reused across batches and only cleared, so it is allocated
                // once.
                if (m_multiRequestDict == null)
                    m_multiRequestDict = new Dictionary<int, RequestEntry>(communicationVars.ListOfRequests.Count);
                else
                    m_multiRequestDict.Clear();

                // The community string is resolved once for the session and then used both in
                // every tag and as every message's community.
                communicationVars.CommunityString = m_clManager.GetReadCommunityString(communicationVars.CommunityType, communicationVars.SessionId);

                RequestEntry one;
                GetMessage getMessage;
#region build the multirequet mechanism
                string[] varsForMibHandler;
                string requestOid;
                foreach (int index in communicationVars.ListOfRequests.Keys)
                {
                    // Each message's tag carries its index and the batch size, so a callback can
                    // find its entry through e.PacketIndex.
                    getMessage = new GetMessage()
                    {
                        Version = SnmpVersion.Ver1,
                        Tag = new RequestInfo(communicationVars.CommunityType, communicationVars.CommunityString,
                                            communicationVars.BLType, communicationVars.QueryStage, true, index, 
                                            communicationVars.ListOfRequests.Count),
                        Community = communicationVars.CommunityString
                    };

                    foreach (string oidParams in communicationVars.ListOfRequests[index])
	                {
		                // Each item has the form "name|suffix": the name is resolved to an OID
		                // through the MIB and the suffix is appended, so "x|0" becomes the
		                // resolved OID plus ".0". An item without '|' throws, and the catch turns
		                // that into a false return.
		                varsForMibHandler = oidParams.Split('|');
                        requestOid = m_clManager.CLMib.GetOID(varsForMibHandler[0]) + "." + varsForMibHandler[1];
                        getMessage.Variables.Add(new Variable(requestOid));
	                }
                    one = new RequestEntry(getMessage, communicationVars.RemoteHost);
                    m_multiRequestDict.Add(index, one);
                }
                #endregion

                // The enumerator is created only after the dictionary is complete, because adding
                // entries afterwards would invalidate it.
                m_multiEnumerator = m_multiRequestDict.GetEnumerator();

                // Only the first NumberOfSimultaneousPackets entries are sent here. For example,
                // with 10 entries and a limit of 3, three go out now and the other seven follow
                // one per completed packet.
                for (int i = 0; i < m_clManager.NumberOfSimultaneousPackets; i++)
			    {
			        if (!m_multiEnumerator.MoveNext())
                        break;
                    m_clManager.GetData(m_multiEnumerator.Current.Value);
			    }
                
                return true;                
            }
            catch (Exception ex)
            {
                ClearAll();
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }

        }

        /// <summary>
        /// Response from the stack regarding a specific packet result.
        /// If the packet has been answered successfully and there are more 
        /// packets then send the next packet
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        internal void SNMP_Response(object sender, ResponseEventArgs e)
        {
            try
            {
                #region handle failure request
                // Any error status from the agent ends the whole batch: the failure event fires
                // and SendResponse delivers the values gathered so far.
                if (e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NoError)
                {
                    if (MultiResponseFailureEvent != null)
                        MultiResponseFailureEvent(sender, e);
                    this.SendResponse();
                    return;
                }
                #endregion
                // The count is raised before the lookup. A packet whose index is not in the
                // dictionary still counts toward completion, but it returns without sending a next
                // entry.
                m_numberOfPacketsDone++;
                
                RequestEntry req;
                if (!m_multiRequestDict.TryGetValue(e.PacketIndex, out req))
                    return;
                // Results are matched to request variables by position, and each value is stored
                // as an OctetString whatever its original type.
                for (int i = 0; i < e.Results.Count; i++)
                {
                    req.SNMPRequestMessage.Variables[i].Value = new Dart.Snmp.SimpleType.OctetString(e.Results[i].Value);
                }
                #region check if this was the last packet - in case send response
                // With 3 entries, the third successful response brings the count to 3 and triggers
                // SendResponse. After StopRunning, the first response to arrive finishes the
                // batch.
                if (m_numberOfPacketsDone == m_multiRequestDict.Count || m_multiForceStop)
                {
                    this.SendResponse();
                }
                else
                {
                    if (MultiReportProgress != null)
                        MultiReportProgress(this, null);

                    // One completion frees one slot, so the number of packets in flight stays at
                    // the simultaneous limit until the enumerator runs out.
                    if (m_multiEnumerator.MoveNext())
                        m_clManager.GetData(m_multiEnumerator.Current.Value);
                }
                #endregion
            }
            catch (Exception ex)
            {
                // On an exception, listeners receive a null result together with the original
                // event args.
                ClearAll();
                if (MultiRequestsResponse != null)
                    MultiRequestsResponse(this, new ResponseTableEventArgs<Dictionary<int, SNMPVariables>>(null, e));
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// failure when requesting for a particular packet
        /// retry it to send it again if needed.
        /// if the packet caused the error then finish.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        internal void SNMP_Failure(object sender, ResponseEventArgs e)
        {
            try
            {
                #region handle failure request
                // Once StopRunning has been called, any failure ends the batch immediately,
                // without a retry.
                if (m_multiForceStop)
                {
                    if (MultiResponseFailureEvent != null)
                        MultiResponseFailureEvent(sender, e);
                    this.SendResponse();
                    return;
                }
                #endregion
                RequestEntry req;
                if (!m_multiRequestDict.TryGetValue(e.PacketIndex, out req))
                    return;
                // A retry resends the same entry without advancing the enumerator, so the entry
                // keeps its slot.
                if (req.RetriesNumber < m_clManager.MaxNumberOfRetries)
                {
                    ErrorLogger.addToLog("Retry PM Counter >>>>>>>> " + req.RetriesNumber, " index: " + e.PacketIndex);
                    m_clManager.GetData(req);
                }
                else
                {
                    if (MultiResponseFailureEvent != null)
                        MultiResponseFailureEvent(sender, e);
                    // An abandoned packet counts as done, so completion can still be reached when
                    // some packets never answer.
                    m_numberOfPacketsDone++;
                    // When no packets are left to send, the response is sent once every packet
                    // has been answered or given up.
                    if (m_multiEnumerator.MoveNext())
                        m_clManager.GetData(m_multiEnumerator.Current.Value);
                    else if (m_numberOfPacketsDone == m_multiRequestDict.Count)
                        this.SendResponse();
                }

                
            }
            catch (Exception ex)
            {
                ClearAll();
                if (MultiRequestsResponse != null)
                    MultiRequestsResponse(this, new ResponseTableEventArgs<Dictionary<int, SNMPVariables>>(null, e));
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// Nothing is cancelled here; the flag is only checked by the next response or failure
        /// callback.
        /// </summary>
        internal void StopRunning()
        {
            m_multiForceStop = true;
        }

        /// <summary>
        /// send the response after all the packets have been handled.
        /// </summary>
        private void SendResponse()
        {
            try
            {
                // The result includes every entry, even ones that failed or were never answered;
                // those keep the variables they were built with.
                Dictionary<int, SNMPVariables> result = new Dictionary<int, SNMPVariables>(m_multiRequestDict.Count);
                SNMPVariables snmpVars = null;
                foreach (int index in m_multiRequestDict.Keys)
                {
                    snmpVars = m_clManager.ConvertSNMPVariables(m_multiRequestDict[index].SNMPRequestMessage.Variables);
                    result.Add(index, snmpVars);
                }

                // State is cleared before the event is raised, so a handler can start a new batch
                // at once.
                ClearAll();
                
                if (MultiRequestsResponse != null)
                    MultiRequestsResponse(this, new ResponseTableEventArgs<Dictionary<int, SNMPVariables>>(result, new MessageBaseEventArgs() { Community = m_community }));
            }
            catch (Exception ex)
            {
                ClearAll();
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// Clear references and reset vars
        /// </summary>
        private void ClearAll()
        {
            // ClearAll does not reset the enumerator; GetMultiRequest replaces it at the start of
            // the next batch.
            if (m_multiRequestDict != null)
                m_multiRequestDict.Clear();
            m_isBusy = false;
            m_multiForceStop = false;
            m_numberOfPacketsDone = 0;
        }

        /// <summary>
        /// Dispose only resets the batch state; the manager reference is kept.
        /// </summary>
        public void Dispose()
        {
            ClearAll();
        }
    }

    /// <summary>
    /// Each request pass the session ID to the program with the 
    /// request and it comes back with the response
    /// Host userToken
    /// </summary>
    public class RequestInfo
    {
        /// <summary>
        /// Full constructor that every shorter constructor chains to. Packet index and total
        /// default to 0, and the session id defaults to "-1".
        /// </summary>
        public RequestInfo(GlobalConsts.eCommunityType p_community, string p_communityString, GlobalConsts.eBusinessLogicTypes p_BLType,
            GlobalConsts.eQueryStages p_queryStage, bool p_isAsynch, int p_packetIndex, int p_packetTotal, string sessionId = "-1")
        {
            Community = p_community;
            BLType = p_BLType;
            IsAsynch = p_isAsynch;
            CommunityString = p_communityString;
            QueryStage = p_queryStage;
            PacketIndex = p_packetIndex;
            PacketTotal = p_packetTotal;
            SessionId = sessionId;
        }
        public RequestInfo(GlobalConsts.eCommunityType p_community, string p_communityString, GlobalConsts.eBusinessLogicTypes p_BLType, 
            bool p_isAsynch, string sessionId = "-1")
            : this(p_community, p_communityString, p_BLType, GlobalConsts.eQueryStages.NA, p_isAsynch, 0, 0, sessionId)
        { }
        public RequestInfo(GlobalConsts.eCommunityType p_community, string p_communityString, GlobalConsts.eBusinessLogicTypes p_BLType,
            GlobalConsts.eQueryStages p_queryStage, bool p_isAsynch, string sessionId = "-1")
            : this(p_community, p_communityString, p_BLType, p_queryStage, p_isAsynch, 0, 0, sessionId)
        { }
        public RequestInfo(string p_communityString, GlobalConsts.eBusinessLogicTypes p_BLType,
            GlobalConsts.eQueryStages p_queryStage, bool p_isAsynch, string sessionId = "-1")
            : this(GlobalConsts.eCommunityType.Custom, p_communityString, p_BLType, p_queryStage, p_isAsynch, 0, 0, sessionId)
        { }
        /// <summary>
        /// Copies a single communication, including the SNMPv3 user, password and modes that the
        /// chaining constructors leave at their defaults.
        /// </summary>
        public RequestInfo(SSNMPCommunication comm)
        {
            this.Community = comm.CommunityType;
            this.BLType = comm.BLType;
            this.IsAsynch = comm.IsAsinc;
            this.CommunityString = comm.CommunityString;
            this.QueryStage = comm.QueryStage;
            this.PacketIndex = comm.PacketIndex;
            this.PacketTotal = comm.PacketTotal;
            this.SessionId = comm.SessionID;
            this.SnmpUserName = comm.SnmpUserName;
            this.SnmpPassword = comm.SnmpPassword;
            this.AuthMode = comm.AuthMode;
            this.PrivacyMode = comm.PrivacyMode;
        }

        /// <summary>
        /// The v3 credentials can only be set by the SSNMPCommunication constructor.
        /// </summary>
        public string SnmpUserName { get; private set; }

        public string SnmpPassword { get; private set; }

        public WmuxCommonCS.GlobalConsts.AuthenticationMode AuthMode { get; private set; }

        public WmuxCommonCS.GlobalConsts.SnmpV3PrivacyMode PrivacyMode { get; private set; }

        /// <summary>
        /// Unlike the v3 properties, these public fields can still be changed after construction.
        /// </summary>
        public GlobalConsts.eCommunityType Community = GlobalConsts.eCommunityType.NA;
        public GlobalConsts.eBusinessLogicTypes BLType;
        public bool IsAsynch;
        public string CommunityString;
        public GlobalConsts.eQueryStages QueryStage;
        public int PacketIndex;
        public int PacketTotal;
        public string SessionId;
    }

    /// <summary>
    /// Each entry in the multirequest dictionary
    /// </summary>
    internal class RequestEntry
    {
        /// <summary>
        /// Records the creation time and starts with zero retries. SessionId is always "-1" because
        /// its setter is private and only this constructor sets it.
        /// </summary>
        public RequestEntry(RequestMessage p_requestMessage, IPEndPoint p_remoteIPEndPoint)
        {
            SNMPRequestMessage = p_requestMessage;
            TimeStamp = DateTime.Now;
            RemoteIPEndPoint = p_remoteIPEndPoint;
            RetriesNumber = 0;
            SessionId = "-1";
        }

        public RequestMessage SNMPRequestMessage { get; private set; }
        public DateTime TimeStamp { get; set; }
        public IPEndPoint RemoteIPEndPoint { get; set; }
        /// <summary>
        /// Compared with MaxNumberOfRetries in SNMP_Failure to decide between resending the entry
        /// and giving up on it.
        /// </summary>
        public int RetriesNumber { get; set; }
        public string SessionId { get; private set; }
    }
}
