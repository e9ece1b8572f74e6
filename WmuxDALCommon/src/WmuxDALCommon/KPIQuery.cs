/*
 * Registers the eQS_KPI_REPORT stage with four performance-monitor descriptors. Three of them use
 * the index list built by CreateIndexesList(1, 4), and the BBER-threshold descriptor uses
 * CreateIndexesList(101, 4). Each descriptor has the fourth argument 1L and SwFeature.None, so
 * they differ only in attribute, index list and device-type mask. GetFilteredAttributes trims the
 * list, and the stage is added only when the result is not empty.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class KPIQuery : TypeQueryBase
    {
        #region Methods

        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {

            //Do not generate query for the same GlobalConsts.eQueryStages more than once
            if (queries.ContainsKey(
                GlobalConsts.eQueryStages.eQS_KPI_REPORT))
            {
                return;
            }

            // Built by the inherited helper from the arguments (1, 4). The same instance is passed
            // to the three Ethernet and interval descriptors.
            List<string> ifIndex = TypeQueryBase.CreateIndexesList(1,4);
            // Built from (101, 4) and used only by PerfMonAirIntervalBBERThresh1Exceed. That
            // descriptor is the only one here whose index list differs from the others.
            List<string> ifIndex101To104 = CreateIndexesList(101, 4);
            // Active seconds is tied to BtsSwu and CpeSwu, and UAS is tied to JalnoViaSwu.
            // Integrity and BBER apply to all three device types.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                #region BTS SWU/CPE SWU/JALNOVIA SWU

                new CMibAttribute(GlobalConsts.eQueryStages.eQS_KPI_REPORT,
                        MibAttributes.PerfMonEthIntervalActiveSeconds, 
                        ifIndex,
                        1L,
                        MibDeviceTypes.BtsSwu |
                        MibDeviceTypes.CpeSwu,
                        SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_KPI_REPORT,
                        MibAttributes.PerfMonIntervalUAS, 
                        ifIndex,
                        1L,
                        MibDeviceTypes.JalnoViaSwu,
                        SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_KPI_REPORT,
                        MibAttributes.PerfMonIntervalIntegrity, 
                        ifIndex,
                        1L,
                        MibDeviceTypes.BtsSwu |
                        MibDeviceTypes.CpeSwu |
                        MibDeviceTypes.JalnoViaSwu,
                        SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_KPI_REPORT,
                        MibAttributes.PerfMonAirIntervalBBERThresh1Exceed, 
                        ifIndex101To104,
                        1L,
                        MibDeviceTypes.BtsSwu |
                        MibDeviceTypes.CpeSwu |
                        MibDeviceTypes.JalnoViaSwu,
                        SwFeature.None)
                #endregion BTS SWU/CPE SWU/JALNOVIA SWU

            };

            // Which of the two device-type masks survive depends on GetFilteredAttributes. The
            // list itself has PerfMonEthIntervalActiveSeconds and PerfMonIntervalUAS on separate
            // masks, so for a given device type at most one of them can match.
            _attributes = GetFilteredAttributes(attributes);

            // Add query
            if (_attributes.Count > 0)
            {
                // The stage key is written only on a non-empty result. Until then, repeated calls
                // on the same map rebuild the list.
                queries.Add(GlobalConsts.eQueryStages.eQS_KPI_REPORT,
                            _attributes);
            }
        }

        #endregion Methods

        
    }
}
