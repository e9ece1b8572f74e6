/*
 * Manages a directly connected CPE unit: it queues attribute queries by stage, decodes the answers
 * held in Results into its channel, RSS, throughput, IP, antenna and alignment models, and turns
 * the reported unit and link states into state-machine events. Init fills and queues the
 * device-data and first-time stages, and answers are dispatched per query stage in
 * UpdateInternalData. After the agent answer, periodic CPE_STATS_UPDATE reads are scheduled and
 * decoded by UpdateMonitorValues, which ends in ChangeState. Handlers such as LinkOn, LinkOff and
 * ConnectionOff switch attribute activation in _queries and clear monitor data, while
 * GetDataRequestSwitch and GetResponseDataObject answer UI requests from the decoded state.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Net;
using System.ComponentModel;
using LogoFX.Async;
using Caliburn.Micro;

using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxCommonCS;
using ZalmeRio;
using WmuxDALCommon;
using WmuxDALImpl.AntennaAlignment;
using WmuxDALImpl.Helpers;
using BraveRo;
using System.Xml.XPath;
using LogoFX.Data;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALImpl
{
    /// <summary>
    /// CpeDirect main class
    /// </summary>
    public class CCpeManagerDirect : CCpeManager, ICpeDirect, ILocalDevice
    {
        /// <summary>
        /// Delegate invoked when the PMP data has been completely updated
        /// </summary>
        public event Action CpeDirectDataUpdated;
        #region enitials

        /// <summary>
        /// Gets a boolean value signifying if the remote unit is accessible, if not the configuration pages will move to "Read Only" mode. 
        /// </summary>
        public override bool IsAccessible
        {
            // Accessibility is derived from Status alone: every state except DISCONNECTED and
            // FAILED counts as accessible, so a FAILED unit also puts the pages into read-only
            // mode.
            get
            {
                return Status != BLConsts.eBtsStates.DISCONNECTED && Status != BLConsts.eBtsStates.FAILED;
            }
            // The setter ignores the assigned value and only raises change notifications for
            // IsAccessible and ReadOnlyModeState, so callers must set Status first for the new
            // accessibility to be seen.
            protected set
            {
                OnPropertyChanged(() => IsAccessible);
                OnPropertyChanged(() => ReadOnlyModeState);
            }
        }

        /// <summary>
        /// True only while Status is FAILED; this is the value the base class receives through the
        /// override.
        /// </summary>
        protected override bool SpecialCase
        {
            get
            {
                return Status == BLConsts.eBtsStates.FAILED;
            }
        }
        /// <summary>
        /// Defaults to true, which makes UpdateMonitorValues zero both RSS balance values on every
        /// read and skip reading them; a subclass returning false lets the local balance attribute
        /// and the remote buffer's balance byte through.
        /// </summary>
        protected virtual bool HideRssBalanceNotification { get { return true; } }
        /// <summary>
        /// Fallback texts written by UpdateCounterValues when the unit returns an empty system
        /// name, link name or location.
        /// </summary>
        const string DEFAULT_NAME = "Name";
        const string DEFAULT_LINK_NAME = "Link Name";
        const string DEFAULT_LOCATION = "Location";
        /// <summary>
        /// Initial value of the local notify flag in UpdateMonitorValues; the flag is lowered there
        /// when HideRssBalanceNotification is true.
        /// </summary>
        const bool NOTIFY = true;
        /// <summary>
        /// Backing field of Status, set from CpeStateDirect during agent and monitor reads, from
        /// BtsState while FAILED, and to DISCONNECTED by ConnectionOff.
        /// </summary>
        private BLConsts.eBtsStates _state;
        /// <summary>
        /// The remote-side fields below are filled from the comma-separated CpeRemoteStaticComp
        /// value and the packed remote monitor buffer, and partly reset by ClearMonitorData when
        /// the link drops.
        /// </summary>
        private CIPParams m_IpParamsRemote;
        private string m_bandDescription;
        private string m_locationRemote;
        protected eAntennaType m_antennaTypeRemote;
        protected SupportBts m_supportRemote;
        /// <summary>
        /// Band description last reported by the unit; it is reapplied to BandDescription whenever
        /// the channel bandwidth read from the unit changes.
        /// </summary>
        private string _originalBandDescription;
        /// <summary>
        /// Last CurrentManualAngle read, handed out as the answer to
        /// GET_ANTENNA_ALIGNMENT_POLLING_DATA.
        /// </summary>
        private int _currentManualAngle;
        /// <summary>
        /// Both alignment results are replaced by a new object on every ALIGNMENT_LAST_REPORT or
        /// ALIGNMENT_FINAL answer and stay null until the first such answer.
        /// </summary>
        private AlignmentPollingData _alignmentLastReportData;
        private AlignmentFinalData _alignmentFinalData;
        private CAsymmetric _asymmetricConfig;
        /// <summary>
        /// Backing field for InstallationConfirmRequired, raised only from byte 51 of the
        /// compressed air monitor buffer while the link is LOCKED.
        /// </summary>
        private bool _installationConfirmRequired;
        /// <summary>
        /// Tracks the remote unit's changes counter, taken from byte 96 of the remote monitor
        /// buffer, separately from the local m_globalData counter.
        /// </summary>
        private CGlobalData _globalDataRemote;
        #endregion enitials

        /// <summary>
        /// CpeDirect class Constructor
        /// </summary>
        /// <param name="service">Business layer common service</param>
        /// <param name="sessionId">Session ID associated with CpeDirect driver</param>
        protected CCpeManagerDirect(IBLService service, string sessionId)
            : base(service, sessionId)
        {
            // The models written by the decoding methods are created here so they exist before the
            // first answer arrives; the channel manager starts as the common type.
            m_communityType = eCommunityType.MP;
            m_stateMachine = new CpeDirectStateMachine(this);
            m_IpParamsRemote = new CIPParams();
            m_channelMngr = new ChannelManagerCommon();
            m_ethernet = new CEthernet();
            m_supportRemote = new SupportBts();
            _asymmetricConfig = new CAsymmetric();
            m_txRxRate = new TxRxRatePtP();
            _globalDataRemote = new CGlobalData();

            m_tput.CapacityLimit = int.MaxValue;
        }

        /// <summary>
        /// Method used to Initialize the CpeDirect driver and open the needed collections
        /// </summary>
        public virtual void Init()
        {
            // Filling base queries with sync driver unique attributes
            _queriesHelper.FillQuery(_queries, eQueryStages.CPE_DEVICE_DATA_INIT, _mibDeviceType);

            // Registration of the CpeDirect driver to the business layer dictionary
            string ipAddr = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;
            // Results are registered under the proxy address when a proxy is used and under the
            // unit's own address otherwise, with the session and DeviceDataUpdated as the answer
            // callback; this registration comes before any query is queued.
            m_service.ResultsRegistration(Results, ipAddr, SessionId, DeviceDataUpdated);

            // Adding business layer the initial acquisition data query for the CpeDirect driver to the queue
            this.InsertQueryToQueue(eQueryStages.CPE_DEVICE_DATA_INIT, SessionId, eBusinessLogicTypes.UI);
            // The first read, as the base unit's Init starts it: the agent stage, whose answer
            // (UpdateAgentVersionValues) goes on to the capabilities and fills the query catalogue.
            _queriesHelper.FillQuery(_queries, eQueryStages.stFirstTime, _mibDeviceType);
            // The first-time stage is queued on the MPMainBL logic type while the device-data
            // stage uses UI; both are filled with the _mibDeviceType attributes before being
            // queued.
            this.InsertQueryToQueue(eQueryStages.stFirstTime, SessionId, eBusinessLogicTypes.MPMainBL);
            // Only serial (UART) connections get the BROADCAST_SETTING action, scheduled with
            // 35000 ms and handled by SetBroadCast in ServiceScheduleTimerFired.
            if (m_settings.ConnectionType == eConnectionTypes.UART)
                m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.BROADCAST_SETTING), 35000, ServiceScheduleTimerFired);

            // Subscribes to settings changes so that a new MonitorInterval re-schedules the
            // monitoring action.
            this.AddEvents();
        }

        #region base functions overrides

        /// <summary>
        /// On FTPS start success the process continues through StartProcess; on failure only
        /// FtpProblemMsg runs.
        /// </summary>
        protected override void StartFtpsCallback(bool succeed, string errMsg)
        {
            if (succeed)
            {
                StartProcess();
                return;
            }
            else FtpProblemMsg();
        }

        protected override void ServiceScheduleTimerFired(object data)
        {
            // The base handler runs first for every scheduled action; the cases below are handled
            // only while the instance is not disposed and the payload is a SchedulerData.
            base.ServiceScheduleTimerFired(data);

            if (!IsDisposed)
            {
                SchedulerData tmpSchedulerData = data as SchedulerData;
                if (tmpSchedulerData != null)
                {
                    switch (tmpSchedulerData.ActionName)
                    {
                        // The counters query is queued, then the entry is removed by its Id when
                        // it has one (the one-off read scheduled from the changes counter) or by
                        // its action name otherwise, so the entry does not fire again.
                        case BLConsts.eMpScheduleActions.GET_COUNTERS:
                            InsertQueryToQueue(eQueryStages.COUNTERS_UPDATE, SessionId, eBusinessLogicTypes.UI);
                            if (tmpSchedulerData.Id == null)
                            {
                                m_service.RemoveActionFromScheduler(tmpSchedulerData.ActionName);
                            }
                            else
                            {
                                m_service.RemoveActionFromScheduler(tmpSchedulerData.Id);
                            }
                            break;
                        case BLConsts.eMpScheduleActions.BROADCAST_SETTING:
                            SetBroadCast();
                            break;

                        case BLConsts.eMpScheduleActions.MONITORING:
                            RunMonitor();
                            break;
                        case BLConsts.eMpScheduleActions.MONITORING_CONFIG:
                            RunConfigMonitor();
                            break;

                        default:
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Only a MonitorInterval change is handled: the MONITORING action is removed and added
        /// again with the new interval; other property changes are ignored.
        /// </summary>
        void m_settings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals(nameof(m_settings.MonitorInterval)))
            {
                m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.MONITORING);
                m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.MONITORING), m_settings.MonitorInterval, ServiceScheduleTimerFired);
            }
        }

        /// <summary>
        /// The CPE_BIT_FAILED stage is filled with attributes before the base fill runs.
        /// </summary>
        protected override void FillBitFailedQueriesWithAttributes()
        {
            _queriesHelper.FillQuery(_queries, eQueryStages.CPE_BIT_FAILED, this._mibDeviceType);
            base.FillBitFailedQueriesWithAttributes();
        }


        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.None, int index = 0)
        {
            // Nothing is decoded when Results is null or empty or after disposal, so a late answer
            // to a closed session has no effect.
            if (Results == null || Results.Count == 0 || IsDisposed)
                return;

            switch (e.QueryStage)
            {
                // While FAILED only the unit state is re-read; otherwise monitor values are
                // decoded, configuration monitor values follow only when the stats query holds an
                // activated CurrentTxPower attribute, and CpeDirectDataUpdated is raised, which
                // never happens in the FAILED path.
                case eQueryStages.CPE_STATS_UPDATE:
                    if (Status == BLConsts.eBtsStates.FAILED)
                        UpdateBitFailedMonitorValues();
                    else
                    {
                        UpdateMonitorValues();
                        string currTxPowerAttr = MibAttributes.CurrentTxPower;
                        if (_queries.ContainsKey(eQueryStages.CPE_STATS_UPDATE) 
                            && _queries[eQueryStages.CPE_STATS_UPDATE].ContainsKey(currTxPowerAttr) 
                            && _queries[eQueryStages.CPE_STATS_UPDATE][currTxPowerAttr].Activated)
                            UpdateConfigurationMonitorValues();

                        if (CpeDirectDataUpdated != null)
                            CpeDirectDataUpdated();
                    }
                    break;
                // The connection trap text is the resource text, a space, the unit Name, an
                // optional proxy note when the runtime settings use a proxy, and a period; the
                // trap type also differs with and without proxy. A failure here is logged and
                // leaves the decoded init values in place.
                case eQueryStages.CPE_DEVICE_DATA_INIT:

                    this.UpdateInitValues();
                    try
                    {
                        StringBuilder sb = new StringBuilder();
                        sb.Append(GlobalResource.frmMDIMsg_ConnectedTo).Append(" ").Append(Name).
                            Append(IoC.Get<IRuntimeSettings>().WithProxy ? " " + GlobalResource.frmMainMsg_CONNECT_VIA_Proxy_INFO_single : string.Empty)
                            .Append(".");
                        IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(sb.ToString(), IoC.Get<IRuntimeSettings>().WithProxy ? eTrapType.MP_INFORMAL_WITH_PROXY : eTrapType.MP_INFORMAL);
                    }
                    catch (Exception ex1)
                    {
                        ErrorLogger.addToLog("Failed to raise connected trap", ex1.Message, LogLevel.Error);
                    }
                    break;

                // Each alignment, pre-commission and channel admin stage has its own decoder;
                // stages not listed fall through to the base class.
                case eQueryStages.COUNTERS_UPDATE:
                    UpdateCounterValues();
                    break;
                case eQueryStages.ALIGNMENT_INIT:
                    UpdataAlignmentInitData();
                    break;
                case eQueryStages.ALIGNMENT_MANUAL_ANGLE:
                    UpdateAlignmentManualAngle();
                    break;
                case eQueryStages.ALIGNMENT_LAST_REPORT:
                    UpdateAlignmentLastReportState();
                    break;
                case eQueryStages.ALIGNMENT_FINAL:
                    UpdateAlignmentFinalData();
                    break;
                case eQueryStages.PRE_TILT:
                    UpdatePreCommissionData();
                    break;
                case eQueryStages.CHANNEL_ADMIN_STATE:
                    UpdateChannelAdminState();
                    break;
                default:
                    base.UpdateInternalData(e, ref counter, interrupType, index);
                    break;
            }
        }


        /// <summary>
        /// Builds a fresh AlignmentFinalData each time, so attributes missing from Results leave
        /// the new object's defaults rather than values from an earlier report; every attribute is
        /// read at index "0".
        /// </summary>
        private void UpdateAlignmentFinalData()
        {
            _alignmentFinalData = new AlignmentFinalData();
            int val;
            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportManualAngle + "0", out val))
            {
                _alignmentFinalData.ManualAngle = val;
            }

            // Raw throughput values pass through AlignmentFinalData.CalculateTput before being
            // stored.
            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportUpTput + "0", out val))
            {
                _alignmentFinalData.UplinkTput = AlignmentFinalData.CalculateTput(val);
            }

            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportDownTput + "0", out val))
            {
                _alignmentFinalData.DownlinkTput = AlignmentFinalData.CalculateTput(val);
            }

            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportMcsIndexUp + "0", out val))
            {
                _alignmentFinalData.McsIndexUp = val;
            }

            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportMcsIndexDown + "0", out val))
            {
                _alignmentFinalData.McsIndexDown = val;
            }

            string resVal;
            // The RSS value is one comma-separated string and is used only when it splits into
            // exactly three parts, for example "-45,-48,-52" sets chains 1 to 3 to -45, -48 and
            // -52; any other part count leaves the chains untouched.
            if (TryExtractStringVal(Results, MibAttributes.AlignmentLastReportRss + "0", out resVal))
            {
                var rssChainVals = resVal.Split(',');
                if (rssChainVals.Length == 3)
                {
                    _alignmentFinalData.RssChain1 = Int32.Parse(rssChainVals[0]);
                    _alignmentFinalData.RssChain2 = Int32.Parse(rssChainVals[1]);
                    _alignmentFinalData.RssChain3 = Int32.Parse(rssChainVals[2]);
                }
            }

            // Electronic angles follow the same three-part rule and are appended in order to
            // ElectronicAngles.
            if (TryExtractStringVal(Results, MibAttributes.AlignmentElectronicAnglesHsu + "0", out resVal))
            {
                var electronicAngles = resVal.Split(',');
                if (electronicAngles.Length == 3)
                {
                    _alignmentFinalData.ElectronicAngles.Add(Int32.Parse(electronicAngles[0]));
                    _alignmentFinalData.ElectronicAngles.Add(Int32.Parse(electronicAngles[1]));
                    _alignmentFinalData.ElectronicAngles.Add(Int32.Parse(electronicAngles[2]));
                }
            }
        }

        /// <summary>
        /// Replaces the polling report on each call; the status and report state are cast straight
        /// from their integer values.
        /// </summary>
        private void UpdateAlignmentLastReportState()
        {
            _alignmentLastReportData = new AlignmentPollingData();
            int val;
            if (TryExtractIntVal(Results, MibAttributes.AlignmentStatus + "0", out val))
            {
                _alignmentLastReportData.AlignmentStatus = (DeviceAlignmentStatuses)val;
            }

            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportState + "0", out val))
            {
                _alignmentLastReportData.ReportStat = (AlignmentReportStates)val;
            }
            if (TryExtractIntVal(Results, MibAttributes.Alignment3x3Step + "0", out val))
            {
                _alignmentLastReportData.Alignment3X3Step = val;
            }

            if (TryExtractIntVal(Results, MibAttributes.Alignment3x3TotalSteps + "0", out val))
            {
                _alignmentLastReportData.Alignment3X3TotalSteps = val;
            }
        }

        /// <summary>
        /// The angle is kept only when the attribute parses as an integer; otherwise the previous
        /// value stays and is returned for the next polling request.
        /// </summary>
        private void UpdateAlignmentManualAngle()
        {
            int val;
            if (TryExtractIntVal(Results, MibAttributes.CurrentManualAngle + "0", out val))
            {
                _currentManualAngle = val;
            }
        }

        /// <summary>
        /// Decodes the ALIGNMENT_INIT answer; the UI request that triggers it is answered with true
        /// by GetResponseDataObject.
        /// </summary>
        private void UpdataAlignmentInitData()
        {
            int temp;
            string resVal;

            // SectorId accepts any non-null value, including an empty string.
            if (Results.ContainsKey(MibAttributes.SectorId + "0"))
            {
                resVal = Results[MibAttributes.SectorId + "0"].Value;
                if (resVal != null)
                {
                    SectorId = resVal;
                }
            }
            // The raw bandwidth is divided by 1000 with integer division, so 20000 and 20999 both
            // give 20; only a changed value updates the channel manager and restores the original
            // band description.
            if (Results.ContainsKey(MibAttributes.ChannelBW + "0") && int.TryParse(Results[MibAttributes.ChannelBW + "0"].Value, out temp))
            {
                int currentBW = temp / 1000;
                if (currentBW != m_channelMngr.ChannelBW)
                {
                    m_channelMngr.ChannelBW = currentBW;
                    BandDescription = _originalBandDescription;                    
                }
            }
            // High-resolution products fill the bandwidth list through the HR channel manager;
            // others first set the channel count on the common manager and then fill its list.
            if (m_productObj.IsHighResolution)
            {
                UpdateCbwListHR(m_channelMngr as ChannelManagerHR);
            }
            else
            {
                if (TryExtractIntVal(Results, MibAttributes.NumberOfChannels + "0", out temp))
                {
                    (m_channelMngr as ChannelManagerCommon).NumOfChannels = temp;
                }

                UpdateCbwList(m_channelMngr as ChannelManagerCommon);
            }
            // Here CurrentBand gets only a band ID, whereas UpdateInitValues also sets the
            // frequency ID.
            if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out resVal))
            {
                CurrentBand = new CBand { BandId = resVal };
            }
        }

        /// <summary>
        /// The base agent values are decoded first, then the unit state; in FAILED the BIT_FAILED
        /// event is sent and the method returns, so the CPU type is not read and
        /// RunNextQueryAfterAgent is skipped.
        /// </summary>
        protected override void UpdateAgentVersionValues()
        {
            base.UpdateAgentVersionValues();
            string resKey = MibAttributes.CpeStateDirect + "0";
            int stat;
            if (Results.ContainsKey(resKey) && int.TryParse(Results[resKey].Value, out stat))
            {
                Status = (BLConsts.eBtsStates)stat;
            }
            // If CpeStateDirect is absent or not numeric, this check uses the Status value from
            // before.
            if (Status == BLConsts.eBtsStates.FAILED)
            {
                SendEvent(CpeDirectEventID.BIT_FAILED);
                return;
            }
            int val;
            if (TryExtractIntVal(Results, MibAttributes.OduCpuType + "0", out val))
            {
                ((ProductDataMp)m_productObj).CpuId = (eCPUId)val;
            }
            // Continues the start-up chain after the agent stage; reached only for units that are
            // not FAILED.
            RunNextQueryAfterAgent();
        }

        /// <summary>
        /// Runs after the base post-agent decoding: product name and flags, then channel-manager
        /// set-up, the monitoring schedule, the first reads and the info file. Any exception is
        /// logged and stops the remaining steps, so later ones such as the monitoring schedule are
        /// then not added.
        /// </summary>
        protected override void UpdatePostAgentVersionValues()
        {
            try
            {
                base.UpdatePostAgentVersionValues();
                int val;

                // A null or empty product name leaves the existing one in place.
                if (Results.ContainsKey(MibAttributes.ProductName + "0"))
                {
                    var productName = Results[MibAttributes.ProductName + "0"].Value;
                    if (!string.IsNullOrEmpty(productName))
                    {
                        m_productObj.ProductName = productName;
                    }
                }

                if (TryExtractIntVal(Results, MibAttributes.SiteSurveyMode + "0", out val))
                {
                    // Site survey and re-alignment on startup are on only for the value 2; any
                    // other value turns them off.
                    m_globalData.IsSiteSurveyActive = (val == 2); // 1 = Off, 2 = on
                }
                if (TryExtractIntVal(Results, MibAttributes.ReAlignmentOnStartup + "0", out val))
                {
                    m_antenna.IsReAlignmentOnStartupEnabled = (val == 2); // 1 = Off, 2 = on
                }

                // When the software capability is not supported, the extra configuration queries
                // are prepared before the channel manager is initialised.
                if (!Support.SwCapabilitySupported)
                {
                    // Handling low capability products, which required extra config queries before proceeding
                    this.PrepareSwCapabilityAndQueries();
                }

                // The channel manager is initialised before its change notification and before
                // common channel attributes are activated for non-HR products.
                InitCpeChannelManager();

                // notify of channel manager
                OnPropertyChanged(() => ChannelManager);

                // Only non-high-resolution products activate the DFS and channel admin state
                // attributes through ActivateCommonChannelsAttributes.
                if (!m_productObj.IsHighResolution)
                {
                    // activate common channels attributes
                    ActivateCommonChannelsAttributes();
                }

                // Add business layer the periodical monitoring data query for the CpeDirect driver to the queue
                m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.MONITORING), m_settings.MonitorInterval, ServiceScheduleTimerFired);
                // Queues one stats read at once so monitor data appears before the first scheduler
                // interval elapses.
                RunMonitor();

                // Request counter values
                InsertQueryToQueue(eQueryStages.COUNTERS_UPDATE, SessionId, eBusinessLogicTypes.UI);
                // Counters and channel admin state are requested once at start-up; later counter
                // reads come from LinkOn or from the changes counter.
                InsertQueryToQueue(eQueryStages.CHANNEL_ADMIN_STATE, SessionId, eBusinessLogicTypes.UI);

                // Then refreshes the info file and lets the data layer schedule its Wi-Fi warning.
                RefreshLocalInfoFile();
                IoC.Get<IDataAccess>().DataLayer.AddWifiWarningToScheduler();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads the CPE_DEVICE_DATA_INIT answer; each attribute is applied only when present and
        /// parsable, and the channel admin state query is queued at the end. An exception is logged
        /// and skips the remaining attributes and that query.
        /// </summary>
        protected override void UpdateInitValues()
        {
            try
            {
                int val;
                string resVal;

                if (TryExtractIntVal(Results, MibAttributes.DFSState + "0", out val))
                {
                    // Any positive value counts as DFS on; zero or a negative value as off.
                    m_globalData.IsDFSOn = (val > 0);// 0 == Off, 3 == On
                }

                // Frequency limits and resolution go to the channel manager as read, without
                // conversion.
                if (TryExtractIntVal(Results, MibAttributes.MinFrequency + "0", out val))
                {
                    m_channelMngr.MinFrequency = val;
                }

                if (TryExtractIntVal(Results, MibAttributes.MaxFrequency + "0", out val))
                {
                    m_channelMngr.MaxFrequency = val;
                }

                if (TryExtractIntVal(Results, MibAttributes.FrequencyResolution + "0", out val))
                {
                    m_channelMngr.Resolution = val;
                }

                // When the attribute exists, the description is saved for later bandwidth changes
                // and published, with null or empty mapped to an empty string.
                if (Results.ContainsKey(MibAttributes.ComboBandCurrentDescription + "0"))
                {

                    _originalBandDescription = Results[MibAttributes.ComboBandCurrentDescription + "0"].Value;
                    BandDescription = (String.IsNullOrEmpty(_originalBandDescription)) ? string.Empty : BandDescription = _originalBandDescription;

                }

                // Wi-Fi attribute activation follows the power mode: any mode other than Off
                // activates it.
                if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + "0", out val))
                {
                    m_ethernet.WiFiPowerMode = (WiFiPowerModes)val;
                    ActivateWiFiAttributes(!(m_ethernet.WiFiPowerMode == WiFiPowerModes.Off));
                }

                // The GPS attributes of the stats query are activated unless the GPS state is
                // Disabled.
                if (TryExtractIntVal(Results, MibAttributes.GpsState + "0", out val))
                {
                    _geoInformation.GpsState = (GpsStates)val;
                    ActivateGpsDataMonitoring(val != (int)GpsStates.Disabled);
                    
                }

                // A shutdown timer configuration of -1 turns battery time-left polling off; any
                // other value turns it on.
                if (TryExtractIntVal(Results, MibAttributes.ShutdownTimerUserConfig + "0", out val))
                {
                    ActivateBatteryShutdownTimeMonitoring(val != -1);
                }

                // An alignment status of -1 stops alignment status polling in the stats query; any
                // other value keeps it active.
                if (TryExtractIntVal(Results, MibAttributes.AlignmentStatus + "0", out val))
                {
                    ActivateAlignmentStatusMonitoring(val != -1);
                }

                if (TryExtractIntVal(Results, MibAttributes.NumberOfEthernetPorts + "0", out val))
                {
                    m_ethernet.NumberOfPorts = val;
                }

                if (TryExtractIntVal(Results, MibAttributes.BsaOperationMode + "0", out val))
                {
                    m_globalData.BsaOperationMode = (BsaOperationModes)val;
                }

                // The uptime string is parsed as a double and converted by CalcSysUpTime into
                // _rebootTime; an unparsable value leaves _rebootTime unchanged.
                if (TryExtractStringVal(Results, MibAttributes.SysUpTime + "0", out resVal))
                {
                    double tempUpTime;
                    if (double.TryParse(resVal, out tempUpTime))
                        _rebootTime = GlobalMethods.CalcSysUpTime(tempUpTime);
                }

                // The band is set only when ComboSwitchBand exists; the frequency band ID is
                // optional and defaults to an empty string.
                if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out resVal))
                {
                    string currBand = resVal;
                    string currFreq = string.Empty;
                    if (TryExtractStringVal(Results, MibAttributes.FrequencyBandID + "0", out resVal))
                        currFreq = resVal;
                    CurrentBand = new CBand { BandId = currBand, FreqId = currFreq };
                }

                InsertQueryToQueue(eQueryStages.CHANNEL_ADMIN_STATE, SessionId, eBusinessLogicTypes.UI);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Adds this device to the update models after the base handling.
        /// </summary>
        protected override void UpdateCheckUpdatesData()
        {
            base.UpdateCheckUpdatesData();
            m_updatesModels.Add(this);
        }

        /// <summary>
        /// Reads the COUNTERS_UPDATE answer: names fall back to the default texts when empty, IP
        /// address and mask are replaced only with non-empty values, and the IP stack falls back to
        /// Ipv4 when the attribute is missing or not numeric.
        /// </summary>
        private void UpdateCounterValues()
        {
            int val;
            string resVal;

            if (TryExtractStringVal(Results, MibAttributes.LinkName + "0", out resVal))
            {
                LinkName = (string.IsNullOrEmpty(resVal)) ? DEFAULT_LINK_NAME : resVal;
            }

            if (Results.ContainsKey(MibAttributes.SectorId + "0"))
            {
                resVal = Results[MibAttributes.SectorId + "0"].Value;
                if (resVal != null)
                {
                    SectorId = resVal;
                }
            }

            if (TryExtractStringVal(Results, MibAttributes.SysName + "0", out resVal))
            {
                Name = (string.IsNullOrEmpty(resVal)) ? DEFAULT_NAME : resVal;
            }

            if (TryExtractStringVal(Results, MibAttributes.SysLocation + "0", out resVal))
            {
                Location = (string.IsNullOrEmpty(resVal)) ? DEFAULT_LOCATION : resVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.ChannelBW + "0", out val))
            {
                // Same bandwidth rule as the alignment init data: divide by 1000, and only on
                // change update the manager and restore the band description.
                int currentBW = val / 1000;
                if (currentBW != m_channelMngr.ChannelBW)
                {
                    m_channelMngr.ChannelBW = currentBW;
                    BandDescription = _originalBandDescription;                    
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.AntennaType + "0", out val))
            {
                m_antenna.AntennaType = (eAntennaType)val;
            }            

            if (TryExtractStringVal(Results, MibAttributes.IpAddress + "0", out resVal))
            {
                if (!string.IsNullOrEmpty(resVal))
                {
                    m_ipParams.IPAddress = resVal;
                }
            }

            if (TryExtractStringVal(Results, MibAttributes.SubnetMask + "0", out resVal))
            {
                if (!string.IsNullOrEmpty(resVal))
                {
                    m_ipParams.SubnetMask = resVal;
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.IPStackMode + "0", out val))
            {
                m_ipParams.IPStack = (IpStack)val;
            }
            else
            {
                m_ipParams.IPStack = IpStack.Ipv4;
            }

            // The IPv6 address is lowercased, and the unspecified address "::" is stored as an
            // empty string.
            if (TryExtractStringVal(Results, MibAttributes.IPv6Address + "0", out resVal))
            {
                m_ipParams.IPv6Address = resVal.ToLower();
                if (m_ipParams.IPv6Address.Equals("::"))
                    m_ipParams.IPv6Address = string.Empty;
            }

            if (TryExtractIntVal(Results, MibAttributes.IPv6SubnetPrefix + "0", out val))
            {
                m_ipParams.IPv6SubnetPrefix = val;
            }

            if (TryExtractIntVal(Results, MibAttributes.Rfd + "0", out val))
            {
                m_txRxRate.Rfd = val;
            }

            // WorkingMode is cast straight from the integer value.
            if (TryExtractIntVal(Results, MibAttributes.LinkWorkingMode + "0", out val))
            {
                WorkingMode = (CpeWorkingModes)val;
            }

            if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + "0", out val))
            {
                m_ethernet.WiFiPowerMode = (WiFiPowerModes)val;
            }
        }


        /// <summary>
        /// Decodes the periodic CPE_STATS_UPDATE answer: unit and link state, frequency, alignment,
        /// GPS, battery and the changes counter first; link-related values only when the link is
        /// not IDLE; the connect mode check, ODU set mode and ChangeState last. Any exception is
        /// logged and skips the rest, including ChangeState.
        /// </summary>
        protected virtual void UpdateMonitorValues()
        {
            // Holds each unsigned counter read in the non-Lan2 branch.
            uint tmpOutCounter = 0;
            try
            {
                int val;
                bool notify = NOTIFY;
                // With balances hidden, both balances are zeroed on every read and notify stays
                // false, so neither the local nor the remote balance is read below.
                if (HideRssBalanceNotification)
                {

                    m_rss.RssBalanceBts = 0;
                    m_rss.RssBalanceCpe = 0;
                    notify = false;
                }

                if (TryExtractIntVal(Results, MibAttributes.CpeStateDirect + "0", out val))
                {
                    Status = (BLConsts.eBtsStates)val;
                }

                if (TryExtractIntVal(Results, MibAttributes.CpeLinkStateDirect + "0", out val))
                {
                    LinkState = (BLConsts.eCpeStates)val;
                }

                if (TryExtractIntVal(Results, MibAttributes.CurrentFrequency + "0", out val))
                {
                    m_channelMngr.Frequency = val;
                }
                if (TryExtractIntVal(Results, MibAttributes.AlignmentStatus + "0", out val))
                {
                    m_antenna.AntennaAlignmentState = (DeviceAlignmentStatuses)val;
                }

                GpsDataParseHelper.ParceGpsData(Results, _geoInformation);

                if (TryExtractIntVal(Results, MibAttributes.BatteryShutdownTimeLeft + "0", out val))
                {
                    m_globalData.BatteryShutdownTimeLeft = val;
                }

                int counterVal;
                string counterAttr = MibAttributes.ChangesCounter + "0";
                // After the counter is stored, IsChangesCounterChanged is checked; when set it is
                // cleared and a one-off GET_COUNTERS read is scheduled 1000 ms later, with an Id
                // made of the action, an underscore and the current millisecond (0 to 999) so
                // ServiceScheduleTimerFired removes just that entry.
                if (Results.ContainsKey(counterAttr) && int.TryParse(Results[counterAttr].Value, out counterVal))
                {
                    m_globalData.ChangesCounter = counterVal;
                    if (m_globalData.IsChangesCounterChanged)
                    {
                        m_globalData.IsChangesCounterChanged = false;
                        m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.GET_COUNTERS) { Id = BLConsts.eMpScheduleActions.GET_COUNTERS + "_" + DateTime.Now.Millisecond }, 1000, ServiceScheduleTimerFired);
                    }
                }
                // An IDLE link skips all radio and remote values and clears the sync service
                // performance and ATPC data instead.
                if (LinkState != BLConsts.eCpeStates.IDLE)
                {
                    if (TryExtractIntVal(Results, MibAttributes.RssLocal + "0", out val))
                    {
                        m_rss.RssCpe = val;
                    }

                    byte[] byteValues;
                    // Each chain byte is sign-extended with | -0x100, which maps a byte b to b -
                    // 256: 0xB0 (176) becomes -80, so results always lie between -256 and -1.
                    if (TryExtractBytesVal(Results, MibAttributes.RssChainsLocal + "0", out byteValues))
                    {
                        m_rss.RssCpeCh1 = byteValues[0] | -0x100;
                        m_rss.RssCpeCh2 = byteValues[1] | -0x100;
                        m_rss.RssCpeCh3 = byteValues[2] | -0x100;
                    }


                    // The local balance is read only when notify is true, that is when balances
                    // are not hidden.
                    if (notify && TryExtractIntVal(Results, MibAttributes.RssBalanceLocal + "0", out val))
                    {
                        m_rss.RssBalanceCpe = val;
                    }

                    // Both Throughput and ThroughputOld write the uplink values; when both are
                    // present the later ThroughputOld value wins.
                    if (TryExtractIntVal(Results, MibAttributes.Throughput + "0", out val))
                    {
                        m_tput.ULThroughput = m_tput.CalculateCurrentEthThroughput(val);
                        m_tput.ULThroughputRaw = val;
                    }

                    if (TryExtractIntVal(Results, MibAttributes.TxOperationMode + "0", out val))
                    {
                        m_tput.TxOpMode = val;
                    }

                    if (TryExtractIntVal(Results, MibAttributes.ThroughputOld + "0", out val))
                    {
                        m_tput.ULThroughput = m_tput.CalculateCurrentEthThroughput(val);
                        m_tput.ULThroughputRaw = val;
                    }

                    if (TryExtractIntVal(Results, MibAttributes.Aes256Status + "0", out val))
                    {
                        ((SecurityBts)_security).Aes256Status = (BLConsts.Aes256Statuses)val;
                    }

                    // Try to raise link distance attribute
                    if (TryExtractIntVal(Results, MibAttributes.LinkDistance + "0", out val))
                    {
                        m_range = val;
                    }

                    // Changed internal link RX, TX frame count & data calc method upon change
                    if (Support.Lan2Supported && m_supportRemote.Lan2Supported)
                    {
                        // With Lan2 supported on both ends, rates come from the compressed air
                        // monitor buffer; otherwise from the per-port byte and frame counters in
                        // the else branch.
                        var buff = Results[MibAttributes.HsuAirCompressedMon + "0"].ValueBytes;
                        // Buffers of at least 48 bytes hold three 16-byte rate blocks at offsets
                        // 0, 16 and 32, for both ports together, LAN1 and LAN2.
                        if (buff.Length > 47)
                        {
                            // -- change 8 to 16 to be able to read up to 3900
                            var ethPortRates = new List<EthPortRates>()
                            {
                                new EthPortRates {ParseIndex = 0, Port = EthPorts.Both},
                                new EthPortRates {ParseIndex = 16, Port = EthPorts.Lan1},
                                new EthPortRates {ParseIndex = 32, Port = EthPorts.Lan2},
                            };
                            var txRxRate = BtsSnmpParseHelper.ParseRxTxValues(ethPortRates, buff);
                            m_txRxRate.UpdateData(txRxRate);
                        }

                        UpdateSyncServicePerformance(buff);
                        // Byte 50 carries the ATPC value, passed on as its decimal text; byte 51
                        // equal to 1 requests installation confirmation, but only while the link
                        // is LOCKED. Each is read only when the buffer is long enough.
                        if (buff.Length > 50)
                        {
                            _atpc.UpdateAtpcData(buff[50].ToString());
                        }
                        if (buff.Length > 51)
                        {
                            this.InstallationConfirmRequired = (buff[51] == 1) && (this.LinkState == BLConsts.eCpeStates.LOCKED);
                        }
                    }
                    else
                    {
                        // TotalFrames is turned into a delta using the monitor interval; the port
                        // counters are turned into rates by the rate model, and each rate is
                        // written both to the aggregate field and to the LAN1 field.
                        if (TryExtractUnsignIntVal(Results, MibAttributes.TotalFrames + "0", out tmpOutCounter))
                        {
                            m_txRxRate.CalculateTotalFramesDelta(tmpOutCounter, m_settings.MonitorInterval);
                        }

                        if (TryExtractUnsignIntVal(Results, MibAttributes.PortInBytes + "0", out tmpOutCounter))
                        {
                            m_txRxRate.RxRateBytesLan1 = m_txRxRate.RxRateBytes = m_txRxRate.GetRxBytes(tmpOutCounter);
                        }

                        if (TryExtractUnsignIntVal(Results, MibAttributes.PortOutBytes + "0", out tmpOutCounter))
                        {
                            m_txRxRate.TxRateBytesLan1 = m_txRxRate.TxRateBytes = m_txRxRate.GetTxBytes(tmpOutCounter);
                        }

                        if (TryExtractUnsignIntVal(Results, MibAttributes.PortInFrames + "0", out tmpOutCounter))
                        {
                            m_txRxRate.RxRateFramesLan1 = m_txRxRate.RxRateFrames = m_txRxRate.GetRxFrames(tmpOutCounter);
                        }

                        if (TryExtractUnsignIntVal(Results, MibAttributes.PortOutFrames + "0", out tmpOutCounter))
                        {
                            m_txRxRate.TxRateFramesLan1 = m_txRxRate.TxRateFrames = m_txRxRate.GetTxFrames(tmpOutCounter);
                        }
                    }

                    // Rate index, channel bandwidth index and the guard-interval flag go to the
                    // point-to-point rate model; a guard-interval value of 1 sets IsSgi.
                    if (TryExtractIntVal(Results, MibAttributes.RateIndexCurrent + "0", out val))
                    {
                        ((TxRxRatePtP)m_txRxRate).RateIndex = (LinkState != BLConsts.eCpeStates.IDLE) ? val : 0;
                    }

                    if (TryExtractIntVal(Results, MibAttributes.CurrentRateCbw + "0", out val))
                    {
                        ((TxRxRatePtP)m_txRxRate).CurrentCbwInd = val;
                    }

                    if (TryExtractIntVal(Results, MibAttributes.CurrentRateGI + "0", out val))
                    {
                        ((TxRxRatePtP)m_txRxRate).IsSgi = (val == 1);
                    }

                    // The remote monitor buffer must hold at least 30 bytes for the fixed fields
                    // up to index 29; later fields are read only when their own length checks
                    // pass.
                    if (Results[MibAttributes.CpeRemoteMonitorComp + "0"].ValueBytes != null && Results[MibAttributes.CpeRemoteMonitorComp + "0"].ValueBytes.Length >= 30)
                    {
                        byte[] res = Results[MibAttributes.CpeRemoteMonitorComp + "0"].ValueBytes;

                        // Byte 0 is the remote RSS, sign-extended like the local chain bytes.
                        m_rss.RssBts = res[0] | -0x100;

                        if (notify)
                        {
                            // The balance byte is signed: values from 0x80 up are sign-extended
                            // (0xFE becomes -2), smaller values are kept as they are.
                            if (res[1] >= 0x80)
                            {
                                m_rss.RssBalanceBts = res[1] | -0x100;
                            }
                            else
                            {
                                m_rss.RssBalanceBts = res[1];
                            }
                        }

                        // Bytes 2 to 5 form a big-endian 32-bit value through their two-digit hex
                        // texts: 00 01 86 A0 gives "000186a0", which is 100000. The raw number is
                        // kept as DLThroughputRaw and the converted one as DLThroughput.
                        string resInHex;
                        resInHex = string.Format("{0:x2}", Convert.ToUInt32(res[2].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[3].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[4].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[5].ToString(CultureInfo.InvariantCulture))); // extra byte added that should be should be 0X00

                        m_tput.DLThroughput = m_tput.CalculateCurrentEthThroughput(Convert.ToInt32(resInHex, 16));
                        m_tput.DLThroughputRaw = Convert.ToInt32(resInHex, 16);

                        // Bytes 22 to 25 and 26 to 29 give the downlink and uplink maxima in the
                        // same big-endian way.
                        resInHex = string.Format("{0:x2}", Convert.ToUInt32(res[22].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[23].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[24].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[25].ToString(CultureInfo.InvariantCulture))); // extra byte added that should be should be 0X00
                        m_tput.DLMaxThroughput = m_tput.CalculateCurrentEthThroughput(Convert.ToInt32(resInHex, 16));

                        resInHex = string.Format("{0:x2}", Convert.ToUInt32(res[26].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[27].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[28].ToString(CultureInfo.InvariantCulture)));
                        resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[29].ToString(CultureInfo.InvariantCulture))); // extra byte added that should be should be 0X00
                        m_tput.ULMaxThroughput = m_tput.CalculateCurrentEthThroughput(Convert.ToInt32(resInHex, 16));
                        
                        // Current throughputs are clamped to their maxima, so a displayed current
                        // value never exceeds the reported maximum.
                        if (m_tput.DLThroughput > m_tput.DLMaxThroughput)
                            m_tput.DLThroughput = m_tput.DLMaxThroughput;

                        if (m_tput.ULThroughput > m_tput.ULMaxThroughput)
                            m_tput.ULThroughput = m_tput.ULMaxThroughput;
                        // UpdateRxTxValues and the later UpdateRateValues do nothing in this class
                        // and receive the whole buffer so subclasses can decode more of it.
                        UpdateRxTxValues(res);

                        // Limited peak rates in bytes 46 to 53 are read only when both ends
                        // support dynamic bandwidth allocation and the buffer has at least 54
                        // bytes.
                        if (Support.DynamicBandwidthAllocation && m_supportRemote.DynamicBandwidthAllocation && res.Length > 53)
                        {
                            resInHex = string.Format("{0:x2}", Convert.ToUInt32(res[46].ToString(CultureInfo.InvariantCulture)));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[47].ToString(CultureInfo.InvariantCulture)));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[48].ToString(CultureInfo.InvariantCulture)));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[49].ToString(CultureInfo.InvariantCulture))); // extra byte added that should be should be 0X00
                            m_tput.LimitedPeakDLThroughput = m_tput.CalculateCurrentEthThroughput(Convert.ToInt32(resInHex, 16));

                            resInHex = string.Format("{0:x2}", Convert.ToUInt32(res[50].ToString(CultureInfo.InvariantCulture)));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[51].ToString(CultureInfo.InvariantCulture)));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[52].ToString(CultureInfo.InvariantCulture)));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[53].ToString(CultureInfo.InvariantCulture))); // extra byte added that should be should be 0X00
                            m_tput.LimitedPeakULThroughput = m_tput.CalculateCurrentEthThroughput(Convert.ToInt32(resInHex, 16));
                        }

                        // Bytes 54 and 55 form a 16-bit ratio, for example 00 32 gives 50.
                        if (res.Length > 55)
                        {
                            resInHex = string.Format("{0:x2}", Convert.ToUInt32(res[54].ToString(CultureInfo.InvariantCulture)));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[55].ToString(CultureInfo.InvariantCulture)));

                            _asymmetricConfig.CurrentRatio = Convert.ToInt32(resInHex, 16);
                        }

                        // Bytes 56 to 58 are the remote RSS chains, sign-extended like the local
                        // ones.
                        if (res.Length > 58)
                        {
                            m_rss.RssBtsCh1 = res[56] | -0x100;
                            m_rss.RssBtsCh2 = res[57] | -0x100;
                            m_rss.RssBtsCh3 = res[58] | -0x100;
                        }

                        UpdateRateValues(res);

                        // Byte 96 is the remote changes counter; when its change flag is set, the
                        // flag is cleared and BtsCounterChanged is called.
                        if (res.Length > 96)
                        {
                            _globalDataRemote.ChangesCounter = res[96];
                            if (_globalDataRemote.IsChangesCounterChanged)
                            {
                                _globalDataRemote.IsChangesCounterChanged = false;
                                BtsCounterChanged();
                            }
                        }

                        // Bytes 97 to 100 and 101 to 104 hold the estimated downlink and uplink
                        // throughput, decoded big-endian like the other four-byte fields.
                        if (res.Length > 104)
                        {
                            resInHex = string.Format("{0:x2}", Convert.ToUInt32(res[97].ToString()));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[98].ToString()));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[99].ToString()));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[100].ToString()));
                            m_tput.DLThroughputEst = m_tput.CalculateCurrentEthThroughput(Convert.ToInt32(resInHex, 16));

                            resInHex = string.Format("{0:x2}", Convert.ToUInt32(res[101].ToString()));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[102].ToString()));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[103].ToString()));
                            resInHex += string.Format("{0:x2}", Convert.ToUInt32(res[104].ToString()));
                            m_tput.ULThroughputEst = m_tput.CalculateCurrentEthThroughput(Convert.ToInt32(resInHex, 16));
                        }
                    }

                    // configuration information
                    if (_queries[eQueryStages.CPE_STATS_UPDATE].ContainsKey(MibAttributes.CpeRemoteStaticComp))
                    {
                        // Static remote data is read only when the stats query includes
                        // CpeRemoteStaticComp; its value lists location, IP address in hex, subnet
                        // mask in hex, antenna type, supported-features number and name, and each
                        // column applies only when present and non-empty.
                        string resKey = MibAttributes.CpeRemoteStaticComp + "0";
                        if (Results[resKey].Value != null)
                        {
                            string[] resCol = Results[resKey].Value.Split(',');
                            if (resCol.Length >= 1 && !string.IsNullOrEmpty(resCol[0]))
                            {
                                LocationRemote = resCol[0];

                            }

                            if (resCol.Length >= 2 && !string.IsNullOrEmpty(resCol[1]))
                            {
                                IPAddress ip;
                                long longIp = -1;
                                try
                                {
                                    // The hex text becomes a number and then an address:
                                    // "c0a80101" is 3232235777, which IPAddress.TryParse reads as
                                    // 192.168.1.1. A conversion error is logged and longIp stays
                                    // -1.
                                    longIp = Convert.ToInt64(resCol[1], 16);
                                }
                                catch (Exception)
                                {

                                    ErrorLogger.addToLog("Parsing error", "UpdateMonitorValues", LogLevel.Debug);
                                }
                                if (IPAddress.TryParse(longIp.ToString(), out ip))
                                {
                                    m_IpParamsRemote.IPAddress = ip.ToString();
                                }
                            }

                            if (resCol.Length >= 3 && !string.IsNullOrEmpty(resCol[2]))
                            {
                                IPAddress mask;
                                long longMask = -1;
                                try
                                {
                                    longMask = Convert.ToInt64(resCol[2], 16);
                                }
                                catch (Exception ex)
                                {

                                    ErrorLogger.addToLog("Subnet mask Parsing error - " + ex.Message, "UpdateMonitorValues: " + ex.StackTrace, LogLevel.Debug);
                                }

                                if (longMask > 0 && IPAddress.TryParse(longMask.ToString(CultureInfo.InvariantCulture), out mask))
                                {
                                    m_IpParamsRemote.SubnetMask = mask.ToString();
                                }
                            }

                            // An antenna type that is not a defined eAntennaType is stored as -1,
                            // and a missing or empty column means Single.
                            if (resCol.Length >= 4 && !string.IsNullOrEmpty(resCol[3]))
                            {
                                try
                                {
                                    eAntennaType antenna = (eAntennaType)Convert.ToInt32(resCol[3]);
                                    m_antennaTypeRemote = (Enum.IsDefined(typeof(eAntennaType), antenna)) ? antenna : (eAntennaType)(-1);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogger.addToLog("BTS antenna type Parsing error - " + ex.Message, "UpdateMonitorValues: " + ex.StackTrace, LogLevel.Debug);
                                }
                            }
                            else
                            {
                                m_antennaTypeRemote = eAntennaType.Single;
                            }
                            if (resCol.Length >= 5 && !string.IsNullOrEmpty(resCol[4]))
                            {
                                try
                                {

                                    // The features number is fed to UpdateSupportedFeatures and
                                    // then SetSupportedFeatures; these remote flags gate the Lan2
                                    // and dynamic bandwidth branches on later reads.
                                    int supportedFeatures = Convert.ToInt32(resCol[4]);
                                    // resets supported features values that synch with the remote Sync unit version
                                    m_supportRemote.UpdateSupportedFeatures(supportedFeatures);
                                    m_supportRemote.SetSupportedFeatures();
                                }
                                catch (Exception ex)
                                {

                                    ErrorLogger.addToLog("BTS agent version Parsing error - " + ex.Message, "UpdateMonitorValues: " + ex.StackTrace, LogLevel.Debug);
                                }
                            }
                            if (resCol.Length >= 6 && !string.IsNullOrEmpty(resCol[5]))
                            {
                                NameRemote = resCol[5];
                            }
                        }
                    }
                }
                else
                {
                    ClearSyncServicePerformance();
                    _atpc.ClearAtpcData();
                }

                // When this instance is an ICpeDirectSector and the mode is MULTIUSER_CPE, or an
                // ICpePtp and the mode is MULTIUSER_PTP, CHANGE_APPLICATION is sent and the method
                // returns, skipping the ODU set mode and ChangeState on that read.
                if (TryExtractIntVal(Results, MibAttributes.ActualConnectMode + "0", out val))
                {
                    var actualMode = (ActualConnectMode)val;
                    if (actualMode != ActualConnectMode.MULTIUSER_BTS)
                    {
                        if (((this is ICpeDirectSector) && actualMode == ActualConnectMode.MULTIUSER_CPE) || ((this is ICpePtp) && actualMode == ActualConnectMode.MULTIUSER_PTP))
                        {
                            ErrorLogger.addToLog(string.Format("Switching single hsu mode detected, switching to {0}", actualMode), string.Empty, LogLevel.Warning);
                            this.SendEvent(CpeDirectEventID.CHANGE_APPLICATION);
                            return;
                        }
                    }
                }

                int outVal;
                // ReadOnlyModeState is re-announced only when the ODU set mode actually changes.
                if (Results.ContainsKey(MibAttributes.OduSetMode + "0"))
                {
                    if (int.TryParse(Results[MibAttributes.OduSetMode + "0"].Value, out outVal))
                    {
                        if ((int)m_globalData.OduSetMode != outVal)
                        {
                            m_globalData.OduSetMode = (eOduSetModes)outVal;
                            OnPropertyChanged(() => ReadOnlyModeState);
                        }
                    }                    
                }

                // temporoary fix for unrecordinzed status on startup which remains unchanged.
                ChangeState(Status, LinkState);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Called when the remote changes counter moves; empty in this class.
        /// </summary>
        protected virtual void BtsCounterChanged()
        {

        }

        /// <summary>
        /// Called with the remote monitor buffer after the remote RSS chains are read; empty in
        /// this class.
        /// </summary>
        protected virtual void UpdateRateValues(byte[] resValues)
        {

        }

        /// <summary>
        /// Called with the remote monitor buffer right after the throughput clamp; empty in this
        /// class.
        /// </summary>
        protected virtual void UpdateRxTxValues(byte[] resValues)
        {

        }

        /// <summary>
        /// Called with the compressed air monitor buffer when Lan2 is supported on both ends; empty
        /// in this class.
        /// </summary>
        protected virtual void UpdateSyncServicePerformance(byte[] resValues)
        {

        }

        /// <summary>
        /// Called when the link is IDLE; empty in this class.
        /// </summary>
        protected virtual void ClearSyncServicePerformance()
        {

        }

        /// <summary>
        /// While FAILED the unit state comes from BtsState rather than CpeStateDirect; a missing or
        /// non-numeric value keeps the current Status.
        /// </summary>
        private void UpdateBitFailedMonitorValues()
        {
            string resKey = MibAttributes.BtsState + "0";
            int stat;
            if (Results.ContainsKey(resKey) && int.TryParse(Results[resKey].Value, out stat))
            {
                Status = (BLConsts.eBtsStates)stat;
            }
        }

        /// <summary>
        /// The spectrum element shows dual mode for any antenna type other than Single.
        /// </summary>
        protected override void UpdateSpectrumElement()
        {
            this._spectrumElement.Title = ((IDeviceBase)this).Name;
            this._spectrumElement.DualMode = (Antenna.AntennaType != eAntennaType.Single);
        }

        /// <summary>
        /// Only the MAC address at index "1" is read, and the product object is cast to
        /// ProductDataCpe to store it.
        /// </summary>
        private void UpdatePreCommissionData()
        {
            string val;
            if (TryExtractStringVal(Results, MibAttributes.HsuInLinkMacAddress + "1", out val))
            {
                ((ProductDataCpe)this.Product).AirMacAddressInBts = val;
            }
        }

        #endregion base functions overrides

        #region events

        private void AddEvents()
        {
            // RemoveEvents builds a new delegate for the same method; delegate equality on target
            // and method lets that unsubscribe this handler.
            m_settings.PropertyChanged += new PropertyChangedEventHandler(m_settings_PropertyChanged);
        }

        protected virtual void RemoveEvents()
        {
            m_settings.PropertyChanged -= new PropertyChangedEventHandler(m_settings_PropertyChanged);
        }

        /// <summary>
        /// Queues one CPE_STATS_UPDATE on the UI logic type; the MONITORING action, start-up and
        /// bit-failed start all go through here.
        /// </summary>
        private void RunMonitor()
        {
            InsertQueryToQueue(eQueryStages.CPE_STATS_UPDATE, SessionId, eBusinessLogicTypes.UI);
        }

        /// <summary>
        /// Refreshes the info file; when it reports no binding, settings are updated from it and
        /// update checks are scheduled if enabled and supported, with a null CheckUpdates treated
        /// as off.
        /// </summary>
        private void RefreshLocalInfoFile()
        {
            // This is where the local info file is refreshed from server and updated the relevant models
            bool isBinding = false;
            eErrorsNumbers err = eErrorsNumbers.OP_OK;
            GlobalConsts.m_Info.Refresh(GlobalConsts.WmuxCompanyInfoName, m_productObj.ProductId, string.Empty, ref isBinding, ref err);
            if (!isBinding)
            {
                m_settings.UpdateFromInfoFile(m_productObj.ProductId);
                if (m_settings != null && (m_settings.CheckUpdates ?? false) && m_settings.CheckUpdatesSupported)
                {
                    IoC.Get<IDataAccess>().DataLayer.AddUpdatesToScheduler();
                }
            }
        }

        #endregion events

        #region state machine

        /// <summary>
        /// Maps states to events: FAILED gives BIT_FAILED; beacon and TX_ON states give TXCVR_ON;
        /// LOCKED and BTSOAM give LINK_ON followed by START_MEASURE for active link states or
        /// STOP_MEASURE for IDLE. Other unit states send nothing.
        /// </summary>
        protected void ChangeState(BLConsts.eBtsStates cpeState, BLConsts.eCpeStates linkState)
        {
            switch (cpeState)
            {
                case BLConsts.eBtsStates.FAILED:
                    this.SendEvent(CpeDirectEventID.BIT_FAILED);
                    return;
                case BLConsts.eBtsStates.BEACON_ON_MAX:
                case BLConsts.eBtsStates.BEACON_ON_MIN:
                case BLConsts.eBtsStates.BEACON_ON_NORMAL:
                case BLConsts.eBtsStates.TX_ON:
                    {
                        this.SendEvent(CpeDirectEventID.TXCVR_ON);
                        return;
                    }
                case BLConsts.eBtsStates.LOCKED:
                case BLConsts.eBtsStates.BTSOAM:
                    {
                        this.SendEvent(CpeDirectEventID.LINK_ON);
                        switch (linkState)
                        {
                            case BLConsts.eCpeStates.POWER_UP:
                            case BLConsts.eCpeStates.SYNCH_START:
                            case BLConsts.eCpeStates.LOCKED:
                            case BLConsts.eCpeStates.TX_ON:
                            case BLConsts.eCpeStates.RF_SWEEP:
                            case BLConsts.eCpeStates.BEACON_ON_LOCKED:
                            case BLConsts.eCpeStates.BEACON_ON_MAX:
                                {
                                    this.SendEvent(CpeDirectEventID.START_MEASURE);
                                    return;
                                }
                            case BLConsts.eCpeStates.IDLE:
                                {
                                    this.SendEvent(CpeDirectEventID.STOP_MEASURE);
                                    return;
                                }
                            // A link state not listed sends only LINK_ON.
                            default:
                                return;
                        }
                    }
            }
        }
        #endregion state machine

        #region job handling
        /// <summary>
        /// queriesCounter tells the caller how many answers the request waits for; each case listed
        /// here queues one stage on the MIB logic type.
        /// </summary>
        protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
        {
            switch (type)
            {
                case BLConsts.eMPBLInterrupts.GET_ANTENNA_ALIGNMENT_POLLING_DATA:
                    InsertQueryToQueue(eQueryStages.ALIGNMENT_MANUAL_ANGLE, SessionId, eBusinessLogicTypes.MIB);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.GET_ANTENNA_ALIGNMENT_INIT_DATA:
                    InsertQueryToQueue(eQueryStages.ALIGNMENT_INIT, SessionId, eBusinessLogicTypes.MIB);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.GET_ANTENNA_ALIGNMENT_ELECTRICAL_ANGLE:
                // The align antenna beams dialog's (016) poll and final report.
                case BLConsts.eMPBLInterrupts.iAlignmentMeasuringStatus:
                    InsertQueryToQueue(eQueryStages.ALIGNMENT_LAST_REPORT, SessionId, eBusinessLogicTypes.MIB);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.GET_ANTENNA_ALIGNMENT_FINAL_REPORT:
                case BLConsts.eMPBLInterrupts.iAlignmentFinalData:
                    InsertQueryToQueue(eQueryStages.ALIGNMENT_FINAL, SessionId, eBusinessLogicTypes.MIB);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR:
                    // The configuration dialog's load: the pre-site stage, then the site configuration
                    // it queues; answered with the device data's pages.
                    InsertQueryToQueue(eQueryStages.CommonConfig, SessionId, eBusinessLogicTypes.MIB);
                    queriesCounter = 2;
                    break;
                // The coordinates dialog (the point-to-point HSU's names it LOCATION_CHANGE_REQUEST): the unit's location.
                case BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage:
                case BLConsts.eMPBLInterrupts.LOCATION_CHANGE_REQUEST:
                    InsertQueryToQueue(eQueryStages.GeoInformation, SessionId, eBusinessLogicTypes.MIB);
                    queriesCounter = 1;
                    break;
                default:
                    base.GetDataRequestSwitch(type, out queriesCounter);
                    break;
            }
        }

        /// <summary>
        /// For device data and configuration monitoring the result is a dictionary from config page
        /// to each model's Clone() result; optional pages are added only when their support flag is
        /// set, and Wi-Fi also needs a power mode other than Off.
        /// </summary>
        protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType)
        {
            object result = null;
            switch (dataType)
            {
                case BLConsts.eMPBLInterrupts.GET_DEVICE_DATA:
                case BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR:
                    Dictionary<BLConsts.eConfigPages, IModel> modelsCol = new Dictionary<BLConsts.eConfigPages, IModel>();
                    modelsCol.Add(BLConsts.eConfigPages.SYSTEM, (IModel)this.m_system.Clone());
                    // The channel manager is cast to the HR or common type according to
                    // IsHighResolution before Clone is called.
                    if (m_productObj.IsHighResolution)
                        modelsCol.Add(BLConsts.eConfigPages.CHANNEL_MNGR, (IModel)(m_channelMngr as ChannelManagerHR).Clone());
                    else
                        modelsCol.Add(BLConsts.eConfigPages.CHANNEL_MNGR, (IModel)(m_channelMngr as ChannelManagerCommon).Clone());
                    modelsCol.Add(BLConsts.eConfigPages.ANTENNA, (IModel)this.m_antenna.Clone());
                    modelsCol.Add(BLConsts.eConfigPages.IP_PARAMS, (IModel)this.m_ipParams.Clone());
                    modelsCol.Add(BLConsts.eConfigPages.PRODUCT, (IModel)((ProductDataCpe)m_productObj).Clone());
                    modelsCol.Add(BLConsts.eConfigPages.DATE_TIME, (IModel)this.m_dateTime.Clone());
                    modelsCol.Add(BLConsts.eConfigPages.FALSE_RADAR, (IModel)this._falseRadarData.Clone());
                    if (Support.VlanSuppoted)
                    {
                        modelsCol.Add(BLConsts.eConfigPages.VLAN, (IModel)this.m_vlanManagement.Clone());
                        modelsCol.Add(BLConsts.eConfigPages.GLOBAL, (IModel)this.m_globalData.Clone());
                    }
                    if (Support.AsymmetricSupported)
                        modelsCol.Add(BLConsts.eConfigPages.DATA_RATE, (IModel)this.m_ethernet.Clone());
                    if (Support.Link32Supported)
                        modelsCol.Add(BLConsts.eConfigPages.RSS, (IModel)this.m_rss.Clone());
                    if (Support.MultiUserSnmpSupported)
                    {
                        modelsCol.Add(BLConsts.eConfigPages.MANAGEMENT, (IModel)this._managementData.Clone());
                    }
                    if (Support.WifiSupported && Ethernet.WiFiPowerMode != WiFiPowerModes.Off)
                    {
                        modelsCol.Add(BLConsts.eConfigPages.WIFI_CONFIGURATION, (IModel)this._wiFiConfig.Clone());
                    }
                    if (Support.SecurityModeSupported)
                    {
                        modelsCol.Add(BLConsts.eConfigPages.SECURITY, (IModel)_security.Clone());
                    }
                    result = modelsCol;
                    break;
                case BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage:
                case BLConsts.eMPBLInterrupts.LOCATION_CHANGE_REQUEST:
                    result = GeoInformation;
                    break;
                // The init data request answers just true; the alignment requests return the last
                // decoded values, which are null before the first report.
                case BLConsts.eMPBLInterrupts.GET_ANTENNA_ALIGNMENT_INIT_DATA:
                    result = true;
                    break;
                case BLConsts.eMPBLInterrupts.GET_ANTENNA_ALIGNMENT_POLLING_DATA:
                    result = _currentManualAngle;
                    break;
                case BLConsts.eMPBLInterrupts.GET_ANTENNA_ALIGNMENT_ELECTRICAL_ANGLE:
                case BLConsts.eMPBLInterrupts.iAlignmentMeasuringStatus:
                    result = _alignmentLastReportData;
                    break;
                case BLConsts.eMPBLInterrupts.GET_ANTENNA_ALIGNMENT_FINAL_REPORT:
                case BLConsts.eMPBLInterrupts.iAlignmentFinalData:
                    result = _alignmentFinalData;
                    break;
                case BLConsts.eMPBLInterrupts.GET_BAND_MISSMATCH:
                    result = _bandMismatchData;
                    break;
                default:
                    result = base.GetResponseDataObject(dataType);
                    break;
            }
            return result;
        }
        /// <summary>
        /// A timed-out or invalid answer sends CHANGE_APPLICATION instead of being decoded; all
        /// other answers go to the base handler.
        /// </summary>
        protected override void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
            if (e.ErrorStatus == ErrorStatusSNMP.Timeout || e.ErrorStatus == ErrorStatusSNMP.InvalidResponse)
            {
                this.SendEvent(CpeDirectEventID.CHANGE_APPLICATION);
                return;
            }
            base.DeviceDataUpdated(sender, e);
        }
        #endregion job handling
        # region activate attributes
        /// <summary>
        /// Turns the link-dependent attributes of the stats query on or off together: LinkOn
        /// enables them, LinkOff and Spectrum disable them. Nothing happens when the stats stage
        /// does not exist.
        /// </summary>
        private void ActivateLinkMonitor(bool activate)
        {
            if (_queries.ContainsKey(eQueryStages.CPE_STATS_UPDATE))
            {
                List<string> attrNames = new List<string>()
                {
                    MibAttributes.RssLocal, MibAttributes.RssBalanceLocal, MibAttributes.Throughput,  MibAttributes.TxOperationMode, MibAttributes.TotalFrames, MibAttributes.PortInBytes,
                    MibAttributes.PortOutBytes, MibAttributes.PortInFrames, MibAttributes.PortOutFrames, MibAttributes.CpeRemoteMonitorComp, MibAttributes.CpeRemoteStaticComp,
                    MibAttributes.AlignmentStatus
                };
                _queriesHelper.UpdateActivation(eQueryStages.CPE_STATS_UPDATE, attrNames, activate);
            }
        }

        /// <summary>
        /// Besides the base attributes, DFS state is activated in the device init stage and the
        /// channel admin state in its own stage.
        /// </summary>
        protected override void ActivateCommonChannelsAttributes()
        {
            base.ActivateCommonChannelsAttributes();

            var attrNames = new List<string>()
            {
                MibAttributes.DFSState
            };
            _queriesHelper.UpdateActivation(eQueryStages.CPE_DEVICE_DATA_INIT, attrNames, true);

            attrNames = new List<string>()
            {
                MibAttributes.ChannelAdminState
            };
            _queriesHelper.UpdateActivation(eQueryStages.CHANNEL_ADMIN_STATE, attrNames, true);
        }

        /// <summary>
        /// Toggles the six GPS attributes of the stats query together and logs the new state.
        /// </summary>
        private void ActivateGpsDataMonitoring(bool isActive)
        {
            if (!_queries.ContainsKey(eQueryStages.CPE_STATS_UPDATE))
                return;

            List<string> attrNames = new List<string>()
            {
                MibAttributes.GpsState, MibAttributes.GpsLatitude, MibAttributes.GpsLongitude,
                MibAttributes.GpsAltitude, MibAttributes.GpsTime, MibAttributes.GpsNumSatellites
            };
            _queriesHelper.UpdateActivation(eQueryStages.CPE_STATS_UPDATE, attrNames, isActive);
            GlobalMethods.Log(string.Concat("GPS data monitoring is ", (isActive) ? "Enabled" : "Disabled"));
        }


        /// <summary>
        /// Wi-Fi power mode polling lives in the counters stage; the base class then handles its
        /// own attributes.
        /// </summary>
        protected override void ActivateWiFiAttributes(bool isActive)
        {
            if (_queries.ContainsKey(eQueryStages.COUNTERS_UPDATE))
            {
                List<string> attrNames = new List<string>()
                { MibAttributes.WiFiPowerMode };
                _queriesHelper.UpdateActivation(eQueryStages.COUNTERS_UPDATE, attrNames, isActive);
                GlobalMethods.Log(string.Concat("WiFi power mode is ", (isActive) ? "Enabled" : "Disabled"));
            }
            
            base.ActivateWiFiAttributes(isActive);
        }


        /// <summary>
        /// Only the battery time-left attribute of the stats query is switched; a missing stats
        /// stage leaves everything as is.
        /// </summary>
        private void ActivateBatteryShutdownTimeMonitoring(bool isActive)
        {
            if (!_queries.ContainsKey(eQueryStages.CPE_STATS_UPDATE))
                return;

            _queries[eQueryStages.CPE_STATS_UPDATE][MibAttributes.BatteryShutdownTimeLeft].Activated = isActive;
            GlobalMethods.Log("Battery shutdown time monitoring is " + (isActive ? "Enabled" : "Disabled"));
        }

        /// <summary>
        /// Only the alignment status attribute of the stats query is switched; a missing stats
        /// stage leaves everything as is.
        /// </summary>
        private void ActivateAlignmentStatusMonitoring(bool isActive)
        {
            if (!_queries.ContainsKey(eQueryStages.CPE_STATS_UPDATE))
                return;

            _queries[eQueryStages.CPE_STATS_UPDATE][MibAttributes.AlignmentStatus].Activated = isActive;
            GlobalMethods.Log("Antenna alignment status polling " + (isActive ? "Enabled" : "Disabled"));
        }

        #endregion activate attributes

        #region Spectrum

        /// <summary>
        /// After the base update, both antennas of the spectrum element get the same bandwidth,
        /// local RSS height and working frequency; a failure is logged.
        /// </summary>
        protected override void UpdatePreSpectrumViewData()
        {
            base.UpdatePreSpectrumViewData();

            try
            {
                this._spectrumElement.AntenaA.CBW = ((ILocalDevice)this).ChannelManager.ChannelBW;
                this._spectrumElement.AntenaB.CBW = ((ILocalDevice)this).ChannelManager.ChannelBW;
                this._spectrumElement.AntenaA.CBWHeight = ((ICpe)this).RssData.RssCpe;
                this._spectrumElement.AntenaB.CBWHeight = ((ICpe)this).RssData.RssCpe;
                this._spectrumElement.AntenaA.WorkingFrequency = ((ILocalDevice)this).ChannelManager.Frequency;
                this._spectrumElement.AntenaB.WorkingFrequency = ((ILocalDevice)this).ChannelManager.Frequency;
                this._spectrumElement.AntenaA.Title = GlobalResource.frmSpectrumViewTxt_mnuAntennaA;
                this._spectrumElement.AntenaB.Title = GlobalResource.frmSpectrumViewTxt_mnuAntennaB;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// The product serial number is used as the unique name, or "0" when it is null.
        /// </summary>
        protected override void InitSpectrumElement()
        {
            this._spectrumElement = new SpectrumElement
            {
                Title = ((IDeviceBase)this).Name,
                UniqueName = (((IProduct)this.Product).SerialNumber == null) ? "0" : ((IProduct)this.Product).SerialNumber,
                DualMode = (this.Antenna.AntennaType != eAntennaType.Single)
            };
        }
        #endregion Spectrum

        #region BitFailed

        /// <summary>
        /// Sets the link to IDLE, refreshes supported features, fills the bit-failed queries, then
        /// schedules and runs monitoring so UpdateBitFailedMonitorValues keeps reading the unit
        /// state.
        /// </summary>
        private void InitiateBitFailed()
        {
            LinkState = BLConsts.eCpeStates.IDLE;
            UpdateSupportedFeaturesObj();
            FillBitFailedQueriesWithAttributes();
            m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.MONITORING), m_settings.MonitorInterval, ServiceScheduleTimerFired);
            RunMonitor();
        }


        #endregion BitFailed

        #region statemachine methods
        /// <summary>
        /// Activates the link attributes, re-announces accessibility and reads the counters once.
        /// </summary>
        public void LinkOn(object[] args)
        {
            ActivateLinkMonitor(true);
            IsAccessible = true;
            InsertQueryToQueue(eQueryStages.COUNTERS_UPDATE, SessionId, eBusinessLogicTypes.UI);
        }

        /// <summary>
        /// Disables link monitoring, clears monitor data, re-announces accessibility and invokes
        /// the sync-lost handler.
        /// </summary>
        public void LinkOff(object[] args)
        {
            ActivateLinkMonitor(false);
            ClearMonitorData();
            IsAccessible = true;
            SynchlostOccuredInvocator();
        }

        /// <summary>
        /// Only re-announces accessibility; attribute activation is left as is.
        /// </summary>
        public void TransceivingOn(object[] args)
        {
            IsAccessible = true;
        }

        /// <summary>
        /// Re-announces accessibility, which follows Status, and starts bit-failed monitoring.
        /// </summary>
        public void BitFailed(object[] args)
        {
            IsAccessible = true;
            InitiateBitFailed();
        }

        /// <summary>
        /// Same as LinkOff except that the sync-lost handler is not invoked.
        /// </summary>
        public void Spectrum(object[] args)
        {
            ActivateLinkMonitor(false);
            ClearMonitorData();
            IsAccessible = true;
        }

        /// <summary>
        /// Tears the session down in order: unsubscribes settings, stops the service, clears
        /// monitor data and queries, and sets DISCONNECTED and IDLE before IsAccessible so the
        /// notification reports false; then clears security, request queue and global data and
        /// reports the disconnection.
        /// </summary>
        public void ConnectionOff(object[] args)
        {
            this.RemoveEvents();
            m_service.StopWork();
            this.ClearMonitorData();
            _queries.Clear();
            Status = BLConsts.eBtsStates.DISCONNECTED; LinkState = BLConsts.eCpeStates.IDLE;
            (_security as SecurityBts).Clear();
            _isSnmpBusy = false;
            m_requestQueue.Clear();
            IsAccessible = false;
            GlobalData.ClearGlobalData();

            m_appAdminService.DisconnectionDetected();
        }
        #endregion statemachine methods

        #region remote methods

        /// <summary>
        /// Lighter than ConnectionOff: unsubscribes, stops the service and clears the queries,
        /// skipping null ones; states and monitor data are left as they are.
        /// </summary>
        internal void LogOff()
        {
            this.RemoveEvents();
            if (m_service != null)
                m_service.StopWork();
            if (_queries != null)
                _queries.Clear();
        }
        /// <summary>
        /// Resets throughput, RSS, rates, ATPC (also marked unsupported), remote location, name and
        /// IP address and the installation confirmation; an exception is logged and stops the
        /// remaining resets.
        /// </summary>
        protected virtual void ClearMonitorData()
        {
            try
            {
                m_tput.Clear();
                m_rss.Clear();
                m_txRxRate.Clear();
                this._atpc.ClearAtpcData();
                this._atpc.Supported = false;
                LocationRemote = string.Empty;
                NameRemote = string.Empty;
                m_IpParamsRemote.IPAddress = string.Empty;
                this.InstallationConfirmRequired = false;
            }
            catch (Exception ex)
            {

                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion remote methods

        #region state machine event

        /// <summary>
        /// Send event to state machine without extra data
        /// </summary>
        /// <param name="e">Event</param>
        protected void SendEvent(CpeDirectEventID e)
        {
            // Passing null for the params array leaves args null rather than an empty array.
            SendEvent(e, null);
        }

        /// <summary>
        /// Send an event to the related state machine
        /// </summary>
        /// <param name="e">Event</param>
        /// <param name="args">Event extra data</param>
        protected void SendEvent(CpeDirectEventID e, params object[] args)
        {
            // Every event is sent and then executed at once; a null state machine drops the event,
            // and exceptions are logged rather than rethrown.
            try
            {
                if (m_stateMachine != null)
                {
                    GlobalMethods.Log(string.Format("Event - {0}  Sent to state machine", e), false);
                    m_stateMachine.Send((int)e, args);
                    m_stateMachine.Execute();
                }
            }
            catch (Exception ex)
            {

                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion state machine event

        #region ICpeDirect interface

        #region ILocalDevice
        /// <summary>
        /// Description of the band and frequency that are in use
        /// </summary>
        public string BandDescription
        {
            // Changed only through the private setter, which raises the notification on every
            // assignment.
            get { return m_bandDescription; }
            private set
            {
                m_bandDescription = value;
                OnPropertyChanged(() => BandDescription);
            }
        }

        /// <summary>
        /// Gets the Channel Manager object
        /// </summary>
        public IChannelManager ChannelManager
        {
            get { return m_channelMngr; }
        }


        /// <summary>
        /// Gets the current device state
        /// </summary>
        public BLConsts.eBtsStates Status
        {
            get { return _state; }
            // Raises the change notification on every assignment, even with an unchanged value;
            // IsAccessible and ChangeState both read this state.
            protected set
            {
                _state = value;
                OnPropertyChanged(() => Status);
            }
        }
        #endregion ILocalDevice

        /// <summary>
        /// Gets the remote devices IP structure object
        /// </summary>
        public IIpParams IpParamsRemote
        {
            // Filled from the static remote data; ClearMonitorData empties only its IP address.
            get { return m_IpParamsRemote; }
        }

        /// <summary>
        /// Gets the remote device location data
        /// </summary>
        public string LocationRemote
        {
            get { return m_locationRemote; }
            private set
            {
                m_locationRemote = value;
                OnPropertyChanged(() => LocationRemote);
            }
        }

        /// <summary>
        /// Gets the remote device name
        /// </summary>
        public string NameRemote
        {
            // Set from the sixth column of the static remote data and emptied on link loss; no
            // change notification is raised.
            get;
            private set;
        }

        /// <summary>
        /// CpeDirect only - link name
        /// </summary>
        public string LinkName
        {
            // Set from the counters answer, with the default link name when the unit returns an
            // empty value.
            get;
            private set;
        }

        /// <summary>
        /// Gets the remote device Asymmetric object
        /// </summary>
        public IAsymmetric AsymmetricConfig
        {
            get { return _asymmetricConfig; }
        }

        public bool InstallationConfirmRequired
        {
            get
            {
                return _installationConfirmRequired;
            }
            set
            {
                // The equality check keeps repeated monitor reads of the same flag from raising a
                // notification.
                if (this._installationConfirmRequired == value) return;
                _installationConfirmRequired = value;
                NotifyOfPropertyChange(() => InstallationConfirmRequired);
            }
        }
        #endregion ICpeDirect interface
    }
}
