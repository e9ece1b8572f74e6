/*
 * Adds the UlcSwuError stage, a single index-0 ulcSwError attribute for HsuUlc or HbsUlc devices,
 * to the query map. Nothing is added if the stage is already present or GetFilteredAttributes
 * returns nothing.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;

namespace WmuxDALCommon
{
    public class UlcSwuErrorQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.UlcSwuError)) return;

            List<string> index0 = new List<string>() { "0" };
            
            // This has the same shape as the UlcSwuMetadata and UlcSwuStatus queries: one
            // attribute, numeric argument 1 and the same two device types.
            List<CMibAttribute> upgradeInitAttributes = new List<CMibAttribute>
                                                            {
                                                                new CMibAttribute(GlobalConsts.eQueryStages.UlcSwuError, MibAttributes.ulcSwError, index0, 1, MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc)                                                                
                                                            };

            _attributes = GetFilteredAttributes(upgradeInitAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.UlcSwuError, _attributes);
        }
    }
}
