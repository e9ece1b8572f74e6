/*
 * Registers the CookieStage with one GeneralCookie attribute at row "0". It names six device
 * types: BtsPtp, BtsSector, BtsUpload and the three CPE types. Like the other query classes, it
 * adds its stage key to the caller's map at most once.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
namespace WmuxDALCommon
{
    public class CookieQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.CookieStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.CookieStage,
                    MibAttributes.GeneralCookie,
                    rows,
                    1L,
                    MibDeviceTypes.BtsPtp |
                    MibDeviceTypes.BtsSector |
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector |
                    MibDeviceTypes.BtsUpload, 
                    SwFeature.GeneralAttribute)
            };
            // _attributes holds whatever GetFilteredAttributes returns and is replaced even if
            // that result is empty.
            _attributes = GetFilteredAttributes(attributes);

            // Only a non-empty result is added, so the map never gets an empty set under
            // CookieStage from here.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.CookieStage, _attributes);
            }
        }
    }
}
