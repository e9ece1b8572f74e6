/*
 * Builds the ServiceCategoryData stage for BtsSector devices from eighteen per-category
 * attributes, each read at rows 1 to 8. The attributes go through GetFilteredAttributes, and the
 * result is stored under the stage key. The stage is skipped when already present and is not added
 * when nothing comes back, so a later call on the same map rebuilds it from scratch.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class ServiceCategoryDataQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Without this check, Dictionary.Add below would throw ArgumentException the second
            // time the same map is filled.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ServiceCategoryData)) return;

            // Eight row indexes, 1 through 8, start at 1 rather than the 0 used by the single-row
            // queries, and every entry in this stage requests all eight.
            List<string> index8 = new List<string>() { "1", "2", "3", "4", "5", "6", "7", "8" };

            // Entries group by numeric argument. The thirteen entries from ServiceCategoryName
            // through ServiceCategoryQoSDownStrict use 16777216 (1 << 24). DelaySensitivity and
            // ResourceType use 2147483648 (1 << 31), QoSVoIPState uses 8589934592 (1 << 33), and
            // the PPPoE and DHCP filters use 274877906944 (1 << 38).
            List<CMibAttribute> serviceCategoryAttributes = new List<CMibAttribute>
                                                            {
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryName, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryULResources, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryDLResources, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryULMir, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryDLMir, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSUpQueWeight, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSDownQueWeight, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSUpQueMir, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSDownQueMir, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSUpTtlMs, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSDownTtlMs, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSUpStrict, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSDownStrict, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryDelaySensitivity, index8, 2147483648, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryResourceType, index8, 2147483648, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryQoSVoIPState, index8, 8589934592, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryPppoeFilter, index8, 274877906944, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryData, MibAttributes.ServiceCategoryDhcpFilter, index8, 274877906944, MibDeviceTypes.BtsSector)
                                                            };



            // ServiceCategoryName and the two filter entries repeat, with identical arguments, in
            // ServiceCategoryInitDataQuery under a separate stage. A change to their index list,
            // numeric argument or device type must be made in both files to keep them alike.
            _attributes = GetFilteredAttributes(serviceCategoryAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.ServiceCategoryData, _attributes);
        }
    }
}
