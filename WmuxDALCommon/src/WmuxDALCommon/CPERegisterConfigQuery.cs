/*
 * Builds the set of MIB attributes read for the CPERegisterConfigQuery stage and registers it in a
 * shared map from query stage to attribute dictionary. Each candidate attribute is tied to that
 * stage, the single index "0", a long value and the device types it applies to. Some are also tied
 * to a software feature or a SupportedToMask value. The candidate list goes through
 * GetFilteredAttributes, and the result is stored in _attributes. It is added under the stage key
 * only when it holds at least one entry, and the key check at the start makes repeated FillQuery
 * calls on the same map return without adding anything.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon{
    /// <summary>
    /// Query type for the CPERegisterConfigQuery stage. Its attribute list matches
    /// ChangesCounterCpesQuery, except that the latter adds two protocol-filter attributes and
    /// writes 2L where this one writes 1L &lt;&lt; 1, which is the same value.
    /// </summary>
    public class CpeRegisterConfigQuery : TypeQueryBase{
        /// <summary>
        /// Reads and writes only the CPERegisterConfigQuery key of queries and leaves other stages
        /// in the map untouched; a null queries throws at the first ContainsKey call.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries){
            // Dictionary.Add throws on an existing key, so an already filled stage returns here;
            // in that case _attributes keeps whatever an earlier call stored.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.CPERegisterConfigQuery)){
                return;
            }
            // This one-element list is the filter passed to every attribute below.
            var filter1 = new List<string>{"0"};
            // The fourth argument is a long, which is why the shifts start from 1L: 1L << 49 is
            // 562949953421312, while an int 1 << 49 would mask the shift count to 17 and give
            // 131072. Entries that share a value, such as the three Hsu resource entries at 1L <<
            // 31, share it exactly. CpeServiceCategory and the LinkQuality entries list only
            // BtsSector. Each LinkQuality attribute appears twice: once at 1L << 27 with
            // SupportedToMask 0x40000000, and once at 1L << 40 with no mask.
            var attributes = new List<CMibAttribute>{

                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery, MibAttributes.CpeNameInBts,
                    filter1,
                    1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.CpeLocationInBts, filter1,
                    1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery, MibAttributes.CpeNumberOfTs,
                    filter1,
                    1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector){
                    SupportedToMask = 0x80000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.MirDownLink, filter1,
                    1L << 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery, MibAttributes.MirUpLink, filter1,
                    1L << 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.AntennaAirTxMode, filter1,
                    1L << 2, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.MobilTypeInBts, filter1,
                    1L << 4, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.MobilLevelInBts, filter1,
                    1L << 4, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.CpeDesiredRateIndex, filter1,
                    1L << 4, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.MacAddrInBts,filter1,
                    1L << 7, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.CpeNumberOfTsUp,filter1,
                    1L << 9, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector){
                    SupportedToMask = 0x80000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.LanPortsConnection,filter1,
                    1L << 23, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.CpeServiceCategory,filter1,
                    1L << 24, MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.HbsRssHoMobilityThreshold,filter1,
                    1L << 26, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.HandoverRssMechanizm),
                
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.HsuNumOfResourcesDl,filter1,
                    1L << 31, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.HsuNumOfResourcesUl,filter1,
                    1L << 31, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.HsuResourceType,filter1,
                    1L << 31, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.HsuDelaySensitivity,filter1,
                    1L << 49, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.LinkQualityHsuActive, filter1,
                    1L << 27, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation){
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.LinkQualityHsuBaselineDownlink, filter1,
                    1L << 27, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation){
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.LinkQualityHsuBaselineUplink, filter1,
                    1L << 27, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation){
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.LinkQualityHsuActive, filter1,
                    1L << 40, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.LinkQualityHsuBaselineDownlink, filter1,
                    1L << 40, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation),
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterConfigQuery,
                    MibAttributes.LinkQualityHsuBaselineUplink, filter1,
                    1L << 40, MibDeviceTypes.BtsSector, SwFeature.AdaptiveModulation)

            };
            // GetFilteredAttributes decides which candidates remain; its result replaces the
            // inherited _attributes field and is the value placed in queries.
            _attributes = GetFilteredAttributes(attributes);
            // An empty result adds no key, so a later call on the same map rebuilds and filters
            // the list again instead of returning early.
            if (_attributes.Count > 0){
                queries.Add(GlobalConsts.eQueryStages.CPERegisterConfigQuery, _attributes);
            }
        }
    }
}
