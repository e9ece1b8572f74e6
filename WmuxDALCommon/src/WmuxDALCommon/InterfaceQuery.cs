/*
 * Registers the INTERFACE stage with a single InterfaceDescription attribute at instance "0" for
 * the ten-way device-type mask. It follows the shared pattern of returning early when the key
 * exists, filtering through GetFilteredAttributes, and adding only a non-empty result.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALCommon;

namespace WmuxDALCommon
{
	public class InterfaceQuery : TypeQueryBase
	{
		public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
		{
			// Skip if attributes for this stage are already exists
			if (queries.ContainsKey(GlobalConsts.eQueryStages.INTERFACE))
			{
				return;
			}

			var instSingle = new List<string> { "0" };

			var attributes = new List<CMibAttribute>
			{
				new CMibAttribute(GlobalConsts.eQueryStages.INTERFACE, MibAttributes.InterfaceDescription, instSingle, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload)
			};
			// An empty result leaves INTERFACE out of the dictionary, so a later call will build
			// and filter the list again.
			_attributes = GetFilteredAttributes(attributes);

			// Add stage attribute and fill
			if (_attributes.Count > 0)
			{
				queries.Add(GlobalConsts.eQueryStages.INTERFACE, _attributes);
			}
		}
	}
}
