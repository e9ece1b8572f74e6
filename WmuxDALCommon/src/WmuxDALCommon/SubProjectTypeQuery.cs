/*
 * Registers the SubProjectTypeStage with one ActualConnectMode attribute at row "0". Its mask
 * names DetectionBts and DetectionCpe but not DetectionOld, unlike ConnectionTypeQuery,
 * MacAddressQuery and SetModeQuery.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;


namespace WmuxDALCommon
{
    public class SubProjectTypeQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Leaves an existing stage entry untouched and returns.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.SubProjectTypeStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.SubProjectTypeStage,
                    MibAttributes.ActualConnectMode,
                    rows,
                    1L,
                    MibDeviceTypes.DetectionBts | 
                    MibDeviceTypes.DetectionCpe, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // The stage is added only with a non-empty filtered set.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.SubProjectTypeStage, _attributes);
            }
        }
    }
}
