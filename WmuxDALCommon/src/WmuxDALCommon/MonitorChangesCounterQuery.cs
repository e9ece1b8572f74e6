/*
 * Builds the MONITOR_CHANGES_COUNTER stage from three attributes. ChangesCounter is limited to
 * BtsPtpRemote. Two IPv6-related attributes require SwFeature.IPv6 and cover BtsPtpRemote plus
 * three CPE device types. The usual sequence applies: return if the key exists, filter with
 * GetFilteredAttributes, store in _attributes, and add only when non-empty.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
	public class MonitorChangesCounterQuery : TypeQueryBase
	{
		public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
		{
			// Skip if attributes for this stage are already exists
			if (queries.ContainsKey(GlobalConsts.eQueryStages.MONITOR_CHANGES_COUNTER))
			{
				return;
			}

			var instBsaAndUlcProfile = new List<string> { "0" };
			
			// ChangesCounter also appears in PreComboQuery with identical arguments apart from the
			// stage, and in ConfigMonitorQuery with a wider device mask and Activated = false;
			// each copy belongs to its own stage key.
			var attributes = new List<CMibAttribute>
			{
				new CMibAttribute(GlobalConsts.eQueryStages.MONITOR_CHANGES_COUNTER, MibAttributes.ChangesCounter, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote),
				new CMibAttribute(GlobalConsts.eQueryStages.MONITOR_CHANGES_COUNTER, MibAttributes.IPv6Address, instBsaAndUlcProfile, 32768L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector, SwFeature.IPv6),
				new CMibAttribute(GlobalConsts.eQueryStages.MONITOR_CHANGES_COUNTER, MibAttributes.IPStackMode, instBsaAndUlcProfile, 32768L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpeDirectSector, SwFeature.IPv6)
			};
			_attributes = GetFilteredAttributes(attributes);

			// Add stage attribute and fill
			if (_attributes.Count > 0)
			{
				queries.Add(GlobalConsts.eQueryStages.MONITOR_CHANGES_COUNTER, _attributes);
			}
		}
	}
}
