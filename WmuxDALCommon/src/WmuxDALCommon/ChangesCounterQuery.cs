/*
 * Defines two query types that each build a candidate list of MIB attributes, filter it, and
 * register the result in a shared map from query stage to attribute dictionary.
 * ChangesCounterCpesQuery fills the ChangesCounterCpesQuery stage with per-CPE attributes for
 * BtsPtp and BtsSector devices. ChangesCounterQuery fills the ChangesCounterLinkQuery stage with
 * link and system attributes for CpePtp and CpeDirectSector devices. Both follow the same
 * sequence: return if the stage key is present, build the list with the single index "0", pass it
 * through GetFilteredAttributes, keep the result in _attributes and add it only when non-empty.
 * Because the two stages use different keys, both classes can fill the same map.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon{
    /// <summary>
    /// Query type for the ChangesCounterCpesQuery stage. Apart from its last two entries it lists
    /// the same attributes, values and device types as CpeRegisterConfigQuery, with MirUpLink and
    /// MirDownLink in the other order and given as 2L, which equals 1L &lt;&lt; 1. The two
    /// sector-only protocol filters at 1L &lt;&lt; 38 are the extra entries.
    /// </summary>
    public class ChangesCounterCpesQuery : TypeQueryBase{
        /// <summary>
        /// Reads and writes only the ChangesCounterCpesQuery key of queries; a null queries throws
        /// at the ContainsKey call.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries){

            // Returning early avoids the exception Dictionary.Add would throw for a duplicate key;
            // _attributes then keeps whatever a previous call on this instance stored.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ChangesCounterCpesQuery)){
                return;
            }
            // Every attribute below uses this one-element index list.
            List<string> filter1 = new List<string> { "0" };
            // Values above bit 31 need the long literal: 1L << 38 is 274877906944, whereas an int
            // 1 << 38 would use a shift count of 6 and give 64. Entries listed with the same value
            // share it exactly; for example, MobilTypeInBts, MobilLevelInBts and
            // CpeDesiredRateIndex all carry 1L << 4, which is 16. HbsRssHoMobilityThreshold is
            // also tied to HandoverRssMechanizm, and the LinkQuality entries to
            // AdaptiveModulation. Each LinkQuality attribute is listed twice, once at 1L << 27
            // with SupportedToMask 0x40000000 and once at 1L << 40 without a mask.
            // CpeServiceCategory, the LinkQuality entries and both protocol filters name only
            // BtsSector.
            var attributes = new List<CMibAttribute>{
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.CpeNameInBts,filter1,
                    1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.CpeLocationInBts,filter1,
                    1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.CpeNumberOfTs,filter1,
                    1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector){
                    SupportedToMask = 0x80000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.MirUpLink,filter1,
                    2L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.MirDownLink,filter1,
                    2L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.AntennaAirTxMode,filter1,
                    1L << 2, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.MobilTypeInBts,filter1,
                    1L << 4, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.MobilLevelInBts,filter1,
                    1L << 4, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.CpeDesiredRateIndex,filter1,
                    1L << 4, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.MacAddrInBts,filter1,
                    1L << 7, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.CpeNumberOfTsUp,filter1,
                    1L << 9, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector){
                    SupportedToMask = 0x80000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.LanPortsConnection,filter1,
                    1L << 23, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.CpeServiceCategory,filter1,
                    1L << 24, MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.HbsRssHoMobilityThreshold,filter1,
                    1L << 26, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.HandoverRssMechanizm),
                
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.HsuNumOfResourcesDl,filter1,
                    1L << 31, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.HsuNumOfResourcesUl,filter1,
                    1L << 31, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.HsuResourceType,filter1,
                    1L << 31, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.HsuDelaySensitivity,filter1,
                    1L << 49, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.LinkQualityHsuActive, filter1,
                    1L << 27, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation){
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.LinkQualityHsuBaselineDownlink, filter1,
                    1L << 27, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation){
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.LinkQualityHsuBaselineUplink, filter1,
                    1L << 27, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation){
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.LinkQualityHsuActive, filter1,
                    1L << 40, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.LinkQualityHsuBaselineDownlink, filter1,
                    1L << 40, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.LinkQualityHsuBaselineUplink, filter1,
                    1L << 40, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation),

                 new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.ProtocolFilterDhcp, filter1,
                    1L <<38, MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterCpesQuery,
                    MibAttributes.ProtocolFilterPppoe,filter1,
                    1L <<38, MibDeviceTypes.BtsSector),
               
            };
            // The filtered result becomes both the inherited _attributes value and the dictionary
            // stored in queries for this stage.
            _attributes = GetFilteredAttributes(attributes);
            // Only a non-empty result is stored, so a stage that filters down to nothing leaves no
            // key and is built again on the next call.
            if (_attributes.Count > 0){
                // This Add runs only after the ContainsKey check for the same key, so a repeated
                // FillQuery on one map does not reach it with a duplicate.
                queries.Add(GlobalConsts.eQueryStages.ChangesCounterCpesQuery, _attributes);
            }
        }
    }
    /// <summary>
    /// Query type whose FillQuery checks and fills the ChangesCounterLinkQuery stage. Its
    /// attributes target CpePtp and CpeDirectSector devices rather than the BTS device types used
    /// by ChangesCounterCpesQuery.
    /// </summary>
    public class ChangesCounterQuery : TypeQueryBase{
        /// <summary>
        /// Adds the link stage to queries at most once per map, with the same early return and
        /// non-empty check as ChangesCounterCpesQuery.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries){
            // The guard tests the same key that the later Add uses, which keeps the Add from
            // throwing when this method is called again on a filled map.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ChangesCounterLinkQuery)){
                return;
            }
            // Single index "0" passed to every link attribute.
            List<string> filter1 = new List<string> { "0" };
            // 0x8000L equals 1L << 15; the four dual-stack values share that bit and are also
            // gated on the WelrevelDualStack feature. WiFiPowerMode is built with Activated set to
            // false, and ManagerIp takes a list of releases instead of a single feature.
            var attributes = new List<CMibAttribute>{
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.LinkName,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.SectorId,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.SysLocation,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.SysName,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.ChannelBW,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.IpAddress,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.SubnetMask,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                // **WelrevelDualStack**
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.IPStackMode,filter1,
                    0x8000L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),SwFeature.WelrevelDualStack),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.IPv6Address,filter1,
                    0x8000L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),SwFeature.WelrevelDualStack),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.IPv6SubnetPrefix,filter1,
                    0x8000L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),SwFeature.WelrevelDualStack),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.IPv6DefaultGateway,filter1,
                    0x8000L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),SwFeature.WelrevelDualStack),
                // **WelrevelDualStack**
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.Rfd,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.LinkWorkingMode,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.AntennaType,filter1,
                    1L, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)),
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.WiFiPowerMode,filter1,
                    1L << 12, (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),SwFeature.WiFiIntegration){
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.ChangesCounterLinkQuery,MibAttributes.ManagerIp,filter1,
                    1L << 39, 
                    new List<SwFeature> { SwFeature.FrameworkRelease4_6_37, SwFeature.FrameworkRelease4_7_37 },
                    (MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector))
            };
            // Whatever GetFilteredAttributes returns here replaces any earlier value of
            // _attributes on this instance.
            _attributes = GetFilteredAttributes(attributes);
            // If nothing survives filtering, ChangesCounterLinkQuery stays absent from queries and
            // a later call goes through the whole build again.
            if (_attributes.Count > 0){
                queries.Add(GlobalConsts.eQueryStages.ChangesCounterLinkQuery, _attributes);
            }
        }
    }
}
