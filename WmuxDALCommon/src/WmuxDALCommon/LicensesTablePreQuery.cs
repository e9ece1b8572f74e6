/*
 * Adds the LicensesTablePre stage, holding the index-0 NumOfLicenses attribute for six device
 * types. The stage is added only when GetFilteredAttributes keeps the attribute and the stage is
 * not already in the map.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;

namespace WmuxDALCommon
{
    public class LicensesTablePreQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.LicensesTablePre)) return;

            List<string> index0 = new List<string>() { "0" };
            
            // NumOfLicenses is kept in a stage of its own, separate from the LicensesTable stage
            // that holds LicensesRowData, although both use 67108864 and the same device types.
            List<CMibAttribute> upgradeInitAttributes = new List<CMibAttribute>
                                                            {
                                                                new CMibAttribute(GlobalConsts.eQueryStages.LicensesTablePre, MibAttributes.NumOfLicenses, index0, 67108864, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload)
                                                            };

            _attributes = GetFilteredAttributes(upgradeInitAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.LicensesTablePre, _attributes);
        }
    }
}
