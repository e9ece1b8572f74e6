/*
 * Adds the PtpRemoteData stage with three attributes: LanPortsConnection for BtsPtpRemote devices,
 * and two SwFeature-gated support attributes for CpePtpRemote devices. An existing stage or an
 * empty result from GetFilteredAttributes leaves the map as it was.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;

namespace WmuxDALCommon
{
    public class PtPRemoteDataQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.PtpRemoteData)) return;

            List<string> index0 = new List<string>() { "0" };
            // LanPortsConnection alone reads row 1, while the two SwFeature entries read row 0.
            List<string> index1 = new List<string>() { "1" };

            // The trailing comma after the last entry is legal in a C# collection initializer and
            // adds no element.
            List<CMibAttribute> ptpRemoteDataAttributes = new List<CMibAttribute>
                                                            {
                                                                new CMibAttribute(GlobalConsts.eQueryStages.PtpRemoteData, MibAttributes.LanPortsConnection, index1,8388608, MibDeviceTypes.BtsPtpRemote),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.PtpRemoteData, MibAttributes.SrvSync1588TCSupport, index0, 8388608, MibDeviceTypes.CpePtpRemote, SwFeature.SrvSync1588TCSupport),
                                                                new CMibAttribute(GlobalConsts.eQueryStages.PtpRemoteData, MibAttributes.SrvSyncESupport, index0, 8388608, MibDeviceTypes.CpePtpRemote, SwFeature.SrvSyncESupport),
                                                            };

            _attributes = GetFilteredAttributes(ptpRemoteDataAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.PtpRemoteData, _attributes);
        }
    }
}
