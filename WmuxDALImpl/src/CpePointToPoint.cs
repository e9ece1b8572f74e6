/*
 * Models one end of a point-to-point link on top of the direct CPE manager base, keeping its
 * throughput, RSS, antenna, Ethernet and product data up to date. An instance starts as a local
 * link device, and SetRemoteCommunity turns it into a remote monitor with its own state machine
 * and session "-1". Data comes in three ways: SNMP query results handled by the Update override
 * chain, LinksCompData and CpeConfigData pushed from the BTS side, and events from the
 * communicator given to RegisterCommunicator. Link state values are turned into remote events for
 * the state machine, and the LinkOn and LinkOff actions register, queue and later deregister the
 * remote queries. For software upgrade, the manager IP comes either from the BTS or from a
 * short-lived ULC device.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using ZalmeRio;
using IDeviceBase = WmuxDALIntefaces.IDeviceBase;

namespace WmuxDALImpl
{
    using Logging = WmuxCommonCS.ErrorLogger;
    using GlobLogs = WmuxCommonCS.GlobalMethods;

    public sealed class CpePointToPoint : CCpeManagerDirect, ICpePtp
    {
        #region [Events]

        /// <summary>
        /// Raised by UpdateMonitorValues after the base monitor update, with the eMonitor stage and
        /// the whole Results dictionary.
        /// </summary>
        internal event Action<GlobalConsts.eQueryStages, Dictionary<string, SNMPVariable>> CpeDataUpdated; 

        #endregion

        #region [Members]
        
        /// <summary>
        /// Set only by RegisterCommunicator. UpdateMonitorValues, UpdateMonitorDataFromBts,
        /// UpdatePreSpectrumViewData, BtsCounterChanged and the local branch of
        /// GetDataRequestSwitch call it without a null check, so it must be registered before they
        /// run.
        /// </summary>
        private IPointToPointDeviceCommunicotor _communicator;
        /// <summary>
        /// A separate copy of the session id, used by UpdateMonitorDataFromBts to detect an agent
        /// change. The value "-1" counts as unknown and never triggers that detection.
        /// </summary>
        private string _sessionId;
        private bool _isInitialized;

        /// <summary>
        /// Created anew on each GetManagerIp call that cannot use the BTS path, and disposed inside
        /// its own completion callback.
        /// </summary>
        private ISwuDeviceUlc _ulcDevice;

        #endregion

        #region [Properties]

        /// <summary>
        /// A remote monitor (PtpMonitor community) is accessible while the link is not off. Any
        /// other community is accessible while Status is neither Off nor Pending.
        /// </summary>
        public override bool IsAccessible
        {
            get
            {
                return m_communityType == GlobalConsts.eCommunityType.eCommunityTypeUsrPtpMonitor
                           ? LinkState != BLConsts.eCpeStates.LINK_OFF
                           : Status != BLConsts.eBtsStates.Off && Status != BLConsts.eBtsStates.Pending;
            }

            // The assigned value is ignored; the getter is always derived. Assigning true or false
            // only raises change notifications so bindings re-read IsAccessible and
            // ReadOnlyModeState.
            protected set
            {
                OnPropertyChanged(() => IsAccessible);
                OnPropertyChanged(() => ReadOnlyModeState);
            }
        }

        /// <summary>
        /// Becomes true at the end of the remote branch of UpdatePostAgentVersionValues and false
        /// in LinkOffStateRemoteAction.
        /// </summary>
        public bool IsInitialized
        {
            get { return _isInitialized; }
            private set
            {
                _isInitialized = value;
                OnPropertyChanged(() => IsInitialized);
            }
        }

        /// <summary>
        /// Filled only by UpdateDataFromBts for the eQos stage.
        /// </summary>
        public IQosCpeData Qos { get; private set; }

        #endregion

        #region [Construction]

        /// <summary>
        /// Every instance starts as a local link-community device with the link off and the Mp MIB
        /// device type. SetRemoteCommunity changes that later.
        /// </summary>
        public CpePointToPoint(IBLService blService, string sessionId) : base(blService, sessionId)
        {
            m_communityType = GlobalConsts.eCommunityType.eCommunityTypeUsrPtpLink;
            LinkState = BLConsts.eCpeStates.LINK_OFF;
            m_ethernet = new EthernetCpe();
            m_channelMngr = new ChannelManagerCommon();
            _sessionId = sessionId;
            _mibDeviceType = MibDeviceTypes.Mp;
        }

        /// <summary>
        /// For bts 
        /// </summary>
        internal void RegisterCommunicator(IPointToPointDeviceCommunicotor communicator)
        {
            // Every handler subscribed here is unsubscribed in RemoveEvents, so adding one here
            // needs a matching removal there.
            _communicator = communicator;
            _communicator.DeviceMacAddressUpdated += UpdateDeviceMacAddress;
            _communicator.SpectrumHsuCommonDataUpdated += SpectrumCommonDataUpdated;
            _communicator.DeviceLanPortConnectionUpdated += LanPortConnectionUpdated;
            _communicator.SyncServiceDataUpdated += OnSyncServiceDataUpdated;
            _communicator.RemoteDataRequested += RemoteDataRequested;
        }

        /// <summary>
        /// After this call IsAccessible follows LinkState instead of Status. SendRemoteEvent also
        /// starts acting, because a state machine now exists. The MIB type gains the
        /// PtpMonitorDevice flag through OR, so Mp stays set.
        /// </summary>
        public void SetRemoteCommunity()
        {
            m_communityType = GlobalConsts.eCommunityType.eCommunityTypeUsrPtpMonitor;
            m_stateMachine = new CpeStateMachine(this);
            SessionId = "-1";
            _isLocal = false;
            _mibDeviceType |= MibDeviceTypes.PtpMonitorDevice;
        }

        /// <summary>
        /// Besides marking the link off and sending LINKOFF, this clears the SNMP busy flag and
        /// empties the request queue, so no queued query runs against a link that is down.
        /// </summary>
        public void UpdateRemoteStateOnConnectionOff()
        {
            LinkState = BLConsts.eCpeStates.LINK_OFF;
            SendRemoteEvent(CpeRemoteEventID.CPE_EVT_LINKOFF);
            IsAccessible = false;
            _isSnmpBusy = false;
            m_requestQueue.Clear();
        }

        #endregion

        #region [Overrides]

        /// <summary>
        /// Returns early when there are no results or the object is disposed. The two remote stages
        /// are handled here, and every other stage goes to the base handler.
        /// </summary>
        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter,
            BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.eMPBLInterruptAck,
            int index = 0)
        {
            if (Results == null || Results.Count == 0 || IsDisposed)
                return;

            switch (e.QueryStage)
            {
                case GlobalConsts.eQueryStages.eRemoteInitStage:
                {
                    UpdateRemoteInitData();
                    break;
                }
                case GlobalConsts.eQueryStages.eRemoteDataStage:
                {
                    UpdateRemoteData();
                    break;
                }
                default:
                    base.UpdateInternalData(e, ref counter, interrupType);
                    break;
            }
        }

        /// <summary>
        /// After the base values, reads the serial number, antenna connection type and aggregate
        /// capacity. The keys are the attribute names with '0' appended. The capacity is stored as
        /// text, and the capacity limit is that value times 1000; for example, 500 gives "500" and
        /// 500000.
        /// </summary>
        protected override void UpdateInitValues()
        {
            base.UpdateInitValues();
            string serialNum;
            if (TryExtractStringVal(Results, MibAttributes.SerialNumber + '0', out serialNum))
                m_productObj.SerialNumber = serialNum;

            int val;
            if (TryExtractIntVal(Results, MibAttributes.AntennaConnectionType + '0', out val))
                m_antenna.AntennaConnectionType = (GlobalConsts.eAntennaConnectionType)val;

            if (TryExtractIntVal(Results, MibAttributes.AggregateCapacity + '0', out val))
            {
                m_productObj.AggregateCapacity = val.ToString();
                m_tput.CapacityLimit = val * 1000;
            }

            UpdateSyncServiceLicenseSupport();
        }

        /// <summary>
        /// Reads the values needed first from a remote device: product id, agent versions, antenna
        /// connection type and port count. Any missing value leaves the old one in place. It then
        /// lets RunNextQueryAfterAgent continue the query chain.
        /// </summary>
        private void UpdateRemoteInitData()
        {
            int val;
            string str;
            if (TryExtractStringVal(Results, MibAttributes.ProductId + '0', out str))
                m_productObj.ProductId = str;
            if (TryExtractIntVal(Results, MibAttributes.MajorAgentVersion + '0', out val))
                m_productObj.MajorVersion = val;
            if (TryExtractIntVal(Results, MibAttributes.MinorAgentversion + '0', out val))
                m_productObj.MinorVersion = val;

            if (TryExtractIntVal(Results, MibAttributes.AntennaConnectionType + '0', out val))
                m_antenna.AntennaConnectionType = (GlobalConsts.eAntennaConnectionType)val;

            if (TryExtractIntVal(Results, MibAttributes.NumberOfEthernetPorts + '0', out val))
                m_ethernet.NumberOfPorts = val;

            RunNextQueryAfterAgent();
        }

        /// <summary>
        /// A local device uses the base behaviour unchanged. A remote device reads uptime,
        /// re-alignment and boot revision, and prepares software capability queries if they are not
        /// yet supported. IsInitialized is set last, only once these values are applied.
        /// </summary>
        protected override void UpdatePostAgentVersionValues()
        {
            if (IsLocal)
            {
                base.UpdatePostAgentVersionValues();
                return;
            }
            string sNum;
            int val;
            double sysUpTime;

            // Uptime is used only if both the string extraction and the double parse succeed;
            // otherwise _rebootTime keeps its old value.
            if (TryExtractStringVal(Results, MibAttributes.SysUpTime + '0', out sNum) &&
                double.TryParse(sNum, out sysUpTime))
                _rebootTime = GlobalMethods.CalcSysUpTime(sysUpTime);

            if (!Support.SwCapabilitySupported)
                PrepareSwCapabilityAndQueries();

            // Re-alignment counts as enabled only when the value equals the enable option; any
            // other number disables it.
            if (TryExtractIntVal(Results, MibAttributes.ReAlignmentOnStartup + '0', out val))
                m_antenna.IsReAlignmentOnStartupEnabled = val == (int)GlobalConsts.eAntennaReAlignmentOptions.enable;

            string boot;
            if (TryExtractStringVal(Results, MibAttributes.OduAdmBootVersion + '0', out boot))
                BootRevision = boot;

            IsInitialized = true;
        }

        /// <summary>
        /// Applies one monitoring snapshot pushed from the BTS side, and with withConfig also
        /// identity and capacity settings. It ends by sending remote events that match the new link
        /// state.
        /// </summary>
        internal void UpdateMonitorDataFromBts(LinksCompData data, bool withConfig)
        {
            bool isAgentChanged = false;
            LinkState = (BLConsts.eCpeStates)data.LinkState;
            WorkingMode = (CpeWorkingModes)data.WorkingMode;
            MgNumber = data.MgNumber;
            // The agent counts as changed only when both the stored and incoming ids are known and
            // differ. For example, "12" then "15" is a change; "-1" then "15" is not.
            if (!_sessionId.Equals(data.SessionId) && !_sessionId.Equals("-1") && !data.SessionId.Equals("-1"))
                isAgentChanged = true;
            _sessionId = data.SessionId;
            m_tput.DLThroughputRaw = data.BtsEhtTput;
            m_tput.ULThroughputRaw = data.CpeEhtTput;
            m_tput.DLThroughput = m_tput.CalculateCurrentEthThroughput(data.BtsEhtTput);
            m_tput.ULThroughput = m_tput.CalculateCurrentEthThroughput(data.CpeEhtTput);
            m_tput.TxOpMode = data.TxOperMode;
            
            m_rss.RssBts = data.BtsRss;
            m_rss.RssCpe = data.CpeRss;
            m_rss.RssBtsCh1 = data.BtsChain1Rss;
            m_rss.RssBtsCh2 = data.BtsChain2Rss;
            m_rss.RssBtsCh3 = data.BtsChain3Rss;
            m_rss.RssCpeCh1 = data.CpeChain1Rss;
            m_rss.RssCpeCh2 = data.CpeChain2Rss;
            m_rss.RssCpeCh3 = data.CpeChain3Rss;
            m_antenna.AntennaAlignmentState = data.AntennaAlignmentState;
            
            // Balance values are kept only when both ends use dual antennas; otherwise both are
            // set to 0.
            m_rss.RssBalanceBts = IsRssBalanceRelevantBothAreDual(data) ? data.BtsRssBal : 0;
            m_rss.RssBalanceCpe = IsRssBalanceRelevantBothAreDual(data) ? data.CpeRssBal : 0;
            
            m_txRxRate.UpdateData(data.TxRxRate);

            m_tput.LimitedPeakDLThroughput = m_tput.CalculateCurrentEthThroughput(data.DLPeakTput);
            m_tput.LimitedPeakULThroughput = m_tput.CalculateCurrentEthThroughput(data.ULPeakTput);

            ((TxRxRatePtP)m_txRxRate).RateIndex = data.CpeRateIndex;
            // Without AC support both channel bandwidth indices are forced to -1. This also
            // changes the caller's data object.
            if (!Support.AcSupported)
            {
                data.CpeCurrentCbwInd = -1;
                data.BtsCurrentCbwInd = -1;
            }
                
            ((TxRxRatePtP)m_txRxRate).CurrentCbwInd = data.CpeCurrentCbwInd;
            ((TxRxRatePtP)m_txRxRate).IsSgi = data.CpeIsSGI;
            ((EthernetCpe)m_ethernet).UpdateSyncServiceData(data.SyncEPerf, data.TcPerf);
            _atpc.UpdateAtpcData(data.AtpcStatus);

            m_tput.DLThroughputEst = m_tput.CalculateCurrentEthThroughput(data.DLThroughputEst);
            m_tput.ULThroughputEst = m_tput.CalculateCurrentEthThroughput(data.ULThroughputEst);
            // Sends the current channel bandwidth, BTS RSS and frequency back through the
            // communicator.
            _communicator.UpdateHbsSpectrumCommonData(ChannelManager.ChannelBW, RssData.RssBts, ChannelManager.Frequency);

            if (withConfig)
            {
                //IP, Name, Location,Serial
                m_ipParams.IPAddress = data.Ip;
                Name = data.Name;
                Location = data.Location;
                //get serial
                m_productObj.SerialNumber = data.SerialNumber;
                m_productObj.MacAddress = data.MacAddress;
                Range = data.Range;
                m_tput.DLMaxThroughput = m_tput.CalculateCurrentEthThroughput(data.DLMaxTput);
                m_tput.ULMaxThroughput = m_tput.CalculateCurrentEthThroughput(data.ULMaxTput);
                m_tput.CapacityLimit = data.CapacityLimit;
                // An antenna type of zero or less keeps the current antenna type.
                if (data.CpeAntennaType > 0)
                    m_antenna.AntennaType = (GlobalConsts.eAntennaType)data.CpeAntennaType;
                m_productObj.AggregateCapacity = data.AggregateCapacity;

                ((EthernetCpe)m_ethernet).UpdateSyncServiceSupport(data.SyncESupport, data.TcSupport);
            }
            // The new counter is stored and a config query queued only while the device is
            // accessible. Otherwise the counter stays old, so the change is caught on a later
            // call.
            if (data.CpeChangeCounter != m_globalData.MonitorChangesCounter && IsAccessible)
            {
                m_globalData.MonitorChangesCounter = data.CpeChangeCounter;
                InsertQueryToQueue(GlobalConsts.eQueryStages.eConfig, SessionId);
            }

            // Sends a plain LINKON or LINKOFF on every call, then AGENTCHANGE if needed, and then
            // ChangeRemoteState sends a finer event chosen by the state.
            SendRemoteEvent(LinkState != BLConsts.eCpeStates.LINK_OFF
                                ? CpeRemoteEventID.CPE_EVT_LINKON
                                : CpeRemoteEventID.CPE_EVT_LINKOFF);

            if (isAgentChanged)
                SendRemoteEvent(CpeRemoteEventID.CPE_EVT_AGENTCHANGE);

            ChangeRemoteState(LinkState);
        }

        /// <summary>
        /// True only when the BTS is dual antenna and the CPE antenna type has the same numeric
        /// value.
        /// </summary>
        private bool IsRssBalanceRelevantBothAreDual(LinksCompData data)
        {
            return data.BtsAntennaType == GlobalConsts.eAntennaType.etDualAntenna &&
                   data.CpeAntennaType == (int)data.BtsAntennaType;
        }

        /// <summary>
        /// The frequency is pushed to the communicator after the base update so it sends the value
        /// just read.
        /// </summary>
        protected override void UpdateMonitorValues()
        {
            base.UpdateMonitorValues();
            _communicator.UpdateDeviceFrequency(m_channelMngr.Frequency);
            if (CpeDataUpdated != null)
                CpeDataUpdated(GlobalConsts.eQueryStages.eMonitor, Results);
        }

        private void UpdateDeviceMacAddress(string macAddress)
        {
            m_productObj.MacAddress = macAddress;
        }

        private void LanPortConnectionUpdated(bool isEnabled)
        {
            ((EthernetCpe)m_ethernet).LanPortsConnection = isEnabled;
        }

        private void OnSyncServiceDataUpdated(bool syncESupport, bool tcSupport)
        {
            ((EthernetCpe) m_ethernet).UpdateSyncServiceSupport(syncESupport, tcSupport);
        }

        /// <summary>
        /// Only a request for the remote data stage is queued; other stages are ignored.
        /// </summary>
        private void RemoteDataRequested(GlobalConsts.eQueryStages query)
        {
            if (query == GlobalConsts.eQueryStages.eRemoteDataStage)
                InsertQueryToQueue(GlobalConsts.eQueryStages.eRemoteDataStage, SessionId);
        }

        /// <summary>
        /// Does nothing without a service. Uses the proxy address when WithProxy is set, and the
        /// device IP otherwise. The remote init query is filled and the results dictionary
        /// registered before the query is queued, then the device is marked accessible.
        /// </summary>
        public void LinkOnStateRemoteAction(object[] args)
        {
            if (m_service == null)
                return;
            string ip = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;

            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eRemoteInitStage, _mibDeviceType, 0);
            m_service.ResultsRegistration(Results, ip, SessionId, (o, e) => DeviceDataUpdated(o, e));
            InsertQueryToQueue(GlobalConsts.eQueryStages.eRemoteInitStage, SessionId);
            IsAccessible = true;
            GlobLogs.Log("StateMachine Action - LinkOnStateRemoteAction completed " + SessionId);
        }

        /// <summary>
        /// Deregisters and clears data through CleanInternalData, marks the link off, raises
        /// sync-lost handling and clears IsInitialized, so initialization starts again on the next
        /// link-on.
        /// </summary>
        public void LinkOffStateRemoteAction(object[] args)
        {
            CleanInternalData();
            LinkState = BLConsts.eCpeStates.LINK_OFF;
            IsAccessible = false;
            SynchlostOccuredInvocator();
            IsInitialized = false;
        }

        /// <summary>
        /// No work is done for the service-off and service-on states.
        /// </summary>
        public void ServiceOffStateRemoteAction(object[] args)
        {
        }

        public void ServiceOnStateRemoteAction(object[] args)
        {
        }

        /// <summary>
        /// LINK_OFF, LINK_ATTEMPTED and the three linked or waiting states each map to one event.
        /// The three starting or sending states send nothing, and any other value is logged as an
        /// error.
        /// </summary>
        private void ChangeRemoteState(BLConsts.eCpeStates state)
        {
            switch (state)
            {
                case BLConsts.eCpeStates.LINK_OFF:
                    SendRemoteEvent(CpeRemoteEventID.CPE_EVT_LINKOFF);
                    break;
                case BLConsts.eCpeStates.LINK_ATTEMPTED:
                    SendRemoteEvent(CpeRemoteEventID.CPE_EVT_IRUP);
                    break;
                case BLConsts.eCpeStates.LINK_UP:
                case BLConsts.eCpeStates.WAIT_BTS_DATA:
                case BLConsts.eCpeStates.WAIT_CPE_DATA:
                    SendRemoteEvent(CpeRemoteEventID.CPE_EVT_DBLINK);
                    break;
                case BLConsts.eCpeStates.LINK_STARTING:
                case BLConsts.eCpeStates.LINK_SENDING_DATA:
                case BLConsts.eCpeStates.LINK_WAIT_RESPONSE:
                    break;
                default:
                    Logging.AddToLog(
                        "ERROR - CpePointtoPoint::ChangeRemoteState: Incorrect state received ({0})", state);
                    break;
            }
        }

        /// <summary>
        /// Does nothing until a state machine exists, for example after SetRemoteCommunity.
        /// Exceptions from Send or Execute are logged and not rethrown, so callers continue.
        /// </summary>
        internal void SendRemoteEvent(CpeRemoteEventID e)
        {
            try
            {
                if (m_stateMachine == null)
                    return;
                m_stateMachine.Send((int)e, null);
                m_stateMachine.Execute();
            }
            catch (Exception ex)
            {
                Logging.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Same as the overload above, except that the arguments are passed on with the event
        /// instead of null.
        /// </summary>
        internal void SendRemoteEvent(CpeRemoteEventID e, params object[] args)
        {
            try
            {
                if (m_stateMachine == null)
                    return;
                m_stateMachine.Send((int)e, args);
                m_stateMachine.Execute();
            }
            catch (Exception ex)
            {
                Logging.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Clears the prepared queries and the throughput, rate and RSS data after deregistering
        /// results.
        /// </summary>
        public void CleanInternalData()
        {
            _queries.Clear();
            // Deregistration uses the same address, device or proxy, that
            // LinkOnStateRemoteAction registered with.
            if (m_service != null)
                m_service.ResultsDeRegistration(m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress, SessionId);
            m_tput.Clear();
            m_txRxRate.Clear();
            m_rss.Clear();
        }

        /// <summary>
        /// Clears Ethernet data as well as the base monitor data.
        /// </summary>
        protected override void ClearMonitorData()
        {
            base.ClearMonitorData();
            m_ethernet.Clear();
        }

        /// <summary>
        /// When CpeId is 0, only CpeId is stored and nothing else changes. Otherwise the resource
        /// object is created if needed before timeslot or percentage resources are written into it.
        /// </summary>
        internal void UpdateConfigData(CpeConfigData data, ISupportBts supportBts)
        {
            CpeId = data.CpeId;
            if (CpeId == 0)
                return;
            InitResourceObjForRemoteCpe(supportBts);

            Name = data.Name;
            Location = data.Location;
            _numberOfResources.UpdateUpLinkResources(data.UpTs, true);
            _numberOfResources.UpdateDownLinkResources(data.DownTs, true);
            ((EthernetCpe)m_ethernet).MIRDownLink = data.DownMir;
            ((EthernetCpe)m_ethernet).MIRUpLink = data.UpMir;
            m_antenna.AntennaTxMode = (GlobalConsts.eAntennaTxMode)data.DualAntennaTxMode;
            if (!string.IsNullOrEmpty(data.MacAddrInBts))
            {
                // Each colon-separated octet is padded to two characters and appended with no
                // separator. For example, "0:1a:b" becomes "001a0b". The result replaces the
                // current AirMacAddressInBts value.
                ((ProductDataCpe)m_productObj).AirMacAddressInBts = string.Empty;
                // RemoveEmptyEntries drops the empty pieces that "::" or a leading or trailing
                // colon would produce.
                foreach (string str in data.MacAddrInBts.Split(new[] { ":" }, StringSplitOptions.RemoveEmptyEntries))
                    if (str.Length == 1)
                        ((ProductDataCpe)m_productObj).AirMacAddressInBts += '0' + str;
                    else
                        ((ProductDataCpe) m_productObj).AirMacAddressInBts += str;
            }

            ((EthernetCpe)m_ethernet).LanPortsConnection = data.LanPortsConnection;
        }

        /// <summary>
        /// Creates the resource object only once; later calls return at once. The given support
        /// object is used when present, else m_supportRemote. Gen4 support selects percentage
        /// resources, otherwise timeslot counts.
        /// </summary>
        internal void InitResourceObjForRemoteCpe(ISupportBts supportBts = null)
        {
            if (_numberOfResources != null)
                return;
            var supportMp = supportBts ?? m_supportRemote;
            if (supportMp.Gen4Supported)
                _numberOfResources = new ResourcePercentage();
            else
                _numberOfResources = new NumOfTs();
        }

        /// <summary>
        /// Unsubscribes the handlers added in RegisterCommunicator before the base removes its own
        /// events, and skips that step if no communicator was ever registered.
        /// </summary>
        protected override void RemoveEvents()
        {
            if (_communicator != null)
            {
                _communicator.DeviceMacAddressUpdated -= UpdateDeviceMacAddress;
                _communicator.SpectrumHsuCommonDataUpdated -= SpectrumCommonDataUpdated;
                _communicator.DeviceLanPortConnectionUpdated -= LanPortConnectionUpdated;
                _communicator.SyncServiceDataUpdated -= OnSyncServiceDataUpdated;
                _communicator.RemoteDataRequested -= RemoteDataRequested;
            }
            base.RemoveEvents();
        }
        
        /// <summary>
        /// Only a non-null eQos result is taken; it is cast to IQosCpeData, so an object of another
        /// type throws InvalidCastException.
        /// </summary>
        internal void UpdateDataFromBts(GlobalConsts.eQueryStages queryStages, object results)
        {
            if (queryStages == GlobalConsts.eQueryStages.eQos && results != null)
                Qos = (IQosCpeData)results;
        }

        /// <summary>
        /// Pushes bandwidth, BTS RSS and frequency to the communicator after the base prepares the
        /// spectrum view.
        /// </summary>
        protected override void UpdatePreSpectrumViewData()
        {
            base.UpdatePreSpectrumViewData();
            _communicator.UpdateHbsSpectrumCommonData(ChannelManager.ChannelBW, RssData.RssBts, ChannelManager.Frequency);
        }

        /// <summary>
        /// Writes the bandwidth and frequency to both antennas and to the channel manager. The bar
        /// height on both antennas is the CPE RSS.
        /// </summary>
        private void SpectrumCommonDataUpdated(int cbw, double frequency)
        {
            SpectrumData.AntenaA.CBW = ChannelManager.ChannelBW = cbw;
            SpectrumData.AntenaB.CBW = ChannelManager.ChannelBW = cbw;
            SpectrumData.AntenaA.CBWHeight = RssData.RssCpe;
            SpectrumData.AntenaB.CBWHeight = RssData.RssCpe;
            SpectrumData.AntenaA.WorkingFrequency = ChannelManager.Frequency = frequency;
            SpectrumData.AntenaB.WorkingFrequency = ChannelManager.Frequency = frequency;
        }

        /// <summary>
        /// The notification shows only when both the remote and local antennas are dual.
        /// </summary>
        protected override bool HideRssBalanceNotification
        {
            get
            {
                return m_antennaTypeRemote != GlobalConsts.eAntennaType.etDualAntenna ||
                       m_antenna.AntennaType != GlobalConsts.eAntennaType.etDualAntenna;
            }
        }

        /// <summary>
        /// A remote device also reads the WiFi power mode and turns WiFi attributes on for any mode
        /// other than Off.
        /// </summary>
        protected override void UpdatePreSiteConfigValues()
        {
            base.UpdatePreSiteConfigValues();

            if (IsLocal)
                return;

            int val;
            if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + '0', out val))
            {
                m_ethernet.WiFiPowerMode = (WiFiPowerModes)val;
                ActivateWiFiAttributes(m_ethernet.WiFiPowerMode != WiFiPowerModes.Off);
            }
        }

        /// <summary>
        /// DFS is on for any parsed value above 0. A missing or non-numeric value leaves IsDFSOn
        /// unchanged.
        /// </summary>
        protected override void UpdateSiteConfigValues()
        {
            base.UpdateSiteConfigValues();
            
            int val;
            if (Results.ContainsKey(MibAttributes.DFSState + '0') &&
                int.TryParse(Results[MibAttributes.DFSState + '0'].Value, out val))
                m_globalData.IsDFSOn = val > 0;
        }

        protected override void UpdateSyncServicePerformance(byte[] resValues)
        {
            base.UpdateSyncServicePerformance(resValues);
            // Needs at least 50 bytes. Byte 49 and byte 48 are passed in the argument order used
            // for SyncEPerf and TcPerf in UpdateMonitorDataFromBts.
            if (resValues.Length > 49)
            {
                ((EthernetCpe)m_ethernet).UpdateSyncServiceData(resValues[49], resValues[48]);
            } 
        }

        protected override void ClearSyncServicePerformance()
        {
            base.ClearSyncServicePerformance();
            ((EthernetCpe) m_ethernet).ClearSyncServiceData();
        }

        /// <summary>
        /// An estimated-throughput interrupt on a local device, while the link is up or waiting for
        /// data, also asks the far end for remote data. The base request always follows.
        /// </summary>
        protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
        {
            if (type == BLConsts.eMPBLInterrupts.eMPBLInterruptEstThroughput)
                if (IsLocal)
                {
                    if (LinkState == BLConsts.eCpeStates.LINK_UP ||
                         LinkState == BLConsts.eCpeStates.WAIT_BTS_DATA ||
                        LinkState == BLConsts.eCpeStates.WAIT_CPE_DATA)
                        _communicator.InsertRemoteDataRequest(GlobalConsts.eQueryStages.eRemoteDataStage);
                }
            base.GetDataRequestSwitch(type, out queriesCounter);
        }

        private void UpdateRemoteData()
        {
            UpdateSyncServiceLicenseSupport();
        }

        /// <summary>
        /// Each license flag is enabled only when its value equals the enabled state; a missing
        /// value keeps the previous flag. Both flags are always pushed to the Ethernet object
        /// afterwards.
        /// </summary>
        private void UpdateSyncServiceLicenseSupport()
        {
            int synceLic;
            if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCSupport + '0', out synceLic))
                ((ProductDataMp)m_productObj).TcLicenseEnabled = synceLic == (int)GlobalConsts.eLicenseState.isLicenseEnabled;
            if (TryExtractIntVal(Results, MibAttributes.SrvSyncESupport + '0', out synceLic))
                ((ProductDataMp)m_productObj).SynceLicenseEnabled = synceLic == (int)GlobalConsts.eLicenseState.isLicenseEnabled;
            ((EthernetCpe) m_ethernet).UpdateSyncServiceSupport(
                ((ProductDataMp)m_productObj).SynceLicenseEnabled,
                ((ProductDataMp)m_productObj).TcLicenseEnabled);
        }

        /// <summary>
        /// A BTS counter change is answered by asking the communicator for a JSON config query.
        /// </summary>
        protected override void BtsCounterChanged()
        {
            _communicator.InsertRemoteDataRequest(GlobalConsts.eQueryStages.eJsonConfig);
        }

        /// <summary>
        /// Local devices use the base behaviour. For a remote device, all four WiFi attributes are
        /// set first, then on activation some are turned back off. A non-ULC product keeps AP
        /// status, RSSI and MAC and turns off the ULC client count. A ULC product keeps AP status
        /// and the client count.
        /// </summary>
        protected override void ActivateWiFiMonitorAttributes(bool isActive)
        {
            if (IsLocal)
            {
                base.ActivateWiFiMonitorAttributes(isActive);
                return;
            }

            var attributes = new List<string>
                               {
                                   MibAttributes.WifiApStatus,
                                   MibAttributes.WifiRSSI,
                                   MibAttributes.WifiMac,
                                   MibAttributes.ulcWifiClients
                               };

            // Deactivation turns all four WiFi attributes off. Activation turns them on, then turns
            // off a list chosen by whether the product is ULC.
            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.eConfigurationMonitor, attributes, isActive);
            if (isActive)
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.eConfigurationMonitor,
                    !IsUlcProduct ? new List<string>() {MibAttributes.ulcWifiClients} 
                    : new List<string>() {MibAttributes.WifiRSSI, MibAttributes.WifiMac}, false);
            GlobLogs.Log("WiFi monitor is " + (isActive ? "Activated" : "Deactivated"), false);
        }

        /// <summary>
        /// Only a remote device refreshes WiFi client data after the base update.
        /// </summary>
        protected override void UpdateConfigurationMonitorValues()
        {
            base.UpdateConfigurationMonitorValues();
            if (IsLocal)
                return;
            UpdateWifiClientsData();
        }

        /// <summary>
        /// A failed FTPS start only reports the FTP problem. On success the BTS path is used when
        /// both sides support SWU without IP and the BTS is an IBts not using IPv6. Otherwise a
        /// remote device fetches the manager IP first, and a local one starts at once.
        /// </summary>
        protected override void StartFtpsCallback(bool succeed, string errMsg)
        {
            if (succeed)
            {
                ManagerIp = m_ipParams.ManagerIP;
                var bts = IoC.Get<IDataAccess>().DataLayer.LocalDevice;
                if (Support.SwuWithoutIpSupported &&
                    bts is IBts &&
                    bts.Support.SwuWithoutIpSupported &&
                    GlobalConsts.IpStack.IPv6 != bts.IpParams.IPStack)
                {
                    OpenSecurityAndFtpForBts(bts);
                    GlobLogs.Log(IpParams.IPAddress + "start backup without IP", false);
                    ManagerIp = bts.IpParams.ManagerIP;
                    StartProcess();   
                }
                else if (!IsLocal)
                    GetManagerIp("public", (succees, ip) =>
                                               {
                                                   if (succees)
                                                   {
                                                       ManagerIp = ip;
                                                       StartProcess();
                                                   }
                                                   else
                                                       CommunicationProblem();
                                               });
                else
                    StartProcess();
            }
            else
                FtpProblemMsg();
        }

        /// <summary>
        /// Reports the BTS manager IP when both sides support SWU without IP and the BTS is not
        /// IPv6. Otherwise it builds a temporary ULC device from the runtime SNMP settings and asks
        /// it for the manager IP.
        /// </summary>
        private void GetManagerIp(string community, Action<bool, string> callback)
        {
            var bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
            GlobLogs.Log("Get manager ip of device: " + IpParams.IPAddress, false);
            if (Support.SwuWithoutIpSupported &&
                GlobalConsts.IpStack.IPv6 != bts.IpParams.IPStack &&
                bts.Support.SwuWithoutIpSupported)
            {
                OpenSecurityAndFtpForBts(bts);
                GlobLogs.Log(IpParams.IPAddress + "start backup without IP", false);
                callback(true, bts.IpParams.ManagerIP);
                return;
            }
            _ulcDevice = new SwuDeviceHsuUlc(m_service, IpParams.IPAddress,
            IoC.Get<IRuntimeSettings>().ReadWriteCommunity,
            IoC.Get<IRuntimeSettings>().SnmpUserName,
            IoC.Get<IRuntimeSettings>().SnmpPassword, "0",
            GlobalConsts.eCommunityType.eCommunityTypeUsrPtpLink)
            {
                SnmpMode = IoC.Get<IRuntimeSettings>().SnmpWorkingMode
            };
            // The callback runs before the ULC device is disposed, so it reads ManagerIp while the
            // device is still live.
            _ulcDevice.GetManagerIp(succeed =>
            {
                GlobLogs.Log(IpParams.IPAddress + (succeed ? "" : "not ") + "start backup with IP", false);
                callback(succeed, _ulcDevice.ManagerIp);
                _ulcDevice.Dispose();
            });

        }

        #region [IDeviceBase Impl]

        /// <summary>
        /// Explicit IDeviceBase members that only forward to the base class implementations.
        /// </summary>
        string IDeviceBase.SessionId
        {
            get { return base.SessionId; }
        }

        string IDeviceBase.Location
        {
            get { return base.Location; }
        }

        bool IDeviceBase.HasDataToSet
        {
            get { return base.HasDataToSet; }
        }

        void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int mibIndex)
        {
            base.GetDataRequest(interrupt, callback, mibIndex);
        }

        void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type,
            string variable, int index,
            byte[] bytesString, ResultCallback<IUIResponse> callback)
        {
            base.SetHexDataRequest(type, variable, index, bytesString, callback);
        }

        void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
        {
            base.InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
        }

        #endregion

        #endregion
    }
}
