// Feature masks of the 5K (multipoint) units by agent version: the project's own class that
// SupportMp (008) and the 009 Support* classes read (SupportedFeaturesMp.eSupportedFeatures5K).
// Built on the pattern of SupportedFeaturesSavanna: one bit a release, a release's mask holds its
// own bit and all earlier ones, and the table maps agent versions (major * 100 + minor) to masks.
// The release order and bit numbers were worked out from the code: the query catalogue's
// attributes carry the same bits as the flags that gate the same data (GPS data 2^12, user
// management 2^14, ATPC 2^24, link quality 2^27..2^30, RADIUS 2^28..2^30 and 2^45, automatic
// re-alignment 2^30, compressed band 2^34, software capabilities 2^39, bridge table and secured
// upgrade 2^44); the agent versions named in the code (AV_3_4 = 3055, AV_3_4_80 = 3070,
// AV_4_2 = 3135, AV_4_9 = 3170, AV_4_9_35 = 3190, AV_4_9_75 = 3315, AV_5_0_50 = 3325, ...)
// fix those releases; the feature names are the releases whose flags they replace line by line
// (SupportBts against SupportBtsSwu, SupportCpe against SupportCpeSwu). Releases that no name
// in the code marks (2^3, 2^37, 2^38, 2^43, 2^47, 2^48) carry assumed numbers.
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Gives SupportedFeaturesBase the 5K data. eSupportedFeatures5K holds one bit per release,
    /// plus feature names that share those bits. eSNMPAgentVersions5K holds the agent version of
    /// each release. The two overrides below turn them into a version-to-mask table and a lookup of
    /// the newest known version of a major.
    /// </summary>
    public class SupportedFeaturesMp : SupportedFeaturesBase
    {
        /// <summary>The bit that each release adds, and the features that came with it.</summary>
        public enum eSupportedFeatures5K : long
        {
            /// <summary>
            /// Release bit n pairs with the n-th smallest value of eSNMPAgentVersions5K, because
            /// InitSupportedFeaturesTable sets bit n while walking those versions in ascending
            /// order. A new release therefore needs an entry in both enums at the same position;
            /// for example, bit 8 here pairs with 3055 at position 8.
            /// </summary>
            Supported_3_1Ga = 1L << 0,
            Supported_3_1_50Ga = 1L << 1,
            Supported_3_2Ga = 1L << 2,
            Supported_3_2_50 = 1L << 3,
            Supported_3_2_60 = 1L << 4,
            Supported_3_3Ga = 1L << 5,
            Supported_3_3_10 = 1L << 6,
            Supported_3_3_30 = 1L << 7,
            Supported_3_4_00 = 1L << 8,
            Supported_3_4_50 = 1L << 9,
            Supported_3_4_70 = 1L << 10,
            Supported_3_4_80 = 1L << 11,
            Supported_3_4_85 = 1L << 12,
            Supported_3_4_90 = 1L << 13,
            Supported_3_5_00 = 1L << 14,
            Supported_3_5_05 = 1L << 15,
            Supported_3_5_50 = 1L << 16,
            Supported_3_6_00 = 1L << 17,
            Supported_4_0_00 = 1L << 18,
            Supported_4_1_00 = 1L << 19,
            Supported_4_1_20 = 1L << 20,
            Supported_4_1_50 = 1L << 21,
            Supported_4_1_60 = 1L << 22,
            Supported_4_2_00 = 1L << 23,
            Supported_4_2_20 = 1L << 24,
            Supported_4_2_30 = 1L << 25,
            Supported_4_2_40 = 1L << 26,
            Supported_4_2_60 = 1L << 27,
            Supported_4_2_80 = 1L << 28,
            Supported_4_2_84 = 1L << 29,
            Supported_4_3_00 = 1L << 30,
            Supported_4_6_00 = 1L << 31,
            Supported_4_9_00 = 1L << 32,
            Supported_4_9_15 = 1L << 33,
            Supported_4_9_17 = 1L << 34,
            Supported_4_9_20 = 1L << 35,
            Supported_4_9_35 = 1L << 36,
            Supported_4_9_40 = 1L << 37,
            Supported_4_9_45 = 1L << 38,
            Supported_4_9_50 = 1L << 39,
            Supported_4_9_55 = 1L << 40,
            Supported_4_9_58 = 1L << 41,
            Supported_4_9_60 = 1L << 42,
            Supported_4_9_65 = 1L << 43,
            Supported_4_9_70 = 1L << 44,
            Supported_4_9_75 = 1L << 45,
            Supported_4_9_80 = 1L << 46,
            Supported_5_0_00 = 1L << 47,
            Supported_5_0_20 = 1L << 48,
            Supported_5_0_50 = 1L << 49,

            // Features, by the release that brought them.
            HSS_SUPPORTED = Supported_3_1Ga,
            /// <summary>
            /// Each alias has the same value as its release member, so testing a mask against an
            /// alias is the same test as against the release. For such shared values, Enum.ToString
            /// and Enum.GetName may return any of the names that share it.
            /// </summary>
            EthernetHssSupported = Supported_3_1Ga,
            FEATURE_PM = Supported_3_1Ga,
            VLAN_SUPPORTED = Supported_3_1_50Ga,
            TrustedVlanBasicSupported = Supported_3_1_50Ga,
            FEATURE_VLAN = Supported_3_1_50Ga,
            ASYMMETRIC_SUPPORTED = Supported_3_2Ga,
            AsymmetricSchedulingSupported = Supported_3_2Ga,
            FEATURE_ASYMMETRIC_CHLB = Supported_3_2Ga,
            GEO_INFORMATION_SUPPORTED = Supported_3_2_60,
            GeoLocationSupported = Supported_3_2_60,
            FEATURE_HW_ID = Supported_3_2_60,
            TwoLinksSupported = Supported_3_3Ga,
            FEATURE_MOBILITY = Supported_3_3Ga,
            DisablePOESupported = Supported_3_3_10,
            FEATURE_DISABLE_POE = Supported_3_3_10,
            RestoreBackupConfigurationSupported = Supported_3_3_30,
            FEATURE_MOBILITY_STRATEGY = Supported_3_3_30,
            VlanTpidSupported = Supported_3_4_00,
            FEATURE_ASYMMETRIC_KEY_GEN = Supported_3_4_00,
            ShapingSupported = Supported_3_4_50,
            FEATURE_EXTENDED_CHLB = Supported_3_4_50,
            PointToPointSupported = Supported_3_4_70,
            FEATURE_WDS = Supported_3_4_70,
            SNMPV3_SUPPORTED = Supported_3_4_70,
            UCBPSupported = Supported_3_4_80,
            FEATURE_MOBILITY_STRATEGY_TDD = Supported_3_4_80,
            /// <summary>
            /// GpsDataSupported is bit 12, so a table mask holds it from 3075 upward: the release
            /// at position 12 and every later one set bits 0 to 12.
            /// </summary>
            GpsDataSupported = Supported_3_4_85,
            FEATURE_GPS_DATA = Supported_3_4_85,
            EncryptSupported = Supported_3_4_90,
            ETH_HSS_SUPPORTED = Supported_3_4_90,
            MaxSchedGapSupported = Supported_3_5_00,
            FEATURE_BIND_CHBW = Supported_3_5_00,
            FEATURE_SEQ_ACK = Supported_3_5_00,
            MULTI_USER_SNMP_SUPPORTED = Supported_3_5_00,
            SecureOnlySnmp = Supported_3_5_05,
            FEATURE_CLASSIC_PRIORITY = Supported_3_5_05,
            IPV6_SUPPORTED = Supported_3_5_05,
            RssExtSupported = Supported_3_5_50,
            FEATURE_ENHANCED_WISE = Supported_3_5_50,
            AcSupported = Supported_3_6_00,
            FEATURE_QPSK_FEC = Supported_3_6_00,
            BsaAntennaProfileSupported = Supported_4_0_00,
            FEATURE_BSA_ANTENNA_SUPPORTED = Supported_4_0_00,
            FEATURE_SPECTRUM_SIGNATURE = Supported_4_1_00,
            WifiSupported = Supported_4_1_20,
            FEATURE_NEW_FREQ_LIST_FORMAT = Supported_4_1_20,
            WIFI_SUPPORTED64 = Supported_4_1_20,
            FEATURE_UGS = Supported_4_1_20,
            BsaAzimuthSupported = Supported_4_1_50,
            BsaModeSupported = Supported_4_1_60,
            FEATURE_BSA_MODE_SUPPORTED = Supported_4_1_60,
            SyncUcdInfoSaveSupported = Supported_4_2_00,
            FEATURE_SSH = Supported_4_2_00,
            LAN2_SUPPORTED64 = Supported_4_2_00,
            TRANSPARENT_CLOCK_SUPPORTED64 = Supported_4_2_00,
            IpSecSupported = Supported_4_2_20,
            FEATURE_PRECISE_CHBW = Supported_4_2_20,
            PHASE_SHIFT_SUPPORTED = Supported_4_2_20,
            LagSupported = Supported_4_2_30,
            FEATURE_HBSS = Supported_4_2_30,
            SFP_SUPPORTED64 = Supported_4_2_30,
            CBw7and14Supported = Supported_4_2_40,
            FEATURE_TDD_SUPPORTED = Supported_4_2_40,
            SnmpProxySupported = Supported_4_2_60,
            DebugPortSupported = Supported_4_2_80,
            FEATURE_SYSLOG = Supported_4_2_80,
            Tv170Supported = Supported_4_2_84,
            FEATURE_EXTENDED_SPECTRUM_SCAN = Supported_4_2_84,
            ExtendedCapabilitySupported = Supported_4_3_00,
            CAT2_COIN_STATUS = Supported_4_3_00,
            FEATURE_AUTO_RE_ALIGNMENT = Supported_4_3_00,
            FocusPointSupported = Supported_4_6_00,
            FEATURE_L2_FW_IMAGE_ERASE_BUTTON = Supported_4_6_00,
            CuDelaySupported = Supported_4_9_00,
            FEATURE_HBSS_NEW = Supported_4_9_00,
            PreCondition = Supported_4_9_15,
            FEATURE_DFS_SYNC_SMI_WORKAROUND = Supported_4_9_15,
            AVBuildSupported = Supported_4_9_17,
            FEATURE_STRICT_HTTPS = Supported_4_9_17,
            SntpSupported = Supported_4_9_20,
            SecuredHttpSupported = Supported_4_9_35,
            FEATURE_SWU_WITHOUT_SETTING_IP = Supported_4_9_35,
            L2FilterSupported = Supported_4_9_50,
            QC_AGG_ELEMENTS = Supported_4_9_50,
            SW_UPGRADE_CAPABILITY_SUPPORTED64 = Supported_4_9_50,
            DhcpConcatenatedOptionsSupported = Supported_4_9_55,
            FEATURE_EVENT_LOG = Supported_4_9_55,
            Mir250Supported = Supported_4_9_58,
            LimitedEhssSupported = Supported_4_9_60,
            ChangeBand2Supported = Supported_4_9_70,
            FEATURE_STRICT_QOS_SET = Supported_4_9_70,
            WlanBasedCloudSyncSupported = Supported_4_9_75,
            QC_SH_ALIGN_FROM_STEEL_YARD = Supported_4_9_75,
            USER_MGMT_SUPPORTED64 = Supported_4_9_75,
            VlanInIGMPSupported = Supported_4_9_80,

            // Must be above every mask: no release has it.
            eNotSupported = 1L << 50,
            /// <summary>
            /// These names test false against every table mask. The versions enum has 50 members,
            /// so the highest bit the table ever sets is 49, just below this bit 50. A 51st release
            /// would set bit 50 and make both names test true.
            /// </summary>
            FrameSynchSupported = eNotSupported,
            FEATURE_QOS_8Q = eNotSupported
        }

        /// <summary>Agent version (major * 100 + minor) of each release, in release order.</summary>
        protected enum eSNMPAgentVersions5K
        {
            /// <summary>
            /// Enum.GetValues returns these sorted by value, so numeric order, not declaration
            /// order, decides which release bit each version gets. Values must be unique and must
            /// ascend in the same order as the releases of eSupportedFeatures5K.
            /// </summary>
            eAgentVersion_3_1Ga = 3010,
            eAgentVersion_3_1_50Ga = 3015,
            eAgentVersion_3_2Ga = 3020,
            eAgentVersion_3_2_50 = 3025,
            eAgentVersion_3_2_60 = 3030,
            eAgentVersion_3_3Ga = 3035,
            eAgentVersion_3_3_10 = 3040,
            eAgentVersion_3_3_30 = 3050,
            eAgentVersion_3_4_00 = 3055,
            eAgentVersion_3_4_50 = 3060,
            eAgentVersion_3_4_70 = 3065,
            eAgentVersion_3_4_80 = 3070,
            eAgentVersion_3_4_85 = 3075,
            eAgentVersion_3_4_90 = 3080,
            eAgentVersion_3_5_00 = 3085,
            eAgentVersion_3_5_05 = 3090,
            eAgentVersion_3_5_50 = 3095,
            /// <summary>
            /// 3099 is the largest value with major 30, so GetLastSupportedVersion(30) returns it.
            /// The next release starts major 31 at 3105.
            /// </summary>
            eAgentVersion_3_6_00 = 3099,
            eAgentVersion_4_0_00 = 3105,
            eAgentVersion_4_1_00 = 3110,
            eAgentVersion_4_1_20 = 3115,
            eAgentVersion_4_1_50 = 3120,
            eAgentVersion_4_1_60 = 3125,
            eAgentVersion_4_2_00 = 3135,
            eAgentVersion_4_2_20 = 3140,
            eAgentVersion_4_2_30 = 3145,
            eAgentVersion_4_2_40 = 3147,
            eAgentVersion_4_2_60 = 3150,
            eAgentVersion_4_2_80 = 3155,
            eAgentVersion_4_2_84 = 3158,
            eAgentVersion_4_3_00 = 3160,
            eAgentVersion_4_6_00 = 3165,
            eAgentVersion_4_9_00 = 3170,
            eAgentVersion_4_9_15 = 3175,
            eAgentVersion_4_9_17 = 3180,
            eAgentVersion_4_9_20 = 3185,
            eAgentVersion_4_9_35 = 3190,
            eAgentVersion_4_9_40 = 3195,
            eAgentVersion_4_9_45 = 3205,
            eAgentVersion_4_9_50 = 3210,
            eAgentVersion_4_9_55 = 3220,
            eAgentVersion_4_9_58 = 3225,
            eAgentVersion_4_9_60 = 3230,
            eAgentVersion_4_9_65 = 3240,
            /// <summary>
            /// 3310 follows 3240 directly, and the interim 3305 falls in that gap, so it takes the
            /// mask of 3240 (bits 0 to 43).
            /// </summary>
            eAgentVersion_4_9_70 = 3310,
            eAgentVersion_4_9_75 = 3315,
            eAgentVersion_4_9_80 = 3318,
            eAgentVersion_5_0_00 = 3320,
            eAgentVersion_5_0_20 = 3322,
            eAgentVersion_5_0_50 = 3325,
        }

        // UpdateSupportedFeatures refuses a minor version of 0, so no number here ends in 00.
        /// <summary>Builds of other lines that report a version between two releases: they get the mask of the release before.</summary>
        private static readonly int[] InterimAgentVersions = { 3152, 3153, 3181, 3182, 3305 };

        /// <summary>
        /// Returns the highest known version with the given major. Taking the multiplier as 100, as
        /// the versions are written: for major 32 the loop keeps 3240, and for a major above 33 the
        /// method returns 3325. For a major with no known version, it returns majorAgentVersion *
        /// MAJOR_AGENT_VERSION_MULT unchanged.
        /// </summary>
        protected override int GetLastSupportedVersion(int majorAgentVersion)
        {
            try
            {
                // The start value is the major with minor 0. Any known version of that major is at
                // least this large, so it is returned only when no version of that major matches.
                int lastVer = majorAgentVersion * MAJOR_AGENT_VERSION_MULT;
                Array versionArray = Enum.GetValues(typeof(eSNMPAgentVersions5K));
                // The last element of the sorted array is the highest known version, 3325.
                int last = Convert.ToInt32(versionArray.GetValue(versionArray.Length - 1));
                // A major above every known one: the newest known release.
                if (last / MAJOR_AGENT_VERSION_MULT < majorAgentVersion)
                    return last;
                foreach (eSNMPAgentVersions5K val in versionArray)
                {
                    // Convert.ToInt32 reads the underlying int of the boxed enum value.
                    int arrItem = Convert.ToInt32(val);
                    // Integer division drops the minor, so 3205 / 100 gives 32, and the scan keeps
                    // the largest value with that major.
                    if (arrItem / MAJOR_AGENT_VERSION_MULT == majorAgentVersion && arrItem > lastVer)
                        lastVer = arrItem;
                }
                return lastVer;
            }
            catch (Exception ex)
            {
                // On any failure, the method logs and returns 0, which is below every table key.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return 0;
            }
        }

        /// <summary>
        /// Rebuilds the table from scratch. Each release version maps to the mask of all bits up to
        /// its own, and each interim version maps to the mask of the release just below it.
        /// </summary>
        protected override void InitSupportedFeaturesTable()
        {
            try
            {
                // The existing list is reused and cleared, so the table can be built again.
                // Without Clear, the Adds below would throw on keys already present.
                if (_supportedFeaturesTable == null)
                    _supportedFeaturesTable = new SortedList<int, long>();
                else
                    _supportedFeaturesTable.Clear();

                // previous holds the mask of the release handled in the last pass, which the
                // interim versions receive; on the first pass it is 0.
                long mask = 0;
                long previous = 0;
                var versions = (eSNMPAgentVersions5K[])Enum.GetValues(typeof(eSNMPAgentVersions5K));
                for (int bit = 0; bit < versions.Length; bit++)
                {
                    // The mask is cumulative: the release at position n gets bits 0 to n, so 3020
                    // at position 2 gets 0b111 = 7. The shift count is taken modulo 64, so
                    // positions past 63 would reuse low bits.
                    mask |= 1L << bit;
                    int version = (int)versions[bit];
                    // An interim value is added in the pass of the first release above it, with
                    // the mask of the release below. For example, 3152 and 3153 sit between 3150
                    // and 3155 and get bits 0 to 27, while 3181 and 3182 get bits 0 to 34. A value
                    // above 3325 or equal to a release is never added, and one below 3010 would
                    // get mask 0.
                    foreach (int interim in InterimAgentVersions)
                        if (interim < version && (bit == 0 || interim > (int)versions[bit - 1]))
                            _supportedFeaturesTable.Add(interim, previous);
                    // SortedList keeps its keys in order whatever the insertion order. Add throws
                    // on a key already present, for example an interim value listed twice.
                    _supportedFeaturesTable.Add(version, mask);
                    previous = mask;
                }
            }
            catch (Exception ex)
            {
                // An exception leaves the table holding only the entries added before it, and the
                // method returns normally.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
