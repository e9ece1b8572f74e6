/*
 * Registers the MinMaxSpectrumFreqStage with three frequency attributes, MinMaxSpectrumFreq,
 * MinFrequency and MaxFrequency. Each uses 8L and the same six-type mask. BandMismatchQuery also
 * builds MinFrequency and MaxFrequency under its own stage, with 1L and only the CPE types. The
 * two stages therefore hold separate CMibAttribute objects for those names.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class MinMaxSpectrumFreqQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns without rebuilding when the stage is present, which also avoids a
            // duplicate-key exception.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.MinMaxSpectrumFreqStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            // The six-type mask (BtsPtp, BtsSector, the three CPE types and BtsUpload) is written
            // out separately on each of the three entries.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.MinMaxSpectrumFreqStage,
                    MibAttributes.MinMaxSpectrumFreq,
                    rows,
                    8L,
                    MibDeviceTypes.BtsPtp |
                    MibDeviceTypes.BtsSector |
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector |
                    MibDeviceTypes.BtsUpload, 
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.MinMaxSpectrumFreqStage,
                    MibAttributes.MinFrequency,
                    rows,
                    8L,
                    MibDeviceTypes.BtsPtp |
                    MibDeviceTypes.BtsSector |
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector |
                    MibDeviceTypes.BtsUpload, 
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.MinMaxSpectrumFreqStage,
                    MibAttributes.MaxFrequency,
                    rows,
                    8L,
                    MibDeviceTypes.BtsPtp |
                    MibDeviceTypes.BtsSector |
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector |
                    MibDeviceTypes.BtsUpload, 
                    SwFeature.GeneralAttribute)
            };

            // The filtered result becomes the inherited _attributes value even when it is empty.
            _attributes = GetFilteredAttributes(attributes);

            // The stage is added only with a non-empty set.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.MinMaxSpectrumFreqStage, _attributes);
            }
        }
    }
}
