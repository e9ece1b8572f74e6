/*
 * Registers the HISTORYCOUNTER_TABLE stage with one RecentEventsCounter attribute at instance "0"
 * for the ten-way device-type mask also used by the alarm queries. It skips the work when the
 * stage key already exists and adds the stage only if GetFilteredAttributes keeps the attribute.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
	public class HistoryCounterQuery : TypeQueryBase
	{
		public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
		{
			// Skip if attributes for this stage are already exists
			if (queries.ContainsKey(GlobalConsts.eQueryStages.HISTORYCOUNTER_TABLE))
			{
				return;
			}

			var instSingle = new List<string> { "0" };

			var attributes = new List<CMibAttribute>
			{
				new CMibAttribute(GlobalConsts.eQueryStages.HISTORYCOUNTER_TABLE, MibAttributes.RecentEventsCounter, instSingle, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload)
			};
			// An empty result leaves the key absent, so a later call will try again.
			_attributes = GetFilteredAttributes(attributes);

			// Add stage attribute and fill
			if (_attributes.Count > 0)
			{
				queries.Add(GlobalConsts.eQueryStages.HISTORYCOUNTER_TABLE, _attributes);
			}
		}
	}
}
