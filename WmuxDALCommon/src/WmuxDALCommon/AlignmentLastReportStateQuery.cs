/*
 * Fills the AlignmentLastReportStateStage with four alignment-progress attributes: status, last
 * report state, the current 3x3 step and the 3x3 step total. Every entry uses row "0", 65536L and
 * the same three CPE device types. All four carry the ElectronicTiltInstallFeature tag instead of
 * GeneralAttribute, which makes this the only alignment stage here tied to that feature.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class AlignmentLastReportStateQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returning early keeps a second call from throwing on a duplicate key in
            // Dictionary.Add.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.AlignmentLastReportStateStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            // All four attributes share one mask, CpeRemoteSector, CpePtp and CpeDirectSector
            // combined with bitwise OR, so any of the three types is named.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.AlignmentLastReportStateStage,
                    MibAttributes.AlignmentStatus,
                    rows,
                    65536L,
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector, 
                    SwFeature.ElectronicTiltInstallFeature),
                new CMibAttribute(GlobalConsts.eQueryStages.AlignmentLastReportStateStage,
                    MibAttributes.AlignmentLastReportState,
                    rows,
                    65536L,
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector, 
                    SwFeature.ElectronicTiltInstallFeature),
                new CMibAttribute(GlobalConsts.eQueryStages.AlignmentLastReportStateStage,
                    MibAttributes.Alignment3x3Step,
                    rows,
                    65536L,
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector, 
                    SwFeature.ElectronicTiltInstallFeature),
                new CMibAttribute(GlobalConsts.eQueryStages.AlignmentLastReportStateStage,
                    MibAttributes.Alignment3x3TotalSteps,
                    rows,
                    65536L,
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector, 
                    SwFeature.ElectronicTiltInstallFeature)
            };

            // GetFilteredAttributes receives the whole candidate list, and its result replaces
            // _attributes.
            _attributes = GetFilteredAttributes(attributes);

            // Only a non-empty result is added; otherwise the map keeps no entry for this stage.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.AlignmentLastReportStateStage, _attributes);
            }
        }
    }
}
