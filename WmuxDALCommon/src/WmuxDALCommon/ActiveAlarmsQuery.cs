/*
 * Builds the list of active-alarm attributes for the ACTIVEALARMS_TABLE stage and registers it in
 * a shared stage-to-attributes dictionary. FillQuery first checks whether the stage key is
 * present. It then builds five CMibAttribute entries that share instance "0", the same fourth
 * argument and the same ten-way device-type mask. It passes them through the inherited
 * GetFilteredAttributes and stores the result in the inherited _attributes field. The stage is
 * added only when that result is non-empty, so FillQuery itself adds the key at most once to a
 * given dictionary.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
	public class ActiveAlarmsQuery : TypeQueryBase
	{
		/// <summary>
		/// Changes queries in place; a null dictionary fails at the ContainsKey call before any
		/// attribute is built.
		/// </summary>
		public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
		{
			// Skip if attributes for this stage are already exists
			if (queries.ContainsKey(GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE))
			{
				return;
			}

			// Every entry below is built with this one-element list, so each names the single
			// instance "0".
			var instSingle = new List<string> { "0" };

			var attributes = new List<CMibAttribute>
			{
				new CMibAttribute(GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE, MibAttributes.ActiveAlarmText, instSingle, 4L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload),
				new CMibAttribute(GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE, MibAttributes.ActiveAlarmCounter, instSingle, 4L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload),
				new CMibAttribute(GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE, MibAttributes.ActiveAlarmTimeT, instSingle, 4L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload),
				new CMibAttribute(GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE, MibAttributes.ActiveAlarmIfIndex, instSingle, 4L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload),
				new CMibAttribute(GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE, MibAttributes.ActiveAlarmSeverity, instSingle, 4L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload)
			};
			// The filtered dictionary replaces whatever _attributes held from an earlier call on
			// this object, even when the stage is not added below.
			_attributes = GetFilteredAttributes(attributes);

			// Add stage attribute and fill
			if (_attributes.Count > 0)
			{
				// Dictionary.Add throws on a duplicate key; the ContainsKey check at the top is
				// what keeps repeated calls from reaching that.
				queries.Add(GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE, _attributes);
			}
		}
	}
}
