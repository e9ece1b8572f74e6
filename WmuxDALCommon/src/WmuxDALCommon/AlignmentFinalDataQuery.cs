/*
 * Registers the AlignmentFinalDataStage with seven attributes, each read at row "0" with 65536L
 * and the GeneralAttribute tag. Six are AlignmentLastReport attributes and one is
 * AlignmentElectronicAnglesHsu. FillQuery builds the candidates and filters them through the base
 * class. It stores the result in the inherited _attributes field and adds it to the caller's map.
 * The caller owns the map; this method only adds one key to it.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class AlignmentFinalDataQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // If the stage is already present, the method returns before touching _attributes. An
            // earlier fill therefore keeps both its map entry and its field value.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.AlignmentFinalDataStage))
            {
                return;
            }

            // All seven attributes below receive this same list instance rather than separate
            // lists, each naming row "0".
            List<string> rows = new List<string>(new string[] { "0" });

            // The device masks differ. The up and down throughput entries also name
            // CpeRemoteSector, while last manual angle, both MCS indexes, RSS and the electronic
            // angles name only CpePtp and CpeDirectSector.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.AlignmentFinalDataStage,
                    MibAttributes.AlignmentLastReportManualAngle,
                    rows,
                    65536L,
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.AlignmentFinalDataStage,
                    MibAttributes.AlignmentLastReportUpTput,
                    rows,
                    65536L,
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.AlignmentFinalDataStage,
                    MibAttributes.AlignmentLastReportDownTput,
                    rows,
                    65536L,
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.AlignmentFinalDataStage,
                    MibAttributes.AlignmentLastReportMcsIndexUp,
                    rows,
                    65536L,
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.AlignmentFinalDataStage,
                    MibAttributes.AlignmentLastReportMcsIndexDown,
                    rows,
                    65536L,
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.AlignmentFinalDataStage,
                    MibAttributes.AlignmentLastReportRss,
                    rows,
                    65536L,
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector,
                    SwFeature.GeneralAttribute),
                new CMibAttribute(GlobalConsts.eQueryStages.AlignmentFinalDataStage,
                    MibAttributes.AlignmentElectronicAnglesHsu,
                    rows,
                    65536L,
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector,
                    SwFeature.GeneralAttribute)
            };

            // _attributes is overwritten on every call that gets past the guard, even when the
            // filtered result is empty.
            _attributes = GetFilteredAttributes(attributes);

            // An empty result adds no key, so the stage stays absent and a later call will build
            // and filter the list again.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.AlignmentFinalDataStage, _attributes);
            }
        }
    }
}
