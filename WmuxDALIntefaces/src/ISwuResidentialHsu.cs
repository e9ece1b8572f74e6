/*
 * Adds a mobility type, an integer HSU id and a CheckResidential bool query to the SNMP-based
 * upgrade device; ISwuDeviceCpe builds on it.
 */
using static WmuxCommonCS.BLConsts;
using LogoFX.Data;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface ISwuResidentialHsu : ISnmpBasedDeviceForSwu
    {
        MobilityTypes MobilityType { get; }
        int HsuId { get; }
        bool CheckResidential();
    }
}
