/*
 * Turns the device's supported-features bitmask into one boolean capability flag per feature for a
 * CPE in the software-upgrade path. SetSupportedFeatures first lets the base class load the mask,
 * then tests one or two release bits for each flag and notifies listeners once all flags are set.
 * A few flags are fixed values instead of mask results. Any exception is logged and reported as
 * failure rather than passed to the caller.
 */
using System;
using WmuxDALIntefaces;
using WmuxCommonCS;
using Newtonsoft.Json.Linq;

namespace WmuxDALCommon.SoftwareUpgrade
{
    /// <summary>
    /// Adds CPE-only capability properties on top of SupportMp and fills them, together with
    /// inherited ones, from the same mask.
    /// </summary>
    public class SupportCpeSwu : SupportMp, ISupportCpe
    {
        /// <summary>
        /// Holds the short-list result so that the public property below can be set from it.
        /// </summary>
        private bool _frequencyShortListSupported;

        /// <summary>
        /// Returns true only when the base setup succeeds and every flag below is assigned without
        /// an exception.
        /// </summary>
        public override bool SetSupportedFeatures()
        {            
            try
            {
                // If the base fails, nothing here is assigned, so each flag keeps the value it had
                // before.
                if (!base.SetSupportedFeatures())
                    return false;

                // Each flag is true when the mask shares any bit with the release constant,
                // because Convert.ToBoolean on a long is true for any nonzero value; for example,
                // a mask of 18 tested against a constant of 16 gives 16, which is true.
                this.PmSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_1Ga)));
                this.VlanSuppoted = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_1_50Ga)));
                // Several flags (here and at 193, 195, 204 to 205, 209 to 210 and 240 to 243) test
                // the same release bit, so they always switch on together.
                this.AsymmetricSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2Ga)));
                this.SpectrumSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2Ga)));
                this.QoSrvSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2Ga)));
                this.GeoInformationSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2_60)));
                this.Link32Supported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3Ga)));
                this.DisablePoe =  Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3_10)));
                this.RestoreBackupConfiguration = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3_30)));
                this.ConsecutiveTimeSlots = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3_30)));
                // This flag's result depends on whatever bits eNotSupported holds in the mask.
                this.Qos8Queues = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.eNotSupported)));
                this.NetworkId = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3_30)));
                this.CapacityLicense  = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_00)));
                this.DynamicBandwidthAllocation = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_50)));
                this.PointToPointSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_70)));
                this.AntennaAutoSelectSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_70)));
                // Names that start with an underscore are inherited backing fields. Assigning them
                // directly sets the value without going through a property setter.
                this._snmpV3Supported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_70)));
                this._aes256FeatureSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_80)));
                this.GpsDataSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_85)));
                this.StrictQosSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_00)));
                this.TtlSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_00)));
                this.MultiUserSnmpSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_00)));
                // The IPv6 flag matters for upgrade paths that check the IP stack, such as the
                // indirect-mode test in the backup service.
                this._ipv6Supported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_05)));
                // The order of assignment does not follow release order; each line depends only on
                // the mask, so the lines can be reordered.
                this.BsaAntennaSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_0_00)));
                this.RssExtSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_50)));
                this.CurrentRateSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_50)));
                this.ManagedChangeBandSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_50)));
                this.AcSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_6_00)));
                this.AlignAntennaBeamsSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_1_00)));
                this._wifiSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_1_20)));
                this.BsaModeSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_1_60)));
                this._sshSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_00)));
                this.Lan2Supported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_00)));
                this._syncServiceSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_00)));
                this._sfpSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_30)));
                this.AntennaDescription = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_20)));
                this.CBw7and14Supported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_40)));
                // Fixed to false whatever the mask holds.
                this.LicensesTableSupported = false;
                this.RssForMobilitySupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_40)));
                this.Gen4Supported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_6_00)));
                // Fixed to false whatever the mask holds.
                this.DelayedSensitivity = false;
                // Unlike its neighbours, this flag comes from IsFeatureSupportedInRelease, given
                // two release constants instead of a single mask test.
                this.DynamicCBWSupported = IsFeatureSupportedInRelease(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_1_20, SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_6_00);
                // ULCSupported reads the 4_9_00 bit; the ULC-based upgrade services depend on this
                // capability.
                this.ULCSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_00)));
                // True only within a range: the 4_2_80 bit must be set and the 4_3_00 bit clear.
                // If the mask has both bits, the result is false.
                this._sysLogSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_80)))
                   && !Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_3_00)));
                // Uses the same range test as syslog, so the two flags always match.
                this._radiusAuthenticationSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_80)))
                   && !Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_3_00)));

                this._securityModeSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_15)));
                this.RadarMitigationSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_15)));
                this.CompressedChangeBandSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_17)));
                // Read by BackupServiceDuo when it decides indirect mode, on both the CPE and the
                // base station.
                this._swuWithoutIpSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35)));

                this._igmpSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35)));
                this._frequencyShortListSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35)));
                // The public property gets the same value as the private field, so both always
                // agree after a successful run.
                this.FrequencyShortListSupported = this._frequencyShortListSupported;
                this._httpsSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35)));
                this.Sha1Supported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35)));
                _pppoeAndDhcpFilteringSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35)));
                this.IsWaitingRequireBeforeOpenSecurity = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35)));
                // SwCapabilitySupported needs the 4_9_50 bit.
                this.SwCapabilitySupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_50)));
                this._hsuLongNameSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_55)));
                // Mobility reads an older release bit (3_2_60), the same one used for geo
                // information.
                this._mobilitySupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2_60)));
                // Uses the same 4_3_00 cutoff as syslog and RADIUS, but with a lower bound of
                // 4_2_84.
                this._reportOperationsSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_84)))
                   && !Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_3_00)));
                // The newer report-operations flag has no upper bound and needs only the 4_9_75
                // bit, which also drives carrier device download.
                this._reportOperationsNewVesrionSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_75)));
                // Secured upgrade and the extended image share the 4_9_70 bit.
                this._securedSwuSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_70)));
                this.ExtendedImageSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_70)));
                this.CarrierDeviceDownloadSupported = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_75)));
                // Uses the same 3_3Ga bit as Link32Supported.
                this.ThresholdForScanningSupportedByVer = Convert.ToBoolean((_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3Ga)));
                // Fixed to true whatever the mask holds.
                this.FullBackupRestoreSupportedByVer = true;
                // Listeners are notified once, after every flag is set; an exception above skips
                // this call.
                NotifyOfPropertiesChange();
                return true;
            }
            catch (Exception ex)
            {
                   // Flags assigned before the exception stay set, and the method falls through to
                   // return false.
                   ErrorLogger.addToLog(ex.StackTrace,ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Gets a value indicating whether supported antenna beams align.
        /// </summary>
        public bool AlignAntennaBeamsSupported { get; protected set; }
        /// <summary>
        /// Gets a value indicating whether supported dynamic CBW.
        /// </summary>
        public bool DynamicCBWSupported { get; protected set; }

        /// <summary>
        /// Gets a value indicating whether supported ULC.
        /// </summary>
        public bool ULCSupported { get; protected set; }

        /// <summary>
        /// Gets a value indicating whether supported frequency short list.
        /// </summary>
        public bool FrequencyShortListSupported { get; protected set; }

        /// <summary>
        /// Set from the same 3_3Ga bit as Link32Supported; no summary is given for it.
        /// </summary>
        public bool ThresholdForScanningSupportedByVer { get; protected set; }
        
        public SupportCpeSwu()
        {
        }
    }
}
