/*
 * Tracks the channel and radar-detection (DFS) state of a two-site radio link. It keeps one
 * CChannel per site, local and remote, and derives an eStates value from each site's DFS and ACS
 * flags and channel counts. Init subscribes to the link manager's channel-data event and to both
 * site reflectors; each update goes to the matching CChannel, is forwarded through
 * ChannelsDataUpdated, and then Refresh recomputes the state and raises RadarDetectionOn,
 * RadarDetectionOff or MismatchDetected. Queries pick a site by community type or by which side is
 * master, and most log exceptions and return a fallback. Dispose unsubscribes before releasing
 * both holders.
 */
using System;
using System.Windows;
using WmuxCommonCS;
using System.Collections.Generic;
using System.Collections;

namespace WmuxBusinessLogic
{
    #region CFrequencyManager
    public class CFrequencyManager:IDisposable
    {
        #region Public Members

        /// <summary>
        /// Several names share one numeric value, so comparing with any alias matches its base
        /// state, and ToString on such a value may return any of the names that share it. This
        /// class only ever assigns values 1 to 5; values 6 to 11 are not assigned here.
        /// eAutoSearchCBW equals 2 (DFSOffAutoSupportedAuto), not 7 like eStateWaitForCBWChange.
        /// </summary>
        public enum eStates : int
        {
            DFSOn = 1,
            DFSOffAutoSupportedAuto = 2,
            DFSOffAutoSupportedManual = 3,
            DFSNotSupported = 4,
            Mismatch = 5,
            // The names 026's link wizards give these states (each wizard file its own), the value 0
            // that State keeps until the first update, and the channel-bandwidth states the
            // wizards derive from them (combineCurrentStatus).
            Unknown = 0, Error = Unknown, fsStartUp = Unknown, Active = Unknown,
            Pending = DFSOn, NoDFS = DFSOn, NOTAVAILABLE = DFSOn, eManual = DFSOn, MANUAL_MODE = DFSOn,
            Single_Frequency_Operation = DFSOn,
            Down = DFSOffAutoSupportedAuto, Aligned = DFSOffAutoSupportedAuto, SINGLEFREQUENCY = DFSOffAutoSupportedAuto,
            eAuto_Apply_ETSI_Restrictions = DFSOffAutoSupportedAuto, AUTO_MODE = DFSOffAutoSupportedAuto,
            Multi_Requency_Operation = DFSOffAutoSupportedAuto,
            MULTIFREQUENCY = DFSOffAutoSupportedManual, eRestart = DFSOffAutoSupportedManual,
            TEMP_AUTO_MODE = DFSOffAutoSupportedManual, Frequency_Re_Use_Operation = DFSOffAutoSupportedManual,
            Assigned = DFSNotSupported, AlreadyAligned = DFSNotSupported, MANUALCHANNEL = DFSNotSupported,
            eAuto_Continue_ETSI_Restrictions = DFSNotSupported,
            Failed = Mismatch, ModemModeMismatch = Mismatch, UNINITIALIZED = Mismatch, eStartup_Preparer = Mismatch,
            eStateNoCBWIsConfigured = 6, eAutoSearch = eStateNoCBWIsConfigured,
            // 026's 2000 wizard: the current bandwidth supports ACS, the page's auto channel selection (Aligned).
            eStateWaitForCBWChange = 7, eAutoSearchCBW = DFSOffAutoSupportedAuto,
            eStateCentralFrequency = 8, eAutoSearchFreq = eStateCentralFrequency,
            eStateInstallFreqMode = 9, eFixedCorrect = eStateInstallFreqMode,
            eStateDirtyCentralFrequency = 10, eFixedIncorrect = eStateDirtyCentralFrequency,
            // 025: the hot-standby state.
            EHotStandby = 11
        }

