/*
 * Extends IDeviceBase with the sub-models a CPE or BTS exposes, such as rates, IP, time, Ethernet,
 * VLAN, Wi-Fi and security. Each one is a read-only reference. It also adds methods to start and
 * stop monitoring of a configuration page.
 */
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// IDevice interface that provides the base functionality of all CPE/BTS models and devices
    /// </summary>
    public interface IDevice : IDeviceBase
    {
        ITxRxRate TxRxRate { get; }

        IProductDataMp Product { get; }

        IIpParams IpParams { get; }

        IDateTime DateTimeParams { get; }

        ISystem SystemParams { get; }

        string SectorId { get; }

        eReadOnlyStates ReadOnlyModeState { get; }

        IEthernet Ethernet { get; }

        IGeoInformation GeoInformation { get; }

        IGlobalData GlobalData { get; }

        IPassiveStateMachine StateMachine { get; }

        ISupportMp Support { get; }

        IVlanManagement VlanManagement { get; }

        IWiFiConfig WiFiConfig { get; }

        GlobalConsts.eCommunityType Community { get; }

        bool IsLocal { get; }

        ISecurity Security { get; }

        bool SecurityModeEnabled { get; }

        bool IsUlcProduct { get; }

        int AgentVersion { get; }

        /// <summary>
        /// The revision of the boot agent.
        /// </summary>
        string BootRevision { get; }

        /// <summary>
        /// Starts monitoring for one configuration page; call StopConfigMonitor with the same page
        /// to end it.
        /// </summary>
        void StartConfigMonitor(BLConsts.eConfigPages page);

        void StopConfigMonitor(BLConsts.eConfigPages page);

        void UpdateCookieValue(GlobalConsts.eGeneralCookie5K key, object value);

        /// <summary>
        /// Exposes this device's data as an IRestorable, for use in a restore.
        /// </summary>
        IRestorable DeviceDataForRestore { get; }
    }
}
