namespace WmuxBusinessLogic
{
    using System.Collections.Generic;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    /// <summary>
    /// This class is used for entire logic behind login (regular/proxy)
    /// ;It holds the connection mode
    /// </summary>
    public class PreLoginResult : IPreLoginResult
    {
        /// <summary>
        /// Gets an error message type
        /// </summary>
        public WmuxCommonCS.GlobalConsts.eNotifyIcon ErrorType { get; internal set; }

        /// <summary>
        /// Gets an indication of connect with login mode.
        /// </summary>
        public bool WithLogin { get; internal set; }

        /// <summary>
        /// Gets an indication of connect to device through proxy.
        /// </summary>
        public bool WithProxy { get; internal set; }

        /// <summary>
        /// Gets the relevant ip address.
        /// </summary>
        public string IpAddresss { get; internal set; }

        /// <summary>
        /// Gets the relevant proxy ip address.
        /// </summary>
        public string ProxyIpAddress { get; internal set; }

        /// <summary>
        /// Gets an indication that connection it via Quick Launch
        /// </summary>
        public bool QuickLaunchMode { get; internal set; }

        /// <summary>
        /// Gets the list of all the devices discovered in the network.
        /// </summary>
        public IList<string> IpList { get; internal set; }

        /// <summary>
        /// Gets a user type relevant to production and engeener operation
        /// </summary>
        public WmuxCommonCS.GlobalConsts.eUserType UserType { get; internal set; }

        /// <summary>
        /// Gets the read only community 
        /// </summary>
        public string ReadOnlyCommunity { get; internal set; }

        /// <summary>
        /// Gets the read write community 
        /// </summary>
        public string ReadWriteCommunity { get; internal set; }

        /// <summary>
        /// Gets the snmp user name string
        /// </summary>
        public string SnmpUserName { get; internal set; }

        /// <summary>
        /// Gets the snmp password string
        /// </summary>
        public string SnmpPassword { get; internal set; }

        /// <summary>
        /// Gets an indication whether the endpoint ODU supports proxy
        /// </summary>
        public bool IsProxySopported { get; internal set; }

        /// <summary>
        /// Gets the UDP port used to contact the endpoint
        /// </summary>
        public int EndPointPort { get; internal set; }

        /// <summary>
        /// Gets the UDP port used to contact the proxy
        /// </summary>
        public int ProxyPort { get; internal set; }
    }
}
