/*
 * Registers the LicensesTable stage with the index-0 LicensesRowData attribute, using the same
 * numeric argument and six device types as the NumOfLicenses entry in LicensesTablePreQuery.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;

namespace WmuxDALCommon
{
    public class LicensesTableQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.LicensesTable)) return;

            List<string> index0 = new List<string>() { "0" };
            
            List<CMibAttribute> upgradeInitAttributes = new List<CMibAttribute>
                                                            {
                                                                new CMibAttribute(GlobalConsts.eQueryStages.LicensesTable, MibAttributes.LicensesRowData, index0, 67108864, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload)
                                                            };

            _attributes = GetFilteredAttributes(upgradeInitAttributes);
            // A map that already held the stage returned at the top, and an empty filtered result
            // leaves the map unchanged. As a result, this Add is reached only while the key is
            // absent.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.LicensesTable, _attributes);
        }
    }
}
