/*
 * Puts the UlcSwuStatus stage, holding the index-0 ulcSwStatus attribute for HsuUlc or HbsUlc
 * devices, into the query map. This happens only if the stage is missing and GetFilteredAttributes
 * keeps the attribute.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;

namespace WmuxDALCommon
{
    public class UlcSwuStatusQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.UlcSwuStatus)) return;

            List<string> index0 = new List<string>() { "0" };
            
            List<CMibAttribute> upgradeInitAttributes = new List<CMibAttribute>
                                                            {
                                                                new CMibAttribute(GlobalConsts.eQueryStages.UlcSwuStatus, MibAttributes.ulcSwStatus, index0, 1, MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc)
                                                            };

            // _attributes is replaced on every call that gets past the early return, so it
            // reflects only the stage this object built most recently.
            _attributes = GetFilteredAttributes(upgradeInitAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.UlcSwuStatus, _attributes);
        }
    }
}
