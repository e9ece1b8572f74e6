/*
 * Assembles the CONFIG_MONITOR stage: monitoring attributes for remote and CPE device types,
 * grouped by optional software feature (none, SwFeature.Hss, SwFeature.WifiAp), plus one
 * multi-instance attribute for HsuUlc devices. Every entry is created with Activated = false. The
 * whole list is filtered by the inherited GetFilteredAttributes, stored in _attributes and, if
 * non-empty, added to the caller's dictionary under CONFIG_MONITOR. An existing CONFIG_MONITOR key
 * makes the method return without touching _attributes.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class ConfigMonitorQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Skip if attributes for this stage are already exists
            if (queries.ContainsKey(GlobalConsts.eQueryStages.CONFIG_MONITOR))
            {
                return;
            }

            // For tables
            var instBsaAndUlcProfile = new List<string> { "0" };
            // Five instance identifiers, "1" to "5"; only ulcWifiClients uses this list, and every
            // other entry uses the single instance "0".
            var instCpeEntry = new List<string> { "1", "2", "3", "4", "5" };

            // Sixteen entries in four groups that differ in device mask, SwFeature argument and
            // fourth constructor argument. Five general ones carry no feature. Seven are
            // BtsPtpRemote-only with SwFeature.Hss, three with one fourth-argument value and four
            // with another. Three carry SwFeature.WifiAp, and one is HsuUlc-only. Activated is set
            // through an object initializer, which runs after the constructor, so false overrides
            // whatever the constructor assigned.
            var attributes = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.CurrentTxPower, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.TotalTxPower, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.MaxEIRP, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.RealTimeAndDate, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.ChangesCounter, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector) {Activated = false},

                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.HssCurrentState, instBsaAndUlcProfile, 2L, MibDeviceTypes.BtsPtpRemote, SwFeature.Hss) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.HssSyncStatus, instBsaAndUlcProfile, 2L, MibDeviceTypes.BtsPtpRemote, SwFeature.Hss) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.HssPulseStatus, instBsaAndUlcProfile, 2L, MibDeviceTypes.BtsPtpRemote, SwFeature.Hss) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.HssSyncStatusEthernet, instBsaAndUlcProfile, 8192L, MibDeviceTypes.BtsPtpRemote, SwFeature.Hss) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.HssHsmIpAddress, instBsaAndUlcProfile, 8192L, MibDeviceTypes.BtsPtpRemote, SwFeature.Hss) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.HssDelayToHsm, instBsaAndUlcProfile, 8192L, MibDeviceTypes.BtsPtpRemote, SwFeature.Hss) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.HssAcquisitionSeconds, instBsaAndUlcProfile, 8192L, MibDeviceTypes.BtsPtpRemote, SwFeature.Hss) {Activated = false},

                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.WifiApStatus, instBsaAndUlcProfile, 1048576L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector, SwFeature.WifiAp) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.WifiRSSI, instBsaAndUlcProfile, 1048576L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector, SwFeature.WifiAp) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.WifiMac, instBsaAndUlcProfile, 1048576L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector, SwFeature.WifiAp) {Activated = false},

                new CMibAttribute(GlobalConsts.eQueryStages.CONFIG_MONITOR, MibAttributes.ulcWifiClients, instCpeEntry, 4294967296L, MibDeviceTypes.HsuUlc, SwFeature.WifiAp) {Activated = false},

                
            };
            // _attributes is overwritten here whether or not the result is added below.
            _attributes = GetFilteredAttributes(attributes);

            // Add stage attribute and fill
            if (_attributes.Count > 0)
            {
                // Reached only when filtering kept at least one entry; otherwise the key stays
                // absent and a later call rebuilds the list.
                queries.Add(GlobalConsts.eQueryStages.CONFIG_MONITOR, _attributes);
            }
        }
    }
}
