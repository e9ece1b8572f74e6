/*
 * Adds the ConnectionTypeStage, holding a single ConnectionType read at row "0". Its mask names
 * the three detection kinds, DetectionBts, DetectionCpe and DetectionOld, the same set used by
 * MacAddressQuery and SetModeQuery.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;


namespace WmuxDALCommon
{
    public class ConnectionTypeQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Skips the whole build when the stage key already exists, so Dictionary.Add never
            // meets a duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ConnectionTypeStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.ConnectionTypeStage,
                    MibAttributes.ConnectionType,
                    rows,
                    1L,
                    MibDeviceTypes.DetectionBts | 
                    MibDeviceTypes.DetectionCpe | 
                    MibDeviceTypes.DetectionOld, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // An empty filtered result leaves the stage out of the map.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.ConnectionTypeStage, _attributes);
            }
        }
    }
}
