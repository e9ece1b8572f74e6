/*
 * Adds the CbwInitData stage: seven index-0 attributes, all for the same four device types, are
 * passed to GetFilteredAttributes, and the result is stored under that stage key. A map that
 * already has the stage is returned unchanged, and an empty result adds nothing. Callers can
 * therefore invoke FillQuery repeatedly without hitting a duplicate-key exception.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;

namespace WmuxDALCommon
{
    public class CbwInitDataQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.CbwInitData)) return;

            List<string> index0 = new List<string>() { "0" };

            // Six entries pass 1 as the numeric argument, and ChannelAllowabilityStr alone passes
            // 2. The device-type mask is written out on every line, so adding or removing a device
            // type means editing all seven. The mask omits CpeRemoteSector, which
            // ChannelAdminState does include.
            List<CMibAttribute> cbwInitDataAttributes = new List<CMibAttribute>
                                                        {
                                                            new CMibAttribute(GlobalConsts.eQueryStages.CbwInitData, MibAttributes.SectorId, index0, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                                                            new CMibAttribute(GlobalConsts.eQueryStages.CbwInitData, MibAttributes.ChannelBW, index0, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                                                            new CMibAttribute(GlobalConsts.eQueryStages.CbwInitData, MibAttributes.NumberOfChannels, index0, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                                                            new CMibAttribute(GlobalConsts.eQueryStages.CbwInitData, MibAttributes.ChannelDefaultFreq, index0, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                                                            new CMibAttribute(GlobalConsts.eQueryStages.CbwInitData, MibAttributes.ChannelAllowabilityStr, index0 ,2, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                                                            new CMibAttribute(GlobalConsts.eQueryStages.CbwInitData, MibAttributes.ChannelBwAvailable, index0 ,1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector),
                                                            new CMibAttribute(GlobalConsts.eQueryStages.CbwInitData, MibAttributes.ComboSwitchBand, index0 ,1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector)                                                            

                                                        };

            _attributes = GetFilteredAttributes(cbwInitDataAttributes);
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.CbwInitData, _attributes);
        }
    }
}
