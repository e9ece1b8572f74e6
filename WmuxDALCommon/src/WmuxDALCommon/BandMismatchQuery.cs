/*
 * Registers the BandMismatchStage with a MinFrequency and MaxFrequency pair for the three CPE
 * device types, using 1L. MinMaxSpectrumFreqQuery builds the same two attributes under a different
 * stage, with 8L and a wider device mask. Each stage therefore holds its own CMibAttribute objects
 * for these names.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class BandMismatchQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // A stage already in the map is left as it is, and nothing is rebuilt.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.BandMismatchStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.BandMismatchStage,
                    MibAttributes.MinFrequency,
                    rows,
                    1L,
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector, 
                    SwFeature.GeneralAttribute),
                    new CMibAttribute(GlobalConsts.eQueryStages.BandMismatchStage,
                    MibAttributes.MaxFrequency,
                    rows,
                    1L,
                    MibDeviceTypes.CpeRemoteSector |
                    MibDeviceTypes.CpePtp |
                    MibDeviceTypes.CpeDirectSector, 
                    SwFeature.GeneralAttribute)
            };

            _attributes = GetFilteredAttributes(attributes);

            // When filtering leaves nothing, the stage is not added, so code reading the map must
            // handle its absence.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.BandMismatchStage, _attributes);
            }
        }
    }
}
