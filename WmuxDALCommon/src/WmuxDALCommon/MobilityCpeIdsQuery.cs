/*
 * Adds one MobilTypeInBts attribute for BtsUpload, using 32L, under the MobilityStage key rather
 * than a key named after the class. Code looking up its result must use MobilityStage.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class MobilityCpeIdsQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // The guard checks MobilityStage, the same key added below.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.MobilityStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.MobilityStage,
                    MibAttributes.MobilTypeInBts,
                    rows,
                    32L,
                    MibDeviceTypes.BtsUpload, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // Nothing is added for an empty filtered set.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.MobilityStage, _attributes);
            }
        }
    }
}
