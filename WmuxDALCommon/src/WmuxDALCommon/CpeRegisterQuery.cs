/*
 * Builds the CPERegisterQuery stage's attribute list, filters it, and adds it to the shared stage
 * map only when the stage is absent and the filtered result is non-empty.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon{
    /// <summary>
    /// Query type with three candidate attributes; AntennaType is the only one that also names
    /// CpeRemoteSector among its device types.
    /// </summary>
    public class CpeRegisterQuery : TypeQueryBase{
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries){
            // An existing CPERegisterQuery key means the stage is already filled; returning avoids
            // a duplicate-key exception from Dictionary.Add.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.CPERegisterQuery)){
                return;
            }

            List<string> filter1 = new List<string> { "0" };
            var attributes = new List<CMibAttribute>{

                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterQuery, MibAttributes.AvailTimeSlots, filter1, 1L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector){
                    // Both time-slot entries carry SupportedToMask 0x80000000, while the
                    // AntennaType entry sets none.
                    SupportedToMask = 0x80000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterQuery, MibAttributes.AvailTimeSlotsUp,
                    filter1, 1L << 9, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector){
                    SupportedToMask = 0x80000000
                },
                //Preconfigured antenna type need to be only in synce with RemoteSector.
                //Otherwise could get crazy values.
                new CMibAttribute(GlobalConsts.eQueryStages.CPERegisterQuery, MibAttributes.AntennaType, filter1,
                    1L << 2, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector| MibDeviceTypes.CpeRemoteSector)
            };
            _attributes = GetFilteredAttributes(attributes);
            // An empty filtered result leaves the key absent, so the next call rebuilds the list.
            if (_attributes.Count > 0){
                queries.Add(GlobalConsts.eQueryStages.CPERegisterQuery, _attributes);
            }
        }
    }
}
