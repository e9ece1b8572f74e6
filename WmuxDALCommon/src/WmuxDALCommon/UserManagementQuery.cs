/*
 * Defines the COMMON_UserManagement stage from the SNMP user name, profile and last access time,
 * each at index "0" with the value 16384L. Each attribute covers the Detector and detection device
 * types and carries a SwFeature value combining LegacyBts, LegacyCpe and WinFiberBts. It is the
 * only query class here whose attributes take that sixth SwFeature argument. FillQueries passes
 * its featuresList to UpdateQuery before FillQuery, while QueriesHelper.FillQuery passes null.
 */
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class UserManagementQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Once the stage is in the dictionary, later calls leave it unchanged.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.COMMON_UserManagement))
            {
                return;
            }


            var initialIndex = new List<string> { "0" };

            // All three attributes carry identical stage, index, numeric, device and feature
            // arguments; only the MibAttributes value differs.
            var attributes = new List<CMibAttribute>
                                 {
                                    new CMibAttribute(GlobalConsts.eQueryStages.COMMON_UserManagement,
                                                       MibAttributes.SnmpUserName,
                                                       initialIndex,
                                                       16384L,
                                                       MibDeviceTypes.Detector | MibDeviceTypes.DetectionBts | MibDeviceTypes.DetectionCpe | MibDeviceTypes.DetectionOld,
                                                        (SwFeature.LegacyBts | SwFeature.LegacyCpe |  SwFeature.WinFiberBts))
                                        ,new CMibAttribute(GlobalConsts.eQueryStages.COMMON_UserManagement,
                                                       MibAttributes.SnmpProfile,
                                                       initialIndex,
                                                       16384L,
                                                       MibDeviceTypes.Detector | MibDeviceTypes.DetectionBts | MibDeviceTypes.DetectionCpe | MibDeviceTypes.DetectionOld,
                                                        (SwFeature.LegacyBts | SwFeature.LegacyCpe |  SwFeature.WinFiberBts))
                                         ,new CMibAttribute(GlobalConsts.eQueryStages.COMMON_UserManagement,
                                                       MibAttributes.SnmpLastAccessTime,
                                                       initialIndex,
                                                       16384L,
                                                       MibDeviceTypes.Detector | MibDeviceTypes.DetectionBts | MibDeviceTypes.DetectionCpe | MibDeviceTypes.DetectionOld,
                                                        (SwFeature.LegacyBts | SwFeature.LegacyCpe |  SwFeature.WinFiberBts))
                                    
                                };

            // Only attributes kept by GetFilteredAttributes reach the dictionary; if none remain,
            // the stage is not added at all.
            _attributes = GetFilteredAttributes(attributes);
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.COMMON_UserManagement, _attributes);
            }
        }
    }
}
