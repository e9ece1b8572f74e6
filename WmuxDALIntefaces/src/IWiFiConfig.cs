/*
 * Clonable Wi-Fi access point settings with read-only status, SSID and security, editable address,
 * channel and power, and the clients listed by MAC and RSSI.
 */
using LogoFX.Data;
using System.Collections.Generic;
using System.Windows.Controls;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IWiFiConfig : IModel, IHaveId<int>, IClonable<IWiFiConfig>
    {
        BLConsts.WiFiApStatuses ApStatus { get; }
        string SSID { get; }
        BLConsts.WiFiSecurityTypes Security { get; }
        string IpAddress { get; set; }
        int Channel { get; set; }
        /// <summary>
        /// TxPower and MaxTxPower are both settable here.
        /// </summary>
        int TxPower { get; set; }
        int MaxTxPower { get; set; }

        List<IWifiClient> Clients { get; }
    }

    public interface IWifiClient : IModel
    {
        string MAC { get; }
        int RSSI { get; }
    }
}
