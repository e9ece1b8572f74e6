/*
 * Registers the AutomaticAlignment stage in the query map with a single index-0 attribute for
 * BtsPtp or BtsSector devices, and does nothing if the stage is already present.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class AutomaticAlignmentQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.AutomaticAlignment)) return;

            List<string> indexMaxSubunitId = new List<string>() { "0" };

            List<CMibAttribute> willScanAttributes = new List<CMibAttribute>
                                                     {
                                                         new CMibAttribute(GlobalConsts.eQueryStages.AutomaticAlignment, MibAttributes.AutoRealignmentConfiguration, indexMaxSubunitId, 1073741824, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
                                                     };
            _attributes = GetFilteredAttributes(willScanAttributes);
            // An empty result from GetFilteredAttributes adds no stage, although _attributes still
            // holds that empty result.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.AutomaticAlignment, _attributes);
        }
    }
}
