/*
 * Turns one bitmask of software-version flags into boolean feature properties, on top of what
 * SupportMp already sets. SetSupportedFeatures and SetSoftwareCapabilitiesFeatures each run the
 * base version first and return false if it fails. They then fill properties and inherited fields
 * by ANDing _supportedFeatures.SupportedMask with eSupportedFeatures5K flags, in some cases
 * requiring one flag while excluding Supported_4_3_00 to form a window. Each method calls
 * NotifyOfPropertiesChange once on success, and logs any exception and returns false. Both methods
 * write TtlSupported, so whichever runs last decides its value.
 */
using System;
using WmuxDALIntefaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    /// <summary>
    /// Adds the members of ISupportBts to those inherited from SupportMp. Every flag starts false
    /// and changes only when one of the two Set methods runs. Most setters are private, so other
    /// classes can read these values but not assign them.
    /// </summary>
    public class SupportBtsSwu : SupportMp, ISupportBts
    {
        /// <summary>
        /// Backing fields for the matching properties below. SetSupportedFeatures writes these
        /// fields directly instead of going through the private setters. Those setters only store
        /// the value, so the result is the same, and no per-property notification is raised either
        /// way before the final NotifyOfPropertiesChange.
        /// </summary>
        private bool _hssSupported;
        private bool _limitedEhssSupported;
        private bool _ethHssSupported;
        private bool _atpcSupported;
        private bool _singleHsuModeSupported;
        private bool _linkQualityDetectionSupported;
        private bool _stormProtectionSupported;
        private bool _accurateSpectrumAnalyzer;

        #region Properties
        public bool HssSupported { get { return _hssSupported; } private set { _hssSupported = value; } }

        public bool RadioFrameSynchSupported { get; private set; }

        public bool VlanTpidSupported { get; private set; }

        public bool DelaySensitivitySupported { get; private set; }

        public bool UCBPFeatureSupported { get; private set; }

        public bool EthHssSupported { get { return _ethHssSupported; } private set { _ethHssSupported = value; } }

        public bool SingleHsuModeSupported { get { return _singleHsuModeSupported; } private set { _singleHsuModeSupported = value; } }

        public bool WiMaxSupported { get; private set; }

        public bool AtpcSupported { get { return _atpcSupported; } private set { _atpcSupported = value; } }

        public bool RadiusSupported { get; private set; }

        public bool RemoteTrapMode { get; private set; }

        public bool SurveyViaEval { get; private set; }

        public bool DhcpRelaySupported { get; private set; }

        public bool ULCSupported { get; private set; }

        public bool LinkQualityDetectionSupported { get { return _linkQualityDetectionSupported; } private set { _linkQualityDetectionSupported = value; } }

        public bool StormProtectionSupported { get { return _stormProtectionSupported; } private set { _stormProtectionSupported = value; } }

        public bool AccurateSpectrumAnalyzer { get { return _accurateSpectrumAnalyzer; } private set { _accurateSpectrumAnalyzer = value; } }

        public bool CommunityFileSupported { get; private set; }

        public bool VoiceOverIp { get; private set; }

        public bool DhcpOption82Supported { get; private set; }

        public bool DhcpConcatenatedSourcesSupported { get; private set; }

        public bool RadiusAccountingSupported { get; private set; }

        public bool NasIdetifierSupported { get; private set; }

        public bool Mir250Supported { get; private set; }

        public bool LimitedEhssSupported { get { return _limitedEhssSupported; } private set { _limitedEhssSupported = value; } }

        /// <summary>
        /// These three setters are protected, so a derived class may assign them. Neither method in
        /// this class writes BridgeTableSupported or NewSlaCategoriesSupported, so they keep
        /// whatever a derived class gives them, or false.
        /// </summary>
        public bool BsaAzimuthSupported { get; protected set; }

        public bool BridgeTableSupported { get; protected set; }

        public bool NewSlaCategoriesSupported { get; protected set; }
        #endregion
        /// <summary>
        /// Refines two flags by requiring both a version bit in the mask and a positive
        /// FeatureSupported answer for a named SwFeature. It runs only after the base class has set
        /// its own capabilities.
        /// </summary>
        public override bool SetSoftwareCapabilitiesFeatures()
        {
            try
            {
                // A false result from the base stops the method before any property here is
                // touched. The caller then gets false and this class's values stay as they were.
                if (!base.SetSoftwareCapabilitiesFeatures())
                    return false;

                // Both conditions must hold. The && short-circuits, so FeatureSupported is not
                // consulted when the Supported_4_3_00 bits are missing from the mask. In that case
                // the flag is false whatever the capability would report.
                AutoReAlignmentSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                           Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_3_00)) &&
                                            FeatureSupported(SwFeature.AutoRealignment);
                // SetSupportedFeatures also sets TtlSupported, from Supported_3_5_00 alone. Here
                // it needs Supported_4_6_00 plus the TTLFeature capability. A mask carrying only
                // the 3_5_00 bits therefore gives true after SetSupportedFeatures but false after
                // this method, and the later call wins.
                TtlSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                          Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_6_00)) &&
                                           FeatureSupported(SwFeature.TTLFeature);
                
                // Called once, after both assignments, and only on the success path.
                NotifyOfPropertiesChange();
                return true;
            }
            catch (Exception e)
            {
                // The exception is logged with its stack trace and message and turned into a false
                // return. Assignments completed before the throw keep their new values, and
                // NotifyOfPropertiesChange is skipped.
                WmuxCommonCS.ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        /// <summary>
        /// Each assignment reads _supportedFeatures.SupportedMask, ANDs it with one
        /// eSupportedFeatures5K flag converted to long, and Convert.ToBoolean turns any nonzero
        /// result into true. For example, with a flag worth 0x10 and a mask of 0x30, 0x30 &amp;
        /// 0x10 = 0x10, so the feature is true. With a mask of 0x20 the AND is 0 and the feature is
        /// false. The lines do not depend on each other, so their order only matters where the same
        /// member is written twice.
        /// </summary>
        public override bool SetSupportedFeatures()
        {
            try
            {
                // The base must finish its own mapping first. If it returns false, nothing below
                // runs and this class's flags keep their previous values.
                if (!base.SetSupportedFeatures())
                    return false;

                #region All
                // PmSupported and HssSupported test the same Supported_3_1Ga flag against the same
                // mask, so they always come out equal from this method.
                PmSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_1Ga));
                _hssSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                  Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_1Ga));
                VlanSuppoted =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_1_50Ga));
                // AsymmetricSupported, SpectrumSupported and QoSrvSupported all depend on
                // Supported_3_2Ga. Moving one feature to another version means editing only its
                // own line.
                AsymmetricSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2Ga));
                SpectrumSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2Ga));
                QoSrvSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2Ga));
                GeoInformationSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2_60));
                Link32Supported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3Ga));
                DisablePoe =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3_10));
                RestoreBackupConfiguration =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3_30));
                // This tests against eNotSupported rather than a version flag, as Qos8Queues does
                // below. The result is true only if the mask shares a bit with that enum member's
                // value.
                RadioFrameSynchSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K
                                                                         .eNotSupported));
                // RestoreBackupConfiguration, ConsecutiveTimeSlots and NetworkId share
                // Supported_3_3_30.
                ConsecutiveTimeSlots =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3_30));
                Qos8Queues =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K
                                                                         .eNotSupported));
                NetworkId =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_3_30));
                VlanTpidSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_00));
                CapacityLicense =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_00));
                DynamicBandwidthAllocation =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_50));
                // PointToPointSupported, DelaySensitivitySupported, AntennaAutoSelectSupported and
                // _snmpV3Supported all follow Supported_3_4_70.
                PointToPointSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_70));
                DelaySensitivitySupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_70));
                AntennaAutoSelectSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_70));
                // _snmpV3Supported, like every underscore field assigned here but not declared in
                // this class, is inherited. Any value the base call gave it is replaced by this
                // line.
                _snmpV3Supported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_70));
                _aes256FeatureSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_80));
                UCBPFeatureSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_80));
                GpsDataSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_85));
                _ethHssSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_4_90));
                StrictQosSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_00));
                // This value holds only until SetSoftwareCapabilitiesFeatures runs, because that
                // method recomputes TtlSupported from Supported_4_6_00 and the TTLFeature
                // capability.
                TtlSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_00));
                MultiUserSnmpSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_00));
                _ipv6Supported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_05));
                // BsaAntennaSupported checks Supported_4_0_00 although it sits among the 3_5
                // lines. Each line reads the mask on its own, so its position has no effect.
                BsaAntennaSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_0_00));
                RssExtSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_50));
                CurrentRateSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_50));
                ManagedChangeBandSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_5_50));
                AcSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_6_00));
                _wifiSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_1_20));
                // _wifiSupported and _singleHsuModeSupported share Supported_4_1_20.
                _singleHsuModeSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_1_20));
                BsaAzimuthSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_1_50));
                BsaModeSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_1_60));
                // _sshSupported, Lan2Supported and _syncServiceSupported share Supported_4_2_00.
                _sshSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_00));
                Lan2Supported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_00));
                _syncServiceSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_00));
                // WiMaxSupported, _atpcSupported, RadiusSupported and AntennaDescription share
                // Supported_4_2_20.
                WiMaxSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_20));
                _atpcSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_20));
                RadiusSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_20));
                AntennaDescription =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_20));
                _sfpSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_30));
                CBw7and14Supported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_40));
                // Forced to false for every mask, replacing any value the base call set.
                // DelayedSensitivity is treated the same way further down.
                LicensesTableSupported = false;
                RssForMobilitySupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_40));

                SurveyViaEval =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_3_00));
                // Gen4Supported uses the same Supported_4_6_00 flag that
                // SetSoftwareCapabilitiesFeatures requires for TtlSupported.
                Gen4Supported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_6_00));
                // Always false here, whatever the mask holds. This is separate from
                // DelaySensitivitySupported, which follows Supported_3_4_70 above.
                DelayedSensitivity = false;
                ULCSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                 Convert.ToInt64(
                                                     SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_00));

                // This is a window check: the Supported_4_2_60 bits must be present and the
                // Supported_4_3_00 bits absent. A mask with 4_2_60 but not 4_3_00 gives true. Once
                // 4_3_00 is also set the result is false, even though 4_2_60 is still there.
                _linkQualityDetectionSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                                       Convert.ToInt64(
                                                                           SupportedFeaturesMp.eSupportedFeatures5K
                                                                               .Supported_4_2_60)) &&
                                                     !Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                                       Convert.ToInt64(
                                                                           SupportedFeaturesMp.eSupportedFeatures5K
                                                                               .Supported_4_3_00));

                // The same window applies with Supported_4_2_80 as the lower flag. The three lines
                // after the CommunityFile block use this exact condition, so these four flags
                // always agree after this method.
                _sysLogSupported = Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                                       Convert.ToInt64(
                                                                           SupportedFeaturesMp.eSupportedFeatures5K
                                                                               .Supported_4_2_80)) &&
                                                     !Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                                       Convert.ToInt64(
                                                                           SupportedFeaturesMp.eSupportedFeatures5K
                                                                               .Supported_4_3_00));

                // Community files are on either inside the 4_2_80-but-not-4_3_00 window or
                // whenever Supported_4_9_55 is set. For example, a mask with 4_2_80 and 4_3_00 but
                // no 4_9_55 fails both tests and lands in the else branch.
                if (Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                                       Convert.ToInt64(
                                                                           SupportedFeaturesMp.eSupportedFeatures5K
                                                                               .Supported_4_2_80)) &&
                                                     !Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                                       Convert.ToInt64(
                                                                           SupportedFeaturesMp.eSupportedFeatures5K
                                                                               .Supported_4_3_00)))
                {
                    CommunityFileSupported = true;
                }
                else if (Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                                       Convert.ToInt64(
                                                                           SupportedFeaturesMp.eSupportedFeatures5K
                                                                               .Supported_4_9_55)))
                {
                    CommunityFileSupported = true;
                }
                else
                {
                    // This explicit false clears any earlier true from a previous call with a
                    // different mask.
                    CommunityFileSupported = false;
                }

                // Same 4_2_80 window as _sysLogSupported.
                _stormProtectionSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_80)) &&
                    !Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                       Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K
                                                                          .Supported_4_3_00));

                // Same window again; this inherited field is therefore tied to the same mask bits
                // as storm protection.
                _radiusAuthenticationSupported =
                     Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                       Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_80)) &&
                     !Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                        Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K
                                                                            .Supported_4_3_00));

                // The last of the four flags driven by the 4_2_80-without-4_3_00 window.
                _accurateSpectrumAnalyzer =
                     Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                       Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_2_80)) &&
                     !Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                        Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K
                                                                            .Supported_4_3_00));

                // VoiceOverIp, _securityModeSupported and RadarMitigationSupported share
                // Supported_4_9_15.
                VoiceOverIp = Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                                Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_15));

                _securityModeSupported =
                     Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                       Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_15));

                RadarMitigationSupported =
                     Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                       Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_15));

                CompressedChangeBandSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_17));

                // _athenticator8021XSupported and DhcpOption82Supported share Supported_4_9_20.
                _athenticator8021XSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_20));

                DhcpOption82Supported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_20));

                // This field uses Supported_4_9_55, the same flag that opens the second branch of
                // the CommunityFile test.
                _dhcpConcatenatedSourcesSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_55));
                // Mir250Supported depends on Supported_4_9_58 alone.
                Mir250Supported =
                Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_58));
                // LimitedEhssSupported depends on Supported_4_9_60 alone and is not linked to
                // HssSupported or EthHssSupported.
                _limitedEhssSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_60));
                #endregion

                #region HiBrid
                // _hsuLongNameSupported also uses Supported_4_9_55.
                _hsuLongNameSupported =
                Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_55));
                #endregion

                // _mobilitySupported shares Supported_3_2_60 with GeoInformationSupported.
                _mobilitySupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_3_2_60));
                
                // This window starts at Supported_4_2_84 rather than 4_2_80 and also closes when
                // Supported_4_3_00 is set. A mask with 4_3_00 but without 4_9_75 leaves this flag
                // and the next one both false.
                _reportOperationsSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K
                                                                         .Supported_4_2_84)) &&
                    !Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                       Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K
                                                                          .Supported_4_3_00));

                // _reportOperationsNewVesrionSupported is independent of the window above. It
                // follows Supported_4_9_75, like CarrierDeviceDownloadSupported and
                // RadiusSnmpAuthenticationSupported below.
                _reportOperationsNewVesrionSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_75));
                
                // _securedSwuSupported and ExtendedImageSupported share Supported_4_9_70.
                _securedSwuSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_70));

                // Supported_4_9_35 switches on eight members at once: this one, _igmpSupported,
                // _pppoeAndDhcpFilteringSupported, _httpsSupported, Sha1Supported,
                // RadiusAccountingSupported, IsWaitingRequireBeforeOpenSecurity and
                // NasIdetifierSupported.
                _swuWithoutIpSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35));

                _igmpSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35));

                _pppoeAndDhcpFilteringSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35));

                ExtendedImageSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_70));

                CarrierDeviceDownloadSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_75));

                _httpsSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35));

                RadiusSnmpAuthenticationSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_75));

                // SwCapabilitySupported depends on Supported_4_9_50 alone.
                SwCapabilitySupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_50));

                // FullBackupRestoreSupportedByVer depends on Supported_4_9_80 alone.
                FullBackupRestoreSupportedByVer =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_80));

                Sha1Supported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35));

                RadiusAccountingSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35));

                IsWaitingRequireBeforeOpenSecurity =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35));

                NasIdetifierSupported =
                    Convert.ToBoolean(_supportedFeatures.SupportedMask &
                                      Convert.ToInt64(SupportedFeaturesMp.eSupportedFeatures5K.Supported_4_9_35));
                // Called once, after every assignment, so listeners are signalled only after the
                // whole mask has been applied. The catch path skips it.
                NotifyOfPropertiesChange();
                return true;
            }
            catch (Exception e)
            {
                // Any failure during the mapping is logged and reported as false instead of
                // propagating. Flags already assigned before the throw keep their new values.
                WmuxCommonCS.ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }
    }
}
