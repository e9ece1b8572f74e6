/*
 * Adds the SetModeStage with a single OduSetMode attribute at row "0" for DetectionBts,
 * DetectionCpe and DetectionOld. The filtered set is stored in _attributes and then added to the
 * map if it is not empty.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;


namespace WmuxDALCommon
{
    public class SetModeQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Skips all work when the stage already exists.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.SetModeStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.SetModeStage,
                    MibAttributes.OduSetMode,
                    rows,
                    1L,
                    MibDeviceTypes.DetectionBts | 
                    MibDeviceTypes.DetectionCpe | 
                    MibDeviceTypes.DetectionOld, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // An empty filtered result leaves the stage absent.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.SetModeStage, _attributes);
            }
        }
    }
}
