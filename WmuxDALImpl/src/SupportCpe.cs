/*
 * Derives a CPE device's feature flags from the supported-features bit mask and from the software
 * capability table, adding to what SupportMp sets. SetSupportedFeatures first runs the base
 * version, then sets each flag by testing one bit of _supportedFeatures.SupportedMask, and a few
 * by combining two bits. SetSoftwareCapabilitiesFeatures also runs its base version first, then
 * requires both a mask bit and a SwCapabilitiesFeatures entry for three flags. DynamicCBWSupported
 * and TtlSupported are written by both methods, so whichever runs last decides their value. Both
 * methods raise one change notification on success, and on an exception they log it and return
 * false without notifying.
 */
namespace WmuxDALImpl
{
    using System;
    using WmuxDALCommon;
    using WmuxDALIntefaces;

    public class SupportCpe : SupportMp, ISupportCpe
    {
        /// <summary>
        /// Set only by SetSupportedFeatures, from the FEATURE_SPECTRUM_SIGNATURE bit; it stays
        /// false until that method reaches its assignment.
        /// </summary>
        public bool AlignAntennaBeamsSupported { get; private set; }
        /// <summary>
        /// SetSupportedFeatures sets this from IsFeatureSupportedInRelease, and
        /// SetSoftwareCapabilitiesFeatures replaces it with the FEATURE_UGS bit ANDed with the
        /// UgsTdd capability entry, so the later call wins.
        /// </summary>
        public bool DynamicCBWSupported { get; private set; }
        /// <summary>
        /// Set by SetSupportedFeatures from the FEATURE_HBSS_NEW bit.
        /// </summary>
        public bool ULCSupported { get; private set; }
        /// <summary>
        /// Has no stored value of its own: the software capability table takes precedence, and the
        /// mask-derived field is only a fallback.
        /// </summary>
        public bool FrequencyShortListSupported
        {
            get
            {
                // When FeatureExist finds a FrequencyShortList entry, FeatureSupported gives the
                // answer. Otherwise the getter falls back to _frequencyShortListSupported, which
                // comes from the FEATURE_SWU_WITHOUT_SETTING_IP bit.
                return FeatureExist(SwFeature.FrequencyShortList) ?
                    FeatureSupported(SwFeature.FrequencyShortList) :
                    _frequencyShortListSupported;
            }
        }

        /// <summary>
        /// Set by SetSupportedFeatures from the FEATURE_MOBILITY bit, the same bit that sets
        /// Link32Supported, so the two always agree after that call.
        /// </summary>
        public bool ThresholdForScanningSupportedByVer
        {
            get; 
            private set;
        }

        /// <summary>
        /// Read-only override that returns _securedSyncSupported, which SetSupportedFeatures
        /// assigns from the FEATURE_STRICT_QOS_SET bit.
        /// </summary>
        public override bool SecuredSyncSupported
        {
            get { return _securedSyncSupported; }
        }

        /// <summary>
        /// Mask-derived fallback for FrequencyShortListSupported, used only when the capability
        /// table has no FrequencyShortList entry.
        /// </summary>
        bool _frequencyShortListSupported;

