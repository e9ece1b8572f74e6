/*
 * Builds, for each device query stage, the list of MIB attributes to request, and registers it in
 * a shared map from stage to attributes. Every class follows the same steps in FillQuery. It
 * returns at once if its stage key is already in the map. Otherwise it lists CMibAttribute entries
 * tagged with that stage, passes the list through the inherited GetFilteredAttributes, stores the
 * result in the inherited _attributes field, and adds it under the stage key only when the result
 * is non-empty. The ten classes each write a different stage key, so one map can be filled by all
 * of them in any order.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// Requests the VLAN table attributes for BtsPtp and BtsSector devices under
    /// eConfigDataVlanStage: twelve entries built active and eleven Vlan2 counterparts built with
    /// Activated set to false.
    /// </summary>
    public class VlanConfigDataQuery : TypeQueryBase
    {
        /// <summary>
        /// Reads queries and may write to it; _attributes is overwritten on every call that gets
        /// past the guard, so it only reflects the latest call.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Dictionary.Add throws ArgumentException on a duplicate key, so this check lets
            // FillQuery run again, or after another filler, without failing; an entry already
            // present is left as it was.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eConfigDataVlanStage))
            {
                return;
            }

            // Index "0" is the single instance requested for every VLAN attribute; the same list
            // object is handed to all 23 entries built below.
            List<string> nulMibIndex = new List<string>() { "0"};
            // The fourth constructor argument is 4 for the first nine entries, 32 for the untagged
            // bitmap, 256 for the provider TPID pair and 8388608 for every Vlan2 entry; the Vlan2
            // entries also set Activated = false through an object initializer, which runs after
            // the constructor.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){

            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTableTag, nulMibIndex, 4,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTabelPriority, nulMibIndex, 4,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
           new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTblMajorMode, nulMibIndex, 4,
               MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTblEgressMode, nulMibIndex, 4,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTblIngressMode, nulMibIndex, 4,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTblEgressFilter1, nulMibIndex, 4,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTblEgressFilter2, nulMibIndex, 4,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTblEgressFilter3, nulMibIndex, 4,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTblEgressFilter4, nulMibIndex, 4,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanTblUntagFilteredBitmap, nulMibIndex, 32,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanProviderTPID, nulMibIndex, 256,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.VlanProviderTPIDList, nulMibIndex, 256,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TableTag, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TabelPriority, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
           new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TblMajorMode, nulMibIndex, 8388608,
               MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TblEgressMode, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TblIngressMode, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TblEgressFilter1, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TblEgressFilter2, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TblEgressFilter3, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TblEgressFilter4, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2TblUntagFilteredBitmap, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataVlanStage, MibAttributes.Vlan2ProviderTPID, nulMibIndex, 8388608,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector) {Activated = false},

            };

            // The raw list goes through the inherited filter, and the filtered result, a
            // dictionary keyed by string, is what gets registered, not the list built above.
            _attributes = GetFilteredAttributes(attributes);

            // An empty filtered set leaves the stage key out of queries, so the guard above will
            // not block a later call; for example, if none of the 23 entries survive filtering,
            // nothing is added and a second call rebuilds and refilters the list.
            if (_attributes.Count > 0)
            {
                // Add stores a reference, so the map and _attributes point to the same dictionary
                // until the next call reassigns the field.
                queries.Add(GlobalConsts.eQueryStages.eConfigDataVlanStage, _attributes);
            }

        }

    }

    /// <summary>
    /// Requests the CpeGeoLocationInBts attribute for BtsPtp and BtsSector devices under the
    /// GeoInformationAgent stage.
    /// </summary>
    public class GeoInformationCpeInHbsQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // The guard key and the stage passed to the attribute are the same value; changing one
            // without the other would let a second call add the key again and throw.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.GeoInformationAgent))
            {
                return;
            }

            // Index "0" is the only instance requested.
            List<string> nulMibIndex = new List<string>() { "0" };
            // One entry, with fourth argument 16.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){
            new CMibAttribute(GlobalConsts.eQueryStages.GeoInformationAgent, MibAttributes.CpeGeoLocationInBts, nulMibIndex, 16,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
        };

            // The single entry is either kept or dropped by the filter; there is no partial
            // result.
            _attributes = GetFilteredAttributes(attributes);

            // If the entry is filtered out, GeoInformationAgent stays absent from queries.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.GeoInformationAgent, _attributes);
            }
        }
    }

    /// <summary>
    /// Requests the CpeNumberOfTs, CpeNumberOfTsUp and HsuResourceType attributes for BtsPtp and
    /// BtsSector devices under eTimmiComponentUpDownStage.
    /// </summary>
    public class RegisteredIndiciesQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Skips the build when another caller has already registered this stage, avoiding the
            // duplicate-key exception from Add.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eTimmiComponentUpDownStage))
            {
                return;
            }

            // All three entries use index "0".
            List<string> nulMibIndex = new List<string>() { "0" };
            // The two timeslot entries get SupportedToMask = MASK_SIGNED_OID through object
            // initializers; HsuResourceType keeps whatever the constructor sets. Its 0x80000000
            // argument is above int.MaxValue, so the parameter it binds to cannot be a signed
            // 32-bit int.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){
               new CMibAttribute(GlobalConsts.eQueryStages.eTimmiComponentUpDownStage, MibAttributes.CpeNumberOfTs, nulMibIndex, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
                {SupportedToMask = WmuxCommonCS.GlobalConsts.MASK_SIGNED_OID},
                 new CMibAttribute(GlobalConsts.eQueryStages.eTimmiComponentUpDownStage, MibAttributes.CpeNumberOfTsUp, nulMibIndex, 512, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
                    {SupportedToMask = WmuxCommonCS.GlobalConsts.MASK_SIGNED_OID},
                new CMibAttribute(GlobalConsts.eQueryStages.eTimmiComponentUpDownStage, MibAttributes.HsuResourceType, nulMibIndex, 0x80000000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
            };

            // The filter may keep any subset of the three entries.
            _attributes = GetFilteredAttributes(attributes);

            // With zero survivors the stage is not added; one or more survivors are added as a
            // single dictionary.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.eTimmiComponentUpDownStage, _attributes);
            }
        }

    }

    /// <summary>
    /// Requests QoS configuration attributes for BtsSector devices only, under eConfigDataQosStage;
    /// the PTP variant below writes a different stage key, so both can sit in the same map.
    /// </summary>
    public class QosConfigDataSectorQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early when the sector QoS stage is already present, so Add below never sees
            // a duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eConfigDataQosStage))
            {
                return;
            }

            // Every sector QoS entry uses index "0", unlike the PTP query, which splits its
            // entries between "0" and "1".
            List<string> nulMibIndex = new List<string>() { "0" };
            // Sixteen entries: eleven with argument 8, four TTL and strict entries with 16384, and
            // QoSConfVoIPSupport with 0x200000000. That literal is past the 32-bit unsigned range,
            // so the constructor parameter must accept values wider than 32 bits. The two TTL
            // entries also set SupportedToMask = MASK_SIGNED_OID.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosCpeAdminState, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
           new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosDownMir, nulMibIndex, 8,
               MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosDownWeight, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosUpMir, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosUpWeight, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosMode, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosDiffServPriorities, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosVlanPriorities, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QosMaxRtQueueWeight, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.MirUpLink, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.MirDownLink, nulMibIndex, 8,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QoSUpTtlMs, nulMibIndex, 16384,
                MibDeviceTypes.BtsSector)  {SupportedToMask = WmuxCommonCS.GlobalConsts.MASK_SIGNED_OID},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QoSDownTtlMs, nulMibIndex, 16384,
                MibDeviceTypes.BtsSector)  {SupportedToMask = WmuxCommonCS.GlobalConsts.MASK_SIGNED_OID},
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QoSDownStrict, nulMibIndex, 16384,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QoSUpStrict, nulMibIndex, 16384,
                MibDeviceTypes.BtsSector),
            new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataQosStage, MibAttributes.QoSConfVoIPSupport, nulMibIndex, 0x200000000,
                MibDeviceTypes.BtsSector)
            };

            // The filtered result replaces whatever _attributes held from an earlier call on this
            // object.
            _attributes = GetFilteredAttributes(attributes);

            // An empty result registers nothing, so eConfigDataQosStage stays absent from queries.
            if (_attributes.Count > 0)
            {
                // Adds under the same stage that every entry above is tagged with.
                queries.Add(GlobalConsts.eQueryStages.eConfigDataQosStage, _attributes);
            }

        }

    }

    /// <summary>
    /// Requests QoS configuration attributes for BtsPtp devices under eConfigDataPtpQosStage. It
    /// reuses most of the attribute names from the sector query but with other indices and
    /// arguments, and leaves out QoSConfVoIPSupport.
    /// </summary>
    public class QosConfigDataPtpQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early if the PTP QoS stage is already registered, so Add below never sees a
            // duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eConfigDataPtpQosStage))
            {
                return;
            }

            // Index "0" is used only for the first four entries: QosMode, the two priority maps
            // and QosMaxRtQueueWeight.
            List<string> nulMibIndex = new List<string>() { "0" };
            List<string> rzrIdMibIndex = new List<string>() { "1" }; //rz id has index 1 in ptp Qos

            // Fifteen entries in all: four at index "0", all with argument 1, and eleven at
            // rzrIdMibIndex. Of those eleven, seven use 1 and the two TTL and two strict entries
            // use 0x4000, which equals the 16384 the sector query passes for the same four
            // attributes.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){ //common for Ptp
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosMode, nulMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosDiffServPriorities, nulMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosVlanPriorities, nulMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosMaxRtQueueWeight, nulMibIndex, 1, MibDeviceTypes.BtsPtp),
                //rz Id index = 1
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosCpeAdminState, rzrIdMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosDownMir, rzrIdMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosDownWeight, rzrIdMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosUpMir, rzrIdMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QosUpWeight, rzrIdMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.MirUpLink, rzrIdMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.MirDownLink, rzrIdMibIndex, 1, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QoSUpTtlMs, rzrIdMibIndex, 0x4000, MibDeviceTypes.BtsPtp) {SupportedToMask = WmuxCommonCS.GlobalConsts.MASK_SIGNED_OID},
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QoSDownTtlMs, rzrIdMibIndex, 0x4000,MibDeviceTypes.BtsPtp){SupportedToMask = WmuxCommonCS.GlobalConsts.MASK_SIGNED_OID},
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QoSDownStrict, rzrIdMibIndex, 0x4000, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, MibAttributes.QoSUpStrict, rzrIdMibIndex, 0x4000, MibDeviceTypes.BtsPtp),

            };

            // The filter sees all fifteen entries together, whatever their index.
            _attributes = GetFilteredAttributes(attributes);

            // An empty filtered set leaves eConfigDataPtpQosStage unregistered.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.eConfigDataPtpQosStage, _attributes);
            }

        }

    }

}

namespace WmuxDALCommon
{


    /// <summary>
    /// Requests MobilTypeInBts and MobilLevelInBts under eMobilityLevelsStructureStage; it is the
    /// only query here that also lists BtsUpload among its device types.
    /// </summary>
    public class MobilityLevelsStructureQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early if the mobility stage is already registered, so Add below never sees a
            // duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eMobilityLevelsStructureStage))
            {
                return;
            }

            List<string> nulMibIndex = new List<string>() { "0" };
            // Both entries use index "0" and argument 32.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){

            new CMibAttribute(GlobalConsts.eQueryStages.eMobilityLevelsStructureStage, MibAttributes.MobilTypeInBts, nulMibIndex, 32,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.BtsUpload),
            new CMibAttribute(GlobalConsts.eQueryStages.eMobilityLevelsStructureStage, MibAttributes.MobilLevelInBts, nulMibIndex, 32,
                MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.BtsUpload),

            };

            // The filter may keep one, both or neither of the two entries.
            _attributes = GetFilteredAttributes(attributes);

            // If neither survives, the stage is not registered.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.eMobilityLevelsStructureStage, _attributes);
            }

        }

    }

}

namespace WmuxDALCommon
{
    /// <summary>
    /// Requests HssNumOfAssociatedCU under eHssPreAssociatedStage for BtsPtp and BtsSector; unlike
    /// the other three HSS queries, it does not list Gsu or Isu.
    /// </summary>
    public class HssPreAssociatedQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early if the stage is already registered, so Add below never sees a
            // duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eHssPreAssociatedStage))
            {
                return;
            }

            List<string> nulMibIndex = new List<string>() { "0" };
            // The sixth constructor argument, SwFeature.eHSS, is passed only by the four HSS
            // queries; all other entries in this file use the five-argument form. All four HSS
            // entries use argument 8192.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){
                new CMibAttribute(GlobalConsts.eQueryStages.eHssPreAssociatedStage, MibAttributes.HssNumOfAssociatedCU, nulMibIndex, 8192, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector,SwFeature.eHSS)
            };

            // The device-type mask and the SwFeature value are both inputs to this filter.
            _attributes = GetFilteredAttributes(attributes);

            // With the single entry filtered out, nothing is added for this stage.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.eHssPreAssociatedStage, _attributes);
            }

        }

    }

    /// <summary>
    /// Requests HssAssosiatedCUDescription under eHssAssociatedStage for BtsPtp, BtsSector, Gsu and
    /// Isu.
    /// </summary>
    public class HssAssociatedQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early if the stage is already registered, so Add below never sees a
            // duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eHssAssociatedStage))
            {
                return;
            }

            List<string> nulMibIndex = new List<string>() { "0" };
            // One entry at index "0", built with the same argument and SwFeature as the other HSS
            // queries, but with the wider device list.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){
                new CMibAttribute(GlobalConsts.eQueryStages.eHssAssociatedStage, MibAttributes.HssAssosiatedCUDescription, nulMibIndex, 8192, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu,SwFeature.eHSS)
            };

            // The filtered result replaces _attributes from any earlier call on this object.
            _attributes = GetFilteredAttributes(attributes);

            // An empty result registers nothing, so eHssAssociatedStage stays absent from queries.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.eHssAssociatedStage, _attributes);
            }

        }

    }

    /// <summary>
    /// Requests HssNumOfDiscoveredOdus under eHssPreDiscoveryStage for BtsPtp, BtsSector, Gsu and
    /// Isu.
    /// </summary>
    public class HssPreDiscoveryQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early if the stage is already registered, so Add below never sees a
            // duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eHssPreDiscoveryStage))
            {
                return;
            }

            List<string> nulMibIndex = new List<string>() { "0" };
            // One entry at index "0", with argument 8192 and SwFeature.eHSS.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){
                new CMibAttribute(GlobalConsts.eQueryStages.eHssPreDiscoveryStage, MibAttributes.HssNumOfDiscoveredOdus, nulMibIndex, 8192, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu,SwFeature.eHSS)
            };

            _attributes = GetFilteredAttributes(attributes);

            // If the entry is filtered out, eHssPreDiscoveryStage is not registered.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.eHssPreDiscoveryStage, _attributes);
            }

        }

    }


    /// <summary>
    /// Requests HssDiscoverOduDescription under eHssDiscoveryStage for BtsPtp, BtsSector, Gsu and
    /// Isu.
    /// </summary>
    public class HssDiscoveryQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early if the stage is already registered, so Add below never sees a
            // duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eHssDiscoveryStage))
            {
                return;
            }

            List<string> nulMibIndex = new List<string>() { "0" };
            // One entry, built the same way as in the other HSS queries apart from its stage and
            // attribute name.
            List<CMibAttribute> attributes = new List<CMibAttribute>(){
                new CMibAttribute(GlobalConsts.eQueryStages.eHssDiscoveryStage, MibAttributes.HssDiscoverOduDescription, nulMibIndex, 8192, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu,SwFeature.eHSS)
            };

            // The filtered result replaces _attributes from any earlier call on this object.
            _attributes = GetFilteredAttributes(attributes);

            // An empty filtered set leaves eHssDiscoveryStage out of the map, so a later call will
            // try again.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.eHssDiscoveryStage, _attributes);
            }

        }

    }
}
