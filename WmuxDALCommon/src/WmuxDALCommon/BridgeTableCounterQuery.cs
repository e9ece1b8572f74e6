/*
 * Registers a single-attribute query stage, BridgeTableCounter, that reads
 * HbsBridgeUnicastTableSize at index "0" for the BtsPtp, BtsPtpRemote and BtsSector device types.
 * FillQuery builds the candidate list and narrows it through the inherited GetFilteredAttributes.
 * It adds the result to the shared stage dictionary only when at least one attribute remains.
 */
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class BridgeTableCounterQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Leaves an existing entry alone, because a second Dictionary.Add with the same key
            // would throw ArgumentException; FillQueries can therefore run repeatedly over one
            // dictionary.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.BridgeTableCounter))
            {
                return;
            }

            List<string> initialIndex = new List<string> { "0" };

            List<CMibAttribute> attributes = new List<CMibAttribute>
                                                 {
                                                     new CMibAttribute(GlobalConsts.eQueryStages.BridgeTableCounter,
                                                                       MibAttributes.HbsBridgeUnicastTableSize,
                                                                       initialIndex,
                                                                       17592186044416L,
                                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector)
                                                 };

            _attributes = GetFilteredAttributes(attributes);
            // An empty filter result leaves the stage out entirely, so callers must test for the
            // key rather than for an empty entry.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.BridgeTableCounter, _attributes);
            }
        }

    }
}
