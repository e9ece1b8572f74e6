using WmuxCommonCS;

namespace BraneRex.Helpers
{
    /// <summary>
    /// The SNMP credentials that the user enters for the units of a launch from the web (the
    /// DeviceCredentialsViewModel dialog); ShellViewModel writes them into each unit's access data.
    /// </summary>
    public class DeviceCredentialParams
    {
        public DeviceCredentialParams()
        {
            LoginSnmpVersion = GlobalConsts.SnmpMode.V1;
            AuthenticationMode = GlobalConsts.AuthenticationMode.MD5;
            PrivacyMode = GlobalConsts.SnmpV3PrivacyMode.DES;
        }

        public string ReadWriteCommunity { get; set; }
        public GlobalConsts.SnmpMode LoginSnmpVersion { get; set; }
        public GlobalConsts.AuthenticationMode AuthenticationMode { get; set; }
        public string SnmpUserName { get; set; }
        public string SnmpPassword { get; set; }
        public GlobalConsts.SnmpV3PrivacyMode PrivacyMode { get; set; }
    }
}
