/*
 * Event data for an SNMP response that adds packet position, an asynchronous flag and a failure
 * severity to the base message data. The three constructors chain: the first supplies eNone as the
 * severity, the second supplies "-1" as the session id, and the third passes the shared fields to
 * the base class and sets the four properties.
 */
using System.Net;

namespace WmuxCommonCS
{
    public class ResponseEventArgs : MessageBaseEventArgs
    {
        public int PacketIndex { get; private set; }
        public int PacketsTotal { get; private set; }

        /// <summary>
        /// Unlike the other properties, IsAsynch can be changed after construction.
        /// </summary>
        public bool IsAsynch { get; set; }        
        public GlobalConsts.eFails Severity { get; private set; }

        /// <summary>
        /// The first two overloads take the same number of parameters and differ only in the
        /// twelfth, a session id string versus an eFails severity, which decides which one a call
        /// binds to.
        /// </summary>
        public ResponseEventArgs(GlobalConsts.ErrorStatusSNMP p_res, SNMPVariables p_results, GlobalConsts.eCommunityType p_community, GlobalConsts.eBusinessLogicTypes p_blType, GlobalConsts.eQueryStages p_queryStage, bool p_isAsynch, int p_packetIndex, int p_packetsTotal, IPEndPoint p_remoteIPEndPoint, string p_communityString, int p_Id, string p_sessionID, string p_snmpUserName, string p_snmpPassword)
            : this(p_res, p_results, p_community, p_blType, p_queryStage, p_isAsynch, p_packetIndex, p_packetsTotal, p_remoteIPEndPoint, p_communityString, p_Id, GlobalConsts.eFails.eNone, p_sessionID, p_snmpUserName, p_snmpPassword)
        {
        }

        public ResponseEventArgs(GlobalConsts.ErrorStatusSNMP p_res, SNMPVariables p_results, GlobalConsts.eCommunityType p_community, GlobalConsts.eBusinessLogicTypes p_blType, GlobalConsts.eQueryStages p_queryStage, bool p_isAsynch, int p_packetIndex, int p_packetsTotal, IPEndPoint p_remoteIPEndPoint, string p_communityString, int p_Id, GlobalConsts.eFails p_severity, string p_snmpUserName, string p_snmpPassword)
            : this(p_res, p_results, p_community, p_blType, p_queryStage, p_isAsynch, p_packetIndex, p_packetsTotal, p_remoteIPEndPoint, p_communityString, p_Id, p_severity, "-1", p_snmpUserName, p_snmpPassword)
        {
        }

        public ResponseEventArgs(GlobalConsts.ErrorStatusSNMP p_res, SNMPVariables p_results, GlobalConsts.eCommunityType pCommunity, GlobalConsts.eBusinessLogicTypes p_blType, GlobalConsts.eQueryStages p_queryStage, bool p_isAsynch, int p_packetIndex, int p_packetsTotal, IPEndPoint p_remoteIPEndPoint, string p_communityString, int p_Id, GlobalConsts.eFails p_severity, string p_sessionID, string p_snmpUserName, string p_snmpPassword)
            : base(p_res, p_results, pCommunity, p_blType, p_queryStage, p_remoteIPEndPoint, p_communityString, p_Id, p_sessionID, p_snmpUserName, p_snmpPassword)
        {
            PacketIndex = p_packetIndex;
            PacketsTotal = p_packetsTotal;
            IsAsynch = p_isAsynch;
            Severity = p_severity;
        }

        /// <summary>
        /// Builds a placeholder response with warning severity, null results and endpoint, zero
        /// packets, the asynchronous flag set, session id "-1" and empty credentials.
        /// </summary>
        public static ResponseEventArgs CreateErrorInstance()
        {
            return new ResponseEventArgs(GlobalConsts.ErrorStatusSNMP.None, null, GlobalConsts.eCommunityType.evpLocalCommunity, GlobalConsts.eBusinessLogicTypes.eUnknown, GlobalConsts.eQueryStages.eQueryStagesNone, true, 0, 0, null, "", 0, GlobalConsts.eFails.eWarningFail, "-1", string.Empty, string.Empty);
        }
    }
}
