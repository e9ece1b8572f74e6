/*
 * Adds a settable MasterSlaveMode and a remote IP address string to the SNMP-based upgrade device.
 */
using static WmuxCommonCS.GlobalConsts;
using LogoFX.Data;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface ISwuDeviceJalnoVia : ISnmpBasedDeviceForSwu
    {
        MasterSlaveMode MatsterSlaveMode { get; set; }
        string RemoteIpAddress { get; set; }

        

    }
}