        /// <summary>
        /// Link-wide state. It stays at its default of 0 until CheckSystemStatus or CheckLinkStatus
        /// first writes it, and Dispose leaves it at DFSNotSupported.
        /// </summary>
        public eStates State
        {
            get { return m_currentState; }
        }
        /// <summary>
        /// Written only by Refresh while the business-logic state machine is in state 1, and by
        /// Dispose; it is not updated on any other path.
        /// </summary>
        public eStates LocalState
        {
            get { return m_localState; }
        }
        /// <summary>
        /// Any community type other than eLocal reads the remote holder. This accessor has no
        /// try/catch, so an exception from a null holder reaches the caller.
        /// </summary>
        public int get_NumOfEnabledChannels(GlobalConsts.eCommunityType p_communityType)
        {
            if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                return m_localChannels.NumOfEnabledChannels;
            else
                return m_remoteChannels.NumOfEnabledChannels;
        }

        #endregion

        #region Private members

        /// <summary>
        /// Channel holders for each end, created in the constructor and set to null by Dispose.
        /// </summary>
        private CChannel m_localChannels;
        private CChannel m_remoteChannels;
        /// <summary>
        /// Backing field for State, overwritten on each system-status check; link statuses the
        /// switch does not list leave it unchanged.
        /// </summary>
        private eStates m_currentState;
        private eStates m_localState;

        #endregion

        #region Ctor/Dtor

