/*
 * Adds the LocalConnectionModes stage, a single OduAgnGenLocalConnectionMode attribute at index
 * "0" for the BtsUpload and Detector device types. It returns early if the stage exists and adds
 * it only when GetFilteredAttributes keeps the attribute.
 */
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class LocalConnectionModesQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.LocalConnectionModes))
            {
                return;
            }

            var initialIndex = new List<string> { "0" };

            var attributes = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.LocalConnectionModes,
                                  MibAttributes.OduAgnGenLocalConnectionMode,
                                  initialIndex,
                                  1L,
                                  MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector)
            };

            // With one candidate, the stage ends up either present with that attribute or absent.
            _attributes = GetFilteredAttributes(attributes);
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.LocalConnectionModes, _attributes);
            }
        }
    }
}
