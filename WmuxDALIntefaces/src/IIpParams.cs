/*
 * Declares a cloneable model of a device's IP settings: IPv4 address, manager IP, gateway and
 * subnet mask, and IPv6 address, gateway and subnet prefix length. An IPStack value sits alongside
 * them.
 */
using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
	public interface IIpParams : IModel, INotifyPropertyChanged, IHaveId<int>, IClonable<IIpParams>
	{
		#region Properties

        string IPAddress { get; set; }
        string ManagerIP { get; set; }
        string DefaultGateway { get; set; }
        string SubnetMask { get; set; }
	    string TrapDestination { get; }
	    /// <summary>
	    /// Trap destinations appear twice: as a single read-only string and as a list of TrapHosts.
	    /// </summary>
	    List<TrapHosts> TrapHosts { get; }
	    GlobalConsts.IpStack IPStack { get; set; }
	    string IPv6Address { get; set; }
        string IPv6DefaultGateway { get; set; }
	    int IPv6SubnetPrefix { get; set; }

		#endregion		
	}
}
