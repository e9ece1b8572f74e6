/*
 * Adds the AlignmentAngleStage to the caller's stage-to-attribute map. The stage holds one
 * CurrentManualAngle read at row "0" for the CpePtp and CpeDirectSector device types. The
 * candidate goes through GetFilteredAttributes, and the stage is registered only when something
 * survives.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class AlignmentAngleQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // The guard stops Dictionary.Add from throwing on a second call. It also leaves
            // whatever is already stored under this stage untouched.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.AlignmentAngleStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.AlignmentAngleStage,
                    MibAttributes.CurrentManualAngle,
                    rows,
                    65536L,
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.AlignmentAngleStage, _attributes);
            }
        }
    }
}
