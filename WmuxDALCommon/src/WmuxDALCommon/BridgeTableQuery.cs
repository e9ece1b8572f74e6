/*
 * Builds the BridgeTableRead stage from the interface ID and MAC address columns of the bridge
 * unicast table, both at index "0", for BtsPtp, BtsPtpRemote and BtsSector. It follows the same
 * guard, filter and conditional-add steps as BridgeTableCounterQuery and passes the same numeric
 * fourth argument. MpQueriesHelper registers it under BridgeTableRead and the counter query under
 * BridgeTableCounter, so each can be filled on its own.
 */
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class BridgeTableQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns before building anything when the stage is already present, which prevents
            // the duplicate-key ArgumentException from Dictionary.Add below.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.BridgeTableRead))
            {
                return;
            }

            // One list instance holding "0" is passed to both attributes.
            List<string> initialIndex = new List<string> { "0" };

            List<CMibAttribute> attributes = new List<CMibAttribute>
                                                 {
                                                     new CMibAttribute(GlobalConsts.eQueryStages.BridgeTableRead,
                                                                       MibAttributes.HbsBridgeUnicastTableInterfaceID,
                                                                       initialIndex,
                                                                       17592186044416L,
                                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector),
                                                     new CMibAttribute(GlobalConsts.eQueryStages.BridgeTableRead,
                                                                       MibAttributes.HbsBridgeUnicastTableMACAddress,
                                                                       initialIndex,
                                                                       17592186044416L,
                                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector)
                                                 };

            // _attributes keeps the filtered result on the instance even when it is empty and
            // nothing is added below.
            _attributes = GetFilteredAttributes(attributes);
            // If the filter removes both columns, no BridgeTableRead key is created.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.BridgeTableRead, _attributes);
            }
        }
    }
}
