/*
 * Event argument types passed with SNMP traffic and link events. MessageBaseEventArgs carries the
 * request context (id, session, community, endpoint, query stage, business-logic type and v3
 * credentials) together with the result variables and the error status. NoResponseEventArgs and
 * ResponseTableEventArgs build on it, and the latter copies another instance's values and adds a
 * typed payload. The link-state, major-failure and trap argument types are separate, simple
 * holders.
 */
using System;
using System.Net;
using System.Security.Permissions;

using Caliburn.Micro;
using WmuxCommonCS;

namespace WmuxCommonCS
{
    /// <summary>
    /// Device can still be set after construction, while LinkState is fixed by the constructor.
    /// </summary>
    public class LinkStateEventArgs : EventArgs
    {
        //---------------------  CONSTRUCTORS  ----------------------
        public LinkStateEventArgs(object device, bool linkState)
        {
            Device = device;
            LinkState = linkState;
        }

        public object Device { get; set; }
        public bool LinkState { get; private set; }
    }


    public class MessageBaseEventArgs : EventArgs
    {
        ///constructors...
        public MessageBaseEventArgs()
        {
            // Only this constructor sets SnmpMode to One. The eleven-argument constructor leaves
            // SnmpMode, AuthMode and PrivacyMode at their enum defaults, and all three have public
            // setters.
            SnmpMode = GlobalConsts.SnmpMode.One;
        }

        public MessageBaseEventArgs(GlobalConsts.ErrorStatusSNMP p_res
            , SNMPVariables p_results
            , GlobalConsts.eCommunityType pCommunity
            , GlobalConsts.eBusinessLogicTypes p_blType
            , GlobalConsts.eQueryStages p_queryStage
            , IPEndPoint p_remoteIPEndPoint
            , string p_communityString
            , int p_Id
            , string p_sessionID
            , string p_snmpUserName
            , string p_snmpPassword)
        {
            Id = p_Id;
            CommunityString = p_communityString;
            Results = p_results;
            RemoteIPEndPoint = p_remoteIPEndPoint;
            QueryStage = p_queryStage;
            BLType = p_blType;
            Community = pCommunity;
            ErrorStatus = p_res;
            SessionID = p_sessionID;
            SnmpUserName = p_snmpUserName;
            SnmpPassword = p_snmpPassword;
        }

        public int Id { get; private set; }
        public string SessionID { get; private set; }
        public string CommunityString { get; private set; }
        //added for v3 support
        public string SnmpUserName { get; private set; }
        public string SnmpPassword { get; private set; }
        public SNMPVariables Results { get; private set; }
        public IPEndPoint RemoteIPEndPoint { get; private set; }
        /// <summary>
        /// QueryStage, Community, ErrorStatus and the three v3 mode properties are the only ones
        /// with public setters; all the others are fixed at construction.
        /// </summary>
        public GlobalConsts.eQueryStages QueryStage { get; set; }
        public GlobalConsts.eBusinessLogicTypes BLType { get; private set; }
        public GlobalConsts.eCommunityType Community { get; set; }
        public GlobalConsts.ErrorStatusSNMP ErrorStatus { get; set; }
        //added for v3 support
        public GlobalConsts.SnmpMode SnmpMode { get; set; }
        public GlobalConsts.AuthenticationMode AuthMode { get; set; }
        public GlobalConsts.SnmpV3PrivacyMode PrivacyMode { get; set; } 
    }

    /// <summary>
    /// Adds no members; it only gives a missing response its own event type while reusing the full
    /// base constructor.
    /// </summary>
    public class NoResponseEventArgs : MessageBaseEventArgs
    {
        public NoResponseEventArgs(GlobalConsts.ErrorStatusSNMP p_res
            , SNMPVariables p_results
            , GlobalConsts.eCommunityType pCommunity
            , GlobalConsts.eBusinessLogicTypes p_blType
            , GlobalConsts.eQueryStages p_queryStage
            , IPEndPoint p_remoteIPEndPoint
            , string p_communityString, int p_Id
            , string p_sessionID
            , string p_snmpUserName
            , string p_snmpPassword)
            : base(p_res, p_results, pCommunity, p_blType, p_queryStage, p_remoteIPEndPoint, p_communityString, p_Id, p_sessionID, p_snmpUserName, p_snmpPassword) { }
    }

    public class MajorFailureEventArgs : EventArgs
    {
        public GlobalConsts.eCommunityType Community { get; private set; }
        public IPEndPoint RemoteIPEndPoint { get; private set; }

        public MajorFailureEventArgs(GlobalConsts.eCommunityType communityType, IPEndPoint p_remoteIPEndPoint)
        {
            Community = communityType;
            RemoteIPEndPoint = p_remoteIPEndPoint;
        }
    }

    public class ResponseTrapEventArgs : EventArgs
    {
        /// <summary>
        /// All trap fields are plain settable strings, filled in after the parameterless
        /// constructor runs.
        /// </summary>
        public string OrignAddress { get; set; }
        public string OrignAddressV6 { get; set; }
        public string CommunityString { get; set; }
        public string Message { get; set; }
        public string Severity { get; set; }
        public string PortIndex { get; set; }
        public string Location { get; set; }

        public ResponseTrapEventArgs() { }
    }

    public class ResponseTableEventArgs<T> : MessageBaseEventArgs
    {
        /// <summary>
        /// Copies the eleven constructor values from e as they stand at this moment. SnmpMode,
        /// AuthMode and PrivacyMode are not copied and start at their defaults.
        /// </summary>
        public ResponseTableEventArgs(T messageData, MessageBaseEventArgs e)
            : base(e.ErrorStatus, e.Results, e.Community, e.BLType, e.QueryStage, e.RemoteIPEndPoint, e.CommunityString, e.Id, e.SessionID, e.SnmpUserName, e.SnmpPassword)
        {
            MessageData = messageData;
        }
        public T MessageData { get; set; }

    }
}
