/*
 * Fills the PreSiteConfigStage with five entries. NumberOfEthernetPorts covers ten device types,
 * while FrequencyResolution and ChannelBW cover CpeRemoteSector only, and WiFiPowerMode appears
 * twice. The two WiFiPowerMode entries differ in numeric argument and device mask, and both carry
 * the RadioConfigurationFile tag. The other three entries use GeneralAttribute.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class PreSiteConfigQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // An existing PreSiteConfigStage entry stops the method before any list is built.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.PreSiteConfigStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            // The two WiFiPowerMode entries are separate list items. The first uses 4096L for
            // CpeRemoteSector and CpePtpRemote, and the second uses 1048576L for BtsPtpRemote, so
            // no remote type is named by both.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.PreSiteConfigStage,
                    MibAttributes.NumberOfEthernetPorts,
                    rows,
                    1L,
                    MibDeviceTypes.BtsPtp |
                    MibDeviceTypes.BtsPtpRemote |
                    MibDeviceTypes.BtsSector |
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpePtpRemote |
                    MibDeviceTypes.CpeDirectSector |
                    MibDeviceTypes.Gsu |
                    MibDeviceTypes.Isu |
                    MibDeviceTypes.BtsUpload,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.PreSiteConfigStage,
                    MibAttributes.FrequencyResolution,
                    rows,
                    1L,
                    MibDeviceTypes.CpeRemoteSector,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.PreSiteConfigStage,
                    MibAttributes.ChannelBW,
                    rows,
                    1L,
                    MibDeviceTypes.CpeRemoteSector,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.PreSiteConfigStage,
                    MibAttributes.WiFiPowerMode,
                    rows,
                    4096L,
                    MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtpRemote,
                    SwFeature.RadioConfigurationFile),
                new CMibAttribute(GlobalConsts.eQueryStages.PreSiteConfigStage,
                    MibAttributes.WiFiPowerMode,
                    rows,
                    1048576L,
                    MibDeviceTypes.BtsPtpRemote,
                    SwFeature.RadioConfigurationFile)
            };

            // GetFilteredAttributes receives all five entries, including both WiFiPowerMode items.
            _attributes = GetFilteredAttributes(attributes);

            // The stage is registered only if the filtered set is non-empty.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.PreSiteConfigStage, _attributes);
            }
        }
    }
}
