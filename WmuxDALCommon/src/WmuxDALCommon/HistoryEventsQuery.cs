/*
 * Builds the HISTORYEVENTS_TABLE stage from four recent-event attributes (severity, text, time,
 * interface index), each at instance "0" with the same ten-way device-type mask and fourth
 * argument. FillQuery skips if the stage exists and filters the list through the inherited
 * GetFilteredAttributes. It stores the result in _attributes and adds it to the caller's
 * dictionary only when something survives.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
	public class HistoryEventsQuery : TypeQueryBase
	{
		public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
		{
			// Skip if attributes for this stage are already exists
			if (queries.ContainsKey(GlobalConsts.eQueryStages.HISTORYEVENTS_TABLE))
			{
				return;
			}

			var instSingle = new List<string> { "0" };

			// The four entries differ only in their attribute name; stage, instance list, fourth
			// argument and device mask are identical, so a change to device coverage has to be
			// repeated on every line.
			var attributes = new List<CMibAttribute>
			{
				new CMibAttribute(GlobalConsts.eQueryStages.HISTORYEVENTS_TABLE, MibAttributes.RecentEventsSeverity, instSingle, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload),
				new CMibAttribute(GlobalConsts.eQueryStages.HISTORYEVENTS_TABLE, MibAttributes.RecentEventsText, instSingle, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload),
				new CMibAttribute(GlobalConsts.eQueryStages.HISTORYEVENTS_TABLE, MibAttributes.RecentEventsTime, instSingle, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload),
				new CMibAttribute(GlobalConsts.eQueryStages.HISTORYEVENTS_TABLE, MibAttributes.RecentEventsIfIndex, instSingle, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload)
			};
			_attributes = GetFilteredAttributes(attributes);

			// Add stage attribute and fill
			if (_attributes.Count > 0)
			{
				// Reached only when filtering kept at least one of the four attributes.
				queries.Add(GlobalConsts.eQueryStages.HISTORYEVENTS_TABLE, _attributes);
			}
		}
	}
}
