/*
 * Adds the ServiceCategoryInitData stage, which holds three of the ServiceCategoryData attributes
 * (the name plus the PPPoE and DHCP filters) read at rows 1 to 8 on BtsSector devices. The stage
 * is added only when it is absent and GetFilteredAttributes returns any entry.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class ServiceCategoryInitDataQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ServiceCategoryInitData)) return;

            List<string> index8 = new List<string>() { "1", "2", "3", "4", "5", "6", "7", "8" };

            // The name uses 16777216 while both filters use 274877906944, matching the numbers
            // these attributes carry in ServiceCategoryDataQuery. Because the stage key is
            // different, both stages can sit in one map together.
            List<CMibAttribute> scInitAttributes = new List<CMibAttribute>
                                                            {
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryInitData, MibAttributes.ServiceCategoryName, index8, 16777216, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryInitData, MibAttributes.ServiceCategoryPppoeFilter, index8, 274877906944, MibDeviceTypes.BtsSector),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.ServiceCategoryInitData, MibAttributes.ServiceCategoryDhcpFilter, index8, 274877906944, MibDeviceTypes.BtsSector)
                                                            };



            _attributes = GetFilteredAttributes(scInitAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.ServiceCategoryInitData, _attributes);
        }
    }
}
