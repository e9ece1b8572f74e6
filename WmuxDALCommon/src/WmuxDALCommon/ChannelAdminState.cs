/*
 * Creates the ChangeChannelAdminState stage from one index-0 ChannelAdminState attribute covering
 * five device types. Nothing is added if the stage is already in the map or GetFilteredAttributes
 * returns nothing.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class ChannelAdminState : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ChangeChannelAdminState)) return;

            List<string> index0 = new List<string>() { "0" };

            // The object initializer sets Activated to false after the constructor runs, so this
            // entry reaches GetFilteredAttributes with that value in place.
            List<CMibAttribute> cbwInitDataAttributes = new List<CMibAttribute>
                                                        {
                                                            new CMibAttribute(GlobalConsts.eQueryStages.ChangeChannelAdminState, MibAttributes.ChannelAdminState, index0, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector) { Activated = false }
                                                        };

            _attributes = GetFilteredAttributes(cbwInitDataAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.ChangeChannelAdminState, _attributes);
        }
    }
}
