/*
 * Holds one unit's data as public fields that callers set directly: the unit and proxy endpoints,
 * three SNMP community strings each with its own changed flag, a link type and a record id. Only
 * the session id has logic, which supplies a fallback value when it is unset.
 */
using WmuxCommonCS;
using System.Net;

namespace WmuxCommonCS
{
    /// <summary>The class represent the Unit properties.</summary>
    public class CUnitData
    {
        #region Variable Declarations
        public IPEndPoint ODUIPENDPoint;
        public IPEndPoint ProxyIPENDPoint;

        public string ReadWriteCommunity;
        public string ReadCommunity;
        public string TrapCommunity;

        public bool ReadWriteCommunityChanged;
        public bool ReadCommunityChanged;
        public bool TrapCommunityChanged;

        public GlobalConsts.eProjectType LinkType;

        public uint RecordId;
        #endregion Variable Declarations
        
        #region Constructor
        /// <summary>Constructor</summary>
        public CUnitData()
        {
        }
        #endregion Constructor

        #region DynamicProperties
        private string sessionId;
        
        /// <summary>Gets and sets the Unit WmUxnms session Id.</summary>
        public string SessionId
        {
            get
            {
                if (!string.IsNullOrEmpty(sessionId))
                {
                    return sessionId;
                }
                else
                {
                    // Null or empty session ids read back as "-1", so the getter never returns
                    // null; assigning null or "" restores that default.
                    return "-1";
                }
            }
            set
            {
                sessionId = value;
            }
        }
        #endregion DynamicProperties
    }
}
