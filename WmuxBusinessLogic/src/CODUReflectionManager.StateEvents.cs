/*
 * Turns monitored device values into state-machine events and keeps the local and remote VLAN
 * tagging objects in step with their attribute tables. RunMonitor queues a repair item for each
 * local query stage, and for each remote stage unless StopMonitoring has set the remote-ignore
 * flag. CheckIfSendEventsIsNeeded maps a finished stage to the matching Is...Updated checks, which
 * read change flags or service counters and call SendEvent. SendEvent posts the event to
 * m_stateMachine and runs it at once. The internal action methods log, forward to the same-named
 * CBLStateMachine method, and a few also reset monitor data or flags. Most methods log exceptions
 * and do not rethrow them.
 */
using System;
using System.Collections;
using System.Linq;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALImpl;
using WmuxDALIntefaces;
using WmuxMVCInterfaces;

namespace WmuxBusinessLogic
{
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager
    {
        /// <summary>
        /// A plain value record of three Int32 fields; being a struct, it is copied on assignment,
        /// so changing a copy leaves the original untouched.
        /// </summary>
        public struct SPossibleServices
        {
            public Int32 Index;
            public Int32 RemainingRate;
            public Int32 TrunkCost;
        }

        public delegate void EthThroughputUpdatedEventHandler(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Signature of the MonitorStopped event, which StopMonitoring and InstallOn raise with no
        /// arguments.
        /// </summary>
        public delegate void MonitorStoppedEventHandler();

        public delegate void TDMEvalQualityUpdatedEventHandler(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Signature of the TDMEvaluated event, which CheckTDMEvaluationStatus raises once for each
        /// pending evaluation.
        /// </summary>
        public delegate void TDMEvaluatedEventHandler();

        public delegate void TDMQualityUpdatedEventHandler(GlobalConsts.eCommunityType p_communityType);

        #region LinkTransitionsState enum
        /// <summary>
        /// Numbering starts at 1, so the members are 1 to 4 and a default-initialized value of 0
        /// matches no named member.
        /// </summary>
        private enum eLinkTransitionsStates
        {
            eLinkTransitionsInstall = 1,
            eLinkTransitionsActive,
            eLinkTransitionsNoLink,
            eLinkTransitionsNoConnection
        }
        #endregion

        #region properties

        /// <summary>
        /// Picks the tagging object and attribute table for one side, but only when that side's
        /// object exists and reports Supported; for any other community value, or an unsupported
        /// side, nothing is written. The port counts are read in every case, so a null site config
        /// throws and the exception is only logged.
        /// </summary>
        void UpdateVLANTaggingData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CVLANTaggingData VLANTagging = null;
                Hashtable configuration = null;
                Int32 lanPortsCount = 0;
                Int32 sfpPortsCount = 0;

                if (p_communityType == GlobalConsts.eCommunityType.community_local)
                {
                    if(m_localVLANTagging != null && m_localVLANTagging.Supported)
                    {
                        VLANTagging = m_localVLANTagging;
                        configuration = m_localAttributesValues;
                    }
                    lanPortsCount = m_localSiteConfig.NumOfLanPorts;
                    sfpPortsCount = m_localNumOfSfpPorts;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.community_remote)
                {
                    if (m_remoteVLANTagging != null && m_remoteVLANTagging.Supported)
                    {
                        VLANTagging = m_remoteVLANTagging;
                        configuration = m_remoteAttributesValues;
                    }
                    lanPortsCount = m_remoteSiteConfig.NumOfLanPorts;
                    sfpPortsCount = m_remoteNumOfSfpPorts;
                }

                if (configuration != null && VLANTagging != null)
                {
                    // Port support comes from the counts: with 1 LAN port and 0 SFP ports, LAN1 is
                    // true, LAN2 false and SFP false.
                    VLANTagging.LAN1.Supported = lanPortsCount > 0;
                    VLANTagging.LAN2.Supported = lanPortsCount > 1;
                    VLANTagging.SFP.Supported = sfpPortsCount > 0;

                    // Each attribute is copied only when its key exists, so a missing key keeps
                    // the previous value; a key stored with a null value throws on ToString, and
                    // every later field stays unchanged.
                    if (configuration.Contains(ATTR_VLAN_TAGGING_EGRESS_MODE))
                    {
                        VLANTagging.EgressModes = configuration[ATTR_VLAN_TAGGING_EGRESS_MODE].ToString();
                    }

                    if (configuration.Contains(ATTR_VLAN_TAGGING_INGRESS_MODE))
                    {
                        VLANTagging.IngressModes = configuration[ATTR_VLAN_TAGGING_INGRESS_MODE].ToString();
                    }

                    if (configuration.Contains(ATTR_VLAN_TAGGING_PORT_DEF_VID))
                    {
                        VLANTagging.PortDefVID = configuration[ATTR_VLAN_TAGGING_PORT_DEF_VID].ToString();
                    }

                    // Untagged VIDs are read only for ports just marked supported, so an
                    // unsupported port keeps whatever VIDs it already held.
                    if (VLANTagging.LAN1.Supported)
                    {
                        if (configuration.Contains(ATTR_VLAN_TAGGING_LAN1_UNTAGGED_VIDS))
                        {
                            VLANTagging.LAN1.UntaggedVIDs = configuration[ATTR_VLAN_TAGGING_LAN1_UNTAGGED_VIDS].ToString();
                        }
                    }

                    if (VLANTagging.LAN2.Supported)
                    {
                        if (configuration.Contains(ATTR_VLAN_TAGGING_LAN2_UNTAGGED_VIDS))
                        {
                            VLANTagging.LAN2.UntaggedVIDs = configuration[ATTR_VLAN_TAGGING_LAN2_UNTAGGED_VIDS].ToString();
                        }
                    }

                    if (VLANTagging.SFP.Supported)
                    {
                        if (configuration.Contains(ATTR_VLAN_TAGGING_SFP_UNTAGGED_VIDS))
                        {
                            VLANTagging.SFP.UntaggedVIDs = configuration[ATTR_VLAN_TAGGING_SFP_UNTAGGED_VIDS].ToString();
                        }
                    }

                    // Filtered VIDs are set through a cast to IInterfacePortWithFiltering; if a
                    // port object does not implement it, the cast throws and the remaining ports
                    // are skipped.
                    if (VLANTagging.LAN1.Supported)
                    {
                        if (configuration.Contains(ATTR_VLAN_TAGGING_LAN1_FILTERED_VIDS))
                        {
                            ((IInterfacePortWithFiltering)VLANTagging.LAN1).FilteredVIDs = configuration[ATTR_VLAN_TAGGING_LAN1_FILTERED_VIDS].ToString();
                        }
                    }

                    if (VLANTagging.LAN2.Supported)
                    {
                        if (configuration.Contains(ATTR_VLAN_TAGGING_LAN2_FILTERED_VIDS))
                        {
                            ((IInterfacePortWithFiltering)VLANTagging.LAN2).FilteredVIDs = configuration[ATTR_VLAN_TAGGING_LAN2_FILTERED_VIDS].ToString();
                        }
                    }

                    if (VLANTagging.SFP.Supported)
                    {
                        if (configuration.Contains(ATTR_VLAN_TAGGING_SFP_FILTERED_VIDS))
                        {
                            ((IInterfacePortWithFiltering)VLANTagging.SFP).FilteredVIDs = configuration[ATTR_VLAN_TAGGING_SFP_FILTERED_VIDS].ToString();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // The object may be left partly updated, because the fields written before the
                // exception are not rolled back.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }


        /// <summary>
        /// Without GbE support the result is always 3, whatever the argument; with it, the argument
        /// comes back as is. For example, passing 5 returns 5 on a GbE product and 3 otherwise. Any
        /// community other than local, community_all included, uses the remote product ID.
        /// </summary>
        Int32 MaxNumberOfEthernetPorts(GlobalConsts.eCommunityType p_communityType, Int32 ethPortsNumber = 3)
        {
            Int32 maximumPossibleSize = 3;
            if (!GetProductId(p_communityType == GlobalConsts.eCommunityType.community_local).GbeSupported)
                return maximumPossibleSize;

            return ethPortsNumber;
        }

        /// <summary>
        /// Returns the stored reference as is; if it is null, callers such as
        /// MaxNumberOfEthernetPorts throw when they read a member from it.
        /// </summary>
        CProductID GetProductId(Boolean isLocal)
        {
            return isLocal ? m_localProductIDRef : m_remoteProductIDRef;
        }

        /// <summary>
        /// Clears both sides' monitor data, then sets the flag that makes RunMonitor skip the
        /// remote stages for as long as it stays set, and raises MonitorStopped last.
        /// </summary>
        protected override void StopMonitoring()
        {
            try
            {
                if (m_localMonitorDataObj != null)
                    m_localMonitorDataObj.ResetData();

                if (m_remoteMonitorDataObj != null)
                    m_remoteMonitorDataObj.ResetData();

                m_bRemoteMonitorIgnore = true;

                if (MonitorStopped != null)
                    MonitorStopped();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Local stages are always queued; remote stages are queued only while the ignore flag is
        /// clear.
        /// </summary>
        protected override void RunMonitor()
        {
            try
            {
                // The same flag is negated for the remote loop, so true means the local unit and
                // false the remote one.
                Boolean bIsLocalIDU = true;
                foreach (GlobalConsts.eQueryStages queryStage in m_localMonitorQueryStages)
                {
                    SetRepairItem(queryStage, bIsLocalIDU);
                }

                if (!m_bRemoteMonitorIgnore)
                {
                    foreach (GlobalConsts.eQueryStages queryStage in m_remoteMonitorQueryStages)
                    {
                        SetRepairItem(queryStage, !bIsLocalIDU);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                // This handler differs from the others: after logging, it also calls
                // SendConnectionOff.
                SendConnectionOff();
            }
        }

        /// <summary>
        /// A value of -1 counts as not yet available. The pending flag is cleared before
        /// TDMEvaluated is raised, so later values do not raise it again.
        /// </summary>
        void CheckTDMEvaluationStatus(Int32 p_currentTDMEvaluationValue)
        {
            try
            {
                if (m_TDMEvaluationBeingSet && p_currentTDMEvaluationValue != -1)
                {
                    m_TDMEvaluationBeingSet = false;

                    if (TDMEvaluated != null)
                        TDMEvaluated();
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        #endregion

        #region methods

        /// <summary>
        /// Dispatches on the finished query stage. For essential data, the product-ID check goes
        /// first, and the agent version is checked only when the product ID has not changed.
        /// IsProductIDUpdated clears the agent-version flags too, so a product change gives a
        /// single event. Version mismatch is checked for the remote side only.
        /// </summary>
        protected void CheckIfSendEventsIsNeeded(GlobalConsts.eQueryStages l_queryStage,GlobalConsts.eCommunityType l_communityType)
        {
            try
            {
                if (l_queryStage == GlobalConsts.eQueryStages.eQEssentialData)
                {
                    if (!IsProductIDUpdated(l_communityType))
                    {                 
                        IsAgentVersionUpdated(l_communityType);
                    }

                    if (l_communityType == GlobalConsts.eCommunityType.community_remote)
                    {
                        IsVersionMismatchChanged();                 
                    }
                }

                // The product id and agent version are read in the agent version stage
                // (CDeviceManagerBase.InitOIDMappingTable), so they are checked there too.
                if (l_queryStage == GlobalConsts.eQueryStages.AgentVersionQuery && !IsProductIDUpdated(l_communityType))
                {
                    IsAgentVersionUpdated(l_communityType);
                }

                // Ethernet and TDM stages each run their own service check; the two checks can end
                // in the same events.
                if (l_queryStage == GlobalConsts.eQueryStages.eQEth)
                {
                    IsEthernetServiceUpdated(l_communityType);
                }

                if (l_queryStage == GlobalConsts.eQueryStages.eQTDM)
                {
                    IsTDMServiceUpdated(l_communityType);
                }

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        #region Send Actions methods

        /// <summary>
        /// Each action logs, then casts m_stateMachine to CBLStateMachine; none has a handler, so a
        /// failed cast or a null state machine throws to the caller.
        /// </summary>
        internal void EthernetOn(Object[] args)
        {
            GlobalMethods.Log("State - Ethernet On action.");
            ((CBLStateMachine)m_stateMachine).EthernetOn(args);
        }

        internal void TDMOn(Object[] args)
        {
            GlobalMethods.Log("State - TDM On action.");
            ((CBLStateMachine)m_stateMachine).TDMOn(args);
        }

        internal void NoServices(Object[] args)
        {
            GlobalMethods.Log("State - No Services action.");
            ((CBLStateMachine)m_stateMachine).NoServices(args);
        }

        /// <summary>
        /// After the state machine handles the install action, MonitorStopped is raised and air
        /// data is fetched for both sides through community_all.
        /// </summary>
        internal void InstallOn(Object[] args)
        {
            GlobalMethods.Log("State - Install On action.");
            ((CBLStateMachine)m_stateMachine).InstallOn(args);
         
            if (MonitorStopped != null)
                MonitorStopped();

            RetrieveAirData(GlobalConsts.eCommunityType.community_all);
        }

        internal void TDMChanged(Object[] args)
        {
            GlobalMethods.Log("State - TDM On. Event - TDM Changed action");
            ((CBLStateMachine)m_stateMachine).TDMChanged(args);
        }
       
        /// <summary>
        /// args[0] is read for the log text, so a null or empty array throws before the call is
        /// forwarded.
        /// </summary>
        internal void ProductIDChanged(Object[] args)
        {
            GlobalMethods.Log("Event - ProductID Changed action" + args[0].ToString());
            ((CBLStateMachine)m_stateMachine).ProductIDChanged(args);
        }

        /// <summary>
        /// Virtual, so a derived manager can replace how operation-mode changes are handled.
        /// </summary>
        internal virtual void OperationModeChanged(Object[] args)
        {
            GlobalMethods.Log("Event - Operation Mode Changed action" + args[0].ToString());
            ((CBLStateMachine)m_stateMachine).OperationModeChanged(args);
        }

        internal void AgentVersionChanged(Object[] args)
        {
            GlobalMethods.Log("Event - Agent Version Changed action" + args[0].ToString());
            ((CBLStateMachine)m_stateMachine).AgentVersionChanged(args);
        }

        internal void VersionMismatch(Object[] args)
        {
            GlobalMethods.Log("Event - Version Mismatch action" + args[0].ToString());

            ((CBLStateMachine)m_stateMachine).VersionMismatch(args);

        }

        /// <summary>
        /// The state machine gets the event first; only then is the remote side marked not OK and
        /// its monitor data cleared.
        /// </summary>
        internal void RemoteNotResponding(Object[] args)
        {
            GlobalMethods.Log("State - Link On. Event - RemoteNotResponding action");
            ((CBLStateMachine)m_stateMachine).RemoteNotResponding(args);
           
            m_isRemoteOk = false;
            if (m_remoteMonitorDataObj != null)
                m_remoteMonitorDataObj.ResetData();
        }

        /// <summary>
        /// Marks the remote side OK again but leaves the remote-ignore flag as it is, so RunMonitor
        /// keeps skipping remote stages while that flag is set.
        /// </summary>
        internal void RemoteWakedUp(Object[] args)
        {
            GlobalMethods.Log("State - Link On. Event - RemoteWakedUp action");
            ((CBLStateMachine)m_stateMachine).RemoteWakedUp(args);
           
            m_isRemoteOk = true;
        }

        internal void ReadOnlyStateChanged(Object[] args)
        {
            GlobalMethods.Log("Event - ReadOnly state Changed action" + args[0].ToString());
            ((CBLStateMachine)m_stateMachine).ReadOnlyStateChanged(args);
        }

        internal void EcCounterChanged(object[] args)
        {
            GlobalMethods.Log("Event - Ec Changes Counter Changed action" + args[0].ToString());
            ((CBLStateMachine)m_stateMachine).EcCounterChanged(args);
        }
        
        #endregion

        /// <summary>
        /// Only the master community drives service events. With no active trunks, Ethernet active
        /// and MaximalService at 0 or more, EthernetOn is sent. With 0 or fewer trunks otherwise,
        /// NoServices is sent. With trunks above 0, nothing is sent here.
        /// </summary>
        void IsEthernetServiceUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType != m_masterCommunityType)
                {
                    return;
                }

                if (m_activeTrunks == 0 && m_ethActive && MaximalService >= 0)
                {
                    SendEvent(CBLStateMachine.EventID.EIDEthernetOn);
                }
                else if (m_activeTrunks <= 0)
                {
                    SendEvent(CBLStateMachine.EventID.EIDNoServices);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }


        /// <summary>
        /// Shares the Ethernet branch above. For TDM, trunks must be above 0, both units ready, and
        /// MaximalService strictly above 0. If the current state ID is 3, TDMChanged is sent
        /// instead of TDMOn. Every other case sends NoServices: for example, 4 trunks with
        /// BothIduReady false.
        /// </summary>
        void IsTDMServiceUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType != m_masterCommunityType)
                {
                    return;
                }

                if (m_activeTrunks == 0 && m_ethActive && MaximalService >= 0)
                {
                    SendEvent(CBLStateMachine.EventID.EIDEthernetOn);
                }
                else if (m_activeTrunks > 0 && BothIduReady && MaximalService > 0)
                {
                    if (m_stateMachine.CurrentStateID != 3)
                    {
                        SendEvent(CBLStateMachine.EventID.EIDTDMOn);
                    }
                    else
                    {
                        SendEvent(CBLStateMachine.EventID.EIDTDMChanged);
                    }
                }
                else
                {
                    SendEvent(CBLStateMachine.EventID.EIDNoServices);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// When the product ID has changed, it sends ProductIDChanged with the community and then
        /// clears the product flag and both agent-version flags. SendEvent logs its own exceptions,
        /// so the flags are cleared even if the send fails. community_all returns false without
        /// checking anything.
        /// </summary>
        protected Boolean IsProductIDUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.community_local)
                {
                    if (m_localProductID.IsChanged)
                    {
                        SendEvent(CBLStateMachine.EventID.EIDProductIDChanged, p_communityType);
                        m_localProductID.IsChanged = false;
                        m_localMajorAgentVersion.IsChanged = false;
                        m_localMinorAgentVersion.IsChanged = false;
                        return true;
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.community_remote)
                {
                    if (m_remoteProductID.IsChanged)
                    {
                        SendEvent(CBLStateMachine.EventID.EIDProductIDChanged, p_communityType);
                        m_remoteProductID.IsChanged = false;
                        m_remoteMajorAgentVersion.IsChanged = false;
                        m_remoteMinorAgentVersion.IsChanged = false;
                        return true;
                    }

                }
                return false;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }

        }

        /// <summary>
        /// Sends the event with no check for an actual change, so every call produces one event.
        /// </summary>
        protected void IsOperationModeUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                SendEvent(CBLStateMachine.EventID.EIDOperationModeChanged, p_communityType);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// A change in either the major or the minor version gives a single AgentVersionChanged
        /// event, and both flags are cleared, so the next call returns false until a new change.
        /// </summary>
        protected Boolean IsAgentVersionUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.community_local)
                {
                    if (m_localMajorAgentVersion.IsChanged || m_localMinorAgentVersion.IsChanged)
                    {
                        SendEvent(CBLStateMachine.EventID.EIDAgentVersionChanged, p_communityType);
                        m_localMajorAgentVersion.IsChanged = false;
                        m_localMinorAgentVersion.IsChanged = false;
                        return true;
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.community_remote)
                {
                    if (m_remoteMajorAgentVersion.IsChanged || m_remoteMinorAgentVersion.IsChanged)
                    {
                        SendEvent(CBLStateMachine.EventID.EIDAgentVersionChanged, p_communityType);
                        m_remoteMajorAgentVersion.IsChanged = false;
                        m_remoteMinorAgentVersion.IsChanged = false;
                        return true;
                    }

                }
                return false;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }

        }

       
        /// <summary>
        /// The working-mode flag is not reset here, so the event is sent again on every remote
        /// essential-data pass while the flag stays set.
        /// </summary>
        void IsVersionMismatchChanged()
        {
            try
            {
                if (m_remoteLinkWorkingMode.IsChanged )
                {
                    SendEvent(CBLStateMachine.EventID.EIDVersionMismatchChanged, GlobalConsts.eCommunityType.community_remote);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

        }

        /// <summary>
        /// The null literal binds to the params array in its normal form, so the state machine
        /// receives a null args array, not an empty one.
        /// </summary>
        protected void SendEvent(CBLStateMachine.EventID p_event)
        {
            SendEvent(p_event, null);
        }

        /// <summary>
        /// Send queues the event and Execute processes it at once, so the transition completes
        /// before this method returns. When the state machine is null, the event is silently
        /// dropped.
        /// </summary>
        protected void SendEvent(CBLStateMachine.EventID p_event, params Object[] args)
        {
            try
            {
                if (m_stateMachine != null)
                {

                    GlobalMethods.Log("Event - " + p_event.ToString() + "  Sent to state machine");
                    m_stateMachine.Send((Int32)p_event, args);
                    m_stateMachine.Execute();
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        #endregion
    }
}
