/*
 * Registers the UlcSwuMetadata stage with the index-0 ulcSwMetadate attribute for HsuUlc and
 * HbsUlc devices. It does so only when the map lacks the stage and the filtered result is
 * non-empty.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;

namespace WmuxDALCommon
{
    public class UlcSwuMetadataQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.UlcSwuMetadata)) return;

            List<string> index0 = new List<string>() { "0" };
            
            List<CMibAttribute> upgradeInitAttributes = new List<CMibAttribute>
                                                            {
                                                                new CMibAttribute(GlobalConsts.eQueryStages.UlcSwuMetadata, MibAttributes.ulcSwMetadate, index0, 1, MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc)
                                                            };

            _attributes = GetFilteredAttributes(upgradeInitAttributes);
            // A map that already held the stage returned at the top, so this Add cannot hit a
            // duplicate key from an earlier fill.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.UlcSwuMetadata, _attributes);
        }
    }
}