        /// <summary>
        /// If building a CChannel throws, the exception is logged and construction still completes,
        /// with any holder not yet built left null; the remote holder is built only after the local
        /// one succeeds.
        /// </summary>
        public CFrequencyManager(CODUReflectionObj p_localSiteReflector, CProductID p_localProductId, CODUReflectionObj p_remoteSiteReflector, CProductID p_remoteProductId)
        {
            try
            {
                m_localChannels = new CChannel(GlobalConsts.eCommunityType.eLocal, p_localSiteReflector, p_localProductId);
                m_remoteChannels = new CChannel(GlobalConsts.eCommunityType.eRemote, p_remoteSiteReflector, p_remoteProductId);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// RemoveEvents runs first so that no update handler can call Refresh against holders being
        /// disposed. A second call finds m_remoteChannels already null, and the resulting exception
        /// is caught and logged.
        /// </summary>
        public void Dispose()
        {
            try
            {
                RemoveEvents();
                // Listeners are told radar detection is off before teardown, whatever the current
                // state; MismatchDetected and RadarDetectionOn are not raised here.
                if (RadarDetectionOff != null)
                    RadarDetectionOff();

                m_currentState = eStates.DFSNotSupported;
                m_localState = eStates.DFSNotSupported;

                m_remoteChannels.Dispose();
                m_remoteChannels = null;

                m_localChannels.Dispose();
                m_localChannels = null;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        #endregion
        #region Public Data Members

        /// <summary>
        /// Returns the list of the master side: the remote list when the remote holder reports
        /// isMaster, otherwise the local one. On an exception it logs and returns an empty list,
        /// never null.
        /// </summary>
        public System.Collections.ArrayList getChannelsList()
        {
            try
            {
                if (m_remoteChannels.isMaster == true)
                {
                    return m_remoteChannels.ChannelsList;
                }
                else
                {
                    return m_localChannels.ChannelsList;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return new System.Collections.ArrayList();
            }
        }

        /// <summary>
        /// Checks freqs list of the given site
        /// </summary>
        /// <param name="p_channelValue">channel value as string</param>
        public bool isChannelEnabled(string p_channelValue, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool bExist = false;
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                {
                    bExist = m_localChannels.isChannelEnabled(p_channelValue);
                }
                else if (p_communityType == GlobalConsts.eCommunityType.eRemote)
                {
                    bExist = m_remoteChannels.isChannelEnabled(p_channelValue);
                }
                return bExist;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }
        /// <summary>
        /// Returns default freqs list of the given site
        /// </summary>
        public string[] GetDefaultFrequencies(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                    return m_localChannels.GetDefaultListStr();
                else
                    return m_remoteChannels.GetDefaultListStr();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return null;
            }
        }
        /// <summary>
        /// Returns default freqs list of the given site
        /// </summary>
        public int[] GetDefaultFrequenciesValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                    return m_localChannels.GetDefaultListInt();
                else
                    return m_remoteChannels.GetDefaultListInt();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return null;
            }
        }

        /// <summary>
        /// Same master rule as getChannelsList, restricted to one channel-bandwidth index; an empty
        /// list after an exception.
        /// </summary>
        public System.Collections.ArrayList GetChannelsList(int p_CBWIndex)
        {
            try
            {
                if (m_remoteChannels.isMaster == true)
                {
                    return m_remoteChannels.GetChannelsList(p_CBWIndex);
                }
                else
                {
                    return m_localChannels.GetChannelsList(p_CBWIndex);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return new ArrayList();
            }
        }

        /// <summary>
        /// Here only eRemote picks the remote holder; every other value, including unknown ones,
        /// falls through to the local holder.
        /// </summary>
        public ArrayList GetChannelsList(int p_CBWIndex, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.eRemote)
                {
                    return m_remoteChannels.GetChannelsList(p_CBWIndex);
                }
                else
                {
                    return m_localChannels.GetChannelsList(p_CBWIndex);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return new ArrayList();
            }
        }

        /// <summary>
        /// No try/catch here, so an exception from GetNumberOfEnabledChannels, or from a null
        /// holder, reaches the caller.
        /// </summary>
        public int Get_NumOfEnabledChannels(GlobalConsts.eCommunityType p_communityType, int p_CBWIndex)
        {
            if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                return m_localChannels.GetNumberOfEnabledChannels(p_CBWIndex);
            else
                return m_remoteChannels.GetNumberOfEnabledChannels(p_CBWIndex);
        }

        /// <summary>
        /// Per-bandwidth form of isChannelEnabled. An unmatched community type or an exception both
        /// yield false.
        /// </summary>
        public bool IsChannelEnabled(string p_channelValue, int p_CBWIndex, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool bExist = false;
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                {
                    bExist = m_localChannels.IsChannelEnabled(p_channelValue, p_CBWIndex);
                }
                else if (p_communityType == GlobalConsts.eCommunityType.eRemote)
                {
                    bExist = m_remoteChannels.IsChannelEnabled(p_channelValue, p_CBWIndex);
                }
                return bExist;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }
        #endregion
        #region Events
        /// <summary>
        /// Must run after construction for any channel or reflector update to reach Refresh. Each
        /// call adds the handlers again, and a single RemoveEvents removes only one set.
        /// </summary>
        internal void Init()
        {
            try
            {
                AddEvents();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// These events are raised synchronously inside the update handlers, so listeners run
        /// before Refresh or the handler returns.
        /// </summary>
        public delegate void MismatchDetectedEventHandler();
        public event MismatchDetectedEventHandler MismatchDetected;
        public delegate void radarDetectionOnEventHandler();
        public event radarDetectionOnEventHandler RadarDetectionOn;
        public delegate void radarDetectionOffEventHandler();
        public event radarDetectionOffEventHandler RadarDetectionOff;
        /// <summary>
        /// Forwarded from the link manager before Refresh runs, so listeners see the new channel
        /// data while State still holds its previous value.
        /// </summary>
        public event ChannelsDataUpdatedEventHandler ChannelsDataUpdated;
        #endregion

        #region Public Member Functions
        /// <summary>
        /// Returns null after a logged exception; the local holder serves eLocal and the remote
        /// holder serves every other value.
        /// </summary>
        public double[] GetChannelsArrayDouble(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                    return m_localChannels.GetChannelsArrayDouble();
                else
                    return m_remoteChannels.GetChannelsArrayDouble();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return null;
            }
        }

        /// <summary>
        /// Bandwidth values for one site as doubles; null after a logged exception.
        /// </summary>
        public double[] GetCbwArrayDouble(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                    return m_localChannels.GetCbwArrayDouble();
                else
                    return m_remoteChannels.GetCbwArrayDouble();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return null;
            }
        }

        /// <summary>
        /// ACS channel values for one site as doubles; null after a logged exception.
        /// </summary>
        public double[] GetAcsChannelsArrayDouble(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                    return m_localChannels.GetAcsChannelsArrayDouble();
                else
                    return m_remoteChannels.GetAcsChannelsArrayDouble();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return null;
            }
        }


        /// <summary>
        /// A cbw of 0, the default, calls the holder's parameterless overload; any other value is
        /// passed on as the bandwidth. Returns null after a logged exception.
        /// </summary>
        public SortedList<int, bool> GetAdminChannelsFreqList(GlobalConsts.eCommunityType p_communityType, int cbw = 0)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                    return cbw != 0 ? m_localChannels.GetAdminChannelsFreqList(cbw) : m_localChannels.GetAdminChannelsFreqList();
                else
                    return cbw != 0 ? m_remoteChannels.GetAdminChannelsFreqList(cbw) : m_remoteChannels.GetAdminChannelsFreqList();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return null;
            }
        }
        #endregion 

