/*
 * Builds the initial MIB attribute queries for three query stages (sync, BTS and CPE) and
 * registers each one in a caller-owned dictionary keyed by stage. Each class overrides FillQuery
 * from TypeQueryBase and follows the same path: it returns if its stage key is already present,
 * builds a fixed list of CMibAttribute entries that all use instance "0", passes the list to the
 * inherited GetFilteredAttributes, keeps the result in the inherited _attributes field, and adds
 * it under its own stage only when it is not empty. The classes share nothing but the dictionary,
 * and each writes a different key, so their call order does not change the outcome.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// Query for the e_Init_Sync stage. Its candidates are tagged for Gsu, Isu or Osu devices
    /// rather than the Bts and Cpe flags used by the other two classes.
    /// </summary>
    public class InitSyncQuery : TypeQueryBase
    {
        /// <summary>
        /// Fills the e_Init_Sync entry of the shared dictionary at most once. If filtering leaves
        /// no attributes, no key is added, so a later call on the same dictionary finds no key and
        /// rebuilds and filters the list again.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Dictionary.Add throws on a duplicate key, so this guard is what makes repeated calls
            // harmless. An entry that already exists is left exactly as it is, whoever added it.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.e_Init_Sync))
            {
                return;
            }

            // A single list holding "0" is built once and passed to every constructor call below,
            // so all attributes in this query name the same instance.
            List<string> instance0 = new List<string>{"0"};

            // Every candidate takes the stage, an attribute name, the instance list, a numeric
            // argument and a device-type value built by OR-ing MibDeviceTypes flags. A listed
            // device type can then match several kinds of device. Entries with a sixth argument
            // also pass a SwFeature value. WiFiPowerMode is the only entry tagged for Osu; the
            // other four are tagged for Gsu and Isu.
            List<CMibAttribute> attributes = new List<CMibAttribute>
                {
                      new CMibAttribute(GlobalConsts.eQueryStages.e_Init_Sync, MibAttributes.ProductName, instance0, 0x00000001, MibDeviceTypes.Gsu | MibDeviceTypes.Isu),
                      new CMibAttribute(GlobalConsts.eQueryStages.e_Init_Sync, MibAttributes.HssSupportedSyncProtocol, instance0, 0x00000001, MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.HSS),
                      new CMibAttribute(GlobalConsts.eQueryStages.e_Init_Sync, MibAttributes.SysUpTime, instance0, 0x00000001, MibDeviceTypes.Gsu | MibDeviceTypes.Isu),
                      new CMibAttribute(GlobalConsts.eQueryStages.e_Init_Sync, MibAttributes.NumberOfEthernetPorts, instance0, 0x00000001, MibDeviceTypes.Gsu | MibDeviceTypes.Isu),
                      new CMibAttribute(GlobalConsts.eQueryStages.e_Init_Sync, MibAttributes.WiFiPowerMode, instance0, 0x00000001, MibDeviceTypes.Osu, SwFeature.WiFi)
                };

            // The list's concrete type is swapped here: the filtered result can be stored straight
            // into the dictionary, so it is a Dictionary<string, CMibAttribute>. It also lives on
            // in the inherited _attributes field after the method returns.
            _attributes = GetFilteredAttributes(attributes);

            // Registering only a non-empty result keeps the e_Init_Sync key out of the dictionary
            // when nothing passed the filter. Callers then cannot tell "not yet filled" from
            // "filled but empty".
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.e_Init_Sync, _attributes);
            }
        }
    }

    /// <summary>
    /// Query for the e_Init_BTS stage. It holds the largest candidate list, with separate sets for
    /// BtsUpload devices and for BtsPtp and BtsSector devices, plus a group at the end shared with
    /// CPE, switch and ULC device types.
    /// </summary>
    public class InitBtsQuery : TypeQueryBase
    {
        /// <summary>
        /// Same once-only fill as the sync query, but keyed on e_Init_BTS. An existing e_Init_BTS
        /// entry is never replaced or merged with this list.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.e_Init_BTS))
            {
                return;
            }

            // Shared instance list for every BTS candidate, the same pattern as the sync query.
            List<string> instance0 = new List<string> { "0" };

            // Some numeric arguments here exceed 32 bits, such as 0x100000000 for HbsType and
            // 0x10000000000 for the second LinkQualityDeviceSupported entry; in C# those literals
            // are long, while 0x80000000 is uint. Object initializers such as SupportedToMask =
            // 0x80000000 or Activated = false run after the constructor, so they override whatever
            // it set. LinkQualityDeviceSupported is listed twice with different numbers, and only
            // the first sets SupportedToMask. ComboSwitchBand and FrequencyBandID at the end carry
            // the widest device-type mask in the list.
            List<CMibAttribute> attributes = new List<CMibAttribute>
                {
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.SwRevision, instance0, 0x00000001, MibDeviceTypes.BtsUpload),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.SysName, instance0, 0x00000001, MibDeviceTypes.BtsUpload),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.AvailTimeSlots, instance0, 0x00000001, MibDeviceTypes.BtsUpload){SupportedToMask = 0x80000000}, //BW
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.MobilitySupport, instance0, 0x00000010, MibDeviceTypes.BtsUpload, SwFeature.MobilityManager),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.AvailTimeSlotsUp, instance0, 0x00000200, MibDeviceTypes.BtsUpload){SupportedToMask = 0x80000000}, //BW
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.CpeNumberOfTs, instance0, 0x00000020, MibDeviceTypes.BtsUpload){SupportedToMask = 0x80000000},
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.CpeNumberOfTsUp, instance0, 0x00000200, MibDeviceTypes.BtsUpload){SupportedToMask = 0x80000000},
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.MobilTypeInBts, instance0, 0x00000020, MibDeviceTypes.BtsUpload),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.ProductName, instance0, 0x00000001, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.ComboBandCurrentDescription, instance0, 0x00000001, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.DFSState, instance0, 0x00000002, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector){Activated = false},
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.MinFrequency, instance0, 0x00000001, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.MaxFrequency, instance0, 0x00000001, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.FrequencyResolution, instance0, 0x00000001, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.GpsState, instance0, 0x00001000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.GPS),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.WiFiPowerMode, instance0, 0x00100000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.WiFi),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.BsaOperationMode, instance0, 0x00400000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.BtsUpload, SwFeature.BSA),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.NumberOfEthernetPorts, instance0, 0x00000001, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.SrvSync1588TCEnable, instance0, 0x00800000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.SyncProtocols),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.SrvSyncEEnable, instance0, 0x00800000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.SyncE),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.SrvSyncEDesiredReferenceClock, instance0, 0x00800000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.SyncE),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.HssRfpStr, instance0, 0x01000000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.HSS),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.AtpcMode, instance0, 0x01000000, MibDeviceTypes.BtsSector, SwFeature.ATPC),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.RadiusAuthorizationMode, instance0, 0x01000000, MibDeviceTypes.BtsSector),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.HbsType, instance0, 0x100000000, MibDeviceTypes.BtsSector),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.SysUpTime, instance0, 0x00000001, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),

                    // HBS
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.HbsAvailableResourcesDl, instance0, 0x80000000, MibDeviceTypes.BtsUpload),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.HbsAvailableResourcesUl, instance0, 0x80000000, MibDeviceTypes.BtsUpload),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.HsuNumOfResourcesDl, instance0, 0x80000000, MibDeviceTypes.BtsUpload),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.HsuNumOfResourcesUl, instance0, 0x80000000, MibDeviceTypes.BtsUpload),

                    // Link Quality
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.LinkQualityDeviceSupported, instance0, 0x08000000, MibDeviceTypes.BtsSector, SwFeature.LinkQualityReport){SupportedToMask = 0x40000000},
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.LinkQualityDeviceSupported, instance0, 0x10000000000, MibDeviceTypes.BtsSector, SwFeature.LinkQualityReport),

                    // DHCP Relay
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.DhcpRelay, instance0, 0x1000000000, MibDeviceTypes.BtsSector, SwFeature.BTSDHCPRelay),

                    // Wi-Drive
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.HbsServicedotXEnable, instance0, 0x1000000000, MibDeviceTypes.BtsSector, SwFeature.WiDrive),

                    // Common
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.ComboSwitchBand, instance0, 0x00000001, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.HbsUlc),
                    new CMibAttribute(GlobalConsts.eQueryStages.e_Init_BTS, MibAttributes.FrequencyBandID, instance0, 0x04000000, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.HbsUlc)
                };

            // The two LinkQualityDeviceSupported candidates share one attribute name. If the
            // filtered dictionary's string key comes from that name, at most one of them can be
            // stored; the shown code does not fix the key.
            _attributes = GetFilteredAttributes(attributes);

            // As in the sync query, an empty result leaves e_Init_BTS unregistered, so a later
            // FillQuery call on the same dictionary will try again.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.e_Init_BTS, _attributes);
            }
        }
    }

    /// <summary>
    /// Query for the e_Init_CPE stage, covering CpePtp and CpeDirectSector devices. A few entries,
    /// such as SerialNumber, AntennaConnectionType, AggregateCapacity and the two sync-support
    /// attributes, are tagged for CpePtp alone.
    /// </summary>
    public class InitCpeQuery : TypeQueryBase
    {
        /// <summary>
        /// Fills e_Init_CPE at most once per dictionary. It follows the same guard, filter and
        /// conditional add as the other two stages.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.e_Init_CPE))
            {
                return;
            }

            // One "0" instance list, shared by every CPE candidate below.
            List<string> instance0 = new List<string> { "0" };

            // DFSState again turns Activated off through an object initializer after construction.
            // Unlike the BTS list, no CPE entry sets SupportedToMask, and the numeric arguments
            // all fit in 32 bits. The closing ComboSwitchBand and FrequencyBandID pair repeats the
            // BTS query's common entries with only the CPE device flags.
            List<CMibAttribute> attributes = new List<CMibAttribute>
                    {
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.ComboBandCurrentDescription, instance0, 0x00000001, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.DFSState, instance0, 0x00000002, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector){Activated = false},
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.MobilTypeInCpe, instance0, 0x00000010, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.MinFrequency, instance0, 0x00000001, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.MaxFrequency, instance0, 0x00000001, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.FrequencyResolution, instance0, 0x00000001, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.GpsState, instance0, 0x00001000, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.GPS),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.WiFiPowerMode, instance0, 0x00001000, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.WiFi),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.ShutdownTimerUserConfig, instance0, 0x00001000, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.ShutdownTimer),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.AlignmentStatus, instance0, 0x00010000, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.BSA),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.SerialNumber, instance0, 0x00000001, MibDeviceTypes.CpePtp),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.AntennaConnectionType, instance0, 0x00000002, MibDeviceTypes.CpePtp),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.BsaOperationMode, instance0, 0x00400000, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.BSA),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.NumberOfEthernetPorts, instance0, 0x00000001, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.SysUpTime, instance0, 0x00000001, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.SrvSync1588TCSupport, instance0, 0x00800000, MibDeviceTypes.CpePtp, SwFeature.SyncProtocols),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.SrvSyncESupport, instance0, 0x00800000, MibDeviceTypes.CpePtp, SwFeature.SyncE),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.AggregateCapacity, instance0, 0x00000100, MibDeviceTypes.CpePtp),

                        // Common
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.ComboSwitchBand, instance0, 0x00000001, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.e_Init_CPE, MibAttributes.FrequencyBandID, instance0, 0x04000000, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)
                    };

            // The filtered dictionary replaces _attributes. On an instance that was already used
            // for another fill, the earlier contents of the field are no longer referenced through
            // it.
            _attributes = GetFilteredAttributes(attributes);

            // Only a non-empty result is added, so e_Init_CPE stays absent whenever every
            // candidate is filtered out.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.e_Init_CPE, _attributes);
            }
        }
    }
}
