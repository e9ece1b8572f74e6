/*
 * Collects the attributes read during the INIT_DEVICE_REMOTE stage, mostly limited to BtsPtpRemote
 * devices. ProductId and NumberOfEthernetPorts also cover CpePtpRemote, while MinorAgentversion,
 * MajorAgentVersion and AntennaConnectionType cover only CpePtpRemote. FillQuery returns early
 * when the stage is already in the dictionary, then builds the list and filters it with the
 * inherited GetFilteredAttributes. It keeps the result in _attributes and adds it under
 * INIT_DEVICE_REMOTE only if non-empty. Several entries carry a SwFeature argument (DualMode, Tc,
 * SyncE, Hss), and the fourth constructor argument varies from entry to entry.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class InitDeviceRemoteQuery : TypeQueryBase
    {
        /// <summary>
        /// The dictionary is shared with the other stage queries and changed in place; this method
        /// adds at most the one INIT_DEVICE_REMOTE key.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Skip if attributes for this stage are already exists
            if (queries.ContainsKey(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE))
            {
                return;
            }

            // For tables
            var instBsaAndUlcProfile = new List<string> { "0" };
            // Instance "1" is used by CpeNumberOfTs, LanPortsConnection, HsuInLinkMacAddress,
            // LinksConfigComp and HsuResourceType; every other attribute uses instance "0" from
            // the list above.
            var instBtsAdvancedGenericTable = new List<string> { "1" };

            // CpeNumberOfTs is the only entry that also sets SupportedToMask, through an object
            // initializer that runs after the constructor. Its value equals the fourth argument
            // given to HsuResourceType, the same pairing used in ServiceChangedRemoteBtsQuery.
            var attributes = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.CpeNumberOfTs, instBtsAdvancedGenericTable, 1L, MibDeviceTypes.BtsPtpRemote) {SupportedToMask = 2147483648L},
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.LanPortsConnection, instBtsAdvancedGenericTable, 8388608L, MibDeviceTypes.BtsPtpRemote),
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.HsuInLinkMacAddress, instBtsAdvancedGenericTable, 1L, MibDeviceTypes.BtsPtpRemote),
                
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.SerialNumber, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote),
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.FrequencyResolution, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote),
				new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.ProductId, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtpRemote),
				new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.MinorAgentversion, instBsaAndUlcProfile, 1L, MibDeviceTypes.CpePtpRemote),
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.MajorAgentVersion, instBsaAndUlcProfile, 1L, MibDeviceTypes.CpePtpRemote),
				
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.AntennaConnectionType, instBsaAndUlcProfile, 1L, MibDeviceTypes.CpePtpRemote),
				
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.BsaOperationMode, instBsaAndUlcProfile, 4194304L, MibDeviceTypes.BtsPtpRemote, SwFeature.DualMode),
                
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.NumberOfEthernetPorts, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.CpePtpRemote),
				new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.SrvSync1588TCEnable, instBsaAndUlcProfile, 8388608L, MibDeviceTypes.BtsPtpRemote, SwFeature.Tc),
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.SrvSyncEEnable, instBsaAndUlcProfile, 8388608L, MibDeviceTypes.BtsPtpRemote, SwFeature.SyncE),
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.SrvSyncEDesiredReferenceClock, instBsaAndUlcProfile, 8388608L, MibDeviceTypes.BtsPtpRemote, SwFeature.SyncE),

                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.LinksConfigComp, instBtsAdvancedGenericTable, 8388608L, MibDeviceTypes.BtsPtpRemote),
				
				new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.HssRfpStr, instBsaAndUlcProfile, 16777216L, MibDeviceTypes.BtsPtpRemote, SwFeature.Hss),

                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.SysUpTime, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote),
                
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.SoftwareCapabilities, instBsaAndUlcProfile, 1073741824L, MibDeviceTypes.BtsPtpRemote),

                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.HsuResourceType, instBtsAdvancedGenericTable, 2147483648L, MibDeviceTypes.BtsPtpRemote),
				
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.ComboSwitchBand, instBsaAndUlcProfile, 1L, MibDeviceTypes.BtsPtpRemote),
                new CMibAttribute(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, MibAttributes.FrequencyBandID, instBsaAndUlcProfile, 67108864L, MibDeviceTypes.BtsPtpRemote)
            };
            // The filtered dictionary becomes _attributes even when it is empty and the stage is
            // not added.
            _attributes = GetFilteredAttributes(attributes);

            // Add stage attribute and fill
            if (_attributes.Count > 0)
            {
                // Skipped on an empty result, so a dictionary without this key can mean either
                // that FillQuery was never called or that filtering removed every entry.
                queries.Add(GlobalConsts.eQueryStages.INIT_DEVICE_REMOTE, _attributes);
            }
        }
    }
}
