/*
 * Adds the IpAddressStage with a single IpAddress attribute read at row "0" with 1L and the
 * GeneralAttribute tag. FillQuery follows the same sequence as the other query classes: guard,
 * build, filter, then a conditional add. It writes the filtered set into _attributes before the
 * add.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// Registers the IpAddressStage. Besides the detection kinds, it also covers JalnoViaSwu, which
    /// ConnectionType, MacAddress and SetMode do not.
    /// </summary>
    public class IpAddressQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Without this check, a second call would throw from Dictionary.Add on the duplicate
            // key.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.IpAddressStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.IpAddressStage,
                    MibAttributes.IpAddress,
                    rows,
                    1L,
                    MibDeviceTypes.DetectionBts | 
                    MibDeviceTypes.DetectionCpe | 
                    MibDeviceTypes.DetectionOld |
                    MibDeviceTypes.JalnoViaSwu, 
                    SwFeature.GeneralAttribute)
            };
            _attributes = GetFilteredAttributes(attributes);

            // If filtering drops the attribute, IpAddressStage is not added, and a later call will
            // try again.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.IpAddressStage, _attributes);
            }
        }
    }
}
