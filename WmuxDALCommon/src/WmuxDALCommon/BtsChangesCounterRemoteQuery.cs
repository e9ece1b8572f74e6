/*
 * Builds the BtsChangesCounterRemote stage for BtsPtpRemote devices from four index-0 attributes,
 * each tied to a SwFeature. The stage is added to the query map only if GetFilteredAttributes
 * returns something. An existing entry for the stage makes the call a no-op.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class BtsChangesCounterRemoteQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.BtsChangesCounterRemote)) return;

            List<string> indexMaxSubunitId = new List<string>() { "0" };


            {
                // The bare block around this list only narrows its scope and has no effect on
                // flow. The three sync attributes share 8388608 (1 << 23) as their numeric
                // argument, while HbsAirSecuredSyncType uses 17592186044416 (1L << 44).
                // SrvSyncEEnable and SrvSyncEDesiredReferenceClock both depend on
                // SwFeature.SrvSyncESupport.
                List<CMibAttribute> btsChangesCounterRemoteAttributes = new List<CMibAttribute>
                                                                    {
                                                                        new CMibAttribute(GlobalConsts.eQueryStages.BtsChangesCounterRemote, MibAttributes.SrvSync1588TCEnable, indexMaxSubunitId, 8388608, MibDeviceTypes.BtsPtpRemote, SwFeature.SrvSync1588TCSupport),
                                                                        new CMibAttribute(GlobalConsts.eQueryStages.BtsChangesCounterRemote, MibAttributes.SrvSyncEEnable, indexMaxSubunitId, 8388608,  MibDeviceTypes.BtsPtpRemote, SwFeature.SrvSyncESupport),
                                                                        new CMibAttribute(GlobalConsts.eQueryStages.BtsChangesCounterRemote, MibAttributes.SrvSyncEDesiredReferenceClock, indexMaxSubunitId, 8388608,  MibDeviceTypes.BtsPtpRemote, SwFeature.SrvSyncESupport),
                                                                        new CMibAttribute(GlobalConsts.eQueryStages.BtsChangesCounterRemote, MibAttributes.HbsAirSecuredSyncType, indexMaxSubunitId, 17592186044416, MibDeviceTypes.BtsPtpRemote, SwFeature.AirSecuredSyncType)
                                                                    };
                _attributes = GetFilteredAttributes(btsChangesCounterRemoteAttributes);
                if (_attributes.Count > 0)
                    queries.Add(GlobalConsts.eQueryStages.BtsChangesCounterRemote, _attributes);
            }
        }
    }
}
