/*
 * Registers the EQS_LinksConfig stage with a single LinksConfigComp attribute at index "0" for
 * BtsPtp, BtsSector, BtsSwu and HbsUlc devices. It uses the same guard, filter and non-empty add
 * steps as the other query classes here.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{

    public class LinksConfigQuery : TypeQueryBase
    {

        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // if this query been initialized already
            if (queries.ContainsKey(GlobalConsts.eQueryStages.EQS_LinksConfig))
                return;

            List<string> index1 = new List<string>(1) { "0" };

            // If the filter removes this one entry, the stage is never added and each later call
            // repeats the build.
            var attributes = new List<CMibAttribute>{     
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_LinksConfig, MibAttributes.LinksConfigComp                       ,index1, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.BtsSwu | MibDeviceTypes.HbsUlc, SwFeature.None),
            };

            _attributes = GetFilteredAttributes(attributes);

            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.EQS_LinksConfig, _attributes);
        }
    }
}
