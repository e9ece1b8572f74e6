/*
 * Collects the remote performance-monitoring threshold attributes for BtsPtp and BtsSector devices
 * under the PerfMonThresholdsRemoteBtsQuery stage. All six candidates share the index "0" and the
 * value 1L << 1, so they differ only in the attribute they name. The filtered set is added to the
 * shared stage map when the stage is not yet present and the result is not empty.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon{
    /// <summary>
    /// Query type that fills only the PerfMonThresholdsRemoteBtsQuery entry of the map.
    /// </summary>
    public class PerfMonThresholdsRemoteBtsQuery : TypeQueryBase{
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries){
            // Returns early on an existing key, because Dictionary.Add below would throw on a
            // duplicate.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.PerfMonThresholdsRemoteBtsQuery)){
                return;
            }

            var filter1 = new List<string>{"0"};
            // 1L << 1 equals 2 for every entry here, and no entry carries a software feature or
            // SupportedToMask.
            var attributesRemoteBtsThresholds = new List<CMibAttribute>{
                new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholdsRemoteBtsQuery,
                    MibAttributes.PerfMonTxThreshRemote,
                    filter1,
                    1L << 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholdsRemoteBtsQuery,
                    MibAttributes.PerfMonRxThresh1Remote,
                    filter1,
                    1L << 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholdsRemoteBtsQuery,
                    MibAttributes.PerfMonRxThresh2Remote,
                    filter1,
                    1L << 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholdsRemoteBtsQuery,
                    MibAttributes.PerfMonBBERThreshRemote,
                    filter1,
                    1L << 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholdsRemoteBtsQuery,
                    MibAttributes.PerfMonEthCapacityThreshKbpsRemote,
                    filter1,
                    1L << 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholdsRemoteBtsQuery,
                    MibAttributes.PerfMonHighTrafficThreshKbpsRemote,
                    filter1,
                    1L << 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
            };
            // The filtered result is kept in _attributes and also used as the map value for this
            // stage.
            _attributes = GetFilteredAttributes(attributesRemoteBtsThresholds);
            // With no attributes left after filtering, no key is added and a later call builds the
            // list again.
            if(_attributes.Count>0){
                queries.Add(GlobalConsts.eQueryStages.PerfMonThresholdsRemoteBtsQuery, _attributes);
            }
        }
    }
}
