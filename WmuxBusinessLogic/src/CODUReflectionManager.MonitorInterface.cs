/*
 * Holds the monitor side of the ODU manager: it picks the local or remote copy of each per-site
 * object, turns link, service and query-cycle events into state-machine events, and queues query
 * work for one or both sites. Work is queued through SetRepairItem with a query stage and a flag
 * that is true for the local site and false for the remote one. Basic data updates are applied
 * partly per site and partly only for the master community. RaiseBLInterrupt is the entry point
 * that routes each interrupt type to a Retrieve method that queues the matching stage.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxDALImpl;
using WmuxDALCommon;
using WmuxCommonCS;
using WmuxDALIntefaces;
using static WmuxCommonCS.GlobalMethods;

namespace WmuxBusinessLogic
{
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager, IDeviceReflectionManager
    {
        #region Proprierties

        /// <summary>
        /// The remote site object is returned only when all three hold: the link is available, the
        /// master is the remote community, and the remote object exists. For example, with a remote
        /// master but the link in the link-off state, callers get the local object.
        /// </summary>
        public override CBasicDataObj BasicDataObj 
        {
            get
            {
                if (LinkAvailable)
                {
                    if (m_masterCommunityType == GlobalConsts.eCommunityType.REMOTE_COMMUNITY && m_remoteBasicDataSiteObj != null)
                    {
                        return m_remoteBasicDataSiteObj;
                    }
                }

                return m_localBasicDataSiteObj;
            }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// A true flag selects the local site and false the remote site. The field is returned as
        /// is, with no null check.
        /// </summary>
        internal CRingDataObj get_RingDataObj(bool p_isLocal)
        {
            if (p_isLocal == true)
            {
                return m_localRingDataObj;
            }
            else
            {
                return m_remoteRingDataObj;
            }
        }
        /// <summary>
        /// Same local/remote selection as get_RingDataObj, applied to the stored hub bridge mode.
        /// </summary>
        internal GlobalConsts.eOduBridgeMode get_HubBridgeMode(bool p_isLocal)
        {
            if (p_isLocal == true)
            {
                return m_localHUBBridgeMode;
            }
            else
            {
                return m_remoteHUBBridgeMode;
            }
        }

        /// <summary>
        /// Returns the stored VLAN tagging object for the chosen site, which RaiseBLInterrupt also
        /// reads to test Supported.
        /// </summary>
        internal CVLANTaggingData get_VLANTaggingObj(bool p_isLocal)
        {
            if (p_isLocal == true)
            {
                return m_localVLANTagging;
            }
            else
            {
                return m_remoteVLANTagging;
            }
        }

        /// <summary>
        /// Returns the stored bridge configuration flag for the chosen site, true for local and
        /// false for remote.
        /// </summary>
        internal bool get_BridgeConfigMode(bool p_isLocal)
        {
            if (p_isLocal == true)
            {
                return m_localBrigdeMode;
            }
            else
            {
                return m_remoteBrigdeMode;
            }

        }

        /// <summary>
        /// Marks a site as having configuration in work and queues the matching repair item once.
        /// The Contains check keeps the stage from being added twice, so a repeated call queues
        /// nothing new.
        /// </summary>
        public void StartConfigMonitor(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // A LOCAL request touches only the local list and returns early, but only if that
                // list exists and lacks the stage.
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY
                    && m_localMonitorQueryStages != null
                    && !m_localMonitorQueryStages.Contains(GlobalConsts.eQueryStages.CONFIG_IN_WORK))
                {
                    m_localMonitorQueryStages.Add(GlobalConsts.eQueryStages.CONFIG_IN_WORK);
                    SetRepairItem(GlobalConsts.eQueryStages.CONFIG_IN_WORK, true);
                    return;
                }

                if (p_communityType == GlobalConsts.eCommunityType.REMOTE_COMMUNITY
                    && m_remoteMonitorQueryStages != null
                    && !m_remoteMonitorQueryStages.Contains(GlobalConsts.eQueryStages.CONFIG_IN_WORK))
                {
                    m_remoteMonitorQueryStages.Add(GlobalConsts.eQueryStages.CONFIG_IN_WORK);
                    SetRepairItem(GlobalConsts.eQueryStages.CONFIG_IN_WORK, false);
                    return;
                }

                // Reached for a community other than LOCAL or REMOTE, and also when the requested
                // side's list is null or already holds the stage. In that case each side whose
                // list lacks the stage gets it added and queued. So a LOCAL request with the stage
                // already present locally can add it to the remote list.
                if (m_localMonitorQueryStages != null
                    && !m_localMonitorQueryStages.Contains(GlobalConsts.eQueryStages.CONFIG_IN_WORK))
                {
                    m_localMonitorQueryStages.Add(GlobalConsts.eQueryStages.CONFIG_IN_WORK);
                    SetRepairItem(GlobalConsts.eQueryStages.CONFIG_IN_WORK, true);
                }
                if (m_remoteMonitorQueryStages != null
                    && !m_remoteMonitorQueryStages.Contains(GlobalConsts.eQueryStages.CONFIG_IN_WORK))
                {
                    m_remoteMonitorQueryStages.Add(GlobalConsts.eQueryStages.CONFIG_IN_WORK);
                    SetRepairItem(GlobalConsts.eQueryStages.CONFIG_IN_WORK, false);
                }
            }
            catch (Exception ex)
            {
                // Failures are only logged, so a caller cannot tell whether the stage was added.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Removes the configuration-in-work stage from the named site's list. Any other community
        /// value, such as NA, clears it from both lists.
        /// </summary>
        public void StopConfigMonitor(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY)
                {
                    if (m_localMonitorQueryStages != null
                        && m_localMonitorQueryStages.Contains(GlobalConsts.eQueryStages.CONFIG_IN_WORK))
                    {
                        m_localMonitorQueryStages.Remove(GlobalConsts.eQueryStages.CONFIG_IN_WORK);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE_COMMUNITY)
                {
                    if (m_remoteMonitorQueryStages != null
                        && m_remoteMonitorQueryStages.Contains(GlobalConsts.eQueryStages.CONFIG_IN_WORK))
                    {
                        m_remoteMonitorQueryStages.Remove(GlobalConsts.eQueryStages.CONFIG_IN_WORK);
                    }
                }
                else
                {
                    if (m_localMonitorQueryStages != null
                        && m_localMonitorQueryStages.Contains(GlobalConsts.eQueryStages.CONFIG_IN_WORK))
                    {
                        m_localMonitorQueryStages.Remove(GlobalConsts.eQueryStages.CONFIG_IN_WORK);
                    }
                    if (m_remoteMonitorQueryStages != null
                        && m_remoteMonitorQueryStages.Contains(GlobalConsts.eQueryStages.CONFIG_IN_WORK))
                    {
                        m_remoteMonitorQueryStages.Remove(GlobalConsts.eQueryStages.CONFIG_IN_WORK);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// BasicDataObj reads this, so the remote site object is exposed only while the state
        /// machine sits in one of the listed states.
        /// </summary>
        public bool LinkAvailable
        {
            get
            {
                // These five states count as the link being available: the link-on state and its
                // service substates (install, no services, TDM, Ethernet). Link-off and
                // connection-off count as unavailable.
                return m_stateMachine.CurrentStateID == (int)CBLStateMachine.StateID.SIDInstallOn ||
                    m_stateMachine.CurrentStateID == (int)CBLStateMachine.StateID.SIDNoServices ||
                    m_stateMachine.CurrentStateID == (int)CBLStateMachine.StateID.SIDTDMOn ||
                    m_stateMachine.CurrentStateID == (int)CBLStateMachine.StateID.SIDEthernetOn ||
                    m_stateMachine.CurrentStateID == (int)CBLStateMachine.StateID.SIDLinkOn;                    
            }
        }

        #endregion

        #region Monitor-Interface Implimentation

        /// <summary>
        /// Called whenever HUB service is updated
        /// </summary>
        protected void ServiceUpdated()
        {
            try
            {
                // Stays false for a local master, so the services item is queued for the local
                // side (second argument true).
                bool remote = false;

                if (m_masterCommunityType == GlobalConsts.eCommunityType.NA)
                {
                    return;
                }

                // The service repair item goes to the master, whose answer alone builds the service
                // list (UpdateEthernetValues). With no master (NA), nothing is queued.
                if (m_masterCommunityType == GlobalConsts.eCommunityType.REMOTE_COMMUNITY)
                {
                    remote = true;
                }

                // The second argument is the local-site flag, so the item lands on the master's
                // side.
                SetRepairItem(GlobalConsts.eQueryStages.SERVICES, !remote, false);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Called whenever link status is changes
        /// </summary>
        /// <param name="p_linkStatus">The new link status</param>
        protected void LinkStatusUpdated(GlobalConsts.eLinkStatus p_linkStatus)
        {
            try
            {
                // The former state is taken before any event is sent, so it holds the state the
                // machine was in before this transition.
                m_currentLinkState = p_linkStatus;
                m_formerState = (CBLStateMachine.StateID)m_stateMachine.CurrentStateID;

                // CheckLinkTransitionState maps the raw status to a transition kind, and each kind
                // sends a fixed event sequence.
                switch (CheckLinkTransitionState(p_linkStatus))
                {
                    case eLinkTransitionsStates.eLinkTransitionsActive:
                        SendEvent(CBLStateMachine.EventID.EIDLinkOn);
                        break;

                    case eLinkTransitionsStates.eLinkTransitionsInstall:
                        // Install sends link-on first. It then sends install-on only when
                        // MaximalService is zero or more. With MaximalService of -1, the machine
                        // is left after the link-on event.
                        SendEvent(CBLStateMachine.EventID.EIDLinkOn);
                        if (MaximalService >= 0)
                            SendEvent(CBLStateMachine.EventID.EIDInstallOn);
                        break;

                    case eLinkTransitionsStates.eLinkTransitionsNoLink:
                        SendEvent(CBLStateMachine.EventID.EIDLinkOff);
                        break;

                    default:
                        // Any transition kind not listed above, including unknown ones, is treated
                        // as a lost connection.
                        SendEvent(CBLStateMachine.EventID.EIDConnectionOff);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Is called after finishing query cycle
        /// </summary>
        ///  <param name="p_communityType">Which community</param>
        protected override void BasicDataUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Set by any tracked change. It decides whether a single CBASIC_DATA stage update
                // is raised at the end.
                bool linkDetailsChanged = false;
                CBasicDataObj selectedBasicDataObj = null;

                // Update My BasicDataObj 
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY)
                {
                    // Any community other than LOCAL takes the remote branch below, including NA.
                    selectedBasicDataObj = m_localBasicDataSiteObj;

                    // The value is stored only when it both changed and parses as a number. A
                    // changed but non-numeric value leaves the previous index in place and raises
                    // no notice for it.
                    if (m_localBasicDataSiteObj.CurrentRateIndexObj.IsChanged && IsNumeric(m_localBasicDataSiteObj.CurrentRateIndexObj.AttrValue))
                    {
                        m_localCurrentRateIndex = Convert.ToInt32(m_localBasicDataSiteObj.CurrentRateIndexObj.AttrValue);
                        linkDetailsChanged = true;
                    }

                    if (m_localBasicDataSiteObj.CBWObj.IsChanged && IsNumeric(m_localBasicDataSiteObj.CBWObj.AttrValue))
                    {
                        m_localCurrentChannelBandwidthValue = Convert.ToInt32(m_localBasicDataSiteObj.CBWObj.AttrValue);
                        linkDetailsChanged = true;
                        // The site's ACS flag and channel lists follow its current bandwidth (UpdateCBWValues).
                        SetRepairItem(GlobalConsts.eQueryStages.AirQuery, true);
                    }
                }

                // Update Remote BasicDataObj
                else
                {
                    selectedBasicDataObj = m_remoteBasicDataSiteObj;

                    // Mirrors the local branch, writing the remote fields. A bandwidth change
                    // queues the air query with the local flag false.
                    if (m_remoteBasicDataSiteObj.CurrentRateIndexObj.IsChanged && IsNumeric(m_remoteBasicDataSiteObj.CurrentRateIndexObj.AttrValue))
                    {
                        m_remoteCurrentRateIndex = Convert.ToInt32(m_remoteBasicDataSiteObj.CurrentRateIndexObj.AttrValue);
                        linkDetailsChanged = true;
                    }

                    if (m_remoteBasicDataSiteObj.CBWObj.IsChanged && IsNumeric(m_remoteBasicDataSiteObj.CBWObj.AttrValue))
                    {
                        m_remoteCurrentChannelBandwidthValue = Convert.ToInt32(m_remoteBasicDataSiteObj.CBWObj.AttrValue);
                        linkDetailsChanged = true;
                        SetRepairItem(GlobalConsts.eQueryStages.AirQuery, false);
                    }
                }

                // Frame duration, trunk, Ethernet and service data are taken only from the master
                // community's cycle. The other site's cycle updates just its rate and bandwidth.
                if (p_communityType == m_masterCommunityType)
                {
                    // Update Radio frame time
                    if (selectedBasicDataObj.RFDObj.IsChanged)
                    {
                        // A new frame duration asks the schedule timer, when one exists, to run an
                        // Update action.
                        m_radioFrameDurationValue = selectedBasicDataObj.RFDObj.AttrValue;

                        if (m_scheduleTimer != null)
                        {
                            m_scheduleTimer.addAction(CAction.eScheduleActions.Update);
                        }
                    }

                    // Available trunks (E1/T1)
                    if (!selectedBasicDataObj.AvailableTrunksObj.AttrValue.Equals(-1) ||
                        !selectedBasicDataObj.AvailableTrunksT1Obj.AttrValue.Equals(-1))
                    {
                        // A value of -1 counts as not reported. Both counts are copied when either
                        // is reported, so E1 = 4 with T1 = -1 stores 4 and -1.
                        m_availableTrunks = selectedBasicDataObj.AvailableTrunksObj.AttrValue;
                        m_availableTrunksT1 = selectedBasicDataObj.AvailableTrunksT1Obj.AttrValue;
                    }


                    // Active trunks
                    if (!selectedBasicDataObj.ActiveTrunksObj.AttrValue.Equals(-1))
                    {
                        // The active trunk count is stored and applied to the active service even
                        // when IDU data is not ready.
                        m_activeTrunks = selectedBasicDataObj.ActiveTrunksObj.AttrValue;
                        UpdateActiveService(m_activeTrunks);

                        // Update trunk information
                        if (m_ethAvailable && BothIduReady)
                        {
                            UpdateSevicesIndices(m_activeTrunks);
                            ActivateIduMonitorInitAttributes(false);
                            // Each IDU's trunk type comes from the stored TDM type attribute cast
                            // to the trunk-type enum.
                            m_localIDUObj.UpdateTrunksType((GlobalConsts.eTrunksType)m_localTDMType.AttrValue);
                            m_remoteIDUObj.UpdateTrunksType((GlobalConsts.eTrunksType)m_remoteTDMType.AttrValue);
                            // Start TDM monitor
                            if (m_activeTrunks <= 0)
                            {
                                // TDM monitoring runs only with at least one active trunk. A count
                                // of 0 or less turns it off.
                                ActivateTDMMonitorAttributes(false);
                            }
                            else
                            {
                                ActivateTDMMonitorAttributes(true);
                            }
                        }
                        else
                        {
                            // Without Ethernet availability or both IDUs ready, TDM monitoring is
                            // turned off whatever the trunk count.
                            ActivateTDMMonitorAttributes(false);
                        }
                    }

                    // Ethernet Active
                    m_ethActive = selectedBasicDataObj.EthernetActive.AttrValue;

                    // Ethernet Available
                    if (selectedBasicDataObj.EthernetAvailableObj.IsChanged)
                    {
                        // Only the value 2 means Ethernet is available. Every other value,
                        // including 0 and 1, means unavailable.
                        if (selectedBasicDataObj.EthernetAvailableObj.AttrValue == 2)
                        {
                            m_ethAvailable = true;
                        }
                        else
                        {
                            m_ethAvailable = false;
                        }

                        // IDU init data is refreshed only when the availability attribute changed,
                        // not on every cycle.
                        UpdateIduInitData(p_communityType);
                    }

                    if (selectedBasicDataObj.IsServiceUpdateNeed)
                    {
                        // Lets the basic data object request a services query without a separate
                        // SERVICE_UPDATED interrupt.
                        ServiceUpdated();
                    }

                    // The master's cycle always raises the CBASIC_DATA update, even when none of
                    // its attributes changed.
                    linkDetailsChanged = true;
                }


                // Link Lock
                if (selectedBasicDataObj.LinkLockObj.IsChanged && IsNumeric(selectedBasicDataObj.LinkLockObj.AttrValue))
                {
                    // A link lock change stores nothing here. It only forces the CBASIC_DATA
                    // update so listeners reread the object.
                    linkDetailsChanged = true;
                }

                // Communication/Operation/Emergency mode change
                if (selectedBasicDataObj.OperationModeObj.IsChanged && IsNumeric(selectedBasicDataObj.OperationModeObj.AttrValue))
                {
                    // An operation mode change is handed to IsOperationModeUpdated for that
                    // community and does not by itself raise the CBASIC_DATA update.
                    IsOperationModeUpdated(p_communityType);
                }

                if (linkDetailsChanged)
                    RaiseQueryStageUpdated(GlobalConsts.eQueryStages.CBASIC_DATA, p_communityType);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Present the results of HUB query.
        /// </summary>
        /// <param name="p_BLInterruptType">Ask for data update</param>
        /// <param name="p_data">additional data</param>
        /// <param name="p_communityType">The community</param>
        public override void RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes p_BLInterruptType, object p_data, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Interrupt types without a case here are ignored silently.
                switch (p_BLInterruptType)
                {
                    case GlobalConsts.eBLInterruptTypes.GET_ALL:
                        RetrieveAllData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.SERVICE_UPDATED:
                        ServiceUpdated();
                        break;

                    case GlobalConsts.eBLInterruptTypes.GET_USER_SERVICE:
                        // p_data must convert to an integer. A non-numeric value throws, and the
                        // catch below only logs it.
                        GetDesiredAvailbaleServiceData(Convert.ToInt32(p_data));
                        break;

                    case GlobalConsts.eBLInterruptTypes.GET_CHANNELS:
                        RetrieveChannelsData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.ADMIN_DATA:
                        RetrieveHistoryEventsCounter(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.CONFIG_IN_WORK:
                        RetrieveIduConfigData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.COMBO_INFO:
                        RetrieveComboInfoData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.AIR_DATA:
                        RetrieveAirData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.GET_CHAT_DATA:
                        // A null payload skips the request. A payload that is not a List<string>
                        // throws on the cast and is logged.
                        if (p_data != null)
                            RetrieveChatData(p_communityType, (List<string>)p_data);
                        break;

                    case GlobalConsts.eBLInterruptTypes.GET_SITE_CONFIGURATION:
                        RetrieveSiteConfigData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.GET_VLANTAGGING_CONFIGURATION:
                        CVLANTaggingData _vlanTaggingData = null;
                        // Any community other than LOCAL or REMOTE leaves this null, so no
                        // attributes are activated and only the retrieval is queued.
                        if (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY)
                        {
                            _vlanTaggingData = m_localVLANTagging;
                        }
                        else if (p_communityType == GlobalConsts.eCommunityType.REMOTE_COMMUNITY)
                        {
                            _vlanTaggingData = m_remoteVLANTagging;
                        }
                        if (_vlanTaggingData != null && _vlanTaggingData.Supported)
                        {
                            // Attributes are activated only for a site whose tagging object
                            // reports Supported. The retrieval below is queued in every case.
                            ActivateVLANTaggingAttributes(p_communityType);
                        }

                        // Queued even for unsupported sites. For NA the retrieval goes to the
                        // remote site, because its local flag is false.
                        RetrieveVLANTaggingData(p_communityType);
                        break;

                    case GlobalConsts.eBLInterruptTypes.GET_RING_CONFIGURATION:
                        RetrieveRingData(p_communityType);
                        break;


                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Changes the query status to NONE - so every submonitor would wakeup and retrieve its data
        /// </summary>
        protected void RetrieveAllData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Stays false, so the two calls below mean local (true) then remote (false).
                bool remote = false;
                if (p_communityType == GlobalConsts.eCommunityType.NA)
                {
                    // With NA, both sites are reset to the NONE stage and then QoS and site
                    // configuration are requested for each. The desired TDM service index is also
                    // reset to "0".
                    SetRepairItem(GlobalConsts.eQueryStages.NONE, !remote, false);
                    SetRepairItem(GlobalConsts.eQueryStages.NONE, remote, false);

                    // QoS
                    RetrieveQoSData(GlobalConsts.eCommunityType.REMOTE_COMMUNITY);
                    RetrieveQoSData(GlobalConsts.eCommunityType.LOCAL_COMMUNITY);

                    // Configuration
                    RetrieveSiteConfigData(GlobalConsts.eCommunityType.REMOTE_COMMUNITY);
                    RetrieveSiteConfigData(GlobalConsts.eCommunityType.LOCAL_COMMUNITY);

                    m_userDesiredTDMServiceIndex = "0";
                }
                else
                {
                    // For a single community, only that site is reset and gets a
                    // site-configuration item. QoS is not requested, and the desired TDM index is
                    // kept.
                    SetRepairItem(GlobalConsts.eQueryStages.NONE, p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY, false);
                    SetRepairItem(GlobalConsts.eQueryStages.CONFIG_SITE, p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY, true);

                    // IDU configuration is requested only on this single-site path.
                    RetrieveIduConfigData(p_communityType);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// RetrieveAirData
        /// </summary>
        private void RetrieveAirData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // NA queues both the RSL and ECC air stages on both sites, four items in all.
                if (p_communityType == GlobalConsts.eCommunityType.NA)
                {
                    SetRepairItem(GlobalConsts.eQueryStages.AIR_RSL_RADIO, true);
                    SetRepairItem(GlobalConsts.eQueryStages.AIR_RSL_RADIO, false);

                    SetRepairItem(GlobalConsts.eQueryStages.AIR_ECC_RADIO, true);
                    SetRepairItem(GlobalConsts.eQueryStages.AIR_ECC_RADIO, false);
                }
                else
                {
                    // Any community other than LOCAL, with NA already handled above, maps to the
                    // remote site.
                    SetRepairItem(GlobalConsts.eQueryStages.AIR_RSL_RADIO, (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY));
                    SetRepairItem(GlobalConsts.eQueryStages.AIR_ECC_RADIO, (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY));
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Retrieve site configuration data
        /// </summary>
        /// <param name="p_communityType">The community</param>
        private void RetrieveSiteConfigData(GlobalConsts.eCommunityType p_communityType)
        {
            // There is no try/catch here, so a failure in SetRepairItem propagates to the caller.
            // The callers shown wrap the call in their own handlers. Any community other than
            // LOCAL, including NA, queues the remote site.
            SetRepairItem(GlobalConsts.eQueryStages.CONFIG_SITE, p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY);
        }

        /// <summary>
        /// Retrieve Vlan Tagging Data
        /// </summary>
        private void RetrieveVLANTaggingData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // NA and REMOTE both map to the remote site here, since only LOCAL sets the flag.
                SetRepairItem(GlobalConsts.eQueryStages.CONFIG_VLANTAGGING, (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY));
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// RetrieveRingData
        /// </summary>
        private void RetrieveRingData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Same site mapping as the VLAN retrieval: only LOCAL targets the local site.
                SetRepairItem(GlobalConsts.eQueryStages.CONFIG_RING, (p_communityType == GlobalConsts.eCommunityType.LOCAL_COMMUNITY));
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Retrieve ODU QoS Data
        /// </summary>
        /// <param name="p_communityType">The community</param>
        protected virtual void RetrieveQoSData(GlobalConsts.eCommunityType p_communityType) { }
        #endregion
    }
}
