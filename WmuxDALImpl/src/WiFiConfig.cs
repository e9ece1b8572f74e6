/*
 * Holds Wi-Fi access point settings and five client slots created up front. The AP status notifies
 * listeners only when its value differs. Client updates arrive either as a MAC and RSSI or as a
 * comma-separated "mac,rssi" string, and are routed by index into the fixed slots.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class WiFiConfig : LogoFX.Data.Model, IWiFiConfig
    {
        private WiFiApStatuses _apStatus;

        public WiFiConfig()
        {
            _apStatus = WiFiApStatuses.Off;
            this.Clients = new List<IWifiClient>(5)
                           {new WifiClient(), new WifiClient(), new WifiClient(), new WifiClient(), new WifiClient()};
        }

        public WiFiApStatuses ApStatus { 
            get { return _apStatus; }
            internal set
            {
                if (_apStatus == value)
                {
                    return;
                }

                _apStatus = value;
                NotifyOfPropertyChange(() => ApStatus);
            } 
        }

        public String SSID { get; internal set; }

        public WiFiSecurityTypes Security { get; internal set; }
        
        public String IpAddress { get; set; }

        public Int32 Channel { get; set; }

        public Int32 TxPower { get; set; }

        public Int32 MaxTxPower { get; set; }

        public List<IWifiClient> Clients { get; private set; }

        #region IClonable implementation
        public IWiFiConfig Clone()
        {
            // Copies only channel, transmit power, IP address and maximum power. The copy starts
            // with status Off, null SSID, default security and five new empty clients.
            return new WiFiConfig
            {
                Channel = this.Channel,
                TxPower = this.TxPower,
                IpAddress = this.IpAddress,
                MaxTxPower = this.MaxTxPower
            };
        }
        #endregion

        internal void Clear()
        {
        }

        internal void UpdateClientData(string mac, int rssi, int index)
        {
            // Index 0 and index 1 both write the first slot, and any index n above 0 writes slot
            // n-1, so usable indexes run 0 to 5.
            if (0 == index)
            {
                ((WifiClient)this.Clients[index]).UpdateData(mac, rssi);
            }
            else
            {
                ((WifiClient)this.Clients[index - 1]).UpdateData(mac, rssi);
            }
        }

        internal void UpdateClientData(string data, int index)
        {
            // With fewer than two parts nothing is updated. For "aa:bb,-60" the MAC is "aa:bb" and
            // the RSSI is -60, while a non-numeric RSSI makes int.Parse throw.
            var values = data.Split(',');
            if (values.Length > 1)
            {
                UpdateClientData(values[0], int.Parse(values[1]), index);
            }
        }
    }
}
