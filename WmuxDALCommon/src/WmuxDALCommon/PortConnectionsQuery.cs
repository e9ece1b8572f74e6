/*
 * Builds the PortConnectionsQuery stage's attributes for BtsSector devices only and adds the
 * filtered set to the shared stage map. It skips the work when the stage is already present and
 * adds nothing when filtering leaves no attributes.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon{
    public class PortConnectionsQuery : TypeQueryBase{
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries){

            // Dictionary.Add below throws on a duplicate key, so a stage that is already present
            // returns here.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.PortConnectionsQuery))
            {
                return;
            }
            // allPossibleStringIndexes holds a single index, "0", like the filter lists in the
            // other queries.
            List<string> allPossibleStringIndexes = new List<string> { "0" };


            // The entries carry different values: 1L, 1L << 5 (32) and 1L << 31 (2147483648). Only
            // the two membership-state entries set SupportedToMask.
            var list = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.PortConnectionsQuery, MibAttributes.MembershipState,
                    allPossibleStringIndexes, 1L,
                    MibDeviceTypes.BtsSector){
                        SupportedToMask = 0x80000000
                    }, // MembershipState, long only works in sector and only for radio ports
                new CMibAttribute(GlobalConsts.eQueryStages.PortConnectionsQuery, MibAttributes.MembershipState2nd,
                        allPossibleStringIndexes, 1L << 5,
                        MibDeviceTypes.BtsSector){
                        SupportedToMask = 0x80000000
                    }, // MembershipState2nd, shouldn't get any results
                new CMibAttribute(GlobalConsts.eQueryStages.PortConnectionsQuery, MibAttributes.HbsBridgeEntireRestrictionTable,
                        allPossibleStringIndexes, 1L << 31,
                        MibDeviceTypes.BtsSector) // HbsBridgeEntireRestrictionTable, long only works in sector and only for radio ports
            };
            _attributes = GetFilteredAttributes(list);
            // No key is added for an empty result, so the next call rebuilds the list.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.PortConnectionsQuery, _attributes);
            }
            
        }
    }
}
