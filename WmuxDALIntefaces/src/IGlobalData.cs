/*
 * Declares a bindable, cloneable model of device-wide settings and status, keyed by an int Id:
 * change counters, battery shutdown timing, temperature, power consumption, DFS and spectrum
 * state, set mode, device type, single-HSU and BSA operation modes, and protocol and security
 * modes. Eight members have setters (site survey active, buzzer, Telnet, web, SNMP security model,
 * authentication, SSH and strict HTTPS), and all others are read-only through this contract.
 * ClearGlobalData takes no arguments and returns nothing.
 */
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IGlobalData : IModel, INotifyPropertyChanged, IHaveId<int>, IClonable<IGlobalData>
    {
        int ChangesCounter { get; }
        int BatteryShutdownTimeLeft { get; }
        int ShutdownTimerUserConfig { get; }
        int Temperature { get; }
        int PowerConsumption { get; }
        int MonitorChangesCounter { get; }
        bool IsDFSOn { get; }
        bool BandMismatchInSector { get; }
        bool IsSiteSurveyActive { get; set; }
        bool IsSiteSurveySupported { get; }
        string SysLogIpAddress { get; }
        GlobalConsts.BuzzerMode BuzzerMode { get; set; }
        GlobalConsts.TelnetSupportState TelnetProtocolState { get; set; }
        GlobalConsts.eWISupportState WebProtocolState { get; set; }
        GlobalConsts.eDFSType DfsType { get; }
        SpectrumRange SpectrumRangeFreq { get; }
        GlobalConsts.eOduSetModes OduSetMode { get; }
        DeviceTypeState CurrentTypeState { get; }
        /// <summary>
        /// The property is spelled SecutityModel and must be referenced exactly that way.
        /// </summary>
        GlobalConsts.SnmpMode SecutityModel { get; set; }
        GlobalConsts.AuthenticationMode AuthenticationMode { get; set; }
        SingleHsuMode SingleHsuMode { get; }
        BsaOperationModes BsaOperationMode { get; }
        GlobalConsts.SshProtocol SshProtocol { get; set; }
        GlobalConsts.StrictHttpsSupportStates StrictHttpsState { get; set; }
        void ClearGlobalData();
    }

}
