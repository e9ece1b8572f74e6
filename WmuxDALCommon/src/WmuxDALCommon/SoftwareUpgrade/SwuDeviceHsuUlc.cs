/*
 * Handles software upgrade for an HSU ULC device, with a separate upgrade path for duo-CPU units
 * and HSU-specific handling of agent and manager values. StartUpgrade picks the duo path or the
 * base path by CPU type. UpdateAgentVersionValues either queues the next query or reports the
 * local request finished, and UpdateManagerIp also reports it finished, which keeps the query
 * sequence moving.
 */
using WmuxDALIntefaces.Interfaces;
using LogoFX.Client.StateMachine.Passive.Utils;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuDeviceHsuUlc : SwuDeviceUlcBase, ISwuResidentialHsu
    {
        public override bool IsDuoDevice
        {
            get
            {
                // Only the Intel_XScale_02B_DuoHSU CPU id counts as duo; any other value takes the
                // base upgrade.
                return CpuType == GlobalConsts.eCPUId.Intel_XScale_02B_DuoHSU;
            }
        }

        public SwuDeviceHsuUlc(IBLService snmpService, string ipAddress, string community, string snmpUserName, string snmpPassword, string sessionId = "0", GlobalConsts.eCommunityType communityType = GlobalConsts.eCommunityType.PrimaryCommunityTypeRead)
            : base(snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
        {
            m_projectType = GlobalConsts.eProjectType.UlcHsu;
            DeviceTypeState = DeviceTypeState.Hsu;
            _mibDeviceType = MibDeviceTypes.HsuUlc;

            m_support = new SupportCpeSwu();
        }

        /// <summary>
        /// Duo units go to StartNewUlcUpgrade; all others pass every argument unchanged to the base
        /// class.
        /// </summary>
        public override void StartUpgrade(bool withBackup, bool cancelReset, Action<ISwuDeviceUlc> swuFinishedAction, Action<ISwuDeviceUlc> swuBackupFinishedAction)
        {
            if (this.IsDuoDevice)
            {
                this.StartNewUlcUpgrade(cancelReset, swuFinishedAction, swuBackupFinishedAction);
            }
            else
            {
                base.StartUpgrade(withBackup, cancelReset, swuFinishedAction, swuBackupFinishedAction);
            }
        }

        /// <summary>
        /// Starts the duo upgrade by building a SwChangeServiceDuo and calling its
        /// OnDownloadingFile directly, with Progress set to 15. The finished callback is stored
        /// before the download step is invoked.
        /// </summary>
        private void StartNewUlcUpgrade(bool cancelReset, Action<ISwuDeviceUlc> swuFinishedAction, Action<ISwuDeviceUlc> swuBackupFinishedAction)
        {
            GlobalMethods.Log("New SWU ULC Started", false);
            this._changeService = new SwChangeServiceDuo(this, cancelReset);
            this.Progress = 15;
            this._swuFinishedAction = swuFinishedAction;
            ((this._changeService as SwChangeServiceDuo)).OnDownloadingFile();
            return;
        }

        protected override void UpdateAgentVersionValues()
        {
            string retStr;
            // The MAC address is read before the base update runs; if the lookup fails, MacAddress
            // keeps its previous value.
            if (this.TryExtractStringVal(this.Results, MibAttributes.MacAddress + 1, out retStr, null))
            {
                this.MacAddress = retStr;
            };
            base.UpdateAgentVersionValues();

            this.UpdateSupportedFeaturesObj();
            this.ValidateCommunityString();
            this.UlcInDirectSupported = this.UpdateIndirectSupported();
            this.UpdateStatusAccordingAgentVersion();
            this._queriesHelper.FillQuery(this._queries, GlobalConsts.eQueryStages.RadioControlSpecificData, this._mibDeviceType, 0L);
            // In direct mode the radio-control query is queued for this session; in indirect mode
            // nothing is sent and the local request is reported finished at once.
            if (!this.IsIndirectMode)
            {
                InsertQueryToQueue(GlobalConsts.eQueryStages.RadioControlSpecificData, SessionId);
            }
            else
            {
                this.OnLocalRequestFinished(true);
            };

            // After the other updates, an indirect device whose link is at L3 up has its status
            // set to NotStarted.
            if (BLConsts.eCpeStates.CPE_STATE_L3_up == this._linkState && this.IsIndirectMode)
            {
                this.Status = WmuxDALIntefaces.SwuStatus.NotStarted;
            };
            return;
        }

        public override bool CheckResidential()
        {
            bool retVal = false;

            // True only when all three hold: the device type is HsuUlc, the link is at modem up,
            // and the mobility type is residential.
            if ((this._mibDeviceType == MibDeviceTypes.HsuUlc) && (this._linkState == BLConsts.eCpeStates.CPE_STATE_modem_up) && GlobalMethods.IsResidentialHsu(MobilityType))
            {
                retVal = true;
            };
            return retVal;
        }

        protected override void UpdateManagerIp()
        {
            string retStr;
            // The condition reduces to not indirect for SNMP radius and a successful lookup; only
            // then is ManagerIp set, but the local request is finished either way.
            if (!(this.IsIndirectForSnmpRadius || !this.TryExtractStringVal(this.Results, MibAttributes.ManagerIp + 0, out retStr, null)))
            {
                this.ManagerIp = retStr;
            };
            this.OnLocalRequestFinished(true);
            return;
        }
    }
}
