/*
 * Extends the link manager with two jobs: getters that return the local or the remote copy of a
 * stored setting, and a dispatcher for business-logic interrupts. RaiseBLInterrupt reads the
 * community type as a side, then either calls a retrieval method or passes one or more query
 * stages to SetRepairItem for that side. Any exception thrown while handling is logged and
 * swallowed, and the base handler runs afterwards for every interrupt type. Scan-environment
 * discovery starts on the site reflector at once, and a one-shot timer requests the scan results
 * about two seconds later on the UI thread.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Timers;
using System.Windows;
using System.Windows.Threading;

using LogoFX.Client.Core;
using LogoFX.Client.Mvvm.Command;
using LogoFX.Client.Mvvm.ViewModel;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxMVCInterfaces;
using WmuxSnmpMng;

namespace WmuxBusinessLogic
{
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        #region Implentation of abstract methods

        /// <summary>
        /// Each getter in this region returns the stored field for the side the flag names; nothing
        /// is copied here, so a caller that gets a list or config object shares it with this
        /// manager.
        /// </summary>
        internal override WmuxMVCInterfaces.IQoSDataModel get_QoSDataModel(bool p_isLocal)
        {
            if (p_isLocal)
                return m_localQoSData;
            else
                return m_remoteQoSData;
        }

        internal BLConsts.eLineInterface GetLineInterface(bool p_isLocal)
        {
            if (p_isLocal)
                return m_localLineInterface;
            else
                return m_remoteLineInterface;
        }

        internal override ePortConnectionType GetPortConnectionsConfiguration(bool isLocal)
        {
            if (isLocal)
                return _portConnctionTypeLocal;
            else
                return _portConnctionTypeRemote;
        }

        internal override COduPortVlanConfig GetOduVlanConfigurations(bool isLocal)
        {
            if (isLocal)
                return _oduVlanConfigLocal;
            else
                return _oduVlanConfigRemote;
        }

        internal override IVlanMembershipConfig GetVlanMembershipConfig(bool isLocal)
        {
            if (isLocal)
                return _vlanMembershipConfigLocal;
            else
                return _vlanMembershipConfigRemote;

        }
		
        /// <summary>
        /// Any false flag means the remote side, so the remote field is the fallback return rather
        /// than a second branch.
        /// </summary>
        internal override int GetSyncLossThreshold(bool isLocal)
        {
            if(isLocal)
                return _localSyncLossThreshold;
            
            return _remoteSyncLossThreshold;
        }

        internal override List<int> GetPreferedChannelsList(bool isLocal)
        {
            if (isLocal)
                return _localPreferedChannelsList;

            return _remotePreferedChannelsList;
        }

        internal BLConsts.eLineImpedance GetLineImpedance(bool p_isLocal)
        {
            if (p_isLocal)
                return m_localLineImpedance;

            return m_remoteLineImpedance;

        }

        public override void RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes p_BLInterruptType
            , object p_data, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Only LOCAL_COMMUNITY counts as local; every other community type is handled as
                // the remote side.
                bool isLocal = (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY);
                switch (p_BLInterruptType)
                {
                    // All three spectrum interrupts lead to the same pre-spectrum retrieval for
                    // the given community.
                    case GlobalConsts.eBLInterruptTypes.PRE_SPECTRUM:
                    case GlobalConsts.eBLInterruptTypes.EBLInterrupt_StartSpectrumAnalysis:
                    case GlobalConsts.eBLInterruptTypes.EBLInterrupt_GetSpectrumData:
                        RetrievePreSpectrumData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.HQOS:
                        RetrieveQoSData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.BRIDGE_COLLECTION:
                        // The stage is handed to SetRepairItem together with the side, so the same
                        // stage can be requested for local and remote independently.
                        SetRepairItem(GlobalConsts.eQueryStages.RetrieveBridgeCollection, isLocal);
                        break;

                    case GlobalConsts.eBLInterruptTypes.ODU_PORT_VLAN_CONFIGURATIONS:
                    case GlobalConsts.eBLInterruptTypes.OduConfigurationAndStatus:
                        RetrieveOduVlanConfiguration(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.IDU_PORT_VLAN_MEMBERSHIP:
                        RetrieveIduVlanMembershipConfiguration(p_communityType);
                        break;

                    // The diagnostics' site step: the IDU port connections, and the ODU's hub/bridge mode,
                    // which the initial query reads.
                    case GlobalConsts.eBLInterruptTypes.eRetrievePortConnection:
                        SetRepairItem(GlobalConsts.eQueryStages.PortConfig, isLocal);
                        break;

                    case GlobalConsts.eBLInterruptTypes.eRetrieveOduHubBridgeMode:
                        SetRepairItem(GlobalConsts.eQueryStages.InitialQuery, isLocal);
                        break;

                   
                    case GlobalConsts.eBLInterruptTypes.RADIO_TX_STATE:
                        SetRepairItem(GlobalConsts.eQueryStages.RetrieveRadioTxState, isLocal);
                        break;


                    case GlobalConsts.eBLInterruptTypes.RADIO_TX_STATE2:
                        SetRepairItem(GlobalConsts.eQueryStages.RetrieveRadioTxState2, isLocal);
                        break;

                        
                    case GlobalConsts.eBLInterruptTypes.CRC_ERRORS:
                        // The MIB index list is rebuilt from this side's port counts before the
                        // CrcErrors stage is set, so the list reflects the side that raised the
                        // interrupt rather than the side handled last.
                        BuildIndexesForPortsCrcErrorsInterrupt(p_communityType);
                        SetRepairItem(GlobalConsts.eQueryStages.CrcErrors, isLocal);
                        break;


                    case GlobalConsts.eBLInterruptTypes.TRANSMIT_DROPS:
                        SetRepairItem(GlobalConsts.eQueryStages.TransmitDrops, isLocal);
                        break;


                    case GlobalConsts.eBLInterruptTypes.ETHERNET_PORTS_STATUS:
                        SetRepairItem(GlobalConsts.eQueryStages.RetrieveEthernetPortsStatus, isLocal);
                        break;


                    case GlobalConsts.eBLInterruptTypes.SITE_DISCOVERY_PROCESS:
                    case GlobalConsts.eBLInterruptTypes.HssDiscovery:
                        // p_data is passed on untouched and is cast to DiscoveryOptions inside; a
                        // payload of another type throws there and ends up in the catch below.
                        StartHssDiscoveryProcess(isLocal, p_data);
                        break;

                    // The HSS dialog's Ethernet sync panel: the site's sync protocols and its associated units.
                    case GlobalConsts.eBLInterruptTypes.QUERY_ETH_SYNC:
                    // The HSM monitor (025 HsmMonitorWindow): the same data, for the associated units' table.
                    case GlobalConsts.eBLInterruptTypes.RetrieveHsmMonitorData:
                        // Both interrupt types request the same two stages, always in this order:
                        // site configuration first, then the pre-associated HSS data.
                        SetRepairItem(GlobalConsts.eQueryStages.SiteConfigData, isLocal);
                        SetRepairItem(GlobalConsts.eQueryStages.GET_PRE_ASSOCIATED_HSS_DATA, isLocal);
                        break;

                    case GlobalConsts.eBLInterruptTypes.SET_PREFERRED_CHANNELS_QUERY:
                        SetRepairItem(GlobalConsts.eQueryStages.GET_PREFERED_CHANNELS, isLocal);
                        break;

                    case GlobalConsts.eBLInterruptTypes.SYNCHRONIZATION_LOSS_THRESHOLD:
                        SetRepairItem(GlobalConsts.eQueryStages.GET_SYNC_LOSS_THRESHOLD, isLocal);
                        break;

                    case GlobalConsts.eBLInterruptTypes.linkStateRestart:
                        SetRepairItem(GlobalConsts.eQueryStages.linkStateRestarts, isLocal);

                        break;

                    case GlobalConsts.eBLInterruptTypes.CMI_MESSAGES:
                        SetRepairItem(GlobalConsts.eQueryStages.CMI_MESSAGES, isLocal);

                        break;

                    // The configuration dialog's backup and restore wait for the side's data to be read again.
                    case GlobalConsts.eBLInterruptTypes.WaitTimerError:
                        SetRepairItem(GlobalConsts.eQueryStages.gotAPModes, isLocal);
                        break;

                    // The loopback dialog waits for both sides' IDU configuration (their loopback tables).
                    case GlobalConsts.eBLInterruptTypes.GetODUData:
                        // This case ignores the community type and requests CompleteFirstTime for
                        // both the local side (true) and the remote side (false).
                        SetRepairItem(GlobalConsts.eQueryStages.CompleteFirstTime, true);
                        SetRepairItem(GlobalConsts.eQueryStages.CompleteFirstTime, false);
                        break;


                    // Unlisted interrupt types do nothing here but still reach the base handler
                    // below.
                    default:

                        break;
                }
            }
            catch (Exception exception)
            {

                // Only the stack trace and the message are logged; the exception is not rethrown,
                // so the caller never sees the failure.
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
            // The base handler runs after the local handling for every interrupt type, including
            // unlisted ones and ones whose handling threw.
            base.RaiseBLInterrupt(p_BLInterruptType, p_data, p_communityType);
        }

        #region 3.9.33 HAT_11:  Scan Environments functions

        private void StartHssDiscoveryProcess(bool isLocal, object discoveryOption)
        {
            // The "as" casts give null when the side's reflector is missing or is not a
            // CODUSiteReflection2000, and the method then returns without starting anything.
            CODUSiteReflection2000 siteReflection = isLocal ? Link.LocalSiteReflector as CODUSiteReflection2000 : Link.RemoteSiteReflector as CODUSiteReflection2000;

            if (siteReflection == null) return;

            DiscoveryOptions options = (DiscoveryOptions)discoveryOption;

            siteReflection.SetStartDiscovery(options);

            // Interval is in milliseconds, so the results request comes about two seconds after
            // discovery starts. The timer is a local that only the Elapsed handler below keeps
            // referring to.
            System.Timers.Timer myTimer = new System.Timers.Timer { Interval = 2000 };

            myTimer.Elapsed += (o, e) =>
            {
                // Elapsed runs on a thread-pool thread, and AutoReset is left at its default of
                // true. Disabling first is what keeps the timer from firing again every two
                // seconds.
                myTimer.Enabled = false;

                // SetRepairItem is marshalled to the UI thread instead of being called from the
                // timer thread.
                Dispatch.OnUiThread(() =>
                {
                    SetRepairItem(GlobalConsts.eQueryStages.RetrieveScanEnv, isLocal);
                });

                // The timer disposes of itself after its single run, so each discovery request
                // creates and releases its own timer.
                myTimer.Dispose();
            };

            myTimer.Enabled = true;
        }

        private void BuildIndexesForPortsCrcErrorsInterrupt(GlobalConsts.eCommunityType communityType)
        {
            // Clearing first means the list never keeps indexes from an earlier call or from the
            // other side.
            _crcErrorsMibIndexes.Clear();

            CSiteConfiguration siteConfig = communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY ? m_localSiteConfig : m_remoteSiteConfig;
            // Indexes are added only when the side has at least one LAN port. Example: two LAN
            // ports and one SFP port give "2", "3", "10". One LAN port and no SFP gives just "2".
            // No LAN ports gives an empty list, whatever the SFP count.
            if (siteConfig.NumOfLanPorts > 0)
            {
                _crcErrorsMibIndexes.Add("2"); //LAN1
                if (siteConfig.NumOfLanPorts > 1)
                {
                    _crcErrorsMibIndexes.Add("3"); //LAN2
                }


                // The SFP count is looked up separately through NumOfSfpPorts with the side flag,
                // not read from siteConfig.
                if (NumOfSfpPorts(communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY) > 0)
                {
                    _crcErrorsMibIndexes.Add("10"); //sfp
                }
            }
        }


        #endregion


        #endregion Implentation of abstract methods

        /// <summary>
        /// RENRELOR2000 has no TDM parameters, so reading this property always throws.
        /// </summary>
        internal override BLConsts.STdmParameters1000 TdmParamsData
        {
            get { throw new Exception("The method or operation is not implemented in RENRELOR2000."); }
        }
    }
}
