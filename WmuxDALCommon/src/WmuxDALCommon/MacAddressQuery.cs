/*
 * Registers the MacAddressStage with one MacAddress attribute for DetectionBts, DetectionCpe and
 * DetectionOld. It is the only query class here whose rows list holds "1" instead of "0".
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class MacAddressQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.MacAddressStage))
            {
                return;
            }

            // The row string "1" is passed unchanged to the attribute below; the other stages use
            // "0".
            List<string> rows = new List<string>(new string[] { "1" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.MacAddressStage,
                    MibAttributes.MacAddress,
                    rows,
                    1L,
                    MibDeviceTypes.DetectionBts | 
                    MibDeviceTypes.DetectionCpe | 
                    MibDeviceTypes.DetectionOld, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // No entry is added when filtering leaves nothing.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.MacAddressStage, _attributes);
            }
        }
    }
}
