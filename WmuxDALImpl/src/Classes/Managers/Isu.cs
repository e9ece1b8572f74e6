/*
 * Represents a WMUX_ISU sync unit on top of SyncDevice. When its MIB device type carries the OSU
 * flag, it also reads GPS antenna, SFP and Wi-Fi values during the site-config refresh.
 * UpdateSiteConfigValues lets the base parse first, then reads entries keyed by attribute name
 * plus "0" from the shared Results dictionary. It writes them into GpsAntennaType, the product
 * object, the Ethernet port list and the Wi-Fi config. The explicit IDeviceBase members pass their
 * calls to the base.
 */
using System;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using LogoFX.Async;
using Caliburn.Micro;

namespace WmuxDALImpl.Classes.Managers
{
    public class Isu : SyncDevice, IInternetSyncDevice
    {
        /// <summary>
        /// Set only inside UpdateSiteConfigValues, so it keeps its default until an OSU refresh
        /// runs.
        /// </summary>
        public GlobalConsts.GpsAntennaTypes GpsAntennaType { get; private set; }

        public Isu(IBLService snmpService)
            : base(snmpService)
        {
            m_projectType = GlobalConsts.eProjectType.WMUX_ISU;
            _mibDeviceType = MibDeviceTypes.WMUX_ISU;
        }

        /// <summary>
        /// The unit is accessible unless its status is STATUS_UPDATE or STATUS_NON.
        /// </summary>
        public override bool IsAccessible
        {
            get
            {
                return Status != BLConsts.eBtsStates.STATUS_UPDATE && Status != BLConsts.eBtsStates.STATUS_NON;
            }
            // A set stores nothing; it only raises change notifications for IsAccessible and
            // ReadOnlyModeState.
            protected set
            {
                OnPropertyChanged(() => IsAccessible);
                OnPropertyChanged(() => ReadOnlyModeState);
            }
        }

        /// <summary>
        /// True when _mibDeviceType and MibDeviceTypes.OSU share any set bit, because
        /// Convert.ToBoolean turns any nonzero result into true.
        /// </summary>
        private bool IsOsu
        {
            get { return Convert.ToBoolean(_mibDeviceType & MibDeviceTypes.OSU); }
        }

        protected override void UpdateSiteConfigValues()
        {
            // The base values are parsed first, so the OSU values below are applied on top of
            // them.
            base.UpdateSiteConfigValues();

            if(IsOsu)
            {
                int val;
                // If the antenna entry is missing or does not parse, the type is reset to
                // INVALID_ANTENNA rather than keeping an older value.
                if (TryExtractIntVal(Results, MibAttributes.GpsAntennaType + "0", out val))
                {
                    GpsAntennaType = (GlobalConsts.GpsAntennaTypes)val;
                }
                else
                {
                	GpsAntennaType = GlobalConsts.GpsAntennaTypes.INVALID_ANTENNA;
                }

                string strVal;

                // This extractor counts an empty value as found, so an empty SFP entry still
                // overwrites the stored properties with String.Empty.
                if (TryExtractStringValEmptyAllowed(Results, MibAttributes.SfpProperties + "0", out strVal))
                {
                    ((ProductDataMp) m_productObj).SfpProperties = !String.IsNullOrEmpty(strVal) ? strVal : String.Empty;

                    // Port index 1 is the second port. It is renamed only when LAN2 and SFP are
                    // both supported and that port exists (Count > 1).
                    if (Support.Lan2Supported && ((ProductDataMp)m_productObj).SfpSupported && m_ethernet.Ports.Count > 1)
                    {
                        ((EthernetPort)m_ethernet.Ports[1]).PortName = "LAN2 (SFP)";
                    }
                }

                // Wifi Object
                if (TryExtractIntVal(Results, MibAttributes.WifiChannel + "0", out val))
                {
                    // Each Wi-Fi field is overwritten only when its own entry is extracted, so a
                    // missing entry keeps the previous value.
                    _wiFiConfig.Channel = val;
                }

                if (TryExtractStringVal(Results, MibAttributes.WifiNetwork + "0", out strVal))
                {
                    _wiFiConfig.IpAddress = strVal;
                }

                if (TryExtractStringVal(Results, MibAttributes.WifiSSID + "0", out strVal))
                {
                    _wiFiConfig.SSID = strVal;
                }

                if (TryExtractIntVal(Results, MibAttributes.WifiSecurityType + "0", out val))
                {
                    _wiFiConfig.Security = (BLConsts.WiFiSecurityTypes) val;
                }

                if (TryExtractIntVal(Results, MibAttributes.WifiTxPower + "0", out val))
                {
                    _wiFiConfig.TxPower = val;
                }

                if (TryExtractIntVal(Results, MibAttributes.ulcWifiMaxTxPower + "0", out val))
                {
                    _wiFiConfig.MaxTxPower = val;
                }
            }
        }

        /// <summary>
        /// The interface members from here on pass straight to the SyncDevice members of the same
        /// name.
        /// </summary>
        string IDeviceBase.SessionId
        {
            get
            {
                return base.SessionId;
            }
        }

        string IDeviceBase.Location
        {
            get
            {
                return base.Location;
            }
        }

        bool IDeviceBase.HasDataToSet
        {
            get
            {
                return base.HasDataToSet;
            }
        }
        void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, LogoFX.Async.ResultCallback<IUIResponse> callback, int mibIndex)
        {
            base.GetDataRequest(interrupt, callback, mibIndex);
        }

        void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString, LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            base.SetHexDataRequest(type, variable, index, bytesString, callback);
        }
        void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
        {
            base.InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
        }
    }
}
