/*
 * Specializes the ULC upgrade device for the HbsUlc MIB type by adding a Duo upgrade path and a
 * second configuration query. After the agent-version response is parsed, UpdateAgentVersionValues
 * fills GENERAL_CONFIG_QUERY_2, sets its band indices and feature gates, and queues it.
 * UpdateInternalData sends that stage's response to UpdatePostAgentVersionValues, which stores
 * band, SSH, HBS-type and manager values and then calls AddLinksConfigQuery. An INDIRECT_LINKS
 * response refreshes the links, validates the community string and ends the pending local request
 * with success. Upgrades on the BCM56853 CPU go through SwChangeServiceDuo, and all other devices
 * use the base flow.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALCommon.Services;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuDeviceHbsUlc : SwuDeviceUlcBase
    {
        public override bool IsDuoDevice
        {
            get
            {
                // The BCM56853 CPU marks a Duo device; the base class uses the same CPU test to
                // force FTP in ForceFtpUsageForSwu.
                return CpuType == GlobalConsts.eCPUId.ULC_CPU_BCM56853;
            }
        }

        #region C'Tor

        public SwuDeviceHbsUlc(IBLService snmpService, string ipAddress, string community,
                               string snmpUserName, string snmpPassword, string sessionId,
                               GlobalConsts.eCommunityType communityType)
            : base(snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
        {
            m_projectType = GlobalConsts.eProjectType.GC_PROJECT_TYPE_HSU; // SWU
            DeviceTypeState = DeviceTypeState.Cpe;

            // Every FillQuery call receives this value, so it decides which attributes each query
            // stage holds for this device. The product object created below replaces the
            // ProductDataCpe set by the base constructor.
            _mibDeviceType = MibDeviceTypes.HbsUlc;
            // Create product object
            m_productObj = new ProductDataMp();
            InDirectSupported = true;
            UlcInDirectSupported = true;
            m_support = new SupportBtsSwu();
            DeviceDataForRestore = new VxWorksRestoreDataSwu(this);
            LinkHsusDict = new SortedDictionary<string, ISwuDeviceCpeForIndirectConnection>();
        }
        #endregion

        public override void StartUpgrade(bool withBackup, bool cancelReset, Action<ISwuDeviceUlc> swuFinishedAction, Action<ISwuDeviceUlc> swuBackupFinishedAction)
        {
            // This path neither runs a backup nor stores swuBackupFinishedAction, whatever
            // withBackup says.
            if (IsDuoDevice)
            {
                StartUlcDuoUpgrade(cancelReset, swuFinishedAction, swuBackupFinishedAction);
                return;
            }
            base.StartUpgrade(withBackup, cancelReset, swuFinishedAction, swuBackupFinishedAction);
        }


        private void StartUlcDuoUpgrade(bool cancelReset, Action<ISwuDeviceUlc> swuFinishedAction, Action<ISwuDeviceUlc> swuBackupFinishedAction)
        {
            GlobalMethods.Log("SWU Duo Started", false);
            // Unlike the base flow, the first step is started by calling OnDownloadingFile
            // directly instead of through SendEvent.
            _changeService = new SwChangeServiceDuo(this, cancelReset);
            Progress = 15;
            _swuFinishedAction = swuFinishedAction;            
            (_changeService as SwChangeServiceDuo).OnDownloadingFile();
        }

        #region Query/Responses

        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter,
            BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.GC_BGND_GENERAL, int index = 0)
        {
            try
            {
                // These two stages are handled here before the base override's check for empty
                // results or disposal runs, because that check only applies to the stages passed
                // on.
                switch (e.QueryStage)
                {
                    case GlobalConsts.eQueryStages.INDIRECT_LINKS:
                        UpdateLinks();
                        ValidateCommunityString();
                        OnLocalRequestFinished(true);
                        break;
                    case GlobalConsts.eQueryStages.GENERAL_CONFIG_QUERY_2:
                        UpdatePostAgentVersionValues();
                        break;
                    default:
                        base.UpdateInternalData(e, ref counter, interrupType, index);
                        break;
                }
            }
            catch (System.Exception ex)
            {
                // Any exception from the handlers is logged and swallowed, so it does not
                // propagate to the caller.
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }

        protected override void UpdateAgentVersionValues()
        {
            int sval;
            string svalStr;
            // Attribute keys are strings, so "+ 1" and "+ 0" append the instance index to the
            // name. The MAC address is read at instance 1, and the other values at instance 0.
            if (TryExtractStringVal(Results, MibAttributes.MacAddress + 1, out svalStr))
            {
                MacAddress = svalStr;
            }
            if(TryExtractStringVal(Results, MibAttributes.HwRevision + 0, out svalStr))
            {
                HwVersion = svalStr;
            }
            if (TryExtractStringVal(Results, MibAttributes.ProductId + 0, out svalStr))
            {
                ProductId = svalStr;
            }

            // The supported features and the upgrade status are derived only after base processing
            // has run.
            base.UpdateAgentVersionValues();
            UpdateSupportedFeaturesObj();
            UpdateStatusAccordingAgentVersion();

            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.GENERAL_CONFIG_QUERY_2, _mibDeviceType);
            // Builds one index per combo band for both the band id and the admin state attributes,
            // so UpdatePostAgentVersionValues can read them in pairs. For example, a count of 3
            // gives "0", "1", "2".
            if (TryExtractIntVal(Results, MibAttributes.ComboBandNumber + 0, out sval))
            {
                var indxs = new List<string>(sval);
                for (int i = 0; i < sval; i++)
                {
                    indxs.Add(i.ToString());
                }
                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.GENERAL_CONFIG_QUERY_2,
                    new List<string> { MibAttributes.ComboBandId, MibAttributes.ComboBandAdminState }, indxs);
            }
            // DeviceTypeState is queried only when the agent version reaches
            // MIN_AGENT_VERSION_PTP; otherwise the attribute is marked unsupported.
            _queries[GlobalConsts.eQueryStages.GENERAL_CONFIG_QUERY_2][MibAttributes.DeviceTypeState].Supported = AgentVersion >= MIN_AGENT_VERSION_PTP;
            
            // On AV_4_5_20 the HbsType entry keeps the support flag FillQuery gave it, and
            // UpdatePostAgentVersionValues treats a missing value on that version as type 2.
            if (AgentVersion != AV_4_5_20 && _queries[GlobalConsts.eQueryStages.GENERAL_CONFIG_QUERY_2].ContainsKey(MibAttributes.HbsType))
            {
                _queries[GlobalConsts.eQueryStages.GENERAL_CONFIG_QUERY_2][MibAttributes.HbsType].Supported = AgentVersion >= AV_4_9_34;
            }

            // The query is queued with instance "0" and the HBS logic type. Its response returns
            // through UpdateInternalData as GENERAL_CONFIG_QUERY_2.
            InsertQueryToQueue(GlobalConsts.eQueryStages.GENERAL_CONFIG_QUERY_2, "0", GlobalConsts.eBusinessLogicTypes.HBS);
        }

        protected override void UpdatePostAgentVersionValues()
        {
            int svalInt;
            string svalStr;
            if (TryExtractStringVal(Results, MibAttributes.SysObjectID + 0, out svalStr))
            {
                SysObjectId = svalStr;
            }
            if (TryExtractIntVal(Results, MibAttributes.DeviceTypeState + 0, out svalInt))
            {
                DeviceTypeState = (DeviceTypeState)svalInt;
            }
            if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + 0, out svalStr))
            {
                CurrentBandId = svalStr;
            }
            var combobandIds = new System.Text.StringBuilder();
            // The loop count is the index list set in UpdateAgentVersionValues, so position i
            // matches instance i.
            var combobandIdCount = _queries[GlobalConsts.eQueryStages.GENERAL_CONFIG_QUERY_2][MibAttributes.ComboBandId].Indices.Count;
            for (var i = 0; i < combobandIdCount; i++)
            {
                // Only bands whose admin state is 1 are collected, and each is followed by a
                // comma. For example, ids A, B, C with states 1, 2, 1 give "A,C,".
                if (TryExtractStringVal(Results, MibAttributes.ComboBandId + i, out svalStr) &&
                    TryExtractIntVal(Results, MibAttributes.ComboBandAdminState + i, out svalInt) &&
                    svalInt == 1)
                {
                    combobandIds.Append(svalStr + ",");
                }
            }
            // When no band is enabled, DeviceBandIds keeps its previous value.
            if(combobandIds.Length > 0)
                DeviceBandIds = combobandIds.ToString();

            if (TryExtractIntVal(Results, MibAttributes.SshProtocol + 0, out svalInt))
            {
                SshProtocol = (GlobalConsts.SshProtocol)svalInt;
            }

            if (TryExtractIntVal(Results, MibAttributes.HbsType + 0, out svalInt))
            {
                // HbsType is stored as the text of a bool: "True" for value 2 and "False" for any
                // other value.
                HbsType = (svalInt == 2).ToString();
            }
            else if (AgentVersion == AV_4_5_20)
            {
                // On AV_4_5_20 with no HbsType value, the device is treated as type 2, which gives
                // "True".
                svalInt = 2;
                HbsType = (svalInt == 2).ToString();
            }

            if (TryExtractStringVal(Results, MibAttributes.ManagerIp + 0, out svalStr))
            {
                ManagerIp = svalStr;
            }

            AddLinksConfigQuery();
        }

        #endregion

    }
}
