/*
 * Registers the IpAddressInCpeStage with one CpeRemoteStaticComp attribute at row "0". Its mask
 * names only DetectionCpe, the narrowest detection mask among these query classes.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class IpAddressInCpeQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // A stage already present is left unchanged, and the method does no further work.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.IpAddressInCpeStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.IpAddressInCpeStage,
                    MibAttributes.CpeRemoteStaticComp,
                    rows,
                    1L,
                    MibDeviceTypes.DetectionCpe, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // An empty filtered set is never added to the map.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.IpAddressInCpeStage, _attributes);
            }
        }
    }
}
