using System.Net;

namespace WmuxCommonCS
{
    /// <summary>
    /// The start parameters of the manager, read from its command line (GlobalMethods.GetNMSParams)
    /// or sent by another instance; ICommunicationAdapter.ChangeTarget takes them to switch unit.
    /// Null end points mean none was given.
    /// </summary>
    public class NMSParams
    {
        public IPEndPoint ODUIPENDPoint { get; set; }
        public IPEndPoint ProxyIPENDPoint { get; set; }
        public string ReadCommunity { get; set; }
        public string ReadWriteCommunity { get; set; }
        public string SnmpUserName { get; set; }
        public string SnmpPassword { get; set; }
        public GlobalConsts.SnmpMode SnmpVersion { get; set; }
        public GlobalConsts.AuthenticationMode authenticationMode { get; set; } = GlobalConsts.AuthenticationMode.NONE;
        public GlobalConsts.SnmpV3PrivacyMode privacyMode { get; set; } = GlobalConsts.SnmpV3PrivacyMode.NONE;
        public bool QuickLaunchMode { get; set; }
    }
}
