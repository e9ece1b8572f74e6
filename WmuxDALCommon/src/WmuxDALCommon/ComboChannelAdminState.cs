/*
 * Collects the admin-state attributes for each combo bandwidth into the
 * ComboChangeChannelAdminState stage of the query map. All seven use index 0 and the same six
 * device types, including BtsUpload, and differ only in attribute and numeric argument.
 * GetFilteredAttributes decides which entries are returned. The stage is added only if any are, so
 * an existing or empty stage leaves the map as it was.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class ComboChannelAdminState : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Checking first keeps Dictionary.Add from throwing when this stage was registered by
            // an earlier fill of the same map.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ComboChangeChannelAdminState)) return;

            List<string> index0 = new List<string>() { "0" };

            // The numeric argument groups the bands: 5, 10, 20 and 40 share 32 (1 << 5), the 80
            // entry uses 524288 (1 << 19), and 7 and 14 share 67108864 (1 << 26). The long device
            // mask is repeated on each line, so any change to it must be made in all seven places
            // by hand.
            List<CMibAttribute> upgradeInitAttributes = new List<CMibAttribute>
                                                            {                                                                
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ComboChangeChannelAdminState, MibAttributes.ComboBandCbw5AdminState, index0, 32, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ComboChangeChannelAdminState, MibAttributes.ComboBandCbw10AdminState, index0, 32, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ComboChangeChannelAdminState, MibAttributes.ComboBandCbw20AdminState, index0, 32, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ComboChangeChannelAdminState, MibAttributes.ComboBandCbw40AdminState, index0, 32, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ComboChangeChannelAdminState, MibAttributes.ComboBandCbw80AdminState, index0, 524288, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ComboChangeChannelAdminState, MibAttributes.ComboBandCbw7AdminState, index0, 67108864, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ComboChangeChannelAdminState, MibAttributes.ComboBandCbw14AdminState, index0, 67108864, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload)

                                                            };

            _attributes = GetFilteredAttributes(upgradeInitAttributes);
            // When no entry comes back, the stage key stays absent, so a later FillQuery call on
            // the same map builds and filters the list again.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.ComboChangeChannelAdminState, _attributes);
        }
    }
}
