/*
 * Defines the RADIUS model shared by device RADIUS settings and RADIUS authentication:
 * credentials, a NAS identifier convention and two server lists, Servers and AccountingServers.
 * Each server entry pairs its editable values (address, ports, secret, retries, timeout) with
 * read-only Mib names and a settable set of duplicate Mib names for the same values.
 */
using System.Collections.Generic;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IRadiusBase : IModel, IClonable<IRadiusBase>
    {
        string UserName { get; set; }
        string Password { get; set; }
        List<IRadiusServer> Servers { get; }
        BLConsts.NasIdentifierConvention NasIdentifier { get; set; }
        List<IRadiusServer> AccountingServers { get; }
    }   

    public interface IRadiusServer : IModel, IClonable<IRadiusServer>
    {
        int Index { get; set; }
        /// <summary>
        /// IsAuthentication has no setter, so which kind an entry is stays fixed by the
        /// implementation.
        /// </summary>
        bool IsAuthentication { get; }

        string Ip { get; set; }

        int Port { get; set; }

        int AccountingPort { get; set; }

        string Secret { get; set; }

        int Retries { get; set; }

        int Timeout { get; set; }

        bool IsPortConfigEnabled { get; }

        string SecretMib { get; }
        string ConnectivityMib { get; }
        string IpAddrerssMib { get; }
        string PortMib { get; }
        string AccountingPortMib { get; }
        string NumberOfRetriesMib { get; }
        string ServerTimeoutMib { get; }

        RadiusServerConnectivityStatus RadiusServerConnectivity { get; set; }

        string ConnectivityMibDuplicate { get; set; }
        string SecretMibDuplicate { get; set; }
        string ServerTimeoutMibDuplicate { get; set; }
        string NumberOfRetriesMibDuplicate { get; set; }
        string PortMibDuplicate { get; set; }
        string IpAddrerssMibDuplicate { get; set; }

        RadiusServerType ServerType { get; }
        string ServerTypeToDisplay { get; }

        void NotifyOnChange();
    }   
}
