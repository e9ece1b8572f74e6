using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace WmuxCommonCS
{
    #region Interfaces
    /// <summary>Interface for Querying data from the SNMP agent.</summary>
    public interface IDataQuery
    {
        /// <summary>Gets the query as a network packet to be transported.</summary>
        SSNMPCommunication QueryToPacket();
        /// <summary>Gets all the queries as network packets to be transported.</summary>
        /// <returns>List of packet objects to send to the agent.</returns>
        List<SSNMPCommunication> GetCommunicationStructs();
        /// <summary>Builds the queries data packet to send.</summary>
        /// <param name="bUseSessionID">Will the packet use the Session Id.</param>
        /// <returns>List of different packets to send.</returns>
        List<SSNMPCommunication> BuildPackets(bool bUseSessionID);
    }

    /// <summary>Interface for sending Business Logic data through SNMP.</summary>
    public interface ILogicSender
    {
        /// <summary>Sends the data through the network protocol.</summary>
        void Send();
    }
    #endregion

    /// <summary>Struct for holding a process of building a packet of SNMP Querying.</summary>
    public class SSNMPCommunication
    {
        #region Fields
        /// <summary>Packet Index in Querying Bulks.</summary>
        public int PacketIndex;
        /// <summary>Packet Total in Querying Bulks.</summary>
        public int PacketTotal;
        /// <summary>The hex representation of the packet.</summary>
        public byte[] HexBytes;
        /// <summary>Will the packet is sent asynchronous style.</summary>
        public bool IsAsinc;
        /// <summary>The Session Id.</summary>
        public string SessionID;
        /// <summary>The communication community string.</summary>
        public string CommunityString;

        #region SNMP V3 fields
        /// <summary>
        /// Both stay null unless set. AuthMode and PrivacyMode below default to Md5 and Des even
        /// for non-v3 packets.
        /// </summary>
        public string SnmpUserName = null;
        public string SnmpPassword = null;
        #endregion
        
        /// <summary>The communication Remote endpoint.</summary>
        public IPEndPoint RemoteHost;
        /// <summary>List of SNMP variables to get.</summary>
        public List<string> Variables;

        /// <summary>Communication Query Stage.</summary>
        public GlobalConsts.eQueryStages QueryStage;
        /// <summary>The BL type of the query.</summary>
        public GlobalConsts.eBusinessLogicTypes BLType;
        /// <summary>The Community type of the query.</summary>
        public GlobalConsts.eCommunityType CommunityType;

        /// <summary>The SNMP Version to use.</summary>
        public GlobalConsts.SnmpMode SnmpMode = GlobalConsts.SnmpMode.Undefined;

        /// <summary>Authentication method to be used in SNMP v3.</summary>
        public GlobalConsts.AuthenticationMode AuthMode = GlobalConsts.AuthenticationMode.Md5;

        /// <summary>SNMP Privacy (encryption) mode for SNMP V3.</summary>
        public GlobalConsts.SnmpV3PrivacyMode PrivacyMode = GlobalConsts.SnmpV3PrivacyMode.Des;
        #endregion
        #region Functions

        /// <summary>Checks if the struct is valid to be sent.</summary>
        /// <returns>Validity of the struct.</returns>
        public bool IsValid()
        {
            // An unassigned enum field holds value 0. IsValid replaces it with eUnknown, so this
            // check mutates the object as well as validating it.
            if(BLType == default(GlobalConsts.eBusinessLogicTypes))
            {
                BLType = GlobalConsts.eBusinessLogicTypes.eUnknown;
            }

            // Same as above: a zero CommunityType becomes evpNone.
            if(CommunityType == default(GlobalConsts.eCommunityType))
            {
                CommunityType = GlobalConsts.eCommunityType.evpNone;
            }

            // A packet is sendable only if it has at least one variable. The one exception is the
            // proxy registration stage, which may carry none.
            if (Variables != null && Variables.Count > 0)
            {
                if (string.IsNullOrEmpty(SessionID))
                {
                    // Null or empty becomes "-1", the same no-session marker CUnitData.SessionId
                    // uses. This fill only happens on the path with variables.
                    SessionID = "-1";
                }
                
                return true;
            }
            else
            { return QueryStage == GlobalConsts.eQueryStages.eProxyRegistration; }
            
        }
        #endregion
        
    }

    /// <summary>
    /// This is a struct, so assigning it copies the fields. The ListOfRequests dictionary is still
    /// shared between copies, because only the reference is copied.
    /// </summary>
    public struct SSNMPMultiCommunication
    {
        /// <summary>
        /// Null until assigned; the struct never creates the dictionary itself.
        /// </summary>
        private  Dictionary<int, List<string>> _listOfRequests;
        /// <summary>The Community type of the query.</summary>
        private GlobalConsts.eCommunityType _communityType;
        /// <summary>Communication Query Stage.</summary>
        private GlobalConsts.eQueryStages _queryStage;
        /// <summary>The BL type of the query.</summary>
        private GlobalConsts.eBusinessLogicTypes _BLType;
        /// <summary>The communication Remote endpoint.</summary>
        private IPEndPoint _RemoteHost;
        /// <summary>The communication community string.</summary>
        private string _communityString;
        /// <summary>The Session Id.</summary>
        private string _sessionId;
        public Dictionary<int, List<string>> ListOfRequests
        {
            get
            {
                return _listOfRequests;
            }
            set
            {
                _listOfRequests = value;
            }
        }
        
        public GlobalConsts.eCommunityType CommunityType
        {
            get
            {
               return  _communityType;
            }
            set
            {
                 _communityType = value;
            }
        }
        
        public GlobalConsts.eQueryStages QueryStage
        {
            get
            {
                return _queryStage;
            }
            set
            {
                 _queryStage=value;
            }
        }
        
        public GlobalConsts.eBusinessLogicTypes BLType
        {
            get
            {
                return _BLType;
            }
            set
            {
                 _BLType=value;
            }
        }

        public string SessionId
        {
            get
            {
                return _sessionId;
            }
            set
            {
                 _sessionId=value;
            }
        }
        
        public string CommunityString
        {
            get
            {
                return _communityString;
            }
            set
            {
                 _communityString=value;
            }
        }
        
        public IPEndPoint RemoteHost
        {
            get
            {
                return _RemoteHost;
            }
            set
            {
                _RemoteHost =value;
            }
        }
    }

    #region SNMP Variable

    /// <summary>Struct holding a SNMP variables attributes.</summary>
    public struct SNMPVariable
    {
        /// <summary>OID.</summary>
        public string OID;
        /// <summary>OID ID.</summary>
        public string ID;
        /// <summary>OID Value.</summary>
        public string Value;
        /// <summary>OID Vlue Type.</summary>
        public GlobalConsts.VariableTypeConstants Type;
        /// <summary>OID Name.</summary>
        public string Name;
        /// <summary>OID Value as bytes.</summary>
        public byte[] ValueBytes;

        /// <summary>Constructor.</summary>
        /// <param name="name">OID Name.</param>
        /// <param name="oid">OID.</param>
        /// <param name="id">OID ID.</param>
        /// <param name="val">OID Value.</param>
        /// <param name="valueBytes">OID Value as bytes.</param>
        /// <param name="type">OID Value Type.</param>
        public SNMPVariable(string name, string oid, string id, string val, byte[] valueBytes, GlobalConsts.VariableTypeConstants type)
        {
            // Null strings become empty so readers can skip null checks. ValueBytes is stored as
            // given and may stay null.
            Name = name ?? string.Empty;
            OID = oid ?? string.Empty;
            ID = id ?? string.Empty;
            Value = val ?? string.Empty;
            ValueBytes = valueBytes;
            Type = type;
        }
    }
  
    #endregion


    /// <summary>
    /// A default instance has null strings, false flags, zero ports, and zero-valued enums.
    /// </summary>
    public struct LoginParams
    {
        public string IpAddress { get; set; }
       
        public string ReadOnlyCommunity { get; set; }
       
        public string ReadWriteCommunity { get; set; }

		public string SnmpUserName { get; set; }

		public string SnmpPassword { get; set; }

        public GlobalConsts.eUserType UserType { get;set; }
       
        public GlobalConsts.SnmpMode LoginSnmpVersion { get; set; }

        public string Password { get; set; }
	   
        public bool WithProxy { get; set; }

        public string ProxyIpAddress { get; set; }

        public bool WithLogin { get; set; }

        public string TrapUser { get; set; }

        public string TrapPassword { get; set; }

        public int ProxyPort { get; set; }

        public int OduEndPointPort { get; set; }

        public GlobalConsts.AuthenticationMode AuthenticationMode { get; set; }

        public GlobalConsts.SnmpV3PrivacyMode PrivacyMode { get; set; }
    }
}
