/*
 * Registers the GeoInformationStage with three location attributes, all using 16L and
 * GeneralAttribute. GeoLocation names seven device types, including Gsu and Isu. HbsAzimuth and
 * HbsBeamwidth name only BtsPtp and BtsSector, so those two BTS types are the only ones named on
 * all three entries.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class GeoInformationQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // The early return prevents Dictionary.Add from throwing when the stage was already
            // filled.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.GeoInformationStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            // The three attributes all receive the one rows list, so each refers to row "0"
            // through the same list object.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.GeoInformationStage,
                    MibAttributes.GeoLocation,
                    rows,
                    16L,
                    MibDeviceTypes.BtsPtp |
                    MibDeviceTypes.BtsSector |
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector |
                    MibDeviceTypes.Gsu |
                    MibDeviceTypes.Isu, 
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.GeoInformationStage,
                    MibAttributes.HbsAzimuth,
                    rows,
                    16L,
                    MibDeviceTypes.BtsPtp |
                    MibDeviceTypes.BtsSector,
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.GeoInformationStage,
                    MibAttributes.HbsBeamwidth,
                    rows,
                    16L,
                    MibDeviceTypes.BtsPtp |
                    MibDeviceTypes.BtsSector,
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // The stage is added only when at least one attribute remains after filtering.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.GeoInformationStage, _attributes);
            }
        }
    }
}
