/*
 * WiFi configuration page for non-ULC devices, adding an on/off switch to the base page. The
 * switch's baseline comes from the Ethernet entry's WiFiPowerMode in the page dictionary, and
 * InitPageFields copies it into IsWifiEnabled. IsPowerModeChanged compares the switch with the
 * baseline and, when asked, writes the power mode attribute and updates the device's cached mode.
 * UpdateInitialValues moves the baseline after a save, and CreateWarningMessage raises an alert
 * when the access point status is Ok and the page is dirty or WiFi is being disabled.
 */
using System.Collections.Generic;

using WmuxDALIntefaces;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    internal class WifiConfigViewModel : WifiConfigBase
    {
        #region Data Members

        /// <summary>
        /// Baseline for IsWifiEnabled; it stays false unless an Ethernet entry reports an enabling
        /// mode.
        /// </summary>
        private bool _isEnabledInitValue;
        private bool _isWifiEnabled;

        #endregion
        #region Properties
        /// <summary>
        /// Set set internally by the device network
        /// 2 = WIFI AUTO mode
        /// 3 = WIFI OFF mode
        /// </summary>
        public bool IsWifiEnabled
        {
            get
            {
                return this._isWifiEnabled;
            }
            set
            {
                _isWifiEnabled = value;
                NotifyOfPropertyChange(() => IsWifiEnabled);
            }
        }
        
        public override bool ChangeModeEnabled { get; protected set; } 
        #endregion

        #region Ctor
        public WifiConfigViewModel(IDevice device)
            : base(device)
        {
            TxPowerList = new List<int> { 11, 12, 13, 14, 15 };
            ChangeModeEnabled = true;
            IsUlc = false;
        }

        #endregion
        #region Initial Value
        internal override Dictionary<BLConsts.eConfigPages, LogoFX.Data.IModel> InitialValues
        {
            set
            {
                if (!value.ContainsKey(BLConsts.eConfigPages.WiFiConfigPage))
                {
                    return;
                }

                IWiFiConfig newValue = value[BLConsts.eConfigPages.WiFiConfigPage] as IWiFiConfig;
                
                if (newValue == null)
                {
                    return;
                }

                m_initialValues = newValue;
                
                // The dictionary must also hold EthernetPage, since its indexer throws
                // KeyNotFoundException otherwise; a value that is not IEthernet leaves the
                // baseline unchanged.
                IEthernet ethernet = value[BLConsts.eConfigPages.EthernetPage] as IEthernet;
                
                if (ethernet != null)
                {
                    var powerMode = ethernet.WiFiPowerMode;
                    // CurrentlyForced, OnForced and Auto count as enabled; any other mode, e.g.
                    // Off, gives false.
                    _isEnabledInitValue = (powerMode == WiFiPowerModes.CurrentlyForced ||
                    powerMode == WiFiPowerModes.OnForced ||
                    powerMode == WiFiPowerModes.Auto);
                }

                InitPageFields();
            }
        }
        #endregion

        #region Methods

        #region Private / Protected Methods

        protected override void InitPageFields()
        {
            base.InitPageFields();
            IsWifiEnabled = _isEnabledInitValue;
        }

        protected override bool IsPowerModeChanged(bool isSetRequired)
        {
            if(IsWifiEnabled != _isEnabledInitValue)
            {
                if(isSetRequired)
                {
                    // The device's cached WiFiPowerMode is set to match the value written, Auto or
                    // Off.
                    m_device.SetAttributeData(MibAttributes.WiFiPowerMode, IsWifiEnabled ? 2 : 3, 0);
                    m_device.Ethernet.WiFiPowerMode = IsWifiEnabled ? WiFiPowerModes.Auto : WiFiPowerModes.Off;
                }
                // The page is marked dirty whether or not the attribute was queued.
                m_isPageDirty = true;
                return true;
            }
            
            return false;
        }

        #endregion
        #endregion

        #region Initial Value Update
        internal override void UpdateInitialValues()
        {
            base.UpdateInitialValues();
            // After a save the baseline follows the switch, so IsPowerModeChanged returns false
            // until the next toggle.
            _isEnabledInitValue = IsWifiEnabled;
            
        }
        #endregion

        #region Create Warning Message
        internal override void CreateWarningMessage()
        {
            // The alert is raised only while the access point status is Ok; for example, with WiFi
            // switched off it fires even if nothing else changed.
            if(Device.WiFiConfig.ApStatus == BLConsts.WiFiApStatuses.Ok)
            {
                if(IsPageDirty || !IsWifiEnabled)
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.WifiPageChanged, GlobalConsts.eNodeNames.GPSA20, GlobalConsts.eSeverities.Warning, "");                 
                } 
            }
        }
        #endregion
    }
}
