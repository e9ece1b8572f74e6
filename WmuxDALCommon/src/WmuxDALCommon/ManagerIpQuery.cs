/*
 * Fills the ManagerIp stage from two definitions of the same ManagerIp attribute at index 0. Both
 * depend on the HbsIpv6Support and HsuIpv6Support features but carry different numeric arguments
 * and device types. The stage is added only if GetFilteredAttributes returns something.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class ManagerIpQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ManagerIp)) return;

            List<string> index0 = new List<string>() { "0" };            
            
            {
                List<CMibAttribute> attributes = new List<CMibAttribute>();
                {                    
                    // The first entry sets SupportedToMask to 1L << 39, which equals the second
                    // entry's numeric argument of 549755813888, while its own argument is
                    // 274877906944 (1L << 38). BtsSector appears in both device sets.
                    attributes.Add(new CMibAttribute(GlobalConsts.eQueryStages.ManagerIp, MibAttributes.ManagerIp, index0, 274877906944, new List<SwFeature>() { SwFeature.HbsIpv6Support, SwFeature.HsuIpv6Support }, MibDeviceTypes.BtsSector | MibDeviceTypes.BtsSwu | MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc) { SupportedToMask=(1L << 39) });
                    attributes.Add(new CMibAttribute(GlobalConsts.eQueryStages.ManagerIp, MibAttributes.ManagerIp, index0, 549755813888, new List<SwFeature>() { SwFeature.HbsIpv6Support, SwFeature.HsuIpv6Support }, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector));
                }

                _attributes = GetFilteredAttributes(attributes);
                if (_attributes.Count > 0)
                    queries.Add(GlobalConsts.eQueryStages.ManagerIp, _attributes);
            }
        }
    }
}
