/*
 * Registers the RestrictedMonitorStage with two state attributes split by side. BtsState covers
 * BtsPtp and BtsSector, and CpeStateDirect covers CpePtp and CpeDirectSector. No device type
 * appears in both masks, and neither names CpeRemoteSector.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class RestrictedMonitorQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early, so the stage is added by this method at most once.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.RestrictedMonitorStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.RestrictedMonitorStage,
                    MibAttributes.BtsState,
                    rows,
                    1L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, 
                    SwFeature.GeneralAttribute),
                   new CMibAttribute(GlobalConsts.eQueryStages.RestrictedMonitorStage,
                    MibAttributes.CpeStateDirect,
                    rows,
                    1L,
                    MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // Nothing is added if filtering removes both attributes.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.RestrictedMonitorStage, _attributes);
            }
        }
    }
}
