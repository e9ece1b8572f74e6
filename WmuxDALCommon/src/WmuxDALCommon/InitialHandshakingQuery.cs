/*
 * Defines the COMMON_InitialHandshaking stage from six identity attributes: system object ID,
 * system name, major and minor agent version, product type and CPU type. All six use index "0",
 * the value 1L as the fourth argument, and the BtsUpload and Detector device types. FillQuery
 * returns at once if the stage already exists. Otherwise it filters the six candidates through
 * GetFilteredAttributes and adds the stage only when at least one remains. QueriesHelper drives it
 * by calling UpdateQuery first and FillQuery second.
 */
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class InitialHandshakingQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Repeated calls against the same dictionary are no-ops once the stage has been added,
            // so the first fill wins.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.COMMON_InitialHandshaking))
            {
                return;
            }


            // The same single-element index list object is handed to all six attributes.
            var initialIndex = new List<string> { "0" };

            // The entries differ only in their MibAttributes value, so a new identity field is
            // added by copying one entry and changing that argument.
            var attributes = new List<CMibAttribute>
                                 {
                                    new CMibAttribute(GlobalConsts.eQueryStages.COMMON_InitialHandshaking,
                                                       MibAttributes.SysObjectID,
                                                       initialIndex,
                                                       1L,
                                                       MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector)
                                        ,new CMibAttribute(GlobalConsts.eQueryStages.COMMON_InitialHandshaking,
                                                       MibAttributes.SysName,
                                                       initialIndex,
                                                       1L,
                                                       MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector)
                                         ,new CMibAttribute(GlobalConsts.eQueryStages.COMMON_InitialHandshaking,
                                                       MibAttributes.MajorAgentVersion,
                                                       initialIndex,
                                                       1L,
                                                       MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector)
                                         ,new CMibAttribute(GlobalConsts.eQueryStages.COMMON_InitialHandshaking,
                                                       MibAttributes.MinorAgentversion,
                                                       initialIndex,
                                                       1L,
                                                       MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector)
                                        ,new CMibAttribute(GlobalConsts.eQueryStages.COMMON_InitialHandshaking,
                                                        MibAttributes.OduAdmProductType,
                                                        initialIndex,
                                                        1L,
                                                        MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector)
                                        ,new CMibAttribute(GlobalConsts.eQueryStages.COMMON_InitialHandshaking,
                                                        MibAttributes.OduCpuType,
                                                        initialIndex,
                                                        1L,
                                                        MibDeviceTypes.BtsUpload | MibDeviceTypes.Detector)
                                };

            // The filtered result goes into the dictionary, not the full list, so an attribute
            // excluded by the filter never appears under this stage.
            _attributes = GetFilteredAttributes(attributes);
            // With all six filtered out, the stage key is not added and a later call will try
            // again.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.COMMON_InitialHandshaking, _attributes);
            }
        }
    }
}
