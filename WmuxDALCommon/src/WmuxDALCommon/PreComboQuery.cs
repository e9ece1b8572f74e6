/*
 * Builds the PRE_COMBO stage from three attributes. ChangesCounter is for BtsPtpRemote alone.
 * ComboBandNumber and ComboSwitchBand use a ten-way device mask that includes BtsSwu, CpeSwu,
 * HsuUlc and HbsUlc but leaves out BtsPtpRemote. The list is filtered with GetFilteredAttributes
 * and stored in _attributes. It is added under PRE_COMBO only when non-empty and only if the key
 * was not already present.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
	public class PreComboQuery : TypeQueryBase
	{
		public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
		{
			// Skip if attributes for this stage are already exists
			if (queries.ContainsKey(GlobalConsts.eQueryStages.PRE_COMBO))
			{
				return;
			}

			var instBsaAndUlcProfile = new List<string> { "0" };
			
			// ComboSwitchBand for BtsPtpRemote is not in this list; InitDeviceRemoteQuery carries
			// it for that device type under its own stage.
			var attributes = new List<CMibAttribute>
			{
				new CMibAttribute(GlobalConsts.eQueryStages.PRE_COMBO, MibAttributes.ChangesCounter, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote),

				new CMibAttribute(GlobalConsts.eQueryStages.PRE_COMBO, MibAttributes.ComboBandNumber, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc),
				new CMibAttribute(GlobalConsts.eQueryStages.PRE_COMBO, MibAttributes.ComboSwitchBand, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc)
			};
			_attributes = GetFilteredAttributes(attributes);

			// Add stage attribute and fill
			if (_attributes.Count > 0)
			{
				queries.Add(GlobalConsts.eQueryStages.PRE_COMBO, _attributes);
			}
		}
	}
}
