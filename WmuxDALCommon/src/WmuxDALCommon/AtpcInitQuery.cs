/*
 * Adds an AtpcInit stage to the caller's stage-keyed query map. The stage is built from two
 * BtsSector attribute definitions passed through GetFilteredAttributes. It is added only when at
 * least one attribute comes back, and a map that already holds the stage is left untouched.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class AtpcInitQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returning early makes repeated calls harmless, since Dictionary.Add would throw
            // ArgumentException on a duplicate key.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.AtpcInit)) return;

            List<string> indexMaxSubunitId = new List<string>() { "0" };
            // Nine row indexes, 201 through 209, are used for the per-rate target attribute, while
            // the max-rate attribute reads only index 0.
            List<string> indexSTO = new List<string>()
                                                        {
                                                            "201","202","203","204","205","206","207","208","209"
                                                        };

            List<CMibAttribute> atpcInitAttributes = new List<CMibAttribute>
                                                     {
                                                         new CMibAttribute(GlobalConsts.eQueryStages.AtpcInit, MibAttributes.AtpcTargetRSSPerRate, indexSTO, 16777216, MibDeviceTypes.BtsSector),
                                                         new CMibAttribute(GlobalConsts.eQueryStages.AtpcInit, MibAttributes.AtpcMaxAllowedRate, indexMaxSubunitId, 16777216, MibDeviceTypes.BtsSector)
                                                     };
            _attributes = GetFilteredAttributes(atpcInitAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.AtpcInit, _attributes);
        }
    }
}
