/*
 * Builds the DetectionStage from four attributes: SysObjectID, SysName and the minor and major
 * agent versions, each at row "0" with 1L. All four name only BtsUpload and Detector. None of the
 * other query classes here names Detector.
 */
using System.Collections.Generic;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    public class DetectionQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returning here keeps the first registered set for DetectionStage and avoids a
            // duplicate-key exception.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.DetectionStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            // The four entries share one mask and one feature tag, so they differ only in the
            // attribute they name.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.DetectionStage,
                    MibAttributes.SysObjectID,
                    rows,
                    1L,
                    MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector, 
                    SwFeature.GeneralAttribute),
                new CMibAttribute(GlobalConsts.eQueryStages.DetectionStage,
                    MibAttributes.SysName,
                    rows,
                    1L,
                    MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector, 
                    SwFeature.GeneralAttribute),
                new CMibAttribute(GlobalConsts.eQueryStages.DetectionStage,
                    MibAttributes.MinorAgentversion,
                    rows,
                    1L,
                    MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector, 
                    SwFeature.GeneralAttribute),
                new CMibAttribute(GlobalConsts.eQueryStages.DetectionStage,
                    MibAttributes.MajorAgentVersion,
                    rows,
                    1L,
                    MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector, 
                    SwFeature.GeneralAttribute)
            };
            _attributes = GetFilteredAttributes(attributes);

            // If none survive filtering, DetectionStage is simply absent from the map.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.DetectionStage, _attributes);
            }
        }
    }
}
