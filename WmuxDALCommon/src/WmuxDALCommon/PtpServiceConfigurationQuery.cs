/*
 * Registers the set of MIB attributes read in the PTP service configuration query stage. FillQuery
 * overrides TypeQueryBase and builds a fixed list of CMibAttribute entries for that stage. It
 * passes the list through the inherited GetFilteredAttributes and stores the result in the
 * inherited _attributes field. When that result is not empty, it adds it to the caller's
 * stage-keyed dictionary. The caller owns that dictionary, and the stage key keeps this stage from
 * being registered twice.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using GS = WmuxCommonCS.GlobalConsts;

namespace WmuxDALCommon
{
    #region PtpServiceConfigurationQuery
    /// <summary>
    /// Declares no fields of its own. The filtered result lives in the inherited _attributes field,
    /// which is overwritten by each FillQuery call that gets past the stage check.
    /// </summary>
    public class PtpServiceConfigurationQuery : TypeQueryBase
    {
        /// <summary>
        /// queries maps each query stage to its attributes keyed by string. This method reads only
        /// the key for its own stage and adds at most that one key, leaving other stages untouched.
        /// </summary>
        public override void FillQuery(Dictionary<GS.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Dictionary.Add throws on a duplicate key, so this early return makes repeated calls
            // harmless. The first set registered for the stage stays, and _attributes keeps its
            // previous value.
            if (queries.ContainsKey(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION))
                return;

            // Each attribute receives one of these two list instances rather than its own. Most
            // entries use index "0"; AntennaAirTxMode, MirDownLink, MirUpLink and
            // LanPortsConnection use "1".
            var index0 = new List<string> { "0" };
            var index1 = new List<string> { "1" };
            // Every entry names the same stage and includes BtsPtp, while the last two also OR in
            // BtsSector, so MibDeviceTypes is combined as flags. NumberOfChannels,
            // ChannelDefaultFreq and ChannelAllowabilityStr are built with Activated set to false.
            // The entries with a trailing SwFeature argument use MIB_VERSION_1_1_14, 1_1_15 or
            // 1_1_16; the rest use the shorter constructor.
            var atts = new List<CMibAttribute>
			{
          new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.MinFrequency, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.MaxFrequency, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.ChannelBW, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.DFSState, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.SectorId, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.NumberOfChannels, index0, 1L, MibDeviceTypes.BtsPtp) { Activated = false },
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.ChannelDefaultFreq, index0, 1L, MibDeviceTypes.BtsPtp) { Activated = false },
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.ChannelAllowabilityStr, index0, 1L, MibDeviceTypes.BtsPtp) { Activated = false },
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.DelaySensitivity, index0, 1024L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.UcbpSharingPercentage, index0, 2048L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.UcbpMinCSLength, index0, 2048L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.AsymmetricMinBoundTxRatio, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.AsymmetricMaxBoundTxRatio, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.AsymmetricCurentTxRatio, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.TxRatioDesired, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.SectorSupportedCbws, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.AsymmetricCbwMinRatio, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.AsymmetricCbwMaxRatio, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.ChannelBwAvailable, index0, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.HSSATDDConflictPerCBW, index0, 1L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_16),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.AntennaAirTxMode, index1, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.MirDownLink, index1, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.MirUpLink, index1, 1L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.LanPortsConnection, index1, 8388608L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.HssRfpPhase, index0, 8388608L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_16),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.HssDesiredSyncProtocol, index0, 8388608L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_16),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.HssCurrentState, index0, 8388608L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_16),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.SrvSync1588TCEnable, index0, 8388608L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_14),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.SrvSyncEEnable, index0, 8388608L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_15),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.SrvSyncESSMGeneration, index0, 8388608L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_15),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.SrvSyncESupportedReferenceClock, index0, 8388608L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_15),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.SrvSyncEDesiredReferenceClock, index0, 8388608L, MibDeviceTypes.BtsPtp, SwFeature.MIB_VERSION_1_1_15),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.GeneralCookie, index0, 16777216L, MibDeviceTypes.BtsPtp),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.HbsAirSecuredSyncType, index0, 17592186044416L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                new CMibAttribute(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, MibAttributes.ComboSwitchBand, index0, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
			};

            // GetFilteredAttributes, inherited from TypeQueryBase, turns the list into the
            // string-keyed dictionary that the stage entry holds. That same dictionary is kept in
            // _attributes and added below.
            _attributes = GetFilteredAttributes(atts);
            // An empty result leaves the stage unregistered. Because of that, the ContainsKey
            // check above lets a later call build and filter the list again rather than returning
            // early.
            if (_attributes.Count > 0)
                queries.Add(GS.eQueryStages.STAGE_PTP_SERVICE_CONFIGURATION, _attributes);
        }
    }
    #endregion

}
