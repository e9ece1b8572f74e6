/*
 * ULC variant of the WiFi page, sharing WifiConfigView, that adds a power mode to the base
 * settings. The constructor narrows the mode choices when the device is a connected CPE. Setting
 * InitialValues takes the WiFi and Ethernet configs, derives the initial power mode and 2-minute
 * flag, then InitPageFields builds the TX power list and applies the mode. IsPowerModeChanged lets
 * the base dirty scan stage the new mode.
 */
using System.Collections.Generic;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Data;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("WifiConfigView")]
    class WifiConfigUlcViewModel : WifiConfigBase
    {
        public WifiConfigUlcViewModel(IDevice device) 
            : base(device)
        {
            IsUlc = device.IsUlcProduct;
            var cpe = device as ICpe;
            // A connected CPE gets only Auto and On and cannot change mode; any other device also
            // gets Off and can change mode.
            if (cpe != null && cpe.LinkState == BLConsts.eCpeStates.Connected)
            {
                WifiModes = new List<string>() { "Auto", "On" };
                ChangeModeEnabled = false;
            }
            else
            {
                WifiModes = new List<string>() { "Auto", "On", "Off" };
                ChangeModeEnabled = true;
            }
            // Stays empty until InitPageFields fills it from MaxTxPower.
            TxPowerList = new List<int>();
        }

        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                // Ignored unless a WiFiConfig entry exists and is an IWiFiConfig.
                if (value.ContainsKey(BLConsts.eConfigPages.WiFiConfig))
                {
                    var config = value[BLConsts.eConfigPages.WiFiConfig] as IWiFiConfig;
                    if (config != null)
                    {
                        m_initialValues = config;
                        // When WiFiConfig is present, the dictionary must also contain
                        // EthernetConfig, or the indexer throws KeyNotFoundException.
                        IEthernet eth=value[BLConsts.eConfigPages.EthernetConfig] as IEthernet;
                        if (eth != null)
                        {
                            _initPowerMode = eth.WiFiPowerMode;
                            IsWifiEnabledFor2MinOnly = _initPowerMode ==
                                                  WiFiPowerModes.EnabledFor2Minutes;
                            // Access point mode can change only on ULC products that are not in
                            // 2-minute mode.
                            IsAccessPointModeChangeAllowed = IsUlc && !IsWifiEnabledFor2MinOnly;
                        }
                        // If the Ethernet entry is not an IEthernet, _initPowerMode keeps its
                        // previous value.
                        InitPageFields();
                    }
                }
            }
        }

        public List<string> WifiModes { get; private set; }

        private WiFiPowerModes _initPowerMode;
        private WiFiPowerModes _currentMode;

        public WiFiPowerModes CurrentMode
        {
            get { return _currentMode; }
            set
            {
                _currentMode = value;
                NotifyOfPropertyChange(() => CurrentMode);
                // The dependent properties are re-notified because they are computed from
                // CurrentMode.
                NotifyOfPropertyChange(() => IsWifiEnabled);
                NotifyOfPropertyChange(() => IsWifiLogOffWarningNeeded);
            }
        }


        private bool _isWifiEnabledFor2MinOnly;

        public bool IsWifiEnabledFor2MinOnly
        {
            get { return _isWifiEnabledFor2MinOnly; }
            set { _isWifiEnabledFor2MinOnly = value; NotifyOfPropertyChange(()=>IsWifiEnabledFor2MinOnly); }
        }

        public override bool ChangeModeEnabled
        {
            get; protected set;
        }

        private bool _isWifiEnabled;
        public bool IsWifiEnabled
        {
            get
            {
                // False whenever mode changes are disabled; otherwise true for Auto,
                // EnabledForever or EnabledTemporarily.
                return ChangeModeEnabled && 
                    (CurrentMode == WiFiPowerModes.Auto ||
                    CurrentMode == WiFiPowerModes.EnabledForever ||
                    CurrentMode == WiFiPowerModes.EnabledTemporarily);
            }
            set
            {
                _isWifiEnabled = value;
            }
        }

        public bool IsWifiLogOffWarningNeeded
        {
            get
            {
                // The warning is needed when WiFi would be enabled while the access point status
                // is Passive.
                return IsWifiEnabled && m_device.WiFiConfig.ApStatus == BLConsts.WiFiApStatuses.Passive;
            }
        }

        private const int MIN_WIFI_TX_POWER = 1;


        protected override void InitPageFields()
        {
            TxPowerList.Clear();
            // Fills the list from 1 up to MaxTxPower inclusive. A maximum of 5 gives 1 to 5, and a
            // maximum below 1 leaves the list empty.
            for (var i = MIN_WIFI_TX_POWER; i <= m_initialValues.MaxTxPower; i++)
            {
                TxPowerList.Add(i);
            }
            // The list is changed in place, so bindings must be told to re-read it.
            NotifyOfPropertyChange(() => TxPowerList);
            // The base sets TxPower only after the list holds the allowed values.
            base.InitPageFields();
            CurrentMode = _initPowerMode;
        }

        protected override bool IsPowerModeChanged(bool isSetRequired)
        {
            if (CurrentMode != _initPowerMode)
            {
                if (isSetRequired)
                {
                    // Saving also writes the new mode into the device's Ethernet model. Returning
                    // true makes the base skip the WiFi restart attribute.
                    m_device.SetAttributeData(MibAttributes.WiFiPowerMode, (int)CurrentMode);
                    m_device.Ethernet.WiFiPowerMode = CurrentMode;
                }
                m_isPageDirty = true;
                return true;
            }
            return false;
        }

        public bool IsAccessPointModeChangeAllowed { get; protected set; }

        internal override void UpdateInitialValues()
        {
            base.UpdateInitialValues();
            // The power-mode baseline is advanced together with the base fields after a successful
            // save.
            _initPowerMode = CurrentMode;
        }
    }
}