        #region Private Functions

        /// <summary>
        /// Runs after every channel update and a site's air stage. In state 1 only the local state is worked out.
        /// Otherwise the link-wide state is worked out only once both ends report IsUpdated, so a
        /// half-filled pair never gives a mismatch.
        /// </summary>
        private void Refresh()
        {
            try
            {
                // On this path only m_localState is written; State and the mismatch event are left
                // alone, though CheckLocalStatus still raises its own radar events.
                if (Link.LinkManager.BLStateMachine.CurrentStateID == 1)
                {
                    m_localState = CheckLocalStatus();
                }
                else
                {
                    // Until both holders have had data, nothing is recomputed and State keeps its
                    // last value.
                    if (m_localChannels.IsUpdated && m_remoteChannels.IsUpdated)
                        CheckSystemStatus();
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// Picks how to judge the link from its status: while disconnected or in an alarm-type
        /// status only the local site counts, while the link is coming up or up both sites count,
        /// and any status not listed leaves State unchanged with no event.
        /// </summary>
        private void CheckSystemStatus()
        {
            try
            {
                switch (Link.BasicDataObj.LinkStatus)
                {
                    case GlobalConsts.eLinkStatus.eLinkDisconnected:
                        // The local result becomes the link state. DFSOn raises no
                        // RadarDetectionOn here, but CheckLocalStatus has already raised it.
                        m_currentState = CheckLocalStatus();
                        if (m_currentState == eStates.Mismatch)
                        {
                            if (MismatchDetected != null)
                                MismatchDetected();
                        }
                        else if (m_currentState != eStates.DFSOn && RadarDetectionOff != null)
                            RadarDetectionOff();

                        break;
                    case GlobalConsts.eLinkStatus.eLinkLocalInitiating:
                    case GlobalConsts.eLinkStatus.eLinkLocalWaitingConnected:
                    case GlobalConsts.eLinkStatus.eLinkInitiating:
                    case GlobalConsts.eLinkStatus.eLinkRemoteNearConnected:
                    case GlobalConsts.eLinkStatus.eLinkRemoteFarConnected:
                    // the 2000 link's states with the link established (CODULinkManager2000's IsLinkEstablished)
                    case GlobalConsts.eLinkStatus.eRadioActive:
                    case GlobalConsts.eLinkStatus.eRadioHW:
                    case GlobalConsts.eLinkStatus.eEthLink:
                    case GlobalConsts.eLinkStatus.eQAM:
                    case GlobalConsts.eLinkStatus.eLinkError:
                    case GlobalConsts.eLinkStatus.eEthLinkError:
                    // the older line's installation states (LinkWiz's InstallationAvailable and ConfigurationAvailable)
                    case GlobalConsts.eLinkStatus.TrunkConfigured:
                    case GlobalConsts.eLinkStatus.RemoteTrunkConfigured:
                    case GlobalConsts.eLinkStatus.Installed:
                    case GlobalConsts.eLinkStatus.RemoteInstalled:
                        // CheckLinkStatus writes m_currentState itself, and the result is then
                        // mapped to one event.
                        CheckLinkStatus();
                        if (m_currentState == eStates.DFSOn)
                        {
                            if (RadarDetectionOn != null)
                                RadarDetectionOn();
                        }
                        else if (m_currentState == eStates.Mismatch)
                        {
                            if (MismatchDetected != null)
                                MismatchDetected();
                        }
                        else if (RadarDetectionOff != null)
                            RadarDetectionOff();

                        break;
                    case GlobalConsts.eLinkStatus.eLinkAlarm:
                    case GlobalConsts.eLinkStatus.eLinkNoTraffic:
                    case GlobalConsts.eLinkStatus.eLinkOil:
                    case GlobalConsts.eLinkStatus.eLinkSquelch:
                        // CheckLocalStatus already raises RadarDetectionOn or RadarDetectionOff,
                        // so listeners can receive the same radar event twice from one refresh.
                        m_currentState = CheckLocalStatus();
                        if (m_currentState == eStates.DFSOn)
                        {
                            if (RadarDetectionOn != null)
                                RadarDetectionOn();
                        }
                        else if (m_currentState == eStates.Mismatch)
                        {
                            if (MismatchDetected != null)
                                MismatchDetected();
                        }
                        else if (RadarDetectionOff != null)
                            RadarDetectionOff();

                        break;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// Derives the link-wide state from both sites. For example, local DFS on and remote off,
        /// both ACS on, local 3 channels and remote 1 gives Mismatch and logs
        /// "m_localChannels.ChannelsNumber = 3 m_remoteChannels.ChannelsNumber = 1".
        /// DFSNotSupported is never produced here.
        /// </summary>
        private void CheckLinkStatus()
        {
            try
            {
                // Mismatch is the starting value; only the branches below replace it.
                m_currentState = eStates.Mismatch;
                // Comparisons with true treat any value other than true as off.
                if ((Link.LocalSiteReflector.DFSEnabled == true) || (Link.RemoteSiteReflector.DFSEnabled == true))
                {
                    // DFSOn needs ACS on at both ends and more than one channel at both ends; one
                    // DFS-enabled site is enough to enter this branch.
                    if ((Link.LocalSiteReflector.ACSEnabled == true) && (Link.RemoteSiteReflector.ACSEnabled == true) && m_localChannels.ChannelsNumber > 1 && m_remoteChannels.ChannelsNumber > 1)
                    {
                        m_currentState = eStates.DFSOn;
                    }
                    else if (m_currentState == eStates.Mismatch)
                    {
                        ErrorLogger.addToLog("m_localChannels.ChannelsNumber = " + m_localChannels.ChannelsNumber.ToString() + " m_remoteChannels.ChannelsNumber = " + m_remoteChannels.ChannelsNumber.ToString(), "Link Mismatch", LogLevel.Event);
                    }
                }
                else
                {
                    // Reached only when neither site has DFS enabled; the entry is logged before
                    // the block below assigns the final state.
                    if (m_currentState == eStates.Mismatch)
                        ErrorLogger.addToLog("DFS On Mismatch.", "Link Mismatch", LogLevel.Event);
                }
                // With DFS off at both ends, the outcome is always one of the two DFS-off states,
                // never Mismatch.
                if ((Link.LocalSiteReflector.DFSEnabled != true) && (Link.RemoteSiteReflector.DFSEnabled != true))
                {
                    if ((Link.LocalSiteReflector.ACSEnabled == true) && (Link.RemoteSiteReflector.ACSEnabled == true))
                    {
                        // The channel count that decides between auto and manual comes from the
                        // master side. For example, a remote master with 1 channel gives
                        // DFSOffAutoSupportedManual even if the local site has 5.
                        if (m_remoteChannels.isMaster)
                        {
                            if (m_remoteChannels.ChannelsNumber > 1)
                                m_currentState = eStates.DFSOffAutoSupportedAuto;
                            else
                                m_currentState = eStates.DFSOffAutoSupportedManual;
                        }
                        else if (m_localChannels.ChannelsNumber > 1)
                            m_currentState = eStates.DFSOffAutoSupportedAuto;
                        else
                            m_currentState = eStates.DFSOffAutoSupportedManual;
                    }
                    else
                    {
                        m_currentState = eStates.DFSOffAutoSupportedManual;
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Judges the local site alone and raises the radar event that matches its result. For
        /// example, DFS on, ACS on and 2 channels gives DFSOn and raises RadarDetectionOn. DFS on
        /// with ACS off or at most one channel returns Mismatch and raises no event.
        /// </summary>
        private eStates CheckLocalStatus()
        {
            try
            {
                eStates mystate = 0;
                mystate = eStates.Mismatch;
                if (Link.LocalSiteReflector.DFSEnabled == true)
                {
                    if ((Link.LocalSiteReflector.ACSEnabled == true) && (m_localChannels.ChannelsNumber > 1))
                    {
                        mystate = eStates.DFSOn;
                        if (RadarDetectionOn != null)
                            RadarDetectionOn();
                    }
                }
                else if (Link.LocalSiteReflector.DFSEnabled != true)
                {
                    if (Link.LocalSiteReflector.ACSEnabled == true)
                    {
                        if (m_localChannels.ChannelsNumber > 1)
                        {
                            mystate = eStates.DFSOffAutoSupportedAuto;
                            if (RadarDetectionOff != null)
                                RadarDetectionOff();
                        }
                        else
                        {
                            mystate = eStates.DFSOffAutoSupportedManual;
                            if (RadarDetectionOff != null)
                                RadarDetectionOff();
                        }
                    }
                    else
                    {
                        mystate = eStates.DFSOffAutoSupportedManual;
                        if (RadarDetectionOff != null)
                            RadarDetectionOff();
                    }
                }
                return mystate;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                // An exception yields Mismatch, but MismatchDetected is raised only by
                // CheckSystemStatus, not on the state-1 path of Refresh.
                return eStates.Mismatch;
            }
        }

        #endregion
        #region AddRemoveEvents
        /// <summary>
        /// If the link manager subscription throws, the reflector subscriptions after it are
        /// skipped and only the exception is logged.
        /// </summary>
        private void AddEvents()
        {
            try
            {
                Link.LinkManager.ChannelsDataUpdated += new ChannelsDataUpdatedEventHandler(LinkManager_ChannelsDataUpdated);
                // A site's ACS flag reaches its reflector after the channel lists: the link is judged again then.
                Link.LocalSiteReflector.DataUpdated += SiteReflector_DataUpdated;
                Link.RemoteSiteReflector.DataUpdated += SiteReflector_DataUpdated;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        private void RemoveEvents()
        {
            try
            {
                // Removal works with a new delegate instance because delegates compare equal by
                // target and method.
                Link.LinkManager.ChannelsDataUpdated -= new ChannelsDataUpdatedEventHandler(LinkManager_ChannelsDataUpdated);
                Link.LocalSiteReflector.DataUpdated -= SiteReflector_DataUpdated;
                Link.RemoteSiteReflector.DataUpdated -= SiteReflector_DataUpdated;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        #endregion



        #region Events Management
        private void LinkManager_ChannelsDataUpdated(object sender, ChannelsDataUpdatedEventArgs e)
        {
            try
            {
                // Any community type other than eLocal updates the remote holder.
                if (e.CommunityType == GlobalConsts.eCommunityType.eLocal)
                {
                    m_localChannels.UpdateData(e.ChannelsDataList);
                }
                else
                {
                    m_remoteChannels.UpdateData(e.ChannelsDataList);
                }
                if (ChannelsDataUpdated != null)
                {
                    ChannelsDataUpdated(this, e);
                }
                // Runs after the data update so that the recomputation sees the new channel list.
                Refresh();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Only the AirQuery stage triggers Refresh; other stages are ignored. Refresh catches its
        /// own exceptions, so none leave this handler.
        /// </summary>
        private void SiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            if (p_queryStage == GlobalConsts.eQueryStages.AirQuery)
                Refresh();
        }
        #endregion
    }
    #endregion
}