        /// <summary>
        /// Returns false without touching any flag here if the base step fails. If an exception is
        /// thrown midway, the flags assigned before it keep their new values and the rest keep
        /// their old ones.
        /// </summary>
        public override bool SetSupportedFeatures()
        {
            try
            {
                // The base call must succeed first; the assignments below then set or replace
                // flags for this device type.
                if (!base.SetSupportedFeatures())
                {
                    return false;
                }

                // Each flag is true when its enum bit is set in the 64-bit mask, because
                // Convert.ToBoolean(long) treats any nonzero value as true. For example, with mask
                // 0x0A and a feature value of 0x02 the AND gives 2, which is true; with a feature
                // value of 0x04 it gives 0, which is false.
                PmSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_PM));
                VlanSuppoted = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_VLAN));
                // AsymmetricSupported, SpectrumSupported and QoSrvSupported all test
                // FEATURE_ASYMMETRIC_CHLB, so the three always hold the same value after this
                // method.
                AsymmetricSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_ASYMMETRIC_CHLB));
                SpectrumSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_ASYMMETRIC_CHLB));
                QoSrvSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_ASYMMETRIC_CHLB));
                // FEATURE_HW_ID also feeds _mobilitySupported further down, so
                // GeoInformationSupported and _mobilitySupported always match.
                GeoInformationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_HW_ID));
                Link32Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_MOBILITY));
                DisablePoe = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_DISABLE_POE));
                // RestoreBackupConfiguration, ConsecutiveTimeSlots and NetworkId all come from
                // FEATURE_MOBILITY_STRATEGY.
                RestoreBackupConfiguration = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_MOBILITY_STRATEGY));
                ConsecutiveTimeSlots = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_MOBILITY_STRATEGY));
                Qos8Queues = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_QOS_8Q));
                NetworkId = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_MOBILITY_STRATEGY));
                CapacityLicense = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_ASYMMETRIC_KEY_GEN));
                DynamicBandwidthAllocation = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_EXTENDED_CHLB));
                // PointToPointSupported, AntennaAutoSelectSupported and _snmpV3Supported share the
                // FEATURE_WDS bit.
                PointToPointSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_WDS));
                AntennaAutoSelectSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_WDS));
                _snmpV3Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_WDS));
                _aes256FeatureSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_MOBILITY_STRATEGY_TDD));
                GpsDataSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_GPS_DATA));
                // StrictQosSupported, TtlSupported and MultiUserSnmpSupported share
                // FEATURE_BIND_CHBW. TtlSupported can later be replaced by
                // SetSoftwareCapabilitiesFeatures.
                StrictQosSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_BIND_CHBW));
                TtlSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_BIND_CHBW));
                MultiUserSnmpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_BIND_CHBW));
                _ipv6Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_CLASSIC_PRIORITY));
                BsaAntennaSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_BSA_ANTENNA_SUPPORTED));
                // RssExtSupported, CurrentRateSupported and ManagedChangeBandSupported share
                // FEATURE_ENHANCED_WISE.
                RssExtSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_ENHANCED_WISE));
                CurrentRateSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_ENHANCED_WISE));
                ManagedChangeBandSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_ENHANCED_WISE));
                AcSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_QPSK_FEC));
                AlignAntennaBeamsSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SPECTRUM_SIGNATURE));
                _wifiSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_NEW_FREQ_LIST_FORMAT));
                BsaModeSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_BSA_MODE_SUPPORTED));
                // _sshSupported, Lan2Supported and _syncServiceSupported share FEATURE_SSH.
                _sshSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SSH));
                Lan2Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SSH));
                _syncServiceSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SSH));
                _sfpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_HBSS));
                AntennaDescription = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_PRECISE_CHBW));
                CBw7and14Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_TDD_SUPPORTED));
                // Forced to false whatever the mask holds.
                LicensesTableSupported = false;
                RssForMobilitySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_TDD_SUPPORTED));
                Gen4Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_L2_FW_IMAGE_ERASE_BUTTON));
                // Forced to false whatever the mask holds.
                DelayedSensitivity = false;
                // Unlike its neighbours, this flag comes from IsFeatureSupportedInRelease over two
                // enum values rather than a single bit test.
                DynamicCBWSupported = IsFeatureSupportedInRelease(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_NEW_FREQ_LIST_FORMAT, SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_QPSK_FEC);
                ULCSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_HBSS_NEW));
                // True only when FEATURE_SYSLOG is set and CAT2_COIN_STATUS is clear. With both
                // bits set, the result is false.
                _sysLogSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SYSLOG)) && !Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.CAT2_COIN_STATUS));
                // Uses the same two-bit rule as _sysLogSupported, so the two values always match.
                _radiusAuthenticationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SYSLOG)) && !Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.CAT2_COIN_STATUS));
                // _securityModeSupported and RadarMitigationSupported share
                // FEATURE_DFS_SYNC_SMI_WORKAROUND.
                _securityModeSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_DFS_SYNC_SMI_WORKAROUND));
                RadarMitigationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_DFS_SYNC_SMI_WORKAROUND));
                CompressedChangeBandSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_STRICT_HTTPS));
                _swuWithoutIpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SWU_WITHOUT_SETTING_IP)); //FEATURE_SWU_WITHOUT_SETTING_IP
                _igmpSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SWU_WITHOUT_SETTING_IP)); //FEATURE_SWU_WITHOUT_SETTING_IP
                // This is the fallback that FrequencyShortListSupported reads when the capability
                // table has no FrequencyShortList entry.
                _frequencyShortListSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SWU_WITHOUT_SETTING_IP)); //FEATURE_SWU_WITHOUT_SETTING_IP
                _httpsSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SWU_WITHOUT_SETTING_IP)); //FEATURE_SWU_WITHOUT_SETTING_IP
                Sha1Supported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SWU_WITHOUT_SETTING_IP)); //FEATURE_SWU_WITHOUT_SETTING_IP
                _pppoeAndDhcpFilteringSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SWU_WITHOUT_SETTING_IP)); //FEATURE_SWU_WITHOUT_SETTING_IP
                // Seven flags, from _swuWithoutIpSupported to here, all read the same bit and so
                // always agree.
                IsWaitingRequireBeforeOpenSecurity = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SWU_WITHOUT_SETTING_IP)); //FEATURE_SWU_WITHOUT_SETTING_IP
                SwCapabilitySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.QC_AGG_ELEMENTS));
                _hsuLongNameSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_EVENT_LOG));
                _mobilitySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_HW_ID));
                // Like the syslog flag, this requires its own bit, FEATURE_EXTENDED_SPECTRUM_SCAN,
                // to be set and CAT2_COIN_STATUS to be clear.
                _reportOperationsSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_EXTENDED_SPECTRUM_SCAN)) && !Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.CAT2_COIN_STATUS));
                _reportOperationsNewVesrionSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.QC_SH_ALIGN_FROM_STEEL_YARD));
                // Backs the SecuredSyncSupported override. Five flags, from here to
                // ExtendedImageSupported, share FEATURE_STRICT_QOS_SET.
                _securedSyncSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_STRICT_QOS_SET));
                _securedSwuSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_STRICT_QOS_SET));
                EnhancedUlcSecuritySupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_STRICT_QOS_SET));
                BootRevisionSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_STRICT_QOS_SET));
                ExtendedImageSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_STRICT_QOS_SET));
                // QC_SH_ALIGN_FROM_STEEL_YARD drives five flags in all:
                // _reportOperationsNewVesrionSupported, these two, NewSnmpUserManagementSupported
                // and _strictHttpsSupported.
                _enhancedRadiusSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.QC_SH_ALIGN_FROM_STEEL_YARD));
                _enhancedSecurityAuthorizationSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.QC_SH_ALIGN_FROM_STEEL_YARD));
                NewSnmpUserManagementSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.QC_SH_ALIGN_FROM_STEEL_YARD));
                _strictHttpsSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.QC_SH_ALIGN_FROM_STEEL_YARD));
                ThresholdForScanningSupportedByVer = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_MOBILITY));
                // Raised once, after every assignment, so listeners see the complete set. The
                // exception path skips it.
                NotifyOfPropertiesChange();
                return true;
            }
            catch (Exception exc)
            {
                // The exception is logged with its stack trace and message and not rethrown.
                // Callers learn of the failure only through the false return.
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }
        }

        /// <summary>
        /// Meant to refine flags after the capability table is filled. Each of the three flags
        /// below needs both its mask bit and the IsSupported result of its SwCapabilitiesFeatures
        /// entry. For example, a set FEATURE_SEQ_ACK bit with an unsupported
        /// CrossConnectionEthernet entry leaves TtlSupported false.
        /// </summary>
        public override bool SetSoftwareCapabilitiesFeatures()
        {
            try
            {
                // A base failure returns false before any of the three flags change.
                if (!base.SetSoftwareCapabilitiesFeatures())
                {
                    return false;
                }

                //FEATURE_AUTO_RE_ALIGNMENT
                AutoReAlignmentSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_AUTO_RE_ALIGNMENT)) &&
                    SwCapabilitiesFeatures[SwFeature.AutoReAlignment].IsSupported();
                //FEATURE_UGS
                DynamicCBWSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_UGS)) &&
                    SwCapabilitiesFeatures[SwFeature.UgsTdd].IsSupported();
                //FEATURE_SEQ_ACK
                TtlSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask & Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.FEATURE_SEQ_ACK)) &&
                    SwCapabilitiesFeatures[SwFeature.CrossConnectionEthernet].IsSupported();

                // Raised after the three flags change so that bound views re-read them, including
                // any value that replaced one from SetSupportedFeatures.
                NotifyOfPropertiesChange();
                return true;
            }
            catch (Exception exc)
            {
                // Logged the same way as in SetSupportedFeatures. Flags assigned before the
                // exception keep their new values.
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }
        }
    }
}
