/*
 * Runs a chain of asynchronous SNMP requests that collects identity data for a device, and sends
 * one-shot set requests for a mode flag and a card reset. GetSiteDataAsynch starts the chain. Each
 * reply comes back through the adapter's AsynchResponseSWU event, and the handler picks the next
 * request from the reply's QueryStage: local attributes, then an optional CPU id query, then a
 * sysDescr set, then a sector id or opposite-site address query. A SiteDataSwu record in
 * m_snmpResultsDict, keyed by the device IP string, carries the partial result between stages.
 * Timeouts arrive through NoResponseSWU and either retry the first stage over SNMP v2 or report
 * the record collected so far.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.ComponentModel;
using System.Timers;
using System.Windows.Forms;
using WmuxCommonCS;
using WorkingModes = WmuxCommonCS.BLConsts.WorkingModes;
using WmuxDALIntefaces;
using WmuxSnmpMng;

namespace BrireNor.WinForm
{
    #region SNMPHandler Class
    
    public class CSNMPHandler : IDisposable
    {
        #region Const

        /// <summary>
        /// Attribute names the adapter resolves. Each request entry is built as name, then an index
        /// suffix, then an optional value suffix, all separated by '|'.
        /// </summary>
        private const string LINK_NAME       = "winlink1000OduAdmLinkName";
        private const string RESET_CARD      = "winlink1000OduAdmResetCmd";
        private const string CONNECTION_TYPE = "winlink1000OduAdmConnectionType";
        private const string RELEASE_NAME    = "winlink1000OduAdmSwRev";
        private const string SYS_NAME        = "sysName";
        private const string SYS_OBJECT_ATTR = "sysObjectID";
        private const string SYS_LOCATION_ATTR = "sysLocation";
        private const string SYS_OPOSITE_SITE_ATTR = "winlink1000OduAdmAddres";
        private const string SWU_FLAG        = "winlink1000OduAgnGenSetMode";
        private const string MAC_ADDRESS     = "winlink1000OduEthernetIfAddress";
        private const string SYS_DESC_SET_ATTR = "sysDescr";
        private const string ATTR_CPU_ID = "winlink1000OduAdmCpuID";
        private const string ATTR_MAJOR_AGENT_VERSION = "winlink1000OduAdmSnmpAgentVersion";
        private const string ATTR_MINOR_AGENT_VERSION = "winlink1000OduAdmSnmpAgentMinorVersion";
        private const string SECTOR_ID        = "winlink1000OduAirSSID";
        private const string SERVICE_MODE     = "winlink1000OduSrvMode";

        /// <summary>
        /// Suffixes appended to the attribute names. For example, RESET_CARD + INDEX + RESET_VALUE
        /// gives the entry name|0|3, a set of value 3 on instance 0.
        /// </summary>
        private const string INDEX = "|0";
        private const string ETH_IF_INDEX = "|1";
        private const string RESET_VALUE  = "|3";
        private const string DESCRIPTION_VALUE = "|Description";

        /// <summary>
        /// Thresholds compared against the combined agent version, which is major * 100 + minor. So
        /// 905 means major 9, minor 5, and 2055 means major 20, minor 55.
        /// </summary>
        private const int MIN_AGENT_VERSION_CPU_ID_SUPPORTED_1000 = 905;
        private const int MIN_AGENT_VERSION_CPU_ID_SUPPORTED_2000 = 2055;
        #endregion

        #region Members
        /// <summary>
        /// Receives every request and raises the response and timeout events handled below. Dispose
        /// sets it to null, after which each public request method returns at its null check.
        /// </summary>
        protected ICommunicationAdapter m_BL_CLAdapter;
        /// <summary>
        /// Holds the in-progress record per device IP string, without the port. A new eSWULocal
        /// reply for the same IP replaces the earlier record.
        /// </summary>
        private Dictionary<string, SiteDataSwu> m_snmpResultsDict;
        #endregion
        #region Delegates and Events

        /// <summary>
        /// Read only in the timeout handler, to decide whether a first-stage timeout is retried
        /// over V2.
        /// </summary>
        public GlobalConsts.SnmpMode SwuSnmpVersion { get; set; }

        /// <summary>
        /// Arguments are the site record, the device endpoint, and the community string. The string
        /// is empty when the sysDescr write was refused or timed out.
        /// </summary>
        public event Action<SiteDataSwu, IPEndPoint, string> SiteDataResponseArrived;
        public event Action<IPEndPoint, GlobalConsts.ErrorStatusSNMP> ResetCardResponseArrived;
        #endregion

        #region Construction
        /// <summary>
        /// Wraps an adapter supplied by the caller. Both adapter events are subscribed here and
        /// unsubscribed in Dispose.
        /// </summary>
        public CSNMPHandler(ICommunicationAdapter p_BL_CLAdapter)
        {
            m_BL_CLAdapter = p_BL_CLAdapter;
            m_BL_CLAdapter.AsynchResponseSWU += new EventHandler<WmuxCommonCS.ResponseEventArgs>(m_BL_CLAdapter_SNMPResponseArrived);
            m_BL_CLAdapter.NoResponseSWU += new EventHandler<NoResponseEventArgs>(m_BL_CLAdapter_NoSNMPResponseArrived);
            m_snmpResultsDict = new Dictionary<string, SiteDataSwu>();
        }
        /// <summary>
        /// Builds its own adapter from the prefix and object ids, then subscribes to the same two
        /// events as the other constructor.
        /// </summary>
        public CSNMPHandler(string p_prefix, string p_objectID, string p_objectID2K, string p_objectIDGSS)
        {
            InitSNMPAdapter(p_prefix, p_objectID, p_objectID2K, p_objectIDGSS);
            if (m_BL_CLAdapter != null)
            {
                m_BL_CLAdapter.AsynchResponseSWU += new EventHandler<WmuxCommonCS.ResponseEventArgs>(m_BL_CLAdapter_SNMPResponseArrived);
                m_BL_CLAdapter.NoResponseSWU += new EventHandler<NoResponseEventArgs>(m_BL_CLAdapter_NoSNMPResponseArrived);
            }
            else
                throw (new Exception("SNMP Adapter not initialized (m_BL_CLAdapter)"));

            m_snmpResultsDict = new Dictionary<string, SiteDataSwu>();
        }
        #endregion

        #region Methods

        /// <summary>
        /// Sets the mode flag on instance 0 with the enum's integer as the value. For example, a
        /// setMode whose value is 2 gives the entry name|0|2. The reply returns with stage eIdu,
        /// which the response switch has no case for, so no event follows it.
        /// </summary>
        public void SetSWUFlag(string ipAddress, string p_communityString, GlobalConsts.eOduSetModes setMode, string sessionId, GlobalConsts.SnmpMode snmpMode)
        {
            if (m_BL_CLAdapter == null)
                return;
            // IPAddress.Parse throws FormatException on a malformed address. This method has no
            // catch, so that exception reaches the caller.
            IPEndPoint ipEndPoint = new IPEndPoint(IPAddress.Parse(ipAddress), m_BL_CLAdapter.ODUDefaultPort);
            List<string> variables = new List<string> { SWU_FLAG + "|0|" + (int)setMode };
            m_BL_CLAdapter.SetDataAsynch(new SSNMPCommunication()
            {
                Variables = variables,
                CommunityString = p_communityString,
                QueryStage = GlobalConsts.eQueryStages.eIdu,
                BLType = GlobalConsts.eBusinessLogicTypes.eSWULogic,
                RemoteHost = ipEndPoint,
                SessionID = sessionId,
                SnmpMode = snmpMode
            });
        }

        /// <summary>
        /// Writes the reset value to instance 0. The outcome arrives through the eResetCard cases
        /// of the two event handlers as ResetCardResponseArrived.
        /// </summary>
        public void Reset_Card(string ipAddress, string communityString, GlobalConsts.SnmpMode snmpMode, string sessionId = "-1")
        {
            if (m_BL_CLAdapter == null)
                return;

            List<string> variables = new List<string> { RESET_CARD + INDEX + RESET_VALUE };
            IPEndPoint ipEndPoint = new IPEndPoint(IPAddress.Parse(ipAddress), m_BL_CLAdapter.ODUDefaultPort);

            m_BL_CLAdapter.SetDataAsynch(new SSNMPCommunication()
            {
                Variables = variables,
                CommunityString = communityString,
                QueryStage = GlobalConsts.eQueryStages.eResetCard,
                BLType = GlobalConsts.eBusinessLogicTypes.eSWULogic,
                RemoteHost = ipEndPoint,
                SessionID = sessionId,
                SnmpMode = snmpMode
            });
        }

        /// <summary>
        /// Starts the site-data chain. The reply is handled in the eSWULocal case of the response
        /// handler, and a timeout in the eSWULocal case of the no-response handler, which may call
        /// back into this method with V2.
        /// </summary>
        public void GetSiteDataAsynch(string p_ipAddress, string p_writeCommunity, GlobalConsts.eProjectType projectType, GlobalConsts.SnmpMode snmpMode = GlobalConsts.SnmpMode.BOTH)
        {
            try
            {
                if (m_BL_CLAdapter == null)
                    return;

                List<string> variables = new List<string> { SYS_LOCATION_ATTR + INDEX, 
                                                            SYS_NAME + INDEX, 
                                                            RELEASE_NAME + INDEX, 
                                                            SYS_OBJECT_ATTR + INDEX, 
                                                            CONNECTION_TYPE + INDEX,
                                                            MAC_ADDRESS + INDEX,
                                                            ATTR_MAJOR_AGENT_VERSION + INDEX,
                                                            ATTR_MINOR_AGENT_VERSION + INDEX};

                // The link name is not requested for ePTP800G20 or ePMP450m. Those types go on to
                // a sector id query instead of an opposite-site query.
                if ((projectType != GlobalConsts.eProjectType.ePTP800G20) && (projectType != GlobalConsts.eProjectType.ePMP450m))
                    variables.Add(LINK_NAME + INDEX);

                IPEndPoint ipEndPoint = new IPEndPoint(IPAddress.Parse(p_ipAddress), m_BL_CLAdapter.ODUDefaultPort);

                m_BL_CLAdapter.GetDataAsynch(new SSNMPCommunication()
                {
                    Variables = variables,
                    CommunityString = p_writeCommunity,
                    BLType = GlobalConsts.eBusinessLogicTypes.eSWULogic,
                    QueryStage = GlobalConsts.eQueryStages.eSWULocal,
                    RemoteHost = ipEndPoint,
                    SnmpMode = snmpMode
                });
            }
            catch (Exception ex)
            {
                // Parse or adapter exceptions are logged here rather than rethrown, so a bad
                // address ends the chain without raising any event.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        
        #endregion
        #region Event Handling
        /// <summary>
        /// Fills the controller parameters with empty communities and the standard SNMP agent port
        /// 161 on any address. The community strings actually used travel with each request.
        /// </summary>
        private void InitSNMPAdapter(string p_prefix, string p_objectID, string p_objectID2K, string p_objectIDGSS)
        {
            SBLControllerParams SBLControllerParams;
            SBLControllerParams = default(SBLControllerParams);
            SBLControllerParams.ProxyIPENDPoint = null;
            SBLControllerParams.ODUIPENDPoint = new IPEndPoint(IPAddress.Any, 161);
            SBLControllerParams.ReadOnlyCommunity = "";
            SBLControllerParams.ReadWriteCommunity = "";
            SBLControllerParams.Prefix = p_prefix;
            SBLControllerParams.ObjectID = p_objectID;
            SBLControllerParams.ObjectID2K = p_objectID2K;
            SBLControllerParams.ObjectIDGSS = p_objectIDGSS;

            m_BL_CLAdapter = new CBLCommunicationAdapter(SBLControllerParams, true);
        }
        /// <summary>
        /// Advances the chain one stage per reply. Each request carries its own stage, session id,
        /// community string and SNMP mode, and this handler copies them from the reply into the
        /// next request, so the chain keeps the caller's session and mode throughout.
        /// </summary>
        private void m_BL_CLAdapter_SNMPResponseArrived(object sender, ResponseEventArgs e)
        {
            // Holds a progress label that the catch block appends to the logged message, to show
            // how far the handler got.
            string strMethodName = string.Empty;
            try
            {
                strMethodName = "Entered to function...";
                SiteDataSwu siteData = new SiteDataSwu();
                siteData.InitDefaultValues();
                List<string> variables = new List<string>();
                string ipAddress = e.RemoteIPEndPoint.Address.ToString();

                strMethodName = "Variables defenition...";

                // A Response status short-circuits every stage except eIdu and eNMI. It reports a
                // default record that carries only the IP and stops, so for those stages the
                // switch below sees only the other statuses.
                if (((e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.Response) && 
                    (e.QueryStage != GlobalConsts.eQueryStages.eIdu) &&
                    (e.QueryStage != GlobalConsts.eQueryStages.eNMI)) )
                {
                    siteData.IPAddress = ipAddress;
                    if (SiteDataResponseArrived != null)
                        SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, e.CommunityString);
                    return;
                }
                strMethodName = "Error status verified...";

                switch (e.QueryStage)
                {
                    case GlobalConsts.eQueryStages.eSWULocal:
                        strMethodName = "Entered eSWULocal case...";
                        // Despite its name, this accumulates the combined version. For example,
                        // major 9 and minor 5 add 900 + 5 = 905.
                        int minorVersion = 0;
                        foreach (SNMPVariable variable in e.Results)
                        {
                            if (variable.Name.Equals(SYS_NAME))
                            {
                                siteData.SiteName = variable.Value;
                            }
                            if (variable.Name.Equals(LINK_NAME))
                            {
                                siteData.LinkName = variable.Value;
                            }
                            if (variable.Name.Equals(SYS_LOCATION_ATTR))
                            {
                                siteData.SysLocation = variable.Value;
                            }
                            if (variable.Name.Equals(RELEASE_NAME))
                            {
                                siteData.ReleaseName = variable.Value;
                            }
                            if (variable.Name.Equals(SYS_OBJECT_ATTR))
                            {
                                // The adapter maps sysObjectID to a project type. LinkType mirrors
                                // it, and the switch below branches on it.
                                siteData.ProjectType = m_BL_CLAdapter.GetMyProjectType(variable.Value);
                                siteData.LinkType = siteData.ProjectType;
                            }
                            if (variable.Name.Equals(CONNECTION_TYPE))
                            {
                                siteData.ConnectionType = variable.Value;
                            }
                            if (variable.Name.Equals(MAC_ADDRESS))
                            {
                                siteData.MacAddress = variable.Value;
                            }
                           
                            if (variable.Name.Equals(ATTR_MAJOR_AGENT_VERSION))
                                minorVersion += Convert.ToInt32(variable.Value) * 100;

                            if (variable.Name.Equals(ATTR_MINOR_AGENT_VERSION))
                                minorVersion += Convert.ToInt32 (variable.Value);
                        }

                        siteData.AgentVersion = minorVersion;
                        siteData.IPAddress = e.RemoteIPEndPoint.Address.ToString();
                        siteData.SessionId = e.SessionID;
                        siteData.WriteCommunity = e.CommunityString;
                        siteData.SnmpMode = e.SnmpMode;
                        
                        // Add the site_data to dictionary
                        if (m_snmpResultsDict.ContainsKey(ipAddress))
                            m_snmpResultsDict.Remove(ipAddress);

                        m_snmpResultsDict.Add(ipAddress, siteData);

                        bool cpuIdFeatureSupported = false;

                        // Any project type not listed here, or an ePTP600 or ePTP40G below its
                        // version threshold, skips the CPU id query and goes straight to the
                        // sysDescr set.
                        switch (siteData.ProjectType)
                        {
                            case GlobalConsts.eProjectType.ePTP450:
                            case GlobalConsts.eProjectType.ePTP800G20: 
                            case GlobalConsts.eProjectType.ePMP450m:
                                cpuIdFeatureSupported = true;
                                break;

                            case GlobalConsts.eProjectType.ePTP600:
                                if (siteData.AgentVersion >= MIN_AGENT_VERSION_CPU_ID_SUPPORTED_1000)
                                    cpuIdFeatureSupported = true;

                                break;
                            case GlobalConsts.eProjectType.ePTP40G:
                                if (siteData.AgentVersion >= MIN_AGENT_VERSION_CPU_ID_SUPPORTED_2000)
                                {
                                    // SERVICE_MODE is added before the CPU id, so for ePTP40G the
                                    // reply lists the service mode first. The eSWULocalCPUId case
                                    // relies on that order.
                                    variables.Add(SERVICE_MODE + INDEX);
                                    cpuIdFeatureSupported = true;
                                }
                                break;
                        }
                        
                        if (cpuIdFeatureSupported)
                        {
                            variables.Add(ATTR_CPU_ID + "|0");
                            m_BL_CLAdapter.GetDataAsynch(new SSNMPCommunication()
                            {
                                Variables = variables,
                                CommunityString = e.CommunityString,
                                BLType = GlobalConsts.eBusinessLogicTypes.eSWULogic,
                                QueryStage = GlobalConsts.eQueryStages.eSWULocalCPUId,
                                RemoteHost = e.RemoteIPEndPoint,
                                SessionID = e.SessionID,
                                SnmpMode = e.SnmpMode
                            });
                        }
                        else
                        {
                            // With no CPU id query, CPUId is set to eNone here and the chain moves
                            // on to the description write.
                            siteData.CPUId = GlobalConsts.eCPUId.eNone;
                            variables.Add(SYS_DESC_SET_ATTR + "|0" + DESCRIPTION_VALUE);
                            m_BL_CLAdapter.SetDataAsynch(new SSNMPCommunication()
                            {
                                Variables = variables,
                                CommunityString = e.CommunityString,
                                BLType = GlobalConsts.eBusinessLogicTypes.eSWULogic,
                                QueryStage = GlobalConsts.eQueryStages.eSWULocalSetDescr,
                                RemoteHost = e.RemoteIPEndPoint,
                                SessionID = e.SessionID,
                                SnmpMode = e.SnmpMode
                            });
                        }
                        break;
                    
                    // Reads results by position. For ePTP40G, entry 0 is the service mode and the
                    // CPU id follows. For other types, entry 0 is the CPU id. If no record is
                    // stored for the IP, the values are dropped, but the description write is
                    // still sent.
                    case GlobalConsts.eQueryStages.eSWULocalCPUId:

                        if (m_snmpResultsDict.ContainsKey(e.RemoteIPEndPoint.Address.ToString()))
                        {
                            siteData = m_snmpResultsDict[e.RemoteIPEndPoint.Address.ToString()];
                            int index = 0;
                            if (siteData.ProjectType == GlobalConsts.eProjectType.ePTP40G)
                            {
                                if (e.Results.Count > 0 && e.Results[index].Name.Equals(SERVICE_MODE))
                                {
                                    // The numeric reply value is cast straight to WorkingModes. A
                                    // missing or differently named first entry gives Unknown.
                                    siteData.ServiceMode = (WorkingModes)Convert.ToInt32(e.Results[index].Value);
                                }
                                else
                                {
                                    siteData.ServiceMode = WorkingModes.Unknown;
                                }
                                index++;
                            }
                            
                            if (e.Results.Count > 0 && e.Results[index].Name.Equals(ATTR_CPU_ID))
                            {
                                siteData.CPUId = (GlobalConsts.eCPUId)Convert.ToInt32(e.Results[index].Value);
                            }
                            else
                            {
                                siteData.CPUId = GlobalConsts.eCPUId.eNone;
                            }

                            if (m_snmpResultsDict.ContainsKey(e.RemoteIPEndPoint.Address.ToString()))
                                m_snmpResultsDict.Remove(e.RemoteIPEndPoint.Address.ToString());

                            // The record is stored again under the same IP, so later stages read
                            // the updated CPU id and service mode.
                            m_snmpResultsDict.Add(e.RemoteIPEndPoint.Address.ToString(), siteData);
                        }

                        variables.Add(SYS_DESC_SET_ATTR + "|0" + DESCRIPTION_VALUE);
                        m_BL_CLAdapter.SetDataAsynch(new SSNMPCommunication()
                        {
                            Variables = variables,
                            CommunityString = e.CommunityString,
                            BLType = GlobalConsts.eBusinessLogicTypes.eSWULogic,
                            QueryStage = GlobalConsts.eQueryStages.eSWULocalSetDescr,
                            RemoteHost = e.RemoteIPEndPoint,
                            SessionID = e.SessionID,
                            SnmpMode = e.SnmpMode
                        });            
                        break;

                    case GlobalConsts.eQueryStages.eSWULocalSetDescr:

                        // A GenErr on the description set is the path that continues the chain to
                        // the remote site or sector query.
                        // 012's manager hands a genErr reply over as a failure, so an accepted write
                        // arrives here as no-error: both continue the chain.
                        if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.GenErr || e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.NO_SNMP_ERROR)
                        {
                            // When the reply names no community type, it is derived from the
                            // session id: 0 gives eSNMP_COMMUNITY_NAME_SET and any positive id
                            // gives eSNMP_COMMUNITY_NAME_SET2. A negative id, such as the default
                            // -1, leaves eNone.
                            GlobalConsts.eCommunityType communityType = e.Community;
                            if (communityType == GlobalConsts.eCommunityType.eNone)
                            {
                                if (int.Parse(e.SessionID) == 0)
                                    communityType = GlobalConsts.eCommunityType.eSNMP_COMMUNITY_NAME_SET;
                                if (int.Parse(e.SessionID) > 0)
                                    communityType = GlobalConsts.eCommunityType.eSNMP_COMMUNITY_NAME_SET2;
                            }

                            // If no record is stored for this IP, a fresh SiteDataSwu is used
                            // without InitDefaultValues, so its project type decides the branch
                            // below.
                            SiteDataSwu tempSiteData = m_snmpResultsDict.ContainsKey(ipAddress) ? 
                                                         m_snmpResultsDict[ipAddress] : new SiteDataSwu();
                            siteData = tempSiteData;

                            switch (siteData.ProjectType)
                            {
                                case GlobalConsts.eProjectType.ePTP450:
                                    // ePTP450 ends the chain here. With an empty result list
                                    // nothing is raised and the record stays in the dictionary.
                                    if (e.Results.Count <= 0)
                                        break;

                                    // Only a GenErr overwrites the stored write community with the
                                    // one just used. A NO_SNMP_ERROR keeps the value saved at the
                                    // eSWULocal stage.
                                    if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.GenErr)
                                        siteData.WriteCommunity = e.CommunityString;
                                    if (SiteDataResponseArrived != null)
                                        SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, e.CommunityString);
                                    break;
                                case GlobalConsts.eProjectType.ePTP800G20:
                                case GlobalConsts.eProjectType.ePMP450m:
                                    variables.Add(SECTOR_ID + INDEX);
                                    SSNMPCommunication ssnmpCommunication = new SSNMPCommunication()
                                    {
                                        Variables = variables,
                                        BLType = GlobalConsts.eBusinessLogicTypes.eSWULogic,
                                        QueryStage = GlobalConsts.eQueryStages.eNMI,
                                        RemoteHost = e.RemoteIPEndPoint,
                                        SessionID = e.SessionID,
                                        SnmpMode = e.SnmpMode
                                    };
                                    // With eNone the raw community string is reused. Otherwise
                                    // only the community type is set, and the adapter picks the
                                    // string.
                                    if (communityType == GlobalConsts.eCommunityType.eNone)
                                        ssnmpCommunication.CommunityString = e.CommunityString;
                                    else
                                        ssnmpCommunication.CommunityType = communityType;
                                    m_BL_CLAdapter.GetDataAsynch(ssnmpCommunication);
                                    break;
                                default:
                                    // Other project types ask for the opposite site's address.
                                    // Unless the mode is BOTH, the community gets the suffix
                                    // -remote; for example, a community x becomes x-remote.
                                    variables.Add(SYS_OPOSITE_SITE_ATTR + INDEX);
                                    m_BL_CLAdapter.GetDataAsynch(new SSNMPCommunication()
                                    {
                                        Variables = variables,
                                        CommunityString = e.SnmpMode == GlobalConsts.SnmpMode.BOTH
                                            ? e.CommunityString
                                            : e.CommunityString + "-remote",
                                        CommunityType = GlobalConsts.eCommunityType.eOtherCommunity,
                                        BLType = GlobalConsts.eBusinessLogicTypes.eSWULogic,
                                        QueryStage = GlobalConsts.eQueryStages.eNMI,
                                        RemoteHost = e.RemoteIPEndPoint,
                                        SessionID = e.SessionID,
                                        SnmpMode = e.SnmpMode
                                    });
                                    break;
                            }
                        }

                        // if query stage returned with GlobalConsts.ErrorStatusSNMP.Response
                        // the siteData will be populated from m_snmpResultsDict and erased from the dic

                        // A refused write (wrong write community) is reported as the timeout is: with no
                        // write community.
                        else if (e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.Response && m_snmpResultsDict.ContainsKey(ipAddress))
                        {
                            // The stored record is removed before it is reported, so a later stage
                            // for the same IP starts from a fresh lookup.
                            siteData = m_snmpResultsDict[ipAddress];
                            m_snmpResultsDict.Remove(ipAddress);
                            if (SiteDataResponseArrived != null)
                                SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, string.Empty);
                        }
                        if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.Response)
                        {
                            if (m_snmpResultsDict.ContainsKey(ipAddress))
                            {
                                siteData = m_snmpResultsDict[ipAddress];
                                m_snmpResultsDict.Remove(ipAddress);
                            }

                            if (e.Results.Count > 0)
                                if (SiteDataResponseArrived != null)
                                    SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, string.Empty);
                        }
                        break;
                    // Final stage for both sector and opposite-site queries. Only the first result
                    // is inspected, and its name decides whether it fills SectorId or RemoteIP.
                    case GlobalConsts.eQueryStages.eNMI:

                        // If no record is stored, siteData is the default built at the top of the
                        // handler, whose IPAddress this path leaves unset.
                        if (m_snmpResultsDict.ContainsKey(ipAddress))
                        {
                            siteData = m_snmpResultsDict[ipAddress];
                            m_snmpResultsDict.Remove(ipAddress);
                        }

                        if (e.Results.Count > 0)
                        {
                            if (e.Results[0].Name.Equals(SECTOR_ID))
                            {
                                siteData.SectorId = e.Results[0].Value;
                            }
                            if (e.Results[0].Name.Equals(SYS_OPOSITE_SITE_ATTR))
                            {
                                siteData.RemoteIP = e.Results[0].Value;
                            }
                            // A reply here shows that the community worked, so it is recorded as
                            // the write community before reporting.
                            siteData.WriteCommunity = e.CommunityString;
                            if (SiteDataResponseArrived != null)
                                SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, e.CommunityString);
                        }
                        break;
                    // Forwards the reply's error status to the reset listener. A Response status
                    // does not reach this case, because of the early return above.
                    case GlobalConsts.eQueryStages.eResetCard:
                        if (ResetCardResponseArrived != null)
                        {
                            ResetCardResponseArrived(e.RemoteIPEndPoint, e.ErrorStatus);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // The progress label is logged next to the exception message. Any failure in a
                // stage ends that device's chain without an event.
                ErrorLogger.addToLog(ex.Message + strMethodName + Environment.NewLine ,ex.StackTrace);
            }
        }
        /// <summary>
        /// Handles a timeout for any stage. It starts from the stored record when one exists for
        /// the IP, otherwise from a default record that carries only the IP.
        /// </summary>
        void m_BL_CLAdapter_NoSNMPResponseArrived(object sender, WmuxCommonCS.NoResponseEventArgs e)
        {
            SiteDataSwu siteData = new SiteDataSwu();
            string ipAddress = e.RemoteIPEndPoint.Address.ToString();
            siteData.InitDefaultValues();
            if (m_snmpResultsDict.ContainsKey(ipAddress))
            {
                siteData = m_snmpResultsDict[ipAddress];
            }
            else
                siteData.IPAddress = ipAddress;

            switch (e.QueryStage)
            {
                case GlobalConsts.eQueryStages.eSWULocal:
                    // Retries once over V2 when the first attempt used BOTH and the preferred
                    // version is V1. The retry passes V2, so its own timeout fails this test and
                    // is reported, not retried again.
                    if (e.SnmpMode == GlobalConsts.SnmpMode.BOTH && SwuSnmpVersion == GlobalConsts.SnmpMode.V1)
                    {
                        // The project type comes from the adapter, not from the original call. The
                        // record stored for this IP is not removed on this path.
                        GetSiteDataAsynch(ipAddress, e.CommunityString, m_BL_CLAdapter.ProjectType, GlobalConsts.SnmpMode.V2);
                        return;
                    }

                    if (SiteDataResponseArrived != null)
                        SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, e.CommunityString);
                    break;
                case GlobalConsts.eQueryStages.eNMI:
                    // Reports and removes the stored record. With no stored record, a timed-out
                    // final stage raises nothing.
                    if (m_snmpResultsDict.ContainsKey(e.RemoteIPEndPoint.Address.ToString()))
                    {
                        siteData = m_snmpResultsDict[e.RemoteIPEndPoint.Address.ToString()];
                        m_snmpResultsDict.Remove(e.RemoteIPEndPoint.Address.ToString());
                        if (SiteDataResponseArrived != null)
                            SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, e.CommunityString);
                    }
                    break;
                case GlobalConsts.eQueryStages.eSWULocalCPUId:
                    // InitDefaultValues is called on whichever record was picked, which may be the
                    // one stored in the dictionary. That record is reported but stays stored.
                    siteData.InitDefaultValues();
                    if (SiteDataResponseArrived != null)
                        SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, e.CommunityString);
                    break;
                case GlobalConsts.eQueryStages.eSWULocalSetDescr:
                    // A timed-out description write is reported with an empty community string,
                    // the same as a refused write.
                    if (m_snmpResultsDict.ContainsKey(e.RemoteIPEndPoint.Address.ToString()))
                    {
                        siteData = m_snmpResultsDict[e.RemoteIPEndPoint.Address.ToString()];
                        m_snmpResultsDict.Remove(e.RemoteIPEndPoint.Address.ToString());
                        if (SiteDataResponseArrived != null)
                            SiteDataResponseArrived(siteData, e.RemoteIPEndPoint, string.Empty);
                    }
                    break;
                case GlobalConsts.eQueryStages.eResetCard:
                    if (ResetCardResponseArrived != null)
                    {
                        // Any timeout on a reset is reported as UnknownErr, because no status came
                        // back.
                        ResetCardResponseArrived(e.RemoteIPEndPoint, GlobalConsts.ErrorStatusSNMP.UnknownErr);
                    }
                    break;
            }
        }
        #endregion

        #region IDisposable Members

        /// <summary>
        /// Unsubscribes before disposing the adapter so that no handler runs against a disposed
        /// adapter. Setting the field to null makes a second Dispose, and any later request method,
        /// return without action.
        /// </summary>
        public void Dispose()
        {
            if (m_BL_CLAdapter != null)
            {
                m_BL_CLAdapter.AsynchResponseSWU -= m_BL_CLAdapter_SNMPResponseArrived;
                m_BL_CLAdapter.NoResponseSWU -= m_BL_CLAdapter_NoSNMPResponseArrived;
                m_BL_CLAdapter.Dispose();
                m_BL_CLAdapter = null;
            }
        }

        #endregion

    }
    #endregion
}
