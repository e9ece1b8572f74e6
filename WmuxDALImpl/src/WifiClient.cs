/*
 * One Wi-Fi client slot whose MAC and RSSI change only through UpdateData. Each raises a
 * property-change notification only when its value actually changes.
 */
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class WifiClient : Model, IWifiClient
    {
        private int _rssi;
        private string _mac;

        public string MAC
        {
            get { return _mac; }
            private set
            {
                // While no MAC is stored yet, the first assignment always notifies, even when the
                // new value is null.
                if (_mac != null && _mac.Equals(value))
                {
                    return;
                }

                _mac = value;
                NotifyOfPropertyChange(() => MAC);
            }
        }

        public int RSSI
        {
            get { return _rssi; }
            private set
            {
                if (_rssi == value)
                {
                    return;
                }

                _rssi = value;
                NotifyOfPropertyChange(() => RSSI);
            }
        }

        public void UpdateData(string mac, int rssi)
        {
            MAC = mac;
            RSSI = rssi;
        }
    }
}
