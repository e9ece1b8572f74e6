/*
 * Extends the SupportMp feature decoding with flags for this device family. Once the base decode
 * succeeds, each flag is read as one bit of _supportedFeatures.SupportedMask, and a single change
 * notification follows. Resync-on-change is reported as unsupported regardless of the mask.
 */
using System;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.Holders
{

    public class SupportSync : SupportMp, ISupportSync
    {
        public override bool SetSupportedFeatures()
        {
            try
            {
                // Returns false without touching any flag here when the base decode fails.
                if (!base.SetSupportedFeatures())
                    return false;

                // Each flag is true when the AND of the mask with its enum bit is nonzero, so a
                // mask of 0 leaves every flag here false.
                VlanSuppoted = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.VLAN_SUPPORTED);

                AsymmetricSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.ASYMMETRIC_SUPPORTED);

                HssSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.HSS_SUPPORTED);

                GeoInformationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.GEO_INFORMATION_SUPPORTED);

                _snmpV3Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.SNMPV3_SUPPORTED);

                MultiUserSnmpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.MULTI_USER_SNMP_SUPPORTED);

	            _ipv6Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.IPV6_SUPPORTED);

                EthHssSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.ETH_HSS_SUPPORTED);

                // Members with a 64 suffix are cast to long instead of int, so the AND is done on
                // 64-bit values.
                _wifiSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (long)SupportedFeaturesMp.eSupportedFeatures5K.WIFI_SUPPORTED64);

                PhaseShiftSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (int)SupportedFeaturesMp.eSupportedFeatures5K.PHASE_SHIFT_SUPPORTED);
                
                _sfpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (long)SupportedFeaturesMp.eSupportedFeatures5K.SFP_SUPPORTED64);

                Lan2Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (long)SupportedFeaturesMp.eSupportedFeatures5K.LAN2_SUPPORTED64);

                TcSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (long)SupportedFeaturesMp.eSupportedFeatures5K.TRANSPARENT_CLOCK_SUPPORTED64);

                SwCapabilitySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (long)SupportedFeaturesMp.eSupportedFeatures5K.SW_UPGRADE_CAPABILITY_SUPPORTED64);

                NewSnmpUserManagementSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & (long)SupportedFeaturesMp.eSupportedFeatures5K.USER_MGMT_SUPPORTED64);

                // Raised once after every flag is set rather than once per assignment.
                NotifyOfPropertiesChange();

                return true;
            }
            catch (System.Exception ex)
            {
                // An exception is logged and reported as false. Flags assigned before the failing
                // line keep their new values, and no change notification is raised.
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// The setters are private, so these four flags change only through SetSupportedFeatures.
        /// </summary>
        public bool HssSupported { get; private set; }
        public bool EthHssSupported { get; private set; }
        public bool PhaseShiftSupported { get; private set; }
        public bool TcSupported { get; private set; }
        /// <summary>
        /// Always false for this class, whatever the supported mask holds.
        /// </summary>
        public override bool IsResyncOnChangeSupportedByVer
        {
            get { return false; }
        }

    }
}
