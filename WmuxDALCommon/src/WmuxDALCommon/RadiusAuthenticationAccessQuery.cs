/*
 * Defines the COMMON_RadiusAuthenticationAccess stage, a single
 * OduServiceUserAuthenticationRadiusAccess attribute at index "0" with the value 1L as the fourth
 * argument. Its device mask is wide, combining BTS, CPE and detection types with bitwise OR. It
 * follows the same guard, filter and conditional-add steps as the other query classes here.
 */
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;


namespace WmuxDALCommon
{
    public class RadiusAuthenticationAccessQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // An existing entry is kept as is, which also avoids the duplicate-key exception from
            // Dictionary.Add.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.COMMON_RadiusAuthenticationAccess))
            {
                return;
            }

            List<string> initialIndex = new List<string> { "0" };

            List<CMibAttribute> attributes = new List<CMibAttribute>()
                                                 {
                                                     new CMibAttribute(GlobalConsts.eQueryStages.COMMON_RadiusAuthenticationAccess,
                                                                       MibAttributes.OduServiceUserAuthenticationRadiusAccess,
                                                                       initialIndex,
                                                                     1L,
                                                                     MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector  | MibDeviceTypes.Detector | MibDeviceTypes.DetectionBts | MibDeviceTypes.DetectionCpe | MibDeviceTypes.DetectionOld)
                                                 };

            _attributes = GetFilteredAttributes(attributes);
            // When the filter drops the only attribute, the stage is omitted and _attributes holds
            // the empty result.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.COMMON_RadiusAuthenticationAccess, _attributes);
            }
        }
    }
}
