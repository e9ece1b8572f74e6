/*
 * Models a synchronisation-capable radio unit over SNMP. It queues named query stages through an
 * IBLService, lets the service fill the shared Results dictionary (keyed by MIB attribute name
 * plus row index), and copies those values into model objects such as IP parameters, HSS data,
 * Ethernet ports and alarm lists. Start-up runs Init, then the agent-version response, an optional
 * capabilities stage and ContinueInitDevice, which schedules the recurring monitor query. Each
 * response enters through DeviceDataUpdated and is dispatched by UpdateInternalData on its query
 * stage; some stages queue a follow-up stage, so a UI request started in GetDataRequestSwitch can
 * span several responses before GetResponseDataObject hands back the models. Error and timeout
 * responses go to the state machine as an event instead, and ConnectionOff and LogOff tear the
 * session down.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Converters;
using WmuxDALImpl.Classes.Holders;
using WmuxDALImpl.Helpers;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using ISnmpUser = WmuxDALIntefaces.ISnmpUser2;

namespace WmuxDALImpl
{
    /// <summary>
    /// Abstract base for device models. The virtual Update... methods and UpdateIndexesLists can be
    /// overridden by subclasses. The model objects behind most interface properties are created in
    /// the constructor, so those properties return live objects from the start.
    /// </summary>
    public abstract class SyncDevice : DeviceBase, ISyncDevice
    {
        #region Constants

        /// <summary>
        /// Fallback written to Name in UpdateCounterValues when the unit reports an empty system
        /// name. AddDiscoveryTableToString also uses it as the first column heading.
        /// </summary>
        private const string DEFAULT_NAME = "Name";
        /// <summary>
        /// Fallback for Location when the reported system location is empty. It is also reused as a
        /// column heading of the discovery table.
        /// </summary>
        private const string DEFAULT_LOCATION = "Location";
        private const bool NOTIFY = true;
        public const int BTS_DEFAULT_CENTERAL_ANGLE = 900;
        /// <summary>
        /// Ten placeholders: {0} follows a tab, and the other nine are left-aligned in 20-character
        /// columns separated by tabs. The header row and every item row in
        /// AddDiscoveryTableToString use this same format, so adding a column means adding an
        /// argument to both calls.
        /// </summary>
        private const string DISCOVERY_DATA_FORMAT = "\t{0}\t{1,-20}\t{2, -20}\t{3, -20}\t{4, -20}\t{5, -20}\t{6, -20}\t{7, -20}\t{8, -20}\t{9, -20}";

        /// <summary>
        /// AgentVersion packs major and minor as major * 100 + minor; for example, 3 and 15 give
        /// 315. The packed numbers keep version order only while minor versions stay below 100.
        /// </summary>
        private const int MAJOR_AGENT_VERSION_MULT = 100;

        #endregion

        #region Constructor

        /// <summary>
        /// Needs an IRuntimeSettings registered in the IoC container, because it is resolved here
        /// once and kept for the device's life. The state machine and the restore-data object both
        /// receive this device, so they see the same live models.
        /// </summary>
        protected SyncDevice(IBLService snmpService)
            : base(snmpService)
        {
            // Init registers and queues with this session id, and ChangeTarget deregisters and
            // re-registers with the literal "0", so the two must stay equal.
            SessionId = "0";
            // Nothing in this class changes the community type afterwards, so Community always
            // reports read_write.
            this.m_communityType = GlobalConsts.eCommunityType.read_write;
            this.IsLocal = true;

            m_productObj = new ProductDataMp();
            m_vlanManagement = new VlanManagment();
            m_dateTime = new CDateTime();
            m_ipParams = new CIPParams();
            m_txRxRate = new CTxRxRate();
            m_ethernet = new EthernetBts();
            m_support = new SupportSync();
            _geoInformation = new GeoInformation();

            m_system = new CSystem();
            m_globalData = new CGlobalData();
            m_requestQueue = new Queue<RequestItem>();
            m_hssData = new HssData();
            m_asymmetricConfig = new CAsymmetric();
            m_activeAlarms = new CActiveAlarmList();
            m_recentEvents = new CRecentEventList();
            m_interfaces = new Dictionary<int, string>();
            m_stateMachine = new SyncStateMachine(this);
            _managementData = new ManagementData();
            m_generalCookie = new GeneralCookie5K();
			_wiFiConfig = new WiFiConfig();
            // AES-256 starts as unsupported and disabled; nothing in this class updates these
            // three values later.
            _security = new SecurityBts {
				Aes256Enabled = false,
				Aes256Status = BLConsts.Aes256Statuses.Disable,
				Aes256Supported = false
			};

            m_settings = IoC.Get<IRuntimeSettings>();
            _queriesHelper = new SyncQueriesHelper();
			_deviceDataForRestore = new VxWorksRestoreData(this);
            // Starts as an empty string, not null.
            BootRevision = string.Empty;
        }
        #endregion

        #region Data Members
        protected EthernetBts m_ethernet;

        protected CGlobalData m_globalData;
        protected GeoInformation _geoInformation;
        protected SecurityBts _security;

        /// <summary>
        /// Created lazily by UpdateCheckUpdatesData. Until the first CheckUpdatesQuery response it
        /// stays null, and that null is what GetResponseDataObject returns for an UpdatesTable
        /// request.
        /// </summary>
        protected IList<IModel> m_updatesModels;
        protected CSystem m_system;
        protected CIPParams m_ipParams;
        protected CTxRxRate m_txRxRate;
        protected VlanManagment m_vlanManagement;
        protected ManagementData _managementData;
        protected CDateTime m_dateTime;
        protected HssData m_hssData;
        /// <summary>
        /// Backing field of Status. Write through the property so the change notification is
        /// raised.
        /// </summary>
        private BLConsts.eBtsStates _state;
        protected CAsymmetric m_asymmetricConfig;
        /// <summary>
        /// Readonly and only cleared and refilled, so the list instance handed out by
        /// GetResponseDataObject keeps seeing each refresh.
        /// </summary>
        private readonly ITableDataList<IActiveAlarmItem> m_activeAlarms;
        /// <summary>
        /// Same pattern as the alarm list: UpdateHistoryEvents clears and refills this instance in
        /// place.
        /// </summary>
        private readonly ITableDataList<IRecentEventItem> m_recentEvents;
        /// <summary>
        /// Last row count read from the unit. UpdateRecentEventIndicies and UpdateHistoryEvents
        /// both cap it at 256 when they use it.
        /// </summary>
        private int m_recentEventsCounter;
        /// <summary>
        /// Maps interface index to interface name and is rebuilt from each InterfacesTableQuery
        /// response. Alarm and event rows resolve their interface names through it, which is why
        /// the alarm and event requests fetch this table before their rows.
        /// </summary>
        protected Dictionary<int, string> m_interfaces;
        private readonly IRuntimeSettings m_settings;
        protected QueriesHelper _queriesHelper;
        protected GeneralCookie5K m_generalCookie;
	    protected WiFiConfig _wiFiConfig;
        protected IVxWorksRestorable _deviceDataForRestore;
        #endregion

        #region Properties

        #region Interface IDevice

        /// <summary>
        /// Set from the monitor blob and from the agent-version response, and reset to Unknown by
        /// ConnectionOff. Each set raises a change notification, even when the value is unchanged.
        /// </summary>
        public BLConsts.eBtsStates Status
        {
            get { return _state; }
            protected set
            {
                _state = value;
                OnPropertyChanged(() => Status);
            }
        }
        public IIpParams IpParams { get { return m_ipParams; } }
        public IHssData HssData
        {
            get { return m_hssData; }
        }
        public IDateTime DateTimeParams
        {
            get
            {
                return m_dateTime;
            }
        }
        public ISystem SystemParams
        {
            get
            {
                return m_system;
            }
        }
        public ISupportMp Support
        {
            get { return (ISupportMp)m_support; }
        }
        public ITxRxRate TxRxRate
        {
            get
            {
                return this.m_txRxRate;
            }
        }
        public IGeoInformation GeoInformation
        {
            get
            {
                return _geoInformation;
            }
        }
        public IGlobalData GlobalData
        {
            get
            {
                return m_globalData;
            }
        }
        public IEthernet Ethernet
        {
            get { return m_ethernet; }
        }
        public IVlanManagement VlanManagement
        {
            get { return m_vlanManagement; }
        }
        public GlobalConsts.eCommunityType Community
        {
            get { return m_communityType; }
        }
        /// <summary>
        /// Set to true in the constructor; the setter is private and nothing else here changes it.
        /// </summary>
        public bool IsLocal { get; private set; }
        
        public IAsymmetric AsymmetricConfig
        {
            get { return m_asymmetricConfig; }
        }

        public string SectorId { get; private set; }
        public ISecurity Security
        {
            get
            {
                return _security;
            }
        }

        public bool SecurityModeEnabled { get; private set; }

        public bool IsUlcProduct { get { return false; } }

        public IProductDataMp Product
        {
            get
            {
                return (IProductDataMp)m_productObj;
            }
        }

        public ISpectrumElement SpectrumData { get; private set; }
        public IWiFiConfig WiFiConfig
        {
            get
            {
                return _wiFiConfig;
            }
        }

        /// <summary>
        /// Combines flags with |=, so several causes can be reported at once. For example, operator
        /// read-only mode plus an ODU set mode of InputErrorPower yields Operator | SetModePower.
        /// An inaccessible device always reports Default without checking anything else.
        /// </summary>
        public override eReadOnlyStates ReadOnlyModeState
        {
            get
            {
                var result = eReadOnlyStates.Default;
                if (!IsAccessible)
                {
                    return result;
                }
                if (m_settings.IsReadOnlyMode)
                {
                    result |= eReadOnlyStates.Operator;
                }
               
                if ((m_support != null) && m_support.FutureAgentVersion)
                {
                    result |= eReadOnlyStates.AgentVersion;
                }

                if (m_globalData != null)
                {
                    // OduSetMode values without a case add no flag. UpdateMonitorValues raises a
                    // ReadOnlyModeState notification whenever OduSetMode changes, so listeners
                    // re-read this getter.
                    switch (m_globalData.OduSetMode)
                    {
                        case GlobalConsts.eOduSetModes.InputErrorSerial:
                            result |= eReadOnlyStates.SetModeSerial;
                            break;
                        case GlobalConsts.eOduSetModes.InputErrorAntenna:
                            result |= eReadOnlyStates.SetModeAntenna;
                            break;
                        case GlobalConsts.eOduSetModes.InputErrorPower:
                            result |= eReadOnlyStates.SetModePower;
                            break;
                        case GlobalConsts.eOduSetModes.InputErrorDualPort:
                            result |= eReadOnlyStates.SetModeDualPort;
                            break;
                        case GlobalConsts.eOduSetModes.InputErrorUnknown:
                            result |= eReadOnlyStates.SetModeUnknown;
                            break;
                    }
                }
                return result;
            }
        }

        public IPassiveStateMachine StateMachine
        {
            get { return (m_stateMachine); }
        }

        #endregion
        /// <summary>
        /// Number of channel-bandwidth entries: CBW.MaxCbwIndex when 7 and 14 are supported,
        /// otherwise 5 with AC support or 4 without. UpdateIndexesLists sizes the per-CBW index
        /// list from it. UpdateTxRatioValues loops over it into a seven-entry width list, so the
        /// value must not exceed 7.
        /// </summary>
        protected int NumberOfSupportedCbw
        {
            get { return Support.CBw7and14Supported ? CBW.MaxCbwIndex : (Support.AcSupported ? 5 : 4); }
        }

        #endregion
        
        #region Device Version
        /// <summary>
        /// Computed on every read from the product object's current major and minor numbers.
        /// </summary>
        public int AgentVersion
        {
            get
            {
                return m_productObj.MajorVersion * MAJOR_AGENT_VERSION_MULT + m_productObj.MinorVersion;
            }
        }

        public string BootRevision { get; protected set; }

	    public IRestorable DeviceDataForRestore { get { return _deviceDataForRestore; } }

        /// <summary>
        /// Index 0 is an empty string; the next three entries are a localized label and two fixed
        /// names.
        /// </summary>
        protected readonly string[] _hsuEthPortsNames = new[] { "", GlobalResource.frmCnfgMilRTTxt_lblPort3, "LAN", "POE" };
        #endregion
        #region Public Methodes

        /// <summary>
        /// Order matters here. The agent-version query must be filled before it is queued, and
        /// Results must be registered with the service before the first query goes out, so the
        /// response lands in this device's dictionary. Later stages are filled only after the
        /// agent-version response, in RunNextQueryAfterAgent. Each call also adds another settings
        /// subscription through AddEvents, and RemoveEvents removes one.
        /// </summary>
        public void Init()
        {
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.AgentVersionCheckQuery, this._mibDeviceType, 0);
            // With a proxy configured, results are registered under the proxy's address rather
            // than the unit's.
            var ipAddress = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;
            m_service.ResultsRegistration(Results, ipAddress, SessionId, DeviceDataUpdated);
            InsertQueryToQueue(GlobalConsts.eQueryStages.AgentVersionCheckQuery, SessionId);
            if (m_settings.ConnectionType == GlobalConsts.eConnectionTypes.Hyper)
            {
                // Only Hyper connections get the TransRecMode action. The delay 35 * 1000 = 35000
                // is passed in the same unit as MonitorInterval. When it fires,
                // ServiceScheduleTimerFired calls SetBroadCast.
                m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.TransRecMode), 35 * 1000, ServiceScheduleTimerFired);
            }
            AddEvents();
        }

        /// <summary>
        /// Both config-monitor methods are empty for this device; configuration data is fetched per
        /// request through GetDataRequestSwitch.
        /// </summary>
        public void StartConfigMonitor(BLConsts.eConfigPages page)
        {
        }

        public void StopConfigMonitor(BLConsts.eConfigPages page)
        {
        }

        /// <summary>
        /// Read-modify-write of one cookie key. It first fetches the current cookie with a
        /// CookieRequest get; GetDataRequestSwitch has no case for it, so the base class runs that
        /// query. It then changes the one key in m_generalCookie, stages the whole serialized
        /// cookie as the GeneralCookie attribute and sends it with a set request. Because the full
        /// string is sent, the fresh read comes first, so other keys are written back with the
        /// values just read.
        /// </summary>
        public void UpdateCookieValue(GlobalConsts.eGeneralCookie5K key, object value)
        {
            GetDataRequest(BLConsts.eMPBLInterrupts.CookieRequest,
                resp =>
                {
                    // A failed or null read is only logged, to three places. The method still goes
                    // on to change the key and send the cached cookie.
                    if (resp == null || resp.Error != null)
                    {
                        var err = "ERROR: Cookie request callback received with an Error.";
                        Trace.WriteLine(err);
                        ErrorLogger.addToLog(err, "");
                        GlobalMethods.Log(err);
                    }
                    m_generalCookie.ChangeValue(key, value);
                    SetAttributeData(MibAttributes.GeneralCookie, m_generalCookie.ToString());
                    SetDataRequest(BLConsts.eMPBLInterrupts.CookieRequest, e =>
                    {
                        // Only a null response or a GeneralError status is logged; other error
                        // statuses pass silently.
                        if (e == null || (e.Responce != null && e.Responce.ErrorStatus == GlobalConsts.ErrorStatusSNMP.GeneralError))
                        {
                            var err = "ERROR: Cookie set data request callback returned an Error.";
                            Trace.WriteLine(err);
                            ErrorLogger.addToLog(err, "");
                            GlobalMethods.Log(err);
                        }
                    });
                });
        }

        #endregion

        /// <summary>
        /// Called for a GeneralCookieQuery response. A missing or unreadable attribute leaves the
        /// cookie as it was. Only a string that m_generalCookie.Update rejects is logged.
        /// </summary>
        protected void UpdateCookie()
        {
            String cookieStr;
            if (TryExtractStringVal(Results, MibAttributes.GeneralCookie + 0, out cookieStr) && !m_generalCookie.Update(cookieStr))
            {
                ErrorLogger.addToLog("UpdateCookie error - cookie string syntax not valid.", "");
                GlobalMethods.Log("UpdateCookie error - cookie string syntax not valid.");
            }

        }

        #region Private Methods

        /// <summary>
        /// The base handler runs first, and then a disposed device ignores the tick. Data that is
        /// not SchedulerData is ignored as well.
        /// </summary>
        protected override void ServiceScheduleTimerFired(object data)
        {
            base.ServiceScheduleTimerFired(data);
            if (IsDisposed)
            {
                return;
            }
            var scheduled = data as SchedulerData;
            if (scheduled != null)
            {
                switch (scheduled.ActionName)
                {
                    case BLConsts.eMpScheduleActions.Monitor:
                        RunMonitor();
                        break;
                    case BLConsts.eMpScheduleActions.HistEventCount:
                        // One-shot refresh of the counters after the changes counter moved.
                        // UpdateMonitorValues schedules it with a unique Id, so removing by that
                        // Id stops only this instance; an action scheduled without an Id is
                        // removed by its action name instead.
                        InsertQueryToQueue(GlobalConsts.eQueryStages.MonitorCountersQuery, SessionId);
                        if (scheduled.Id == null)
                        {
                            m_service.RemoveActionFromScheduler(scheduled.ActionName);
                        }
                        else
                        {
                            m_service.RemoveActionFromScheduler(scheduled.Id);
                        }
                        break;
                    case BLConsts.eMpScheduleActions.TransRecMode:
                        // Sets the broadcast attribute. This action is not removed from the
                        // scheduler here.
                        SetBroadCast();
                        break;
                }
            }
        }

        /// <summary>
        /// Only MonitorInterval matters. The monitor action is removed and added again, so the new
        /// interval takes effect at once. Other setting changes are ignored.
        /// </summary>
        void m_settings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("MonitorInterval"))
            {
                m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.Monitor);
                m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.Monitor), m_settings.MonitorInterval, ServiceScheduleTimerFired);
            }
        }

        /// <summary>
        /// Rebuilds every query for the current device type and supported-feature mask, then
        /// adjusts row indices. UpdateIndexesLists must follow the fill, because it edits the
        /// attributes that the fill has just created.
        /// </summary>
        protected override void FillQueriesWithAttributes()
        {
            _queriesHelper.FillQueries(_queries, this._mibDeviceType, this.m_support.SupportedMask);
            UpdateIndexesLists();

        }
        /// <summary>
        /// update the internal indexes of some attributes (like NumCFG attributes) according to specific Supported Attributes data.
        /// </summary>
        protected virtual void UpdateIndexesLists()
        {
            // Ten trap slots: CreateIndexesList(10) gives "1" to "10", the same range
            // UpdateSiteConfigValues walks when it builds TrapHosts.
            var TrapUserListOfAtt = new List<string>()
				{
					MibAttributes.TrapDestination,
					MibAttributes.TrapPort,
					MibAttributes.TrapSecurityModel,
					MibAttributes.TrapUserName,
					MibAttributes.TrapPassword,
                    MibAttributes.TrapDestinationIPv6
				};
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.MonitorSiteConfigQuery, TrapUserListOfAtt, CreateIndexesList(10));
            var snmpUserListOfAtt = new List<string>()
				{
					MibAttributes.SnmpUserName,
					MibAttributes.SnmpProfile,
					MibAttributes.SnmpLastAccessTime
				};
            // Units with the newer SNMP user management expose ten user rows; others expose seven.
            var snmpUserListSize = this.Support.NewSnmpUserManagementSupported
                ? 10
                : 7;
			_queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.MonitorSiteConfigQuery, snmpUserListOfAtt, CreateIndexesList(snmpUserListSize));

			// The user rows stay active in the site-config query only in SNMPv3 working mode.
			// UpdatePreSiteConfigValues repeats this activation before every site-config read, so
			// a mode change is honoured on the next request.
			bool isSnmpV3Mode = IoC.Get<IRuntimeSettings>().SnmpWorkingMode == GlobalConsts.SnmpMode.v3;
			_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.MonitorSiteConfigQuery, snmpUserListOfAtt, isSnmpV3Mode);

            // Only GSU or OSU units get per-bandwidth ratio rows, indexed 1 to
            // NumberOfSupportedCbw to match the loop in UpdateTxRatioValues.
            if (this.IsGsuOrOsu)
            {
                var AsymmetricCbwOfAtt = new List<string>()
                    {
                        MibAttributes.AsymmetricCbwMinRatio,
                        MibAttributes.AsymmetricCbwMaxRatio
                    };
                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.MonitorSiteConfigQuery, AsymmetricCbwOfAtt, CreateIndexesList(this.NumberOfSupportedCbw));
            }
        }

        /// <summary>
        /// Dispatches one response to the update method for its query stage. Nothing happens when
        /// Results is null or empty, or when the device is disposed. Any exception from an update
        /// is logged and swallowed, so a malformed response does not propagate to the caller. Some
        /// stages chain the next one: PreSiteConfig queues MonitorSiteConfig, the interfaces table
        /// queues events or alarms depending on the UI interrupt, and a non-empty alarm count
        /// queues the interfaces table.
        /// </summary>
        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.None, int index = 0)
        {
            if (Results == null || Results.Count == 0 || IsDisposed)
                return;

            try
            {
                switch (e.QueryStage)
                {
                    case GlobalConsts.eQueryStages.MonitorQuery:
                        UpdateMonitorValues();
                        UpdateHssMonitorData();
                        break;
                    case GlobalConsts.eQueryStages.InitValuesQuery:
                        UpdateInitValues();
                        try
                        {
                            // Posts a "connected" entry to the trap list, typed as a proxy trap
                            // when connected through a proxy. Its own try block keeps a failure
                            // here from being logged as a failed InitValues update.
                            IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(GlobalResource.frmMDIMsg_ConnectedTo + " " + Name + (IoC.Get<IRuntimeSettings>().WithProxy ? " " + GlobalResource.frmMainMsg_CONNECT_VIA_Proxy_INFO_single : "") + ".", IoC.Get<IRuntimeSettings>().WithProxy ? GlobalConsts.eTrapType.NormalProxyTrap : GlobalConsts.eTrapType.NormalTrap);
                        }
                        catch (Exception ex)
                        {
                            ErrorLogger.addToLog("Failed to throw connected trap", ex.Message);
                        }
                        break;
                    case GlobalConsts.eQueryStages.MonitorCountersQuery:
                        UpdateCounterValues();
                        break;
                    case GlobalConsts.eQueryStages.AgentVersionCheckQuery:
                        UpdateAgentVersionValues();
                        break;
                    case GlobalConsts.eQueryStages.CapabilitiesQuery:
                        UpdateSwCapabilitiesQuery();
                        break;
                    case GlobalConsts.eQueryStages.CheckUpdatesQuery:
                        UpdateCheckUpdatesData();
                        break;
                    case GlobalConsts.eQueryStages.MonitorSiteConfigQuery:
                        UpdateSiteConfigValues();
                        break;
                    case GlobalConsts.eQueryStages.InterfacesTableQuery:
                        // The as cast gives null for any other argument type, and the resulting
                        // exception ends in the outer catch.
                        UpdateInterfacesTable((e as ResponseTableEventArgs<Dictionary<int, SNMPVariables>>).MessageData);
                        // The interrupt tells which UI request started this chain. A recent-events
                        // request continues with the events query, and an active-alarms request
                        // continues with the alarms table; any other interrupt stops after the
                        // interfaces table.
                        if (interrupType == BLConsts.eMPBLInterrupts.RecentEventsTable || interrupType == BLConsts.eMPBLInterrupts.RECENT_EVENTS_TABLE)
                        {
                            InsertQueryToQueue(GlobalConsts.eQueryStages.HistEventsQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                        }
                        if (interrupType == BLConsts.eMPBLInterrupts.ActiveAlarmTable || interrupType == BLConsts.eMPBLInterrupts.iMPBL_GetActiveAlarms)
                        {
                            InsertQueryToQueue(GlobalConsts.eQueryStages.ActiveAlarmsTableQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                        }
                        break;
                    case GlobalConsts.eQueryStages.HistEventsQuery:
                        UpdateHistoryEvents();
                        break;
                    case GlobalConsts.eQueryStages.HistEventCountQuery:
                        UpdateHistoryEventsCounter();
                        break;
                    case GlobalConsts.eQueryStages.ActiveAlarmsTableQuery:
                        UpdateActiveAlarmsTable();
                        break;
                    case GlobalConsts.eQueryStages.ActiveAlarmCountQuery:
                        // An empty count table marks the response itself with GeneralError, which
                        // the caller sees on e after this method returns, and no further stage is
                        // queued.
                        if ((e as ResponseTableEventArgs<Dictionary<int, SNMPVariables>>).MessageData.Count > 0)
                        {
                            InsertQueryToQueue(GlobalConsts.eQueryStages.InterfacesTableQuery, SessionId,
                                GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                        }
                        else
                        {
                            e.ErrorStatus = GlobalConsts.ErrorStatusSNMP.GeneralError;
                        }
                        break;
                    case GlobalConsts.eQueryStages.PreSiteConfigQuery:
                        // UpdatePreSiteConfigValues sets the port and user row indices first, so
                        // the MonitorSiteConfig query queued next asks for the right rows.
                        UpdatePreSiteConfigValues();
                        InsertQueryToQueue(GlobalConsts.eQueryStages.MonitorSiteConfigQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                        break;
                    case GlobalConsts.eQueryStages.HssAssociatedHscQuery:
                        // Marshalled to the UI thread. The other changes to EthernetHSCes in this
                        // class, the clearing in UpdateMonitorValues and ClearMonitorData, also go
                        // through Dispatch.OnUiThread.
                        Dispatch.OnUiThread(UpdateHssAssociatedHscsData);
                        break;
                    case GlobalConsts.eQueryStages.HssDiscoveredOdusNumber:
                        UpdateHssDiscoveryIndicies();
                        break;
                    case GlobalConsts.eQueryStages.HssDiscoveryQuery:
                        UpdateHssDiscoveryData();
                        break;
                    case GlobalConsts.eQueryStages.GeoInformation:
                        UpdateGeoInformationData();
                        break;
                    case GlobalConsts.eQueryStages.GeneralCookieQuery:
                        UpdateCookie();
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads the values queried once at start-up. The uptime becomes _rebootTime, which later
        /// turns alarm and event timestamps into dates. The port count sizes the port loop and the
        /// port index list of the site-config stage, and the WiFi power mode switches the WiFi
        /// attributes on or off. Any exception is logged and skips the remaining reads.
        /// </summary>
        protected void UpdateInitValues()
        {
            try
            {

                int tempInt;
                string tempStr;

                // A present but null or empty name clears ProductName; a missing attribute leaves
                // it unchanged.
                if (Results.ContainsKey(MibAttributes.ProductName + 0))
                {
                    string value = Results[MibAttributes.ProductName + 0].Value;
                    if (!string.IsNullOrEmpty(value))
                    {
                        m_productObj.ProductName = value;
                    }
                    else
                    {
                        m_productObj.ProductName = string.Empty;
                    }
                }

                if (TryExtractIntVal(Results, MibAttributes.HssSupportedSyncProtocol + 0, out tempInt))
                {
                    m_hssData.SupportedSyncProto = (GlobalConsts.HssSyncProtocols)tempInt;
                }

                double temp;
                // Parsed with the current culture. An unparsable uptime leaves _rebootTime
                // unchanged.
                if (TryExtractStringVal(Results, MibAttributes.SysUpTime + 0, out tempStr) && double.TryParse(tempStr, out temp))
                {
                    _rebootTime = GlobalMethods.CalcSysUpTime(temp);
                }

                if (TryExtractIntVal(Results, MibAttributes.NumberOfEthernetPorts + 0, out tempInt))
                {
                    m_ethernet.NumberOfPorts = tempInt;
                }

                if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + 0, out tempInt))
                {
                    m_ethernet.WiFiPowerMode = (WiFiPowerModes) tempInt;
                    // Any mode other than Disable activates the WiFi attributes.
                    ActivateWiFiAttributes(m_ethernet.WiFiPowerMode != WiFiPowerModes.Disable);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Does nothing until _queries holds the counters stage. The power-mode attribute is
        /// toggled in the counters query, and the five WiFi configuration attributes in the
        /// site-config query, so their polling follows the radio's power mode.
        /// </summary>
        private void ActivateWiFiAttributes(bool isActive)
        {
            if (_queries.ContainsKey(GlobalConsts.eQueryStages.MonitorCountersQuery))
            {
                var listOfAtt = new List<string>() { MibAttributes.WiFiPowerMode };
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.MonitorCountersQuery, listOfAtt, isActive);


                listOfAtt = new List<string>()
                                    {
                                        MibAttributes.WifiChannel, 
                                        MibAttributes.WifiNetwork,  
                                        MibAttributes.WifiSSID, 
                                        MibAttributes.WifiSecurityType,
                                        MibAttributes.WifiTxPower,
                                    };
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.MonitorSiteConfigQuery, listOfAtt, isActive);
                GlobalMethods.Log("WiFi power mode is " + (isActive ? "Enabled" : "Disabled"), false);
            }
        }

        /// <summary>
        /// Refreshes addressing, naming and HSS values polled outside the main monitor blob. Empty
        /// IPv4 address and mask values are ignored, so the last known values remain, while a
        /// missing IP stack attribute falls back to IPv4.
        /// </summary>
        private void UpdateCounterValues()
        {
            int tempInt;
            string tempStr;

            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.IpAddress + 0, out tempStr) && !string.IsNullOrEmpty(tempStr))
            {
                m_ipParams.IPAddress = tempStr;
            }

            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.SubnetMask + 0, out tempStr) && !string.IsNullOrEmpty(tempStr))
            {
                m_ipParams.SubnetMask = tempStr;
            }

            if (TryExtractIntVal(Results, MibAttributes.IPStackMode + 0, out tempInt))
            {
                m_ipParams.IPStack = (GlobalConsts.IpStack)tempInt;
            }
            else
            {
                m_ipParams.IPStack = GlobalConsts.IpStack.Ipv4;
            }

            if (TryExtractStringVal(Results, MibAttributes.IPv6Address + 0, out tempStr))
            {
                // Stored in lower case, and the unspecified address "::" is stored as an empty
                // string.
                m_ipParams.IPv6Address = tempStr.ToLower();
                if (m_ipParams.IPv6Address.Equals("::"))
                {
                    m_ipParams.IPv6Address = string.Empty;
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.IPv6SubnetPrefix + 0, out tempInt))
            {
                m_ipParams.IPv6SubnetPrefix = tempInt;
            }

            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.SysLocation + 0, out tempStr))
            {
                // An empty name or location is replaced by the fixed default text, not left blank.
                // A missing attribute leaves the current value.
                Location = !string.IsNullOrEmpty(tempStr) ? tempStr : DEFAULT_LOCATION;
            }

            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.SysName + 0, out tempStr))
            {
                Name = !string.IsNullOrEmpty(tempStr) ? tempStr : DEFAULT_NAME;
            }

            // Only trap slot 1 feeds TrapDestination. A usable IPv6 destination (non-empty and not
            // "::") is read second and therefore wins over the IPv4 one.
            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.TrapDestination + 1, out tempStr) && !string.IsNullOrEmpty(tempStr))
			{
				m_ipParams.TrapDestination = tempStr;
			}

            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.TrapDestinationIPv6 + 1, out tempStr) && !string.IsNullOrEmpty(tempStr) && !(tempStr.Equals("::")))
            {
                m_ipParams.TrapDestination = tempStr;
            }

            if (TryExtractIntVal(Results, MibAttributes.HssDesiredSyncProtocol + 0, out tempInt))
            {
                m_hssData.DesiredSyncProto = (GlobalConsts.HssSyncProtocols)tempInt;
            }

            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.HssDomainId + 0, out tempStr))
            {
                // An empty domain id is shown as the localized Default text.
                m_hssData.HssDomainId = !string.IsNullOrEmpty(tempStr) ? tempStr : GlobalResource.Default;
            }

            // Refreshed here too; unlike UpdateInitValues, this path does not re-run
            // ActivateWiFiAttributes.
            if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + 0, out tempInt))
            {
                m_ethernet.WiFiPowerMode = (WiFiPowerModes)tempInt;
            }
        }

        /// <summary>
        /// Parses the compact monitor blob and the HSS counts on every monitor tick. Reaching this
        /// method marks the device accessible. The blob needs at least 33 bytes. Its tail is
        /// optional: each later field is read only when the blob is long enough to hold it, so
        /// shorter payloads keep the previous rate values. A changed changes counter schedules a
        /// one-shot counters refresh with a delay of 1000.
        /// </summary>
        protected virtual void UpdateMonitorValues()
        {
            try
            {
                int tempInt;
                IsAccessible = true;
                bool changesCounterChanged = false;

                if (Results.ContainsKey(MibAttributes.BtsMonitorComp + "0"))
                {
                    var data = Results[MibAttributes.BtsMonitorComp + "0"].ValueBytes;
                    if (data != null && data.Length >= 33)
                    {
                        var monitorData = Results[MibAttributes.BtsMonitorComp + 0].ValueBytes;
                        // Byte 16 is the unit state.
                        Status = (BLConsts.eBtsStates)monitorData[16];

                        // Multi-byte fields are big-endian: each byte becomes two hex digits, and
                        // the joined string is parsed in base 16. For bytes 00 00 01 2C the string
                        // is "0000012c", giving 300. Convert.ToInt32 reads eight hex digits as
                        // two's complement, so ffffffff gives -1.
                        string tempstr1 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[23].ToString()));
                        string tempstr2 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[24].ToString()));
                        string tempstr3 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[25].ToString()));
                        string tempstr4 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[26].ToString()));
                        int tempCounter = Convert.ToInt32(tempstr1 + tempstr2 + tempstr3 + tempstr4, 16);
                        // Only a real change of the counter triggers the follow-up refresh below.
                        if (!m_globalData.ChangesCounter.Equals(tempCounter))
                        {
                            changesCounterChanged = true;
                            m_globalData.ChangesCounter = tempCounter;
                        }

                        tempstr1 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[27].ToString()));
                        tempstr2 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[28].ToString()));
                        // Bytes 27 and 28 form the current ratio. UpdateTxRatioValues may
                        // overwrite it from its own attribute on a later site-config read.
                        m_asymmetricConfig.CurrentRatio = Convert.ToInt32(tempstr1 + tempstr2, 16);


                        // Bytes 33 to 36 hold the receive rate, converted by CTxRxRate.GetInMbps.
                        // The later blocks read the transmit rate (37 to 40) and the frame counts
                        // (41 to 44 and 45 to 48), which are kept as decimal strings.
                        if (monitorData.Length >= 37)
                        {
                            tempstr1 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[33].ToString()));
                            tempstr2 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[34].ToString()));
                            tempstr3 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[35].ToString()));
                            tempstr4 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[36].ToString()));
                            m_txRxRate.RxRateBytes = CTxRxRate.GetInMbps(Convert.ToUInt32(tempstr1 + tempstr2 + tempstr3 + tempstr4, 16));
                        }

                        if (monitorData.Length >= 41)
                        {
                            tempstr1 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[37].ToString()));
                            tempstr2 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[38].ToString()));
                            tempstr3 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[39].ToString()));
                            tempstr4 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[40].ToString()));
                            m_txRxRate.TxRateBytes = CTxRxRate.GetInMbps(Convert.ToUInt32(tempstr1 + tempstr2 + tempstr3 + tempstr4, 16));
                        }

                        if (monitorData.Length >= 45)
                        {
                            tempstr1 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[41].ToString()));
                            tempstr2 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[42].ToString()));
                            tempstr3 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[43].ToString()));
                            tempstr4 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[44].ToString()));
                            m_txRxRate.RxRateFrames = Convert.ToUInt32(tempstr1 + tempstr2 + tempstr3 + tempstr4, 16).ToString();
                        }

                        if (monitorData.Length >= 49)
                        {
                            tempstr1 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[45].ToString()));
                            tempstr2 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[46].ToString()));
                            tempstr3 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[47].ToString()));
                            tempstr4 = String.Format("{0:x2}", Convert.ToUInt32(monitorData[48].ToString()));
                            m_txRxRate.TxRateFrames = Convert.ToUInt32(tempstr1 + tempstr2 + tempstr3 + tempstr4, 16).ToString();
                        }

                        if (monitorData.Length >= 50)
                        {
                            var odu = (GlobalConsts.eOduSetModes)monitorData[49];
                            // The read-only state depends on OduSetMode, so a change is also
                            // announced for ReadOnlyModeState.
                            if (m_globalData.OduSetMode != odu)
                            {
                                m_globalData.OduSetMode = odu;
                                OnPropertyChanged(() => ReadOnlyModeState);
                            }
                        }

                        GlobalMethods.Log("Sync monitor data updated.", false);
                    }
                    else
                    {
                        ErrorLogger.addToLog("Wrong data", "UpdateMonitorValues");
                    }
                    // This sits outside the length check, but changesCounterChanged can only be
                    // true when the blob was parsed.
                    if (changesCounterChanged)
                    {
                        m_globalData.IsChangesCounterChanged = false;
                        // The Id combines the action name with the current millisecond, which lets
                        // ServiceScheduleTimerFired remove exactly this instance after it fires.
                        var scheduler = new SchedulerData(BLConsts.eMpScheduleActions.HistEventCount) { Id = string.Format("{0}_{1}", BLConsts.eMpScheduleActions.HistEventCount, DateTime.Now.Millisecond) };
                        m_service.AddActionToScheduler(scheduler,
                                                       1000,
                                                       ServiceScheduleTimerFired);
                    }
                }
                // The pulse type is taken only when that attribute is active in the monitor query
                // and its value parses as an integer.
                if (_queries[GlobalConsts.eQueryStages.MonitorQuery][MibAttributes.HssPulseType].Activated
                            && Results.ContainsKey(MibAttributes.HssPulseType + "0")
                            && int.TryParse(Results[MibAttributes.HssPulseType + "0"].Value, out tempInt))
                {
                    m_hssData.ExternalPulseType = (GlobalConsts.eHSSExtPulseTypes)tempInt;
                }
                if (TryExtractIntVal(Results, MibAttributes.HssNumOfAssociatedCU + "0", out tempInt))
                {
                    m_hssData.NumberOfAssociatedHscs = tempInt;
                    // A count of zero or less empties the HSC list on the UI thread. A positive
                    // count resizes the description rows to 1..count and queues the table query,
                    // which UpdateHssAssociatedHscsData parses.
                    if (tempInt <= 0)
                    {
                        Dispatch.OnUiThread(() => m_hssData.EthernetHSCes.Clear());
                    }
                    else
                    {
                        _queries[GlobalConsts.eQueryStages.HssAssociatedHscQuery][MibAttributes.HssAssosiatedCUDescription].Indices = CreateIndexesList(m_hssData.NumberOfAssociatedHscs);
                        InsertQueryToQueue(GlobalConsts.eQueryStages.HssAssociatedHscQuery, SessionId);
                    }
                }
                if (IsGsuOrOsu)
                {
                    // GPS values are parsed from the same results, for GSU and OSU units only.
                    GpsDataParseHelper.ParceGpsData(Results, _geoInformation);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

	    /// <summary>
	    /// True when the device-type mask has the GSU or OSU bit set. The OSU bit may be added
	    /// after the agent-version response.
	    /// </summary>
	    private bool IsGsuOrOsu
	    {
	        get
	        {
	            return Convert.ToBoolean(_mibDeviceType & (MibDeviceTypes.GSU | MibDeviceTypes.OSU));
	        }
	    }

	    /// <summary>
	    /// Runs after the base class has read the agent data. The OSU bit is added from the product
	    /// id before RunNextQueryAfterAgent, because the capability query and the full query set
	    /// are built from _mibDeviceType. An exception here is logged, and start-up stops, since
	    /// ContinueInitDevice is then never reached.
	    /// </summary>
	    protected override void UpdateAgentVersionValues()
        {
            base.UpdateAgentVersionValues();            
            var statusKey = MibAttributes.BtsState + "0";
            int val;
            if (Results.ContainsKey(statusKey) && int.TryParse(Results[statusKey].Value, out val))
            {
                Status = (BLConsts.eBtsStates)val;
            }
            try
            {
                if (m_productObj.ProductId.Contains("OSU"))
                {
                    _mibDeviceType |= MibDeviceTypes.OSU;
                }
                RunNextQueryAfterAgent();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Final start-up step. It schedules the recurring monitor at MonitorInterval and runs one
        /// monitor query at once instead of waiting for the first tick. It then queues the counters
        /// and start-up values and refreshes the local info file for this product id.
        /// </summary>
        private void ContinueInitDevice()
        {
            m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.Monitor), m_settings.MonitorInterval, ServiceScheduleTimerFired);
            RunMonitor();
            InsertQueryToQueue(GlobalConsts.eQueryStages.MonitorCountersQuery, SessionId);
            InsertQueryToQueue(GlobalConsts.eQueryStages.InitValuesQuery, SessionId);
            RefreshLocalInfoFile();
        }

        /// <summary>
        /// With software-capability support, the capability stage is queried first, and
        /// UpdateSwCapabilitiesQuery finishes start-up once it answers. Otherwise the query set is
        /// built from the current support mask and start-up continues at once. Both paths end in
        /// FillQueriesWithAttributes followed by ContinueInitDevice.
        /// </summary>
        protected void RunNextQueryAfterAgent()
        {
            UpdateSupportedFeaturesObj();
            if (this.Support.SwCapabilitySupported)
            {
                _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.CapabilitiesQuery, _mibDeviceType, this.m_support.SupportedMask);
                InsertQueryToQueue(GlobalConsts.eQueryStages.CapabilitiesQuery, SessionId);
            }
            else
            {
                FillQueriesWithAttributes();
                ContinueInitDevice();
            }
        }

        /// <summary>
        /// Clears _queries before refilling, so the query set is rebuilt after the capability data
        /// has been applied. A missing capability string still rebuilds and continues.
        /// </summary>
        protected override void UpdateSwCapabilitiesQuery()
        {
            var strCap = string.Empty;
            if (TryExtractStringVal(Results, MibAttributes.SoftwareCapabilities + 0, out strCap))
            {
                UpdateSoftwareCapabilitiesObj(strCap);
            }
            _queries.Clear();
            FillQueriesWithAttributes();
            this.ContinueInitDevice();
        }

        /// <summary>
        /// Rebuilds the active alarm list from scratch. Each Results key containing the counter
        /// attribute name contributes its value as a row index; for row "3" it reads the time,
        /// text, interface-index and severity attributes with suffix 3. Missing fields fall back to
        /// empty date and text, interface 0 and severity 0. An interface index not found in
        /// m_interfaces gives an empty interface name.
        /// </summary>
        private void UpdateActiveAlarmsTable()
        {
            m_activeAlarms.Clear();
            var alarmKeys = Results.Keys.Where(a => a.Contains(MibAttributes.ActiveAlarmCounter) && Results[a].Value != null).Select(a => Results[a].Value).ToList();
            // Each counter entry named by a row index is reset to default(SNMPVariable) before the
            // rows are read.
            alarmKeys.ForEach(a => Results[MibAttributes.ActiveAlarmCounter + a] = default(SNMPVariable));
            alarmKeys.ForEach(a =>
            {
                string tempStr;
                int tempInt;
                string date = string.Empty;
                string text = string.Empty;
                int ind = 0;
                int sev = 0;
                if (TryExtractStringVal(Results, MibAttributes.ActiveAlarmTimeT + a, out tempStr))
                {
                    date = tempStr;
                }
                if (TryExtractStringVal(Results, MibAttributes.ActiveAlarmText + a, out tempStr))
                {
                    text = tempStr;
                }
                if (TryExtractIntVal(Results, MibAttributes.ActiveAlarmIfIndex + a, out tempInt))
                {
                    ind = tempInt;
                }
                if (TryExtractIntVal(Results, MibAttributes.ActiveAlarmSeverity + a, out tempInt))
                {
                    sev = tempInt;
                }
                m_activeAlarms.Add(new CActiveAlarmItem
                    {
                        DateAndTime = GlobalMethods.GetDateTimeStrNew(date, _rebootTime),
                        Description = text,
                        Interface = m_interfaces.ContainsKey(ind) ? m_interfaces[ind] : string.Empty,
                        Severity = (GlobalConsts.eTrapType)sev
                    });
            });
        }

        /// <summary>
        /// Replaces the map with the first variable of each table row. A failure midway is logged
        /// and leaves a partly filled map.
        /// </summary>
        protected virtual void UpdateInterfacesTable(Dictionary<int, SNMPVariables> table)
        {
            try
            {
                if (m_interfaces == null)
                {
                    m_interfaces = new Dictionary<int, string>();
                }
                else
                {
                    m_interfaces.Clear();
                }
                foreach (var key in table.Keys)
                {
                    m_interfaces.Add(key, table[key][0].Value);
                }

                GlobalMethods.Log("Interface Table query updated..." + m_communityType, false);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// A missing or non-numeric count leaves both the counter and the event-row indices
        /// unchanged.
        /// </summary>
        protected void UpdateHistoryEventsCounter()
        {
            int tempInt;
            if (Results.ContainsKey(MibAttributes.RecentEventsCounter + "0") && int.TryParse(Results[MibAttributes.RecentEventsCounter + "0"].Value, out tempInt))
            {
                m_recentEventsCounter = tempInt;
                UpdateRecentEventIndicies();
            }
        }

        private void UpdateRecentEventIndicies()
        {
            if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.HistEventsQuery))
            {
                // Every attribute of the events query gets the same rows, from 1 to the count
                // capped at 256. A count of 300 requests rows "1" to "256", and a count of 0
                // requests none.
                _queries[GlobalConsts.eQueryStages.HistEventsQuery].Keys.ToList().ForEach(a => _queries[GlobalConsts.eQueryStages.HistEventsQuery][a].Indices = CreateIndexesList(m_recentEventsCounter > 256 ? 256 : m_recentEventsCounter));
            }

        }

        /// <summary>
        /// Expects "latitude,longitude" in the invariant culture, and writes the same values to
        /// both the device and base positions. Empty parts are dropped first: "1.5,2.25" gives 1.5
        /// and 2.25, while ",2.25" leaves a single part that is read as latitude. Unparsable parts
        /// leave the old coordinates.
        /// </summary>
        protected void UpdateGeoInformationData()
        {
            string tempStr;

            if (TryExtractStringVal(Results, MibAttributes.GeoLocation + "0", out tempStr))
            {
                var splitStr = tempStr.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);

                if (splitStr.Length != 0)
                {
                    double tempprm;
                    if (double.TryParse(splitStr[0], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out tempprm))
                    {
                        _geoInformation.DeviceLatitude = tempprm;
                        _geoInformation.BaseLatitude = tempprm;
                    }

                    if (splitStr.Length > 1 && double.TryParse(splitStr[1], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out tempprm))
                    {
                        _geoInformation.DeviceLongitude = tempprm;
                        _geoInformation.BaseLongitude = tempprm;
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the event list from rows 1 to the capped counter. A row is used only when all
        /// four of its attributes exist and are non-empty. Its Number counts accepted rows, so
        /// skipped rows leave no gaps. An unknown interface index is counted as an error, but the
        /// row is still added with an empty interface. The errors are logged once, as a total.
        /// </summary>
        protected void UpdateHistoryEvents()
        {
            try
            {
                int errors = 0;
                int i = 0;
                if (m_recentEvents == null)
                {
                    return;
                }
                m_recentEvents.Clear();
                for (int k = 1; k <= Math.Min(m_recentEventsCounter, 256); k++)
                {
                    if (Results.ContainsKey(MibAttributes.RecentEventsText + k) && Results.ContainsKey(MibAttributes.RecentEventsTime + k) && Results.ContainsKey(MibAttributes.RecentEventsSeverity + k) && Results.ContainsKey(MibAttributes.RecentEventsIfIndex + k))
                    {
                        if (!string.IsNullOrEmpty(Results[MibAttributes.RecentEventsText + k].Value) && !string.IsNullOrEmpty(Results[MibAttributes.RecentEventsTime + k].Value) && !string.IsNullOrEmpty(Results[MibAttributes.RecentEventsSeverity + k].Value) && !string.IsNullOrEmpty(Results[MibAttributes.RecentEventsIfIndex + k].Value))
                        {
                            var inter = 0;
                            var dateT = Results[MibAttributes.RecentEventsTime + k].Value;
                            var txt = Results[MibAttributes.RecentEventsText + k].Value;
                            // A non-numeric severity throws here. The catch below logs it, and the
                            // list keeps the rows added so far.
                            var sev = Convert.ToInt32(Results[MibAttributes.RecentEventsSeverity + k].Value);
                            int.TryParse(Results[MibAttributes.RecentEventsIfIndex + k].Value, out inter);
                            if (!m_interfaces.Keys.Contains(inter))
                            {
                                errors++;
                            }
                            var rItem = new CRecentEventItem
                                {
                                    Number = ++i,
                                    Description = txt,
                                    DateAndTime = GlobalMethods.GetDateTimeStrNew(dateT, _rebootTime),
                                    Severity = (GlobalConsts.eTrapType)sev,
                                    Interface = m_interfaces.Keys.Contains(inter) ? m_interfaces[inter] : ""
                                };
                            if (m_recentEvents != null)
                            {
                                m_recentEvents.Add(rItem);
                            }
                        }
                        else
                        {
                            errors++;
                        }
                    }
                    else
                    {
                        errors++;
                    }
                }
                if (errors > 0)
                {
                    ErrorLogger.addToLog("Events Log", "Note: Bad Values were found during Events Log building, Num of Errors: " + errors.ToString());
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// Copies the site-configuration response into the models. The system description fields
        /// fall back to empty strings when absent, whereas most other fields keep their previous
        /// value when their attribute is missing.
        /// </summary>
        protected virtual void UpdateSiteConfigValues()
        {

            int tempInt;
            String tempStr;

            m_system.SysDescription = TryExtractStringVal(Results, MibAttributes.SysDescription + "0", out tempStr) ? tempStr : string.Empty;

            m_system.SysObjectId = TryExtractStringVal(Results, MibAttributes.SysObjectID + "0", out tempStr) ? tempStr : string.Empty;

            m_system.SysName = TryExtractStringVal(Results, MibAttributes.SysName + "0", out tempStr) ? tempStr : string.Empty;

            m_system.SysContact = TryExtractStringVal(Results, MibAttributes.SysContact + "0", out tempStr) ? tempStr : string.Empty;

            m_system.SysLocation = TryExtractStringVal(Results, MibAttributes.SysLocation + "0", out tempStr) ? tempStr : string.Empty;

            m_system.SysUpTime = TryExtractStringVal(Results, MibAttributes.SysUpTime + "0", out tempStr) ? tempStr : string.Empty;


            if (TryExtractStringVal(Results, MibAttributes.SyslogServerIp + 0, out tempStr))
			{
			    m_globalData.SysLogIpAddress = tempStr;
			}

            if (TryExtractStringVal(Results, MibAttributes.IpAddress + "0", out tempStr))
            {
                m_ipParams.IPAddress = tempStr;
            }

            if (TryExtractStringVal(Results, MibAttributes.SubnetMask + "0", out tempStr))
            {
                m_ipParams.SubnetMask = tempStr;
            }

            if (TryExtractStringVal(Results, MibAttributes.DefaultGateway + "0", out tempStr))
            {
                m_ipParams.DefaultGateway = tempStr;
            }

            if (TryExtractIntVal(Results, MibAttributes.IPStackMode + 0, out tempInt))
            {
                m_ipParams.IPStack = (GlobalConsts.IpStack)tempInt;
            }

            if (TryExtractStringVal(Results, MibAttributes.IPv6Address + "0", out tempStr))
            {
                m_ipParams.IPv6Address = tempStr.ToLower();
                if (m_ipParams.IPv6Address.Equals("::"))
                {
                    m_ipParams.IPv6Address = string.Empty;
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.IPv6SubnetPrefix + 0, out tempInt))
            {
                m_ipParams.IPv6SubnetPrefix = tempInt;
            }

            if (TryExtractStringVal(Results, MibAttributes.IPv6DefaultGateway + "0", out tempStr))
            {
                m_ipParams.IPv6DefaultGateway = tempStr.ToLower();
                if (m_ipParams.IPv6DefaultGateway.Equals("::"))
                {
                    m_ipParams.IPv6DefaultGateway = string.Empty;
                }
            }

            // Builds up to ten trap hosts. A slot counts when it has a non-empty IPv4 or IPv6
            // destination and a non-empty port. Its security model stays v1 when the value does
            // not parse.
            var temp_list = new List<TrapHosts>(10);
            for (short i = 1; i <= 10; i++)
            {
                var varIp = MibAttributes.TrapDestination + i;
                var varIp6 = MibAttributes.TrapDestinationIPv6 + i;
                var varPort = MibAttributes.TrapPort + i;
                GlobalConsts.SnmpTrapMode tModel = GlobalConsts.SnmpTrapMode.v1;
                string user = string.Empty;
                string pass = string.Empty;
                if (((Results.ContainsKey(varIp) && !string.IsNullOrEmpty(Results[varIp].Value)) ||
                     (Results.ContainsKey(varIp6) && !string.IsNullOrEmpty(Results[varIp6].Value))) &&
                    Results.ContainsKey(varPort) &&
                    !string.IsNullOrEmpty(Results[varPort].Value))
                {
                    if (int.TryParse(Results[MibAttributes.TrapSecurityModel + i].Value, out tempInt))
                    {
                        tModel = (GlobalConsts.SnmpTrapMode)tempInt;
                    }
                    user = Results[MibAttributes.TrapUserName + i].Value;
                    pass = Results[MibAttributes.TrapPassword + i].Value;

                    string ip = m_ipParams.IPStack == GlobalConsts.IpStack.Ipv6 ? "::" : "0.0.0.0";

                    if(Results.ContainsKey(varIp6) && !string.IsNullOrEmpty(Results[varIp6].Value) && Results[varIp6].Value != "::")
                    {
                        ip = Results[varIp6].Value;
                    }

                    if(Results.ContainsKey(varIp) && !string.IsNullOrEmpty(Results[varIp].Value) && Results[varIp].Value != "0.0.0.0")
                    {
                        ip = Results[varIp].Value;
                    }

                    var th = new TrapHosts() { Index = i, IP = ip, Port = Results[varPort].Value, Model = tModel, User = user, Password = pass };
                    temp_list.Add(th);
                }
            }
            // An empty result keeps the previous trap-host list rather than clearing it.
            if (temp_list.Count > 0)
            {
                m_ipParams.TrapHosts = temp_list;
            }

            if (TryExtractStringVal(Results, MibAttributes.VlanId + "0", out tempStr))
            {
                // Convert.ToInt32 throws on a non-numeric value. The exception reaches the catch
                // in UpdateInternalData, and the rest of this method is skipped.
                m_vlanManagement.VlanId = Convert.ToInt32(tempStr);
            }

            if (TryExtractStringVal(Results, MibAttributes.VlanPriority + "0", out tempStr))
            {
                m_vlanManagement.VlanPriorityId = Convert.ToInt32(tempStr);
            }

            if (TryExtractIntVal(Results, MibAttributes.TelnetProtocol + "0", out tempInt))
            {
                m_globalData.TelnetProtocolState = (GlobalConsts.TelnetSupportState)tempInt;
            }

            if (TryExtractIntVal(Results, MibAttributes.WebProtocol + "0", out tempInt))
            {
                m_globalData.WebProtocolState = (GlobalConsts.eWISupportState)tempInt;
            }

            if (Results.ContainsKey(MibAttributes.DfsType + "0"))
            {
                // An unparsable value stores -1 cast to eDFSType.
                m_globalData.DfsType = int.TryParse(Results[MibAttributes.DfsType + "0"].Value, out tempInt) ? (m_globalData.DfsType = (GlobalConsts.eDFSType)tempInt) : (m_globalData.DfsType = (GlobalConsts.eDFSType)(-1));
            }

            if (TryExtractIntVal(Results, MibAttributes.SecurityModel + "0", out tempInt))
            {
                m_globalData.SecutityModel = (GlobalConsts.SnmpMode)tempInt;
            }
            else
            {
                // A missing security model is taken as v3.
                m_globalData.SecutityModel = GlobalConsts.SnmpMode.v3;
            }
            var users = GetSnmpUsersArray(Support.NewSnmpUserManagementSupported);
            // The user list is replaced only when at least one user was read.
            if (users.Count > 0)
            {
                _managementData.SnmpUsers = users;
            }

            if (TryExtractIntVal(Results, MibAttributes.OduAgnSNMPV3AuthenticationMode + "0", out tempInt))
            {
                m_globalData.AuthenticationMode = (GlobalConsts.AuthenticationMode)tempInt;
            }

            if (Results.ContainsKey(MibAttributes.ProductName + "0"))
            {
                string value = Results[MibAttributes.ProductName + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.ProductName = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.HwRevision + "0"))
            {
                string value = Results[MibAttributes.HwRevision + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.HwVersion = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.SwRevision + "0"))
            {
                string value = Results[MibAttributes.SwRevision + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.SwVersion = value;
                }
            }

            // The MAC address is read from row 1, unlike the scalar product fields at row 0.
            if (Results.ContainsKey(MibAttributes.MacAddress + 1))
            {
                string value = Results[MibAttributes.MacAddress + 1].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    ((ProductDataMp)m_productObj).EthMacAddress = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.SerialNumber + "0"))
            {
                string value = Results[MibAttributes.SerialNumber + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.SerialNumber = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.AggregateCapacity + "0"))
            {
                string value = Results[MibAttributes.AggregateCapacity + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.AggregateCapacity = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.RadioRevision + "0"))
            {
                string value = Results[MibAttributes.RadioRevision + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    ((ProductDataMp)m_productObj).RadioRevision = value;
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.DeviceTypeState + "0", out tempInt))
            {
                m_globalData.CurrentTypeState = (DeviceTypeState)tempInt;
			}

            if (TryExtractStringVal(Results, MibAttributes.NtpServerIp + "0", out tempStr))
            {
                m_dateTime.IpNtpServer = tempStr;
            }
            // An IPv6 NTP server other than "::" overrides the IPv4 one read just above.
            if (TryExtractStringVal(Results, MibAttributes.NtpServerIpv6 + 0, out tempStr) && !tempStr.Equals("::"))
            {
                m_dateTime.IpNtpServer = tempStr;
            }

            if (TryExtractIntVal(Results, MibAttributes.NtpOffset + "0", out tempInt))
            {
                m_dateTime.Offset = tempInt;
            }

            if (Results.ContainsKey(MibAttributes.RealTimeAndDate + "0"))
            {
                byte[] data = Results[MibAttributes.RealTimeAndDate + "0"].ValueBytes;
                // Null or empty octet data keeps the previous date.
                if (data != null && data.Length != 0)
                {
                    m_dateTime.RealDateTime = GlobalMethods.ConvertOctetToDate(data);
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.OduEthernetGbeSupport + 0, out tempInt))
            {
                m_ethernet.GbeOduSupported = tempInt == (int)GlobalConsts.eGbeOduSupport.GbeSupported;
            }

            // Walks ports 1 to NumberOfPorts, as set from the start-up values, creating port
            // objects as needed. With zero ports the loop is skipped.
            for (int i = 1; i <= m_ethernet.NumberOfPorts; i++)
            {
                EthernetPort tempEpPort = m_ethernet.GetOrCreatePort(i);
                if (TryExtractIntVal(Results, MibAttributes.PortAdminStatus + i, out tempInt))
                {
                    tempEpPort.DesiredState = (GlobalConsts.eLanDesiredStatus)tempInt;
                }
                if (TryExtractIntVal(Results, MibAttributes.PortOperationStatus + i, out tempInt))
                {
                    tempEpPort.CurrentState = (GlobalConsts.eLanCurrentStatus)tempInt;
                }
                if (TryExtractIntVal(Results, MibAttributes.IfInErrors + i, out tempInt))
                {
                    tempEpPort.CrcErrors = tempInt;
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.Temperature + 0, out tempInt))
            {
                m_globalData.Temperature = tempInt;
            }

            // The tag packs VLAN id and priority as id * 10 + priority, so 1005 gives id 100 and
            // priority 5. Values below 10 reset both to 0.
            if (TryExtractIntVal(Results, MibAttributes.HssEthVlanTag + 0, out tempInt))
            {
                if (tempInt >= 10)
                {
                    m_hssData.HssVlanId = tempInt / 10;
                    m_hssData.HssVlanPriority = tempInt - m_hssData.HssVlanId * 10;
                }
                else
                {
                    m_hssData.HssVlanPriority = 0;
                    m_hssData.HssVlanId = 0;
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.HssDesiredState + 0, out tempInt))
            {
                m_hssData.DesiredOperatingState = (GlobalConsts.eHSSOperatingStates)tempInt;
            }

            if (TryExtractIntVal(Results, MibAttributes.HssRfpPhase + 0, out tempInt))
            {
                m_hssData.TransmissionPhase = (GlobalConsts.eTxPhase)tempInt;
            }

            if (TryExtractIntVal(Results, MibAttributes.HssTcMode + 0, out tempInt))
            {
                m_hssData.HssTcModeEnabled = tempInt == 1;
            }
            // Asymmetric ratios are read only for GSU or OSU units.
            if (IsGsuOrOsu)
            {
                UpdateTxRatioValues();
            }
        }

        /// <summary>
        /// Stores the discovered-unit count. Zero or less clears the discovery list; a positive
        /// count resizes the description rows to 1..count for the following HssDiscoveryQuery.
        /// </summary>
        private void UpdateHssDiscoveryIndicies()
        {
            int tempInt;

            if (TryExtractIntVal(Results, MibAttributes.HssNumOfDiscoveredOdus + 0, out tempInt))
            {
                m_hssData.NumberOfDiscoveredOdus = tempInt;
                if (tempInt <= 0)
                {
                    m_hssData.HssDiscoveryData.Clear();
                }
                else
                {
                    _queries[GlobalConsts.eQueryStages.HssDiscoveryQuery][MibAttributes.HssDiscoverOduDescription].Indices = CreateIndexesList(m_hssData.NumberOfDiscoveredOdus);
                }
            }
        }

        /// <summary>
        /// Parses each associated-HSC description, a comma-separated row, and merges the result
        /// into EthernetHSCes by IP. It runs on the UI thread through Dispatch.OnUiThread.
        /// </summary>
        private void UpdateHssAssociatedHscsData()
        {
            var temp = new List<IEthernetHsc>();
            var convertor = new HssEthernetSyncStatesConvertor();
            for (var i = 1; i <= m_hssData.NumberOfAssociatedHscs; i++)
            {
                string tempStr;
                if (TryExtractStringVal(Results, MibAttributes.HssAssosiatedCUDescription + i, out tempStr))
                {
                    //tempstr: 192.168.0.1,None,Compatible,33.333 Mbps,0.0001%,HSC_One,Synched,220,1,206662
                    var splitStr = tempStr.Split(',');
                    // Rows with fewer than ten fields are skipped. The IPv6 address and TC mode
                    // come from fields 11 and 12 only when the row is long enough; otherwise they
                    // are empty. A third field of "1" means compatible, and anything else means
                    // incompatible.
                    if (splitStr.Length >= 10)
                    {
                        var node = new EthernetHsc
                        {
                            Ip = splitStr[0],
                            Delay = splitStr[1],
                            Compatibility = splitStr[2].Equals("1") ? GlobalResource.Compatible : GlobalResource.Incompatible,
                            Speed = splitStr[3],
                            Rx = splitStr[4],
                            Name = splitStr[5],
                            Status = (GlobalConsts.HssEthernetSyncStatuses)convertor.ConvertBack(splitStr[6], null, null, null),
                            VlanId = splitStr[7],
                            VlanPriority = splitStr[8],
                            SyncSeconds = splitStr[9],
                            Ipv6 = splitStr.Length > 11 ? splitStr[11] : string.Empty,
                            TcMode = splitStr.Length > 12 ? splitStr[12] : string.Empty
                        };
                        temp.Add(node);
                    }
                }
            }
            // The merge keeps existing instances: a known IP is updated in place, a new IP is
            // appended, and an IP no longer reported is removed. Items already handed out
            // therefore stay the same objects.
            var oldHscs = m_hssData.EthernetHSCes.ToList();
            var added = new List<IEthernetHsc>();
            var deleted = new List<IEthernetHsc>();
            foreach (var tempEhsc in temp)
            {
                var oldEhsc = m_hssData.EthernetHSCes.FirstOrDefault(a => a.Ip.Equals(tempEhsc.Ip));
                if (oldEhsc != null)
                {
                    oldEhsc.UpdateInternalData(tempEhsc);
                }
                else
                {
                    var newEhsc = tempEhsc;
                    added.Add(newEhsc);
                }
            }
            foreach (var ethernetHsc in oldHscs)
            {
                if (temp.FirstOrDefault(a => a.Ip.Equals(ethernetHsc.Ip)) == null)
                {
                    deleted.Add(ethernetHsc);
                }
            }
            if (deleted.Count > 0)
            {
                foreach (var hsc in deleted)
                {
                    m_hssData.EthernetHSCes.Remove(hsc);
                }
            }
            if (added.Count > 0)
            {
                m_hssData.EthernetHSCes.AddRange(added);
            }
        }

        /// <summary>
        /// Rebuilds the discovery list from scratch. Rows need at least eleven fields. Fields 11 to
        /// 13 (ISU state, IPv6 address, TC mode) are optional and default to None or empty. Text
        /// fields are turned back into enums through ConvertBack on the converters created above.
        /// </summary>
        private void UpdateHssDiscoveryData()
        {
            m_hssData.HssDiscoveryData.Clear();
            var rfpConvertor = new HssRfpConverter();
            var opStateConvertor = new HssOpStatesConverter();
            var syncProtocolConvertor = new HssProtocolsConverter();
            var syncSupportConvertor = new HssProtocolsSupportConverter();
            var statusConvertor = new HssEthernetSyncStatesConvertor();
            var isuStateConvertor = new IsuStateConverter();
            for (var i = 1; i <= m_hssData.NumberOfDiscoveredOdus; i++)
            {
                string tempStr;
                if (TryExtractStringVal(Results, MibAttributes.HssDiscoverOduDescription + i, out tempStr))
                {
                    var splitStr = tempStr.Split(',');
                    if (splitStr.Length >= 11)
                    {
                        var data = new HssDiscoveryItem
                        {
                            Domain = splitStr[0],
                            IpAddress = splitStr[1],
                            HssRole = (GlobalConsts.eHSSOperatingStates)opStateConvertor.ConvertBack(splitStr[2], null, null, null),
                            HssSupport = (GlobalConsts.HssSyncProtocols)syncSupportConvertor.ConvertBack(splitStr[3], null, null, null),
                            SyncProto = (GlobalConsts.HssSyncProtocols)syncProtocolConvertor.ConvertBack(splitStr[4], null, null, null),
                            SyncStatus = (GlobalConsts.HssEthernetSyncStatuses)statusConvertor.ConvertBack(splitStr[5], null, null, null),
                            Location = splitStr[6],
                            RfpType = (GlobalConsts.eHSSExtPulseTypes)rfpConvertor.ConvertBack(splitStr[7], null, null, null),
                            VlanId = splitStr[8],
                            VlanPriority = splitStr[9],
                            DeviceName = splitStr[10],
                            IsuState = splitStr.Length > 11 ? (GlobalConsts.IsuState) isuStateConvertor.ConvertBack(splitStr[11], null, null, null):GlobalConsts.IsuState.None,
                            Ipv6Address = splitStr.Length > 12 ? splitStr[12]: string.Empty,
                            TcMode = splitStr.Length > 13 ? splitStr[13]: string.Empty
                        };

                        m_hssData.HssDiscoveryData.Add(data);
                    }
                    else
                    {
                        // Shorter rows are logged with the expected count and skipped.
                        var err = string.Format("Incorrect Discovery table length received, should be {0}({1}).", 11, tempStr);
                        GlobalMethods.Log(err);
                        ErrorLogger.addToLog(err, "UpdateHssDiscoveryData");
                    }
                }
            }
        }

        /// <summary>
        /// Starts from a fresh SHssMonitorData each time, so a value missing from this response is
        /// passed on as its default, not as the previous reading.
        /// </summary>
        private void UpdateHssMonitorData()
        {
            int tempInt;
            string tempStr;
            var data = new SHssMonitorData();
            if (TryExtractIntVal(Results, MibAttributes.HssCurrentState + 0, out tempInt))
            {
                data.CurrentState = tempInt;
            }
            if (TryExtractIntVal(Results, MibAttributes.HssSyncStatus + 0, out tempInt))
            {
                data.SyncStatus = tempInt;
            }
            if (TryExtractIntVal(Results, MibAttributes.HssPulseStatus + 0, out tempInt))
            {
                data.PulsesStatus = tempInt;
            }
            if (TryExtractIntVal(Results, MibAttributes.HssSyncStatusEthernet + 0, out tempInt))
            {
                data.SyncStatusEth = tempInt;
            }
            if (TryExtractStringVal(Results, MibAttributes.HssHsmIpAddress + 0, out tempStr))
            {
                data.HsmIpAddress = tempStr;
            }
            if (TryExtractStringVal(Results, MibAttributes.HssHsmIpv6Address + 0, out tempStr))
            {
                data.HsmIpv6Address = tempStr;
            }
            if (TryExtractIntVal(Results, MibAttributes.HssDelayToHsm + 0, out tempInt))
            {
                data.DelayToHsm = tempInt;
            }
            if (TryExtractIntVal(Results, MibAttributes.HssAcquisitionSeconds + 0, out tempInt))
            {
                data.AcquisitionSeconds = tempInt;
            }
            m_hssData.UpdateHssMonitorData(data);
        }

        /// <summary>
        /// Reads the asymmetric ratio bounds and the per-bandwidth supported ratios. The per-CBW
        /// maps are cleared first, so Add cannot meet a duplicate key. Row i maps to width
        /// cbwFormatList[i - 1]: row 1 is 5, row 3 is 20 and row 6 is 7.
        /// </summary>
        private void UpdateTxRatioValues()
        {
            int tempInt;

            if (TryExtractIntVal(Results, MibAttributes.AsymmetricMinBoundTxRatio + 0, out tempInt))
            {
                m_asymmetricConfig.MinTxRatio = tempInt;
            }

            if (TryExtractIntVal(Results, MibAttributes.AsymmetricMaxBoundTxRatio + 0, out tempInt))
            {
                m_asymmetricConfig.MaxTxRatio = tempInt;
            }

            if (TryExtractIntVal(Results, MibAttributes.AsymmetricCurentTxRatio + 0, out tempInt))
            {
                m_asymmetricConfig.CurrentRatio = tempInt;
            }

            if (TryExtractIntVal(Results, MibAttributes.TxRatioDesired + 0, out tempInt))
            {
                m_asymmetricConfig.DesiredRatio = tempInt;
            }

            var cbwFormatList = new List<int> { 5, 10, 20, 40, 80, 7, 14 };
            m_asymmetricConfig.MinSupportedRatioPerCbw.Clear();
            m_asymmetricConfig.MaxSupportedRatioPerCbw.Clear();

            for (int i = 1; i <= NumberOfSupportedCbw; i++)
            {
                if (TryExtractIntVal(Results, MibAttributes.AsymmetricCbwMinRatio + i, out tempInt))
                {
                    m_asymmetricConfig.MinSupportedRatioPerCbw.Add(cbwFormatList[i - 1], tempInt);
                }

                if (TryExtractIntVal(Results, MibAttributes.AsymmetricCbwMaxRatio + i, out tempInt))
                {
                    m_asymmetricConfig.MaxSupportedRatioPerCbw.Add(cbwFormatList[i - 1], tempInt);
                }
            }
        }

        /// <summary>
        /// Subscribes to setting changes so that a new MonitorInterval reschedules the monitor.
        /// RemoveEvents undoes it.
        /// </summary>
        void AddEvents()
        {
            (m_settings as INotifyPropertyChanged).PropertyChanged += this.m_settings_PropertyChanged;
        }

        /// <summary>
        /// Called by ConnectionOff and LogOff.
        /// </summary>
        protected virtual void RemoveEvents()
        {
            (m_settings as INotifyPropertyChanged).PropertyChanged -= this.m_settings_PropertyChanged;
        }

        /// <summary>
        /// Queues one monitor query; each Monitor tick of the schedule calls this.
        /// </summary>
        private void RunMonitor()
        {
            InsertQueryToQueue(GlobalConsts.eQueryStages.MonitorQuery, SessionId);
        }

        /// <summary>
        /// Refreshes the local info for the product id. Only when that succeeds are the settings
        /// updated from it, and the update check is scheduled only when update checks are on and
        /// supported.
        /// </summary>
        private void RefreshLocalInfoFile()
        {
            bool banner_error = false;
            var ErrNo = GlobalConsts.eErrorsNumbers.ERR_SEVER_GENERAL_FAILURE;
            GlobalConsts.m_Info.Refresh(GlobalConsts.WmuxCompanyInfoName, m_productObj.ProductId, string.Empty, ref banner_error, ref ErrNo);
            if (!banner_error)
            {
                m_settings.UpdateFromInfoFile(m_productObj.ProductId);
                if (m_settings != null && m_settings.CheckUpdates.HasValue && m_settings.CheckUpdates.Value && m_settings.CheckUpdatesSupported)
                {
                    IoC.Get<IDataAccess>().DataLayer.AddUpdatesToScheduler();
                }
            }
        }

        /// <summary>
        /// Builds 1-based row index strings, "1" to secondIndex, prefixed with "firstIndex." when
        /// firstIndex is not zero. For example, (3, 2) gives "3.1" and "3.2", and (0, 3) gives "1",
        /// "2" and "3". A secondIndex of zero or less gives an empty list.
        /// </summary>
        protected List<string> CreateIndexesList(int firstIndex, int secondIndex)
        {
            var newList = new List<string>();
            var firstIndexStr = string.Empty;
            for (int i = 1; i <= secondIndex; i++)
            {
                firstIndexStr = firstIndex != 0 ? firstIndex + "." : string.Empty;
                newList.Add(firstIndexStr + i);
            }
            return newList;
        }

        /// <summary>
        /// Single-level form: CreateIndexesList(10) yields "1" to "10".
        /// </summary>
        protected List<string> CreateIndexesList(int index)
        {
            return CreateIndexesList(0, index);
        }

        #region Model

        /// <summary>
        /// Returns the object that a finished UI request asks for. Tables and counts are the live
        /// objects refreshed by the update methods, whereas the configuration bag holds clones, so
        /// changes to a page's object do not reach the cached models. Unknown request types return
        /// null.
        /// </summary>
        protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType)
        {
            object result = null;

            switch (dataType)
            {
                case BLConsts.eMPBLInterrupts.RecentEventCounter:
                case BLConsts.eMPBLInterrupts.RECENT_EVENTS_COUNTER:
                    result = m_recentEventsCounter;
                    break;
                case BLConsts.eMPBLInterrupts.RecentEventsTable:
                case BLConsts.eMPBLInterrupts.RECENT_EVENTS_TABLE:
                    result = m_recentEvents;
                    break;
                case BLConsts.eMPBLInterrupts.UpdatesTable:
                    result = m_updatesModels;
                    break;
                case BLConsts.eMPBLInterrupts.ActiveAlarmTable:
                case BLConsts.eMPBLInterrupts.iMPBL_GetActiveAlarms:
                    result = m_activeAlarms;
                    break;
                case BLConsts.eMPBLInterrupts.AllConfig:
                case BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR:
                    // Pages are added only when the unit supports them: Management with multi-user
                    // SNMP, the asymmetric and HSS sync pages for GSU or OSU, and WiFi when it is
                    // supported and not disabled. HssSetting and HssSync receive separate clones
                    // of the same HSS data.
                    var bag = new Dictionary<BLConsts.eConfigPages, IModel>();
                    bag.Add(BLConsts.eConfigPages.SystemConfig, m_system.Clone() as IModel);

                    bag.Add(BLConsts.eConfigPages.NetworkConfig, m_ipParams.Clone() as IModel);

                    bag.Add(BLConsts.eConfigPages.Product, ((ProductDataMp)m_productObj).Clone() as IModel);
                    bag.Add(BLConsts.eConfigPages.HssSetting, m_hssData.Clone() as IModel);
                    bag.Add(BLConsts.eConfigPages.Security, _security.Clone() as IModel);

                    bag.Add(BLConsts.eConfigPages.DataTime, m_dateTime.Clone() as IModel);
                    bag.Add(BLConsts.eConfigPages.VlanConfig, m_vlanManagement.Clone() as IModel);
                    bag.Add(BLConsts.eConfigPages.SupportAccess, m_globalData.Clone() as IModel);
                    bag.Add(BLConsts.eConfigPages.Ethernet, m_ethernet.Clone() as IModel);
                    if (Support.MultiUserSnmpSupported)
                    {
                        bag.Add(BLConsts.eConfigPages.Management, _managementData.Clone() as IModel);
                    }

                    if (IsGsuOrOsu)
                    {
                        bag.Add(BLConsts.eConfigPages.EthernetAsym, m_asymmetricConfig.Clone() as IModel);
                        bag.Add(BLConsts.eConfigPages.HssSync, m_hssData.Clone() as IModel);
                    }

                    if (Support.WifiSupported
                        && Ethernet.WiFiPowerMode != WiFiPowerModes.Disable)
                    {
                        bag.Add(BLConsts.eConfigPages.WiFiCnfg, _wiFiConfig.Clone() as IModel);
                    }

                    result = bag;
                    break;
                case BLConsts.eMPBLInterrupts.NumOfAssocHscs:
                case BLConsts.eMPBLInterrupts.emmGetHscMonitorCount:
                    result = m_hssData.NumberOfAssociatedHscs;
                    break;
                case BLConsts.eMPBLInterrupts.EthernetHscs:
                case BLConsts.eMPBLInterrupts.emmGetHscMonitorTable:
                    result = m_hssData.EthernetHSCes;
                    break;
                case BLConsts.eMPBLInterrupts.NumOfDiscoveredOdu:
                case BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTableCounter:
                    result = m_hssData.NumberOfDiscoveredOdus;
                    break;
                case BLConsts.eMPBLInterrupts.HssDiscoveryData:
                case BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTable:
                    result = m_hssData.HssDiscoveryData;
                    break;
                case BLConsts.eMPBLInterrupts.GeoInformationData:
                case BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage:
                    result = GeoInformation;
                    break;
                case BLConsts.eMPBLInterrupts.CookieRequest:
                    result = m_generalCookie;
                    break;
            }

            return result;
		}

        /// <summary>
        /// Queues the first stage of a UI request and reports in queriesCounter how many responses
        /// the request spans; the later stages are queued from UpdateInternalData. Requests not
        /// listed here go to the base class.
        /// </summary>
        protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
        {
            switch (type)
            {
                // Two responses: PreSiteConfig, which sets row indices and queues
                // MonitorSiteConfig, then the site-config values themselves.
                case BLConsts.eMPBLInterrupts.AllConfig:
                case BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.PreSiteConfigQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 2;
                    return;
                // The coordinates dialog: the unit's location.
                case BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.GeoInformation, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 1;
                    return;
                // The recent events dialog: the events' count, then the interfaces table and the events.
                case BLConsts.eMPBLInterrupts.RecentEventCounter:
                case BLConsts.eMPBLInterrupts.RECENT_EVENTS_COUNTER:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.HistEventCountQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 1;
                    return;
                case BLConsts.eMPBLInterrupts.RecentEventsTable:
                case BLConsts.eMPBLInterrupts.RECENT_EVENTS_TABLE:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.InterfacesTableQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 2;
                    return;
                // The diagnostics' active alarms (009 ActiveAlarmsDiagnosticItem): the alarms' count, the interfaces table, the alarms.
                case BLConsts.eMPBLInterrupts.ActiveAlarmTable:
                case BLConsts.eMPBLInterrupts.iMPBL_GetActiveAlarms:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.ActiveAlarmCountQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 3;
                    return;
                case BLConsts.eMPBLInterrupts.InterfaceTable:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.PreInterfaceTableQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 1;
                    return;
                case BLConsts.eMPBLInterrupts.NumOfAssocHscs:
                case BLConsts.eMPBLInterrupts.emmGetHscMonitorCount:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.PreHssAssociatedHscNumberQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 1;
                    return;
                case BLConsts.eMPBLInterrupts.EthernetHscs:
                case BLConsts.eMPBLInterrupts.emmGetHscMonitorTable:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.HssAssociatedHscQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 1;
                    return;
                case BLConsts.eMPBLInterrupts.NumOfDiscoveredOdu:
                case BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTableCounter:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.HssDiscoveredOdusNumber, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 1;
                    return;
				case BLConsts.eMPBLInterrupts.HssDiscoveryData:
				case BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTable:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.HssDiscoveryQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 1;
                    return;
				case BLConsts.eMPBLInterrupts.UpdatesTable:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.CheckUpdatesQuery, SessionId, GlobalConsts.eBusinessLogicTypes.UI_REQUEST);
                    queriesCounter = 1;
                    return;
            }
            base.GetDataRequestSwitch(type, out queriesCounter);
        }

        /// <summary>
        /// General errors and timeouts are turned into a state-machine event and never reach the
        /// base handler, so UpdateInternalData does not run for them.
        /// </summary>
        protected override void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
			if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.GeneralError || e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.Timeout)
			{
				SendEvent(SyncEventID.ReceivedStrangeResponse);
				return;
			}
            base.DeviceDataUpdated(sender, e);
        }

        /// <summary>
        /// Resets the HSS monitor values, the associated-HSC count and the rates. The HSC list is
        /// cleared on the UI thread, like its other changes.
        /// </summary>
        private void ClearMonitorData()
        {
            try
            {
                Dispatch.OnUiThread(() => m_hssData.EthernetHSCes.Clear());
                m_hssData.UpdateHssMonitorData(new SHssMonitorData());
                m_hssData.NumberOfAssociatedHscs = 0;
                m_txRxRate.Clear();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Prepares the updates table. It refreshes the product versions, MAC, serial, capacity and
        /// uptime when present, then lists the system model and this device. The same list instance
        /// is reused between calls.
        /// </summary>
        protected virtual void UpdateCheckUpdatesData()
        {
            if (m_updatesModels == null)
            {
                m_updatesModels = new List<IModel>();
            }
            else
            {
                m_updatesModels.Clear();
            }
            if (Results.ContainsKey(MibAttributes.HwRevision + "0"))
            {
                string value = Results[MibAttributes.HwRevision + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.HwVersion = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.SwRevision + "0"))
            {
                string value = Results[MibAttributes.SwRevision + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.SwVersion = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.MacAddress + 1))
            {
                string value = Results[MibAttributes.MacAddress + 1].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    ((ProductDataMp)m_productObj).EthMacAddress = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.SerialNumber + "0"))
            {
                string value = Results[MibAttributes.SerialNumber + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.SerialNumber = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.AggregateCapacity + "0"))
            {
                string value = Results[MibAttributes.AggregateCapacity + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_productObj.AggregateCapacity = value;
                }
            }

            if (Results.ContainsKey(MibAttributes.SysUpTime + "0"))
            {
                string value = Results[MibAttributes.SysUpTime + "0"].Value;
                if (!string.IsNullOrEmpty(value))
                {
                    m_system.SysUpTime = value;
                }
            }
            m_updatesModels.Add(m_system);
            m_updatesModels.Add(this);

        }

        /// <summary>
        /// Sets the broadcast attribute to 1 and sends it without a callback.
        /// </summary>
        private void SetBroadCast()
        {
            SetAttributeData(MibAttributes.Broadcast, 1);
            SetDataRequest(BLConsts.eMPBLInterrupts.None, null);
        }

        /// <summary>
        /// Deregisters the configured IpAddress under session "0", then registers Results for the
        /// new address with the same response handler.
        /// </summary>
        public void ChangeTarget(string newIpAddress)
        {
            m_service.ResultsDeRegistration(m_settings.IpAddress, "0");
            m_service.ResultsRegistration(Results, newIpAddress, "0", DeviceDataUpdated);
        }

        /// <summary>
        /// Runs before each site-config read. Port rows are resized only when there is more than
        /// one port; with one port, the indices from FillQueriesWithAttributes stay. The SNMP user
        /// rows are active only in SNMPv3 mode.
        /// </summary>
        protected virtual void UpdatePreSiteConfigValues()
        {
            if (m_ethernet.NumberOfPorts > 1)
            {
                var indexesList = CreateIndexesList(m_ethernet.NumberOfPorts);
                var PortListOfAtt = new List<string>()
									{
										MibAttributes.PortOperationStatus,
										MibAttributes.PortAdminStatus,
										MibAttributes.IfInErrors
									};

				_queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.MonitorSiteConfigQuery, PortListOfAtt, indexesList);
            }

			var snmpUserListOfAtt = new List<string>()
				{
					MibAttributes.SnmpUserName,
					MibAttributes.SnmpProfile,
                    MibAttributes.SnmpLastAccessTime
				};

			bool isSnmpV3Mode = IoC.Get<IRuntimeSettings>().SnmpWorkingMode == GlobalConsts.SnmpMode.v3;
			_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.MonitorSiteConfigQuery, snmpUserListOfAtt, isSnmpV3Mode);
        }

        /// <summary>
        /// Appends a title line, a header row and one row per discovery item, each through AddLine,
        /// so every line ends with a tab before the newline.
        /// </summary>
        internal void AddDiscoveryTableToString(StringBuilder dataStr, ITableDataList<IHssDiscoveryItem> hssDiscoveryItems)
        {
            AddLine("Discovery data table :", "", dataStr);
            AddLine(string.Format(DISCOVERY_DATA_FORMAT, DEFAULT_NAME, "IP Address", DEFAULT_LOCATION, "HSS Role", "HSS Support", "Sync Protocol", "Sync Status", "RFP", "VLAN ID", "VLAN Priority"), "", dataStr);
            foreach (var hssDiscoveryItem in hssDiscoveryItems)
            {
                AddLine(string.Format(DISCOVERY_DATA_FORMAT, hssDiscoveryItem.DeviceName, hssDiscoveryItem.IpAddress, hssDiscoveryItem.Location, hssDiscoveryItem.HssRole, hssDiscoveryItem.HssSupport, hssDiscoveryItem.SyncProto, hssDiscoveryItem.SyncStatus, hssDiscoveryItem.RfpType, hssDiscoveryItem.VlanId, hssDiscoveryItem.VlanPriority), "", dataStr);
            }
        }

        /// <summary>
        /// Writes the header, a tab, the value and a newline; with an empty value the line ends in
        /// a tab.
        /// </summary>
        private void AddLine(string header, string val, StringBuilder dataStr)
        {
            dataStr.Append(header);
            dataStr.Append("\t");
            dataStr.Append(val);
            dataStr.Append(Environment.NewLine);
        }

        #endregion

        #endregion

        #region Implementation of IPassiveStateMachineHandler

        /// <summary>
        /// Marks the device reachable and refreshes the counters.
        /// </summary>
        internal void TransceivingOn(object[] args)
        {
            IsAccessible = true;
            InsertQueryToQueue(GlobalConsts.eQueryStages.MonitorCountersQuery, SessionId);
        }
        /// <summary>
        /// Full teardown, in this order: unsubscribe from settings, stop the service, drop the
        /// query set, reset status to Unknown, and clear the monitor data, pending requests and
        /// results. It then releases the busy flag and marks the device inaccessible, which makes
        /// ReadOnlyModeState report Default. The query set has to be rebuilt through the
        /// agent-version path before monitoring can run again.
        /// </summary>
        internal void ConnectionOff(object[] args)
        {
            RemoveEvents();
            if (m_service != null)
            {
                m_service.StopWork();
            }
            if (_queries != null)
            {
                _queries.Clear();
            }
            Status = BLConsts.eBtsStates.Unknown;
            ClearMonitorData();
            m_requestQueue.Clear();
            Results.Clear();
            _isSnmpBusy = false;
            IsAccessible = false;
        }
        /// <summary>
        /// Lighter than ConnectionOff. It does nothing for an inaccessible device; otherwise it
        /// stops the service and drops the queries while keeping status, results and accessibility
        /// as they are.
        /// </summary>
        internal void LogOff()
        {
            if (!IsAccessible)
            {
                return;
            }
            RemoveEvents();
            if (m_service != null)
            {
                m_service.StopWork();
            }
            if (_queries != null)
            {
                _queries.Clear();
            }
        }

        private void SendEvent(SyncEventID p_event)
        {
            this.SendEvent(p_event, null);
        }

        /// <summary>
        /// Queues the event and runs the machine at once. Any exception from the state machine is
        /// logged, not thrown. The single-argument overload passes a null argument array.
        /// </summary>
        private void SendEvent(SyncEventID p_event, params object[] args)
        {
            try
            {
                if (m_stateMachine != null)
                {
                    m_stateMachine.Send((int)p_event, args);
                    m_stateMachine.Execute();
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region Explicit Interface Implementation of IDeviceBase

        /// <summary>
        /// These explicit members forward to DeviceBase's implementations.
        /// </summary>
        string IDeviceBase.SessionId
        {
            get
            {
                return base.SessionId;
            }
        }

        string IDeviceBase.Location
        {
            get
            {
                return base.Location;
            }
        }

        bool IDeviceBase.HasDataToSet
        {
            get
            {
                return base.HasDataToSet;
            }
        }

        void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int mibIndex)
        {
            base.GetDataRequest(interrupt, callback, mibIndex);
        }

        void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString, ResultCallback<IUIResponse> callback)
        {
            base.SetHexDataRequest(type, variable, index, bytesString, callback);
        }

        void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
        {
            base.InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
        }

        #endregion
    }
}
