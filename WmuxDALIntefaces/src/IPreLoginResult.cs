/*
 * Carries pre-login inputs and results: an error icon, login and proxy flags, target and proxy
 * addresses with their ports, and quick launch mode. It also holds a list of IPs, the user type,
 * read-only and read-write communities, SNMP credentials and a proxy support flag.
 */
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    #region Help classes

    // help classes for communications
    public interface IPreLoginResult
    {
        GlobalConsts.eNotifyIcon ErrorType { get; }

        bool WithLogin { get; }

        bool WithProxy { get; }

        string IpAddresss { get; }

        string ProxyIpAddress { get; }

        bool QuickLaunchMode { get; }

        IList<string> IpList { get; }

        GlobalConsts.eUserType UserType { get; }


        string ReadOnlyCommunity { get; }

        string ReadWriteCommunity { get; }

        string SnmpUserName { get; }

        string SnmpPassword { get; }

        bool IsProxySopported { get; }

        int EndPointPort { get; }

        int ProxyPort { get; }
    }

    #endregion Help classes
}
