// Missing piece of the project, written from its subclasses (CODUReflectionManager, CGSSManager)
// and their callers (the reflections, Link, the UI): the base of the device managers that poll a
// unit over SNMP. It keeps the attribute tables (attribute -> MIB name, query stage, release mask),
// the values read for the local and the remote unit, the repair queues of query stages that a
// one-second schedule timer sends through the communication adapter, the monitor cycle, the
// release-mask support of each attribute, and the writing of changed attributes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALImpl;
using WmuxDALIntefaces;
using WmuxMVCInterfaces;

namespace WmuxBusinessLogic
{
    public abstract partial class CDeviceManagerBase : IDeviceReflectionManager, IDisposable
    {
        /// <summary>
        /// Monitor kind handed to AttributeWrapper. In this class only the two trap destination
        /// rows of the monitor table are built with eMonitorAttrTypeFast; AddBase builds its
        /// wrappers without a type argument.
        /// </summary>
        public enum eMonitorAttrType { eMonitorAttrTypeNone, eMonitorAttrTypeFast }

        #region Constants

        /// <summary>Stands for a value that the unit did not give (or gave as non-numeric).</summary>
        protected const int INVALID_ATTRIBUTE_VALUE = -1;

        /// <summary>Variables in one SNMP packet when a stage does not say otherwise.</summary>
        protected const int MAX_ATTRIBUTES_PER_QUERY = 20;

        /// <summary>Failed reads of one stage that are tried again before the stage is dropped.</summary>
        private const int MAX_QUERY_RETRIES = 3;

        /// <summary>Monitor period when neither the adapter nor the settings give one (ms).</summary>
        private const int DEFAULT_MONITOR_INTERVAL = 5000;

        /// <summary>Rows of the trap destination table (the diagnostics report prints ten).</summary>
        private const int TRAP_HOSTS_TABLE_SIZE = 10;

        /// <summary>Rows of the last-detected radar table.</summary>
        private const int DFS_LAST_DETECTED_TABLE_SIZE = 10;

        /// <summary>The release bits of an attribute that every release has.</summary>
        private const long ALL_RELEASES_MASK = -1L;

        // Attributes of the base tables (names of WmuxSnmpMng/Files/Mib.txt).
        protected internal const string ATTR_AGENT_MAJOR_VERSION = "winlink1000OduAdmSnmpAgentVersion";
        /// <summary>
        /// Each name here is the MIB object name that becomes a value key. A scalar read at index
        /// "0" is kept under the bare name, and a table row under the name followed by the row
        /// number, as AttributeKey builds it. The Update methods look values up by these same
        /// constants, so the request and the lookup always use one spelling.
        /// </summary>
        protected internal const string ATTR_AGENT_MINOR_VERSION = "winlink1000OduAdmSnmpAgentMinorVersion";
        protected internal const string ATTR_ODU_PRODUCT_ID = "winlink1000OduProductId";
        protected internal const string ATTR_ODU_PRODUCT_TYPE = "winlink1000OduAdmProductType";
        protected internal const string ATTR_ODU_HW_REV = "winlink1000OduAdmHwRev";
        protected internal const string ATTR_ODU_SW_REV = "winlink1000OduAdmSwRev";
        protected internal const string ATTR_ODU_RESET = "winlink1000OduAdmResetCmd";
        protected internal const string ATTR_SYS_DESCR = "sysDescr";
        protected internal const string ATTR_SYS_NAME = "sysName";
        protected internal const string ATTR_SYS_CONTACT = "sysContact";
        protected internal const string ATTR_IP_ADDRESS = "winlink1000OduAdmAddres";
        protected internal const string ATTR_IP_MASK = "winlink1000OduAdmMask";
        protected internal const string ATTR_IP_GATEWAY = "winlink1000OduAdmGateway";
        /// <summary>
        /// The trap destination table is polled at rows "1" to "10"
        /// (m_trapHostsTableMIBAttrIndices), so its values land under keys such as
        /// ATTR_TRAP_HOST_IP + "3". UpdateIpParams pairs each IP row with the port of the same row.
        /// </summary>
        protected internal const string ATTR_TRAP_HOST_IP = "winlink1000OduAdmHostsIp";
        protected internal const string ATTR_TRAP_HOST_PORT = "winlink1000OduAdmHostsPort";
        protected internal const string ATTR_NTP_SERVER_IP = "winlink1000OduAgnNTPCfgTimeServerIP";
        protected internal const string ATTR_NTP_OFFSET = "winlink1000OduAgnNTPCfgTimeOffsetFromUTC";

        #endregion

        #region Members

        /// <summary>
        /// Set at the end of Dispose(bool), so a second Dispose call returns at once without
        /// touching the timer or the state machine again.
        /// </summary>
        private bool m_disposed;

        /// <summary>
        /// Every read (GetDataAsynch) and write (SetData) goes through this adapter. When it is
        /// null, SendQuery and SetObjData return false and get_ReadOnly answers false. Its
        /// BackgroundInterval seeds the monitor period in the constructor.
        /// </summary>
        protected ICommunicationAdapter m_BL_CLAdapterRef;

        /// <summary>The link state machine (CBLStateMachine or CGSSStateMachine).</summary>
        protected PassiveStateMachine m_stateMachine;

        /// <summary>One-second scheduler: sends the repair queues and counts the monitor period.</summary>
        protected CTimer m_scheduleTimer;
        /// <summary>
        /// Monitor period in milliseconds, kept in step with the schedule timer by the
        /// MonitorInterval setter and by StartWork. A tick whose MonitorCounter has reached zero or
        /// less is what runs RunMonitor.
        /// </summary>
        protected int m_monitorInterval;

        /// <summary>Attribute values read from each unit, by MIB name (scalar) or name + index (table row).</summary>
        protected Hashtable m_localAttributesValues;
        /// <summary>
        /// Same layout as the local table. The Retrieve helpers read a stored value only through
        /// ToString, so only its text matters.
        /// </summary>
        protected Hashtable m_remoteAttributesValues;

        /// <summary>Configuration attributes, read stage by stage.</summary>
        protected Dictionary<BLConsts.eObjFields, AttributeWrapper> m_OIDMappingTable;
        /// <summary>Attributes read on every monitor cycle.</summary>
        protected Dictionary<BLConsts.eObjFields, AttributeWrapper> m_OIDMonitorTable;

        /// <summary>
        /// Index lists that the wrappers hold by reference, with row numbers as strings.
        /// AttributeKey compares a wrapper's list by reference with m_BasicMIBAttrIndices (or
        /// accepts a one-entry list), so an index "0" in any other longer list is kept as a "0"
        /// suffix on the key.
        /// </summary>
        protected List<string> m_BasicMIBAttrIndices;
        protected List<string> m_BasicMibIndex1;
        protected List<string> m_CbwLocalMIBAttrIndices;
        protected List<string> m_CbwRemoteMIBAttrIndices;
        /// <summary>
        /// History event rows of each side, empty until UpdateHistoryEventsCounter fills them with
        /// "1".."N". That method clears and refills them in place, so anything holding this same
        /// list object sees the new rows; InitMIBIndicesArrays replaces them with new empty lists.
        /// </summary>
        protected List<string> m_HistoryEventsAttrIndicesLocal;
        protected List<string> m_HistoryEventsAttrIndicesRemote;
        protected List<string> m_trapHostsTableMIBAttrIndices;
        protected List<string> m_dfsLastDetectedTableMIBAttrIndices;

        /// <summary>Stage id -> channel bandwidth (MHz), and the bandwidth state codes the unit reports.</summary>
        protected Dictionary<int, int> m_CBWIndexValueMappingTable;
        /// <summary>
        /// The bandwidth state mapping and the per-side lists built through CreateCbwObject. This
        /// class only declares them; InitCBWMappingTable and UpdateCBWValues, empty here, are where
        /// they are filled.
        /// </summary>
        protected Dictionary<int, GlobalConsts.eCBWACSStates> m_CBWStateMappingTable;
        protected List<CCBWItemWrapper> m_localAvailableChannelBandwidths;
        protected List<CCBWItemWrapper> m_remoteAvailableChannelBandwidths;

        /// <summary>Configuration stages of each side, and the stages of its monitor cycle.</summary>
        protected List<GlobalConsts.eQueryStages> m_localQueryStages = new List<GlobalConsts.eQueryStages>();
        /// <summary>
        /// Configuration stages of each side. InitQueryStages fills them, and
        /// LoadAllQueriesForRepair queues every one of them again from these lists.
        /// </summary>
        protected List<GlobalConsts.eQueryStages> m_remoteQueryStages = new List<GlobalConsts.eQueryStages>();
        protected List<GlobalConsts.eQueryStages> m_localMonitorQueryStages;
        protected List<GlobalConsts.eQueryStages> m_remoteMonitorQueryStages;
        /// <summary>
        /// InitQueryStages resets both flags to false; nothing in this class sets them to true or
        /// reads them.
        /// </summary>
        protected bool m_bLocalQueryStagesUpdated;
        protected bool m_bRemoteQueryStagesUpdated;

        /// <summary>Stages waiting to be read (or read again) from each side.</summary>
        protected BLQueue<CBLQueryObj> m_localRepairQueue;
        /// <summary>
        /// Per-side queues of CBLQueryObj, drained by SendQueue. SetRepairItem only adds to them
        /// and SendPendingQueries only empties them.
        /// </summary>
        protected BLQueue<CBLQueryObj> m_remoteRepairQueue;
        /// <summary>
        /// Consecutive failure counts of HandleQueryFailure, keyed by "L" or "R" followed by the
        /// stage name, for example "RMonitorQuery".
        /// </summary>
        private readonly Dictionary<string, int> m_queryFailures = new Dictionary<string, int>();
        /// <summary>
        /// Serialises SendPendingQueries. It runs from the timer tick as well as from StartWork and
        /// SetObjData, and the lock lets only one caller at a time drain the two queues.
        /// </summary>
        private readonly object m_sendLock = new object();

        /// <summary>
        /// StartWork sets m_isFirstTime back to true. m_bRemoteMonitorIgnore starts true, so until
        /// it is cleared RunMonitor and LoadAllQueriesForRepair queue nothing for the remote side.
        /// </summary>
        protected bool m_isFirstTime = true;
        protected bool m_isRemoteOk;
        protected bool m_bRemoteMonitorIgnore = true;
        /// <summary>
        /// Gates the timer tick. It is false until StartWork and false again after Dispose, so a
        /// tick outside that span returns without queuing or sending.
        /// </summary>
        private bool m_working;

        protected CBasicDataObj m_localBasicDataSiteObj;
        protected CBasicDataObj m_remoteBasicDataSiteObj;
        protected CMonitorDataObj m_localMonitorDataObj;
        protected CMonitorDataObj m_remoteMonitorDataObj;
        protected CSupportedFeaturesObj m_localSupportedFeaturesObj;
        protected CSupportedFeaturesObj m_remoteSupportedFeaturesObj;
        protected CSiteConfiguration m_localSiteConfig;
        protected CSiteConfiguration m_remoteSiteConfig;
        protected CHSSState m_localHSSState;
        protected CHSSState m_remoteHSSState;
        protected SortedList<string, RFPTableValue> m_localRfpTable;
        protected SortedList<string, RFPTableValue> m_remoteRfpTable;
        protected CChatDataModel m_chatDataModel;

        protected CAtddMasterObj m_attdMasterObj;
        protected ValueWrapperInt m_atddCurrentMaster = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_atddDesiredMaster = new ValueWrapperInt(-1, true);

        /// <summary>
        /// The agent versions start at -1 and the product ID empty. UpdateAgentVersionValues
        /// replaces a value only when its text parses (or, for the product, is non-empty).
        /// UpdateSupportedFeaturesObj passes the stored versions on, so -1 reaches the features
        /// object when a version was never read.
        /// </summary>
        protected ValueWrapperInt m_localMajorAgentVersion = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_localMinorAgentVersion = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_remoteMajorAgentVersion = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_remoteMinorAgentVersion = new ValueWrapperInt(-1, true);
        protected ValueWrapperStr m_localProductID = new ValueWrapperStr(string.Empty, true);
        protected ValueWrapperStr m_remoteProductID = new ValueWrapperStr(string.Empty, true);
        protected ValueWrapperInt m_localOduSetMode = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_remoteOduSetMode = new ValueWrapperInt(-1, true);

        protected string m_localProductName = string.Empty;
        protected string m_remoteProductName = string.Empty;
        protected string m_localReadCommunity = string.Empty;
        protected string m_remoteReadCommunity = string.Empty;
        protected string m_localGeneralCookie = string.Empty;
        protected string m_remoteGeneralCookie = string.Empty;
        protected string m_localSysObejctId = string.Empty;
        protected string m_remoteSysObejctId = string.Empty;
        protected bool m_localTelnetOn;
        protected bool m_remoteTelnetOn;
        /// <summary>
        /// Both reboot times start as the construction time; this class never changes them
        /// afterwards.
        /// </summary>
        protected DateTime m_localRebootTime = DateTime.Now;
        protected DateTime m_remoteRebootTime = DateTime.Now;
        /// <summary>
        /// Stays -1 unless something else sets it; RadioFrameDurationValue returns it as is.
        /// </summary>
        protected int m_radioFrameDurationValue = -1;

        /// <summary>
        /// VLAN values stay -1 until UpdateVLANValues parses a number for that side, and keep their
        /// last parsed value when a later read does not parse.
        /// </summary>
        private int m_localVLANId = -1;
        private int m_remoteVLANId = -1;
        private int m_localVLANPriority = -1;
        private int m_remoteVLANPriority = -1;
        private int m_localHistoryEventsCounter;
        private int m_remoteHistoryEventsCounter;
        /// <summary>
        /// These start empty rather than null, and each update assigns a new object, so the
        /// accessors never return null. A list or table fetched earlier keeps its old content after
        /// an update.
        /// </summary>
        private List<STrap> m_localHistoryEvents = new List<STrap>();
        private List<STrap> m_remoteHistoryEvents = new List<STrap>();
        private Dictionary<int, string> m_localInterfaceTable = new Dictionary<int, string>();
        private Dictionary<int, string> m_remoteInterfaceTable = new Dictionary<int, string>();
        /// <summary>
        /// Null until the first UpdateIpParams or UpdateODUValues of that side creates the object;
        /// later calls update that same object in place.
        /// </summary>
        private CIPParamsObj m_localIPParamsObj;
        private CIPParamsObj m_remoteIPParamsObj;
        private CODU m_localODUObj;
        private CODU m_remoteODUObj;

        #endregion

        #region Events

        /// <summary>
        /// Raised through RaiseDeviceMonitorDataUpdated; nothing in this class calls that raiser
        /// itself.
        /// </summary>
        public event DeviceMonitorDataUpdatedEventHandler DeviceMonitorDataUpdated;
        /// <summary>
        /// Raised from UpdateSupportedFeaturesObj when the features object does not know the side's
        /// release and also flags it as not supported.
        /// </summary>
        public event UnsupportedReleaseEventHandler UnsupportedReleaseDetected;

        /// <summary>A query stage of one side was read and its values taken in.</summary>
        public event Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages> Updated;

        /// <summary>A query stage of one side got no (or an error) response.</summary>
        public event Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages> FailedGetData;

        /// <summary>The side may be written again (its reflections re-enable their controls).</summary>
        public event Action<GlobalConsts.eCommunityType> ReleaseReadonlyEvent;

        #endregion

        #region Construction and disposal

        /// <summary>
        /// Builds the empty value tables, attribute tables and repair queues, then the timer.
        /// InitMonitorQueryStages runs while m_OIDMonitorTable is still empty, so only MonitorQuery
        /// is added. Because the method is virtual, a subclass override runs here before the
        /// subclass constructor body. A later call, made after the monitor table is filled, adds
        /// the table's other stages.
        /// </summary>
        protected CDeviceManagerBase(ICommunicationAdapter p_BLNetwork)
        {
            m_BL_CLAdapterRef = p_BLNetwork;
            m_localAttributesValues = new Hashtable();
            m_remoteAttributesValues = new Hashtable();
            m_OIDMappingTable = new Dictionary<BLConsts.eObjFields, AttributeWrapper>();
            m_OIDMonitorTable = new Dictionary<BLConsts.eObjFields, AttributeWrapper>();
            m_localRepairQueue = new BLQueue<CBLQueryObj>();
            m_remoteRepairQueue = new BLQueue<CBLQueryObj>();

            // Example: a BackgroundInterval of 3000 gives 3000 ms. A null adapter, or an interval
            // of 0 or less, gives DEFAULT_MONITOR_INTERVAL, 5000 ms.
            m_monitorInterval = (p_BLNetwork != null && p_BLNetwork.BackgroundInterval > 0) ? p_BLNetwork.BackgroundInterval : DEFAULT_MONITOR_INTERVAL;
            m_scheduleTimer = new CTimer(m_monitorInterval);
            // The subscription is removed in Dispose before the timer is stopped, so this handler
            // is not left attached to a stopped timer.
            m_scheduleTimer.Fire += m_scheduleTimer_OnFire;
            InitMonitorQueryStages();
        }

        /// <summary>
        /// Follows the dispose pattern: the managed work is done in Dispose(true), and finalization
        /// is then suppressed.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The timer and the state machine are released only when disposing is true; m_disposed is
        /// set either way. The value tables and repair queues are left as they are, since
        /// freeResources is the method that clears them.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (m_disposed)
            {
                return;
            }
            if (disposing)
            {
                // Cleared first, so a tick already under way stops at its m_working check instead
                // of sending queries while the timer is torn down.
                m_working = false;
                if (m_scheduleTimer != null)
                {
                    m_scheduleTimer.Fire -= m_scheduleTimer_OnFire;
                    m_scheduleTimer.StopTimer();
                    m_scheduleTimer.Dispose();
                    m_scheduleTimer = null;
                }
                if (m_stateMachine != null)
                {
                    m_stateMachine.Dispose();
                }
            }
            m_disposed = true;
        }

        /// <summary>Drops the read values and the pending queries (the subclasses free their own).</summary>
        protected virtual void freeResources()
        {
            try
            {
                // The queues are cleared before the values, so nothing still waiting is sent for a
                // side whose values were dropped. The value keys go too; SendQuery registers them
                // again before the next read of a stage.
                if (m_localRepairQueue != null) m_localRepairQueue.Clear();
                if (m_remoteRepairQueue != null) m_remoteRepairQueue.Clear();
                if (m_localAttributesValues != null) m_localAttributesValues.Clear();
                if (m_remoteAttributesValues != null) m_remoteAttributesValues.Clear();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>Adapter subscriptions of the base (none; the subclasses keep theirs).</summary>
        protected virtual void RemoveHandlers() { }

        #endregion

        #region IDeviceReflectionManager members shared by the device managers

        public abstract CBasicDataObj BasicDataObj { get; }

        /// <summary>The manager's link state machine (CBLStateMachine or CGSSStateMachine).</summary>
        public IPassiveStateMachine BLStateMachine { get { return m_stateMachine; } }

        public ICommunicationAdapter CLAdapter { get { return m_BL_CLAdapterRef; } }

        public IChatDataModel ChatDataModel { get { return m_chatDataModel; } }

        /// <summary>
        /// Internal and virtual, so a subclass may return another object. The base returns
        /// m_attdMasterObj, which this class never assigns.
        /// </summary>
        internal virtual CAtddMasterObj AtddMasterObj { get { return m_attdMasterObj; } }

        /// <summary>Time between two monitor cycles, in milliseconds.</summary>
        public int MonitorInterval
        {
            get { return m_monitorInterval; }
            set
            {
                m_monitorInterval = value;
                // A change also reaches the running timer, so the new period applies without a
                // restart. StartWork hands the value to the timer again before starting it.
                if (m_scheduleTimer != null)
                {
                    m_scheduleTimer.MonitorInterval = value;
                }
            }
        }

        public int RadioFrameDurationValue { get { return m_radioFrameDurationValue; } }

        /// <summary>
        /// Starts polling the unit: the configuration stages of the local side are queued, the
        /// first monitor cycle is run, and the schedule timer sends the queues from then on.
        /// </summary>
        public virtual void StartWork()
        {
            try
            {
                // The order matters. m_working is set before anything is queued so that ticks are
                // allowed to send. InitQueryStages(true) queues the local configuration stages,
                // initial stages first, and RunMonitor puts the monitor stages behind them.
                // SendPendingQueries sends all of it before the timer takes over. The remote side
                // gets only what RunMonitor adds for it.
                m_working = true;
                m_isFirstTime = true;
                InitQueryStages(true);
                RunMonitor();
                SendPendingQueries();
                if (m_scheduleTimer != null)
                {
                    m_scheduleTimer.MonitorInterval = m_monitorInterval;
                    m_scheduleTimer.startTimer();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Empty in the base, so every interrupt is ignored unless a subclass overrides it.
        /// </summary>
        public virtual void RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes p_BLInterruptType, object p_data, GlobalConsts.eCommunityType p_communityType) { }

        protected void RaiseDeviceMonitorDataUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            // The delegate is copied first, so a handler removed on another thread between the
            // null check and the call cannot turn the call into a null reference. The other
            // raisers below follow the same pattern.
            DeviceMonitorDataUpdatedEventHandler handler = DeviceMonitorDataUpdated;
            if (handler != null)
            {
                handler(this, new DeviceMonitorDataUpdatedEventArgs(p_communityType));
            }
        }

        protected void RaiseUnsupportedReleaseDetected(GlobalConsts.eCommunityType p_communityType)
        {
            UnsupportedReleaseEventHandler handler = UnsupportedReleaseDetected;
            if (handler != null)
            {
                handler(this, new UnsupportedReleaseEventArgs(p_communityType));
            }
        }

        protected void RaiseQueryStageUpdated(GlobalConsts.eQueryStages p_queryStage, GlobalConsts.eCommunityType p_communityType)
        {
            // Handlers of Updated and FailedGetData get the side first and the stage second, the
            // reverse of the raisers' parameter order.
            var handler = Updated;
            if (handler != null)
            {
                handler(p_communityType, p_queryStage);
            }
        }

        protected void RaiseFailedGetData(GlobalConsts.eQueryStages p_queryStage, GlobalConsts.eCommunityType p_communityType)
        {
            var handler = FailedGetData;
            if (handler != null)
            {
                handler(p_communityType, p_queryStage);
            }
        }

        /// <summary>Tells the reflections of the side that it may be written again.</summary>
        protected void ReleaseReadonly(GlobalConsts.eCommunityType p_communityType)
        {
            var handler = ReleaseReadonlyEvent;
            if (handler != null)
            {
                handler(p_communityType);
            }
        }

        #endregion

        #region Steps the subclasses fill in

        /// <summary>
        /// The two abstract steps: CreateCbwObject builds one bandwidth entry of a side, and
        /// UpdateInternalData takes in an answered stage with its side and business-logic type.
        /// This class calls neither of them.
        /// </summary>
        protected abstract CCBWItemWrapper CreateCbwObject(int p_value, GlobalConsts.eCBWACSStates p_state, int p_cbwIndex, GlobalConsts.eCommunityType p_communityType);
        protected abstract void UpdateInternalData(GlobalConsts.eQueryStages p_queryStage, GlobalConsts.eCommunityType p_communityType, GlobalConsts.eBusinessLogicTypes p_BLType);

        /// <summary>
        /// Hooks with empty or neutral defaults. This class calls these of them: IsDataUpdateNeeded
        /// on each tick and after a write (a null result counts as empty), SearchSpecialCases
        /// before a write, CheckFeatureActivationStatus then UpdateMIBIndicesArrays after a known
        /// release, UpdateV3DestinationParams for each trap row, and
        /// GetNumberOfMaxAttributesPerQuery for the packet size.
        /// </summary>
        protected virtual void BasicDataUpdated(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual void CheckFeatureActivationStatus(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual List<GlobalConsts.eQueryStages> IsDataUpdateNeeded() { return new List<GlobalConsts.eQueryStages>(); }
        protected virtual bool IsRemoteTargetAccessible() { return false; }
        protected virtual bool IsSpecialAttributesIndicesCases(BLConsts.eObjFields p_key) { return false; }
        protected virtual void SearchSpecialCases(ref ArrayList p_objData) { }
        protected virtual void SendConnectionOff() { }
        protected virtual void StopMonitoring() { }
        protected virtual void UpdateBasicDataValues(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual void UpdateCBWValues(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual void UpdateInitialQueryValues(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual void UpdateMIBIndicesArrays(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual void UpdateMonitorDataValues(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual void UpdateQueryStages(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual void UpdateSiteConfigData(GlobalConsts.eCommunityType p_communityType) { }
        protected virtual void UpdateV3DestinationParams(Hashtable p_attributesValues, TrapHosts p_destinations, int p_index) { }
        /// <summary>
        /// SendQuery raises a result of 0 or less to 1, so such a stage goes out one variable per
        /// packet rather than failing.
        /// </summary>
        protected virtual int GetNumberOfMaxAttributesPerQuery(GlobalConsts.eQueryStages p_queryStage) { return MAX_ATTRIBUTES_PER_QUERY; }
        protected virtual void InitCBWMappingTable() { }

        #endregion

        #region Tables

        /// <summary>The index lists of the base attributes: "0" for scalars, and the fixed tables.</summary>
        protected virtual void InitMIBIndicesArrays()
        {
            // Must run before the tables are filled. AddBase gives every base wrapper
            // m_BasicMIBAttrIndices; if this list were still null those wrappers would get null
            // indices, and SendQuery and RegisterValueKeys skip a wrapper with null indices.
            m_BasicMIBAttrIndices = new List<string> { "0" };
            m_BasicMibIndex1 = new List<string> { "1" };
            m_HistoryEventsAttrIndicesLocal = new List<string>();
            m_HistoryEventsAttrIndicesRemote = new List<string>();
            // Example: rows 1 to 10 become the strings "1" to "10". The same list object goes to
            // both trap destination wrappers.
            m_trapHostsTableMIBAttrIndices = Enumerable.Range(1, TRAP_HOSTS_TABLE_SIZE).Select(i => i.ToString()).ToList();
            m_dfsLastDetectedTableMIBAttrIndices = Enumerable.Range(1, DFS_LAST_DETECTED_TABLE_SIZE).Select(i => i.ToString()).ToList();
            // The bandwidth index lists are kept if they already exist. The history lists above,
            // by contrast, are always replaced with new empty lists.
            if (m_CbwLocalMIBAttrIndices == null) m_CbwLocalMIBAttrIndices = new List<string>();
            if (m_CbwRemoteMIBAttrIndices == null) m_CbwRemoteMIBAttrIndices = new List<string>();
        }

        /// <summary>
        /// The configuration attributes that every unit has: the agent version and product id
        /// (read first, they decide the release mask) and the system group, the fields that the
        /// reflections set (site name, contact, reset, VLAN, NTP...).
        /// </summary>
        protected virtual void InitOIDMappingTable()
        {
            // The null check restores a table that was set to null. Since AddBase skips keys
            // already present, an entry registered before this call keeps its own wrapper instead
            // of the base one.
            if (m_OIDMappingTable == null)
            {
                m_OIDMappingTable = new Dictionary<BLConsts.eObjFields, AttributeWrapper>();
            }
            // The agent-version stage is one of the initial stages that InitQueryStages orders
            // first, so these values are asked for before the other configuration stages.
            GlobalConsts.eQueryStages agent = GlobalConsts.eQueryStages.AgentVersionQuery;
            GlobalConsts.eQueryStages site = GlobalConsts.eQueryStages.SiteConfigData;
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.eMajorAgentVersion, agent, ATTR_AGENT_MAJOR_VERSION);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.eMinorAgentVersion, agent, ATTR_AGENT_MINOR_VERSION);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.eProductID, agent, ATTR_ODU_PRODUCT_ID);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.LOCAL_SysObjectID, agent, ATTR_SYS_OBJECT);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.LOCAL_SysDescr, agent, ATTR_SYS_DESCR);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.LOCAL_SysName, agent, ATTR_SYS_NAME);

            AddBase(m_OIDMappingTable, BLConsts.eObjFields.SiteName, site, ATTR_BASIC_SITE_NAME);
            // ATTR_SYS_NAME is registered under two fields and two stages (LOCAL_SysName above,
            // SNMPsysName here). Both wrappers are scalars, so both answers land on the same
            // "sysName" value key.
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.SNMPsysName, site, ATTR_SYS_NAME);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.SNMPsysContact, site, ATTR_SYS_CONTACT);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.ODUVlanId, site, ATTR_VLAN_ID);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.ODUVlanPriority, site, ATTR_VLAN_PRIORITY);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.NTPServerIP, site, ATTR_NTP_SERVER_IP);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.NTPServerOffset, site, ATTR_NTP_OFFSET);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.OduSetMode, site, ATTR_ODU_SET_MODE);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.telnetFlag, site, ATTR_ODU_TELNET_ENABLE);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.generalCookie, site, ATTR_GENERAL_COOKIE);
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.agingTime, site, ATTR_IDU_AGING_TIME);
            // ODUReset belongs to SetCommand, a stage that InitQueryStages leaves out and
            // SetObjData does not read back. This class therefore never queues the reset attribute
            // for reading.
            AddBase(m_OIDMappingTable, BLConsts.eObjFields.ODUReset, GlobalConsts.eQueryStages.SetCommand, ATTR_ODU_RESET);
        }

        /// <summary>The monitor attributes that every unit has: site name, IP parameters, trap destinations.</summary>
        protected virtual void InitOIDMonitorTable()
        {
            if (m_OIDMonitorTable == null)
            {
                m_OIDMonitorTable = new Dictionary<BLConsts.eObjFields, AttributeWrapper>();
            }
            GlobalConsts.eQueryStages monitor = GlobalConsts.eQueryStages.MonitorQuery;
            // Each base monitor attribute is a scalar read with MonitorQuery, the one stage that
            // both sides' monitor cycles always contain.
            AddBase(m_OIDMonitorTable, BLConsts.eObjFields.eSiteName, monitor, ATTR_BASIC_SITE_NAME);
            AddBase(m_OIDMonitorTable, BLConsts.eObjFields.eSiteSysUpTime, monitor, ATTR_SYS_UP_TIME);
            AddBase(m_OIDMonitorTable, BLConsts.eObjFields.eIPAddress, monitor, ATTR_IP_ADDRESS);
            AddBase(m_OIDMonitorTable, BLConsts.eObjFields.eSubnetmask, monitor, ATTR_IP_MASK);
            AddBase(m_OIDMonitorTable, BLConsts.eObjFields.eDefaulGateway, monitor, ATTR_IP_GATEWAY);
            // Assigned through the indexer, unlike AddBase, so these two rows replace any entry
            // put there first. They are read at all ten trap table rows with the all-releases mask
            // and the Fast monitor type.
            m_OIDMonitorTable[BLConsts.eObjFields.eSiteHostIp] = new AttributeWrapper(monitor, ATTR_TRAP_HOST_IP, m_trapHostsTableMIBAttrIndices, null, ALL_RELEASES_MASK, eMonitorAttrType.eMonitorAttrTypeFast);
            m_OIDMonitorTable[BLConsts.eObjFields.eSiteHostPort] = new AttributeWrapper(monitor, ATTR_TRAP_HOST_PORT, m_trapHostsTableMIBAttrIndices, null, ALL_RELEASES_MASK, eMonitorAttrType.eMonitorAttrTypeFast);
        }

        /// <summary>
        /// Every base attribute is a scalar that shares m_BasicMIBAttrIndices and carries the
        /// all-releases mask, so the release check in EnableAttributeSupport keeps it on whatever
        /// the release.
        /// </summary>
        private void AddBase(Dictionary<BLConsts.eObjFields, AttributeWrapper> p_table, BLConsts.eObjFields p_key, GlobalConsts.eQueryStages p_stage, string p_attribute)
        {
            // The indexer (not Add) lets a subclass that registers the same field first keep it.
            if (!p_table.ContainsKey(p_key))
            {
                p_table[p_key] = new AttributeWrapper(p_stage, p_attribute, m_BasicMIBAttrIndices, null, ALL_RELEASES_MASK);
            }
        }

        /// <summary>The value tables start empty; every attribute of the two tables gets its key in
        /// <see cref="EnableFirstAttributesSupport"/>, after the subclasses registered theirs.</summary>
        protected virtual void InitAttributesValuesTable()
        {
            if (m_localAttributesValues == null) m_localAttributesValues = new Hashtable();
            if (m_remoteAttributesValues == null) m_remoteAttributesValues = new Hashtable();
        }

        /// <summary>Registers one key in both value tables (the responses only fill registered keys);
        /// a key without a value reads as empty text until its stage is answered.</summary>
        protected void AddAttrebuteValueBoth(string p_key, object p_value)
        {
            // Example: AddAttrebuteValueBoth("x", null) stores "" on both sides. A key that
            // already exists on a side keeps its value there, so this never overwrites a value
            // that was read.
            p_value = p_value ?? string.Empty;
            if (!m_localAttributesValues.ContainsKey(p_key))
            {
                m_localAttributesValues.Add(p_key, p_value);
            }
            if (!m_remoteAttributesValues.ContainsKey(p_key))
            {
                m_remoteAttributesValues.Add(p_key, p_value);
            }
        }

        /// <summary>The key under which a value of the attribute at this index is kept.</summary>
        protected string AttributeKey(AttributeWrapper p_wrapper, List<string> p_indices, string p_index)
        {
            // Examples: "sysName" with the shared list and index "0" gives "sysName". A trap row
            // list with index "3" gives ATTR_TRAP_HOST_IP + "3". A one-entry list {"1"} gives the
            // name + "1", the form UpdateODUValues uses for the MAC address key.
            bool scalar = p_index == "0" && (p_indices == m_BasicMIBAttrIndices || p_indices.Count == 1);
            return scalar ? p_wrapper.MIBAttributeName : p_wrapper.MIBAttributeName + p_index;
        }

        /// <summary>
        /// Before the unit's release is known every attribute counts as supported on both sides, so
        /// the first reads (agent version, product, link status) go out; the release mask narrows
        /// this once the agent version is read. Every attribute also gets its value keys here.
        /// </summary>
        protected void EnableFirstAttributesSupport()
        {
            // Sets the flags directly, without the release filter that EnableAttributeSupport
            // applies. Every key of both sides is registered with an empty string, and keys that
            // exist already keep their values.
            try
            {
                foreach (AttributeWrapper wrapper in AllWrappers())
                {
                    wrapper.SupportedLocal = true;
                    wrapper.SupportedRemote = true;
                    RegisterValueKeys(wrapper, true);
                    RegisterValueKeys(wrapper, false);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// A registered but unanswered key holds "". RetrieveStringResult reports it as found,
        /// hence the Length &gt; 0 checks in the updaters, while RetrieveIntResult fails to parse
        /// it. The loop runs over a copy of the index list, so a change to the shared list cannot
        /// break the enumeration.
        /// </summary>
        private void RegisterValueKeys(AttributeWrapper p_wrapper, bool p_isLocal)
        {
            List<string> indices = IndicesOf(p_wrapper, p_isLocal);
            Hashtable values = p_isLocal ? m_localAttributesValues : m_remoteAttributesValues;
            if (indices == null || values == null)
            {
                return;
            }
            foreach (string index in indices.ToList())
            {
                string key = AttributeKey(p_wrapper, indices, index);
                if (!values.ContainsKey(key))
                {
                    values.Add(key, string.Empty);
                }
            }
        }

        private List<string> IndicesOf(AttributeWrapper p_wrapper, bool p_isLocal)
        {
            // A wrapper without its own remote index list is read on the remote unit at the same
            // rows as on the local one.
            return p_isLocal ? p_wrapper.AttrIndices : (p_wrapper.AttrIndicesRemote ?? p_wrapper.AttrIndices);
        }

        /// <summary>
        /// A new snapshot of both tables on every call, the configuration table first. A field
        /// present in both tables yields two wrappers. SendQuery, StageOf and HasAttributes scan
        /// all the attributes each time they run.
        /// </summary>
        private IEnumerable<AttributeWrapper> AllWrappers()
        {
            IEnumerable<AttributeWrapper> mapping = m_OIDMappingTable != null ? m_OIDMappingTable.Values : Enumerable.Empty<AttributeWrapper>();
            IEnumerable<AttributeWrapper> monitor = m_OIDMonitorTable != null ? m_OIDMonitorTable.Values : Enumerable.Empty<AttributeWrapper>();
            return mapping.Concat(monitor).ToList();
        }

        /// <summary>
        /// Turns the support of an attribute (or of a whole group: type_monitor = the monitor table,
        /// type_configuration = the configuration table, type_initial_configuration = its first
        /// stages) on or off for one side. Turning on keeps to the side's release mask once known.
        /// </summary>
        protected void EnableAttributeSupport(GlobalConsts.eCommunityType p_communityType, BLConsts.eObjFields p_field, bool p_enable = true)
        {
            try
            {
                // The three type_ values select whole groups. Any other field is looked up in both
                // tables, so it may match one wrapper, two, or none; with none, nothing changes.
                bool isLocal = IsLocal(p_communityType);
                IEnumerable<AttributeWrapper> wrappers;
                switch (p_field)
                {
                    case BLConsts.eObjFields.type_monitor:
                        wrappers = m_OIDMonitorTable.Values.ToList();
                        break;
                    case BLConsts.eObjFields.type_configuration:
                        wrappers = m_OIDMappingTable.Values.ToList();
                        break;
                    case BLConsts.eObjFields.type_initial_configuration:
                        wrappers = m_OIDMappingTable.Values.Where(w => IsInitialStage(w.QueryStage)).ToList();
                        break;
                    default:
                        var list = new List<AttributeWrapper>();
                        AttributeWrapper found;
                        if (m_OIDMappingTable.TryGetValue(p_field, out found)) list.Add(found);
                        if (m_OIDMonitorTable.TryGetValue(p_field, out found)) list.Add(found);
                        wrappers = list;
                        break;
                }

                CSupportedFeaturesObj features = isLocal ? m_localSupportedFeaturesObj : m_remoteSupportedFeaturesObj;
                foreach (AttributeWrapper wrapper in wrappers)
                {
                    // Worked example: base attributes carry the all-bits mask -1, so any non-zero
                    // release mask overlaps it and they stay on. A wrapper masked 4 on a release
                    // masked 3 gives 4 & 3 = 0 and is switched off. With no features object or a
                    // zero mask nothing is filtered, and with p_enable false every selected
                    // wrapper goes off.
                    bool supported = p_enable && (features == null || features.SupportedMask == 0 || (wrapper.Mask & features.SupportedMask) != 0);
                    if (isLocal)
                    {
                        wrapper.SupportedLocal = supported;
                    }
                    else
                    {
                        wrapper.SupportedRemote = supported;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>Turns the polling of the configuration attributes of one side on or off.</summary>
        protected void ActivateConfigurationAttributes(GlobalConsts.eCommunityType p_communityType, bool p_activate = true)
        {
            // Only the configuration table is switched; monitor attributes keep their activation.
            // SendQuery requires both the activated flag and the supported flag of the side.
            bool isLocal = IsLocal(p_communityType);
            foreach (AttributeWrapper wrapper in m_OIDMappingTable.Values)
            {
                if (isLocal)
                {
                    wrapper.ActivatedLocal = p_activate;
                }
                else
                {
                    wrapper.ActivatedRemote = p_activate;
                }
            }
        }

        private static bool IsInitialStage(GlobalConsts.eQueryStages p_stage)
        {
            // These are the stages that InitQueryStages puts first and that
            // type_initial_configuration selects.
            return p_stage == GlobalConsts.eQueryStages.AgentVersionQuery ||
                   p_stage == GlobalConsts.eQueryStages.InitialConfiguration ||
                   p_stage == GlobalConsts.eQueryStages.InitialQuery ||
                   p_stage == GlobalConsts.eQueryStages.QUERY_STAGE_ONE;
        }

        /// <summary>
        /// Reads the side's release (agent version) into its supported-features object and sets the
        /// support of every attribute from the release mask. A release the object does not know
        /// keeps the current support and is reported through UnsupportedReleaseDetected.
        /// </summary>
        protected virtual bool UpdateSupportedFeaturesObj(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool isLocal = IsLocal(p_communityType);
                CSupportedFeaturesObj features = isLocal ? m_localSupportedFeaturesObj : m_remoteSupportedFeaturesObj;
                if (features == null)
                {
                    // Without a features object for the side the release cannot be judged. False
                    // makes UpdateAgentVersionValues skip its follow-up steps.
                    return false;
                }
                int major = isLocal ? m_localMajorAgentVersion.AttrValue : m_remoteMajorAgentVersion.AttrValue;
                int minor = isLocal ? m_localMinorAgentVersion.AttrValue : m_remoteMinorAgentVersion.AttrValue;
                // The versions are -1 if they were never read. An unknown release leaves every
                // wrapper's support as it was, and the event fires only when the object also
                // reports ReleaseNotSupported.
                bool known = features.UpdateSupportedFeatures(major, minor);
                if (!known)
                {
                    if (features.ReleaseNotSupported)
                    {
                        RaiseUnsupportedReleaseDetected(p_communityType);
                    }
                    return false;
                }

                GlobalConsts.eCommunityType side = isLocal ? GlobalConsts.eCommunityType.Local : GlobalConsts.eCommunityType.Remote;
                foreach (AttributeWrapper wrapper in AllWrappers())
                {
                    // Every wrapper of both tables gets the side, as Local or Remote, and the
                    // release mask, including wrappers whose stage this side never reads.
                    wrapper.UpdateMask(side, features.SupportedMask);
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        #endregion

        #region Query stages and the repair queues

        /// <summary>
        /// Every stage of the configuration table becomes a query stage of the side (both sides, or
        /// the local one only), and all of them are queued to be read.
        /// </summary>
        protected virtual void InitQueryStages()
        {
            InitQueryStages(false);
        }

        protected void InitQueryStages(bool p_localOnly)
        {
            try
            {
                // Distinct keeps each stage once, in first-seen order, and OrderBy is a stable
                // sort. The initial stages therefore come first in their own order, followed by
                // the rest. SetCommand is left out because it only carries writes.
                List<GlobalConsts.eQueryStages> stages = m_OIDMappingTable.Values
                    .Select(w => w.QueryStage)
                    .Where(s => s != GlobalConsts.eQueryStages.SetCommand)
                    .Distinct()
                    .OrderBy(s => IsInitialStage(s) ? 0 : 1)
                    .ToList();

                m_localQueryStages.Clear();
                m_localQueryStages.AddRange(stages);
                m_bLocalQueryStagesUpdated = false;
                foreach (GlobalConsts.eQueryStages stage in stages)
                {
                    SetRepairItem(stage, true);
                }

                // With p_localOnly false, the remote monitor stages are queued ahead of the remote
                // configuration stages. The local side gets only configuration stages here;
                // RunMonitor adds its monitor stages.
                if (!p_localOnly)
                {
                    m_remoteQueryStages.Clear();
                    m_remoteQueryStages.AddRange(stages);
                    m_bRemoteQueryStagesUpdated = false;
                    // The remote monitor goes first: its basic data (link state, current
                    // bandwidth) is what the stages' updaters read.
                    foreach (GlobalConsts.eQueryStages stage in m_remoteMonitorQueryStages.ToList())
                    {
                        SetRepairItem(stage, false);
                    }
                    foreach (GlobalConsts.eQueryStages stage in stages)
                    {
                        SetRepairItem(stage, false);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>Each side's monitor cycle reads the monitor stage; the local side also the other stages of the monitor table (the 2000 site monitor).</summary>
        protected virtual void InitMonitorQueryStages()
        {
            // The lists are cleared rather than replaced, so a reference taken earlier stays
            // valid, and each call rebuilds them from the current monitor table. Example: monitor
            // entries in MonitorQuery and one other stage give the local list {MonitorQuery, that
            // stage}. The remote list is always just {MonitorQuery}.
            if (m_localMonitorQueryStages == null)
            {
                m_localMonitorQueryStages = new List<GlobalConsts.eQueryStages>();
            }
            else
            {
                m_localMonitorQueryStages.Clear();
            }
            m_localMonitorQueryStages.Add(GlobalConsts.eQueryStages.MonitorQuery);
            if (m_OIDMonitorTable != null)
            {
                m_localMonitorQueryStages.AddRange(m_OIDMonitorTable.Values.Select(w => w.QueryStage).Distinct().Where(s => s != GlobalConsts.eQueryStages.MonitorQuery));
            }

            if (m_remoteMonitorQueryStages == null)
            {
                m_remoteMonitorQueryStages = new List<GlobalConsts.eQueryStages>();
            }
            else
            {
                m_remoteMonitorQueryStages.Clear();
            }
            m_remoteMonitorQueryStages.Add(GlobalConsts.eQueryStages.MonitorQuery);
        }

        /// <summary>One monitor cycle: the monitor stages of the local side (and of the remote side
        /// while it is monitored) are queued.</summary>
        protected virtual void RunMonitor()
        {
            try
            {
                // It only queues. StartWork and the tick call SendPendingQueries right after, and
                // that call does the sending.
                foreach (GlobalConsts.eQueryStages stage in m_localMonitorQueryStages.ToList())
                {
                    SetRepairItem(stage, true);
                }
                if (!m_bRemoteMonitorIgnore)
                {
                    foreach (GlobalConsts.eQueryStages stage in m_remoteMonitorQueryStages.ToList())
                    {
                        SetRepairItem(stage, false);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>Monitor attributes start from the base set on the side (the subclasses add theirs).</summary>
        protected virtual void AjustMonitorToBase(GlobalConsts.eCommunityType p_communityType)
        {
            // Goes through EnableAttributeSupport, so the release filter still applies. As this
            // class builds them, these seven entries carry the all-releases mask and come on for
            // any release mask.
            foreach (BLConsts.eObjFields key in new[] { BLConsts.eObjFields.eSiteName, BLConsts.eObjFields.eSiteSysUpTime,
                         BLConsts.eObjFields.eIPAddress, BLConsts.eObjFields.eSubnetmask, BLConsts.eObjFields.eDefaulGateway,
                         BLConsts.eObjFields.eSiteHostIp, BLConsts.eObjFields.eSiteHostPort })
            {
                EnableAttributeSupport(p_communityType, key, true);
            }
        }

        /// <summary>Queues a stage to be read from one side. A stage already waiting is not queued twice.</summary>
        protected void SetRepairItem(GlobalConsts.eQueryStages p_queryStage, bool p_isLocal)
        {
            // A request made without a flag counts as a one-off read (eSingle).
            SetRepairItem(p_queryStage, p_isLocal, true);
        }

        /// <param name="p_isSingle">false for a stage of the regular cycle (read again later), true for a one-off read.</param>
        protected void SetRepairItem(GlobalConsts.eQueryStages p_queryStage, bool p_isLocal, bool p_isSingle)
        {
            // The flag travels with the entry and becomes the business-logic type of every packet
            // that SendQuery builds: eSingle when true, BL_auto_manual when false.
            BLQueue<CBLQueryObj> queue = p_isLocal ? m_localRepairQueue : m_remoteRepairQueue;
            if (queue == null)
            {
                return;
            }
            queue.Enqueue(new CBLQueryObj(p_queryStage, p_isSingle));
        }

        /// <summary>Every configuration stage of both sides is queued to be read again.</summary>
        protected void LoadAllQueriesForRepair()
        {
            try
            {
                // Uses the stage lists left by the last InitQueryStages. The remote stages are
                // queued only while the remote side is monitored.
                foreach (GlobalConsts.eQueryStages stage in m_localQueryStages.ToList())
                {
                    SetRepairItem(stage, true);
                }
                if (!m_bRemoteMonitorIgnore)
                {
                    foreach (GlobalConsts.eQueryStages stage in m_remoteQueryStages.ToList())
                    {
                        SetRepairItem(stage, false);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>A stage that got no answer is read again, up to MAX_QUERY_RETRIES times in a row.</summary>
        protected void HandleQueryFailure(GlobalConsts.eQueryStages p_queryStage, bool p_isLocal)
        {
            try
            {
                // Worked example: the first failure of a local MonitorQuery finds no entry, so the
                // count becomes 1, is stored as "LMonitorQuery", and the stage is queued again.
                // The fourth failure in a row gives 4 > 3, so the entry is removed and nothing is
                // queued. The next failure then starts again from 1.
                string key = (p_isLocal ? "L" : "R") + p_queryStage;
                int failures;
                m_queryFailures.TryGetValue(key, out failures);
                failures++;
                if (failures > MAX_QUERY_RETRIES || !HasAttributes(p_queryStage))
                {
                    m_queryFailures.Remove(key);
                    return;
                }
                m_queryFailures[key] = failures;
                SetRepairItem(p_queryStage, p_isLocal);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// A stage that no attribute of either table belongs to is dropped at its first failure
        /// rather than retried.
        /// </summary>
        private bool HasAttributes(GlobalConsts.eQueryStages p_queryStage)
        {
            return AllWrappers().Any(w => w.QueryStage == p_queryStage);
        }

        /// <summary>
        /// Timer tick: a due monitor cycle is run, then the waiting stages are sent. The subclasses
        /// add the scheduled actions they handle.
        /// </summary>
        protected virtual void m_scheduleTimer_OnFire(object sender, FireEventArgs e)
        {
            try
            {
                // Ticks before StartWork or after Dispose do nothing.
                if (!m_working)
                {
                    return;
                }
                // A tick whose counter has reached zero or less runs a monitor cycle first; other
                // ticks only send what is waiting. A null argument skips the cycle.
                if (e != null && e.MonitorCounter <= 0)
                {
                    RunMonitor();
                }
                // A manager with nothing to repair may answer null (the GSS manager).
                foreach (GlobalConsts.eQueryStages stage in IsDataUpdateNeeded() ?? new List<GlobalConsts.eQueryStages>())
                {
                    // On a tick, the stages the subclass asks for are queued for the local side
                    // only.
                    SetRepairItem(stage, true);
                }
                SendPendingQueries();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>Sends every waiting stage of both sides.</summary>
        protected void SendPendingQueries()
        {
            // The local queue is always drained before the remote one within a single pass.
            lock (m_sendLock)
            {
                SendQueue(m_localRepairQueue, true);
                SendQueue(m_remoteRepairQueue, false);
            }
        }

        private void SendQueue(BLQueue<CBLQueryObj> p_queue, bool p_isLocal)
        {
            if (p_queue == null)
            {
                return;
            }
            CBLQueryObj query;
            // The loop ends when Dequeue gives null, which it treats as the queue being empty.
            while ((query = p_queue.Dequeue()) != null)
            {
                SendQuery(query.QueryType, p_isLocal, query.IsSingle);
            }
        }

        /// <summary>
        /// Reads one stage from one side: the supported and activated attributes of the stage (with
        /// all their indices) go out in packets of GetNumberOfMaxAttributesPerQuery variables.
        /// </summary>
        protected bool SendQuery(GlobalConsts.eQueryStages p_queryStage, bool p_isLocal, bool p_isSingle)
        {
            try
            {
                if (m_BL_CLAdapterRef == null)
                {
                    // No adapter means nothing can be sent. False is returned, and the stage is
                    // not put back into any queue.
                    return false;
                }
                var variables = new List<string>();
                foreach (AttributeWrapper wrapper in AllWrappers())
                {
                    // wrapper.Activated is checked first, as a switch for both sides. The side's
                    // own activated and supported flags follow.
                    if (wrapper.QueryStage != p_queryStage || !wrapper.Activated)
                    {
                        continue;
                    }
                    bool on = p_isLocal ? (wrapper.ActivatedLocal && wrapper.SupportedLocal) : (wrapper.ActivatedRemote && wrapper.SupportedRemote);
                    List<string> indices = IndicesOf(wrapper, p_isLocal);
                    if (!on || indices == null || string.IsNullOrEmpty(wrapper.MIBAttributeName))
                    {
                        continue;
                    }
                    // The side's value keys are registered just before the request. This also
                    // covers attributes and rows added after EnableFirstAttributesSupport, such as
                    // the history rows.
                    RegisterValueKeys(wrapper, p_isLocal);
                    foreach (string index in indices.ToList())
                    {
                        // Variables have the form "name|index", for example "sysName|0". A name
                        // and index that already occur, as when one MIB name is mapped twice, are
                        // added only once.
                        string variable = wrapper.MIBAttributeName + "|" + index;
                        if (!variables.Contains(variable))
                        {
                            variables.Add(variable);
                        }
                    }
                }
                // Nothing to ask, for example because every attribute of the stage is unsupported
                // on this side. No packet is sent, and false is returned.
                if (variables.Count == 0)
                {
                    return false;
                }

                // Worked example: 45 variables with 20 per packet give (45 + 19) / 20 = 3 packets
                // of 20, 20 and 5. Their PacketIndex runs 1, 2, 3 with PacketTotal 3. Math.Max
                // keeps a hook result of 0 from dividing by zero.
                int perPacket = Math.Max(1, GetNumberOfMaxAttributesPerQuery(p_queryStage));
                int total = (variables.Count + perPacket - 1) / perPacket;
                for (int packet = 0; packet < total; packet++)
                {
                    var communication = new SSNMPCommunication
                    {
                        Variables = variables.Skip(packet * perPacket).Take(perPacket).ToList(),
                        QueryStage = p_queryStage,
                        BLType = p_isSingle ? GlobalConsts.eBusinessLogicTypes.eSingle : GlobalConsts.eBusinessLogicTypes.BL_auto_manual,
                        CommunityType = p_isLocal ? GlobalConsts.eCommunityType.Local : GlobalConsts.eCommunityType.Remote,
                        IsAsinc = true,
                        PacketIndex = packet + 1,
                        PacketTotal = total
                    };
                    // Each packet is its own asynchronous request. True only means that the
                    // packets were handed over, not that they were answered.
                    m_BL_CLAdapterRef.GetDataAsynch(communication);
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>The stage in which the attribute of this MIB name is read (or None).</summary>
        protected GlobalConsts.eQueryStages StageOf(string p_attributeName)
        {
            AttributeWrapper wrapper = AllWrappers().FirstOrDefault(w => w.MIBAttributeName == p_attributeName);
            return wrapper != null ? wrapper.QueryStage : GlobalConsts.eQueryStages.NONE;
        }

        #endregion

        #region Writing to the unit

        /// <summary>
        /// Writes the changed attributes (CObjItem: field, value, index) to one side in one SNMP
        /// set, then queues the stages that hold them so that they are read back.
        /// </summary>
        internal bool SetObjData(ref ArrayList p_objData, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // An empty or null list, or no adapter, gives false with nothing written and
                // nothing read back.
                if (p_objData == null || p_objData.Count == 0 || m_BL_CLAdapterRef == null)
                {
                    return false;
                }
                // Runs before the loop and receives the list by reference, so it can change or
                // replace what gets written.
                SearchSpecialCases(ref p_objData);

                bool isLocal = IsLocal(p_communityType);
                var variables = new List<string>();
                var stages = new List<GlobalConsts.eQueryStages>();
                foreach (object item in p_objData)
                {
                    var objItem = item as CObjItem;
                    if (objItem == null)
                    {
                        continue;
                    }
                    BLConsts.eObjFields field = (BLConsts.eObjFields)objItem.Key;
                    AttributeWrapper wrapper;
                    // The configuration table is searched first, then the monitor table. An
                    // unmapped field is logged and skipped while the rest of the list still goes
                    // out.
                    if (!m_OIDMappingTable.TryGetValue(field, out wrapper) && !m_OIDMonitorTable.TryGetValue(field, out wrapper))
                    {
                        ErrorLogger.addToLog("Attribute is not mapped to a MIB object: " + field, "SetObjData", LogLevel.Error);
                        continue;
                    }
                    if (string.IsNullOrEmpty(objItem.MibObjectId))
                    {
                        // The wrapper's name is used only when the item brings no object ID, so an
                        // ID that the caller set is kept.
                        objItem.MibObjectId = wrapper.MIBAttributeName;
                    }
                    string variable = BLMethods.BuildAttribute(objItem, true);
                    if (string.IsNullOrEmpty(variable))
                    {
                        // An item for which BuildAttribute yields no text is skipped without a log
                        // entry.
                        continue;
                    }
                    variables.Add(variable);
                    if (!stages.Contains(wrapper.QueryStage))
                    {
                        // Each stage is recorded once, so an edit touching several fields of
                        // SiteConfigData queues that stage a single time.
                        stages.Add(wrapper.QueryStage);
                    }
                }
                if (variables.Count == 0)
                {
                    return false;
                }

                // All items go out in one synchronous set (IsAsinc false), so the single status
                // returned by SetData stands for the whole list.
                var communication = new SSNMPCommunication
                {
                    Variables = variables,
                    QueryStage = GlobalConsts.eQueryStages.SetCommand,
                    BLType = GlobalConsts.eBusinessLogicTypes.BL_SET_REQUEST,
                    CommunityType = isLocal ? GlobalConsts.eCommunityType.Local : GlobalConsts.eCommunityType.Remote,
                    IsAsinc = false
                };
                GlobalConsts.ErrorStatusSNMP status = m_BL_CLAdapterRef.SetData(communication);
                bool ok = status == GlobalConsts.ErrorStatusSNMP.NO_ERROR;
                if (!ok)
                {
                    ErrorLogger.addToLog("SNMP set failed: " + status, "SetObjData", LogLevel.Error);
                }

                // What was written is read back (also after a failure, so the screens show the
                // unit's values).
                foreach (GlobalConsts.eQueryStages stage in stages.Concat(IsDataUpdateNeeded() ?? new List<GlobalConsts.eQueryStages>()).Distinct())
                {
                    // SetCommand stages are not read back; writing ODUReset alone therefore queues
                    // nothing. Stages from IsDataUpdateNeeded are queued for the side that was
                    // written, unlike on a tick.
                    if (stage != GlobalConsts.eQueryStages.SetCommand)
                    {
                        SetRepairItem(stage, isLocal);
                    }
                }
                // The read-back is sent at once rather than on the next tick. The return value
                // reflects only the set status.
                SendPendingQueries();
                return ok;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        #endregion

        #region Values taken from the tables

        protected static bool IsLocal(GlobalConsts.eCommunityType p_communityType)
        {
            // Any value other than Local counts as the remote side throughout this class.
            return p_communityType == GlobalConsts.eCommunityType.Local;
        }

        protected Hashtable ValuesOf(GlobalConsts.eCommunityType p_communityType)
        {
            return IsLocal(p_communityType) ? m_localAttributesValues : m_remoteAttributesValues;
        }

        protected bool RetrieveIntResult(Hashtable p_values, string p_key, out int p_result)
        {
            // An absent key or null value gives false with -1. A present value that is not a
            // number gives false with 0, because int.TryParse sets 0 when it fails. Example: "" in
            // a registered, unanswered key gives false and 0.
            p_result = INVALID_ATTRIBUTE_VALUE;
            if (p_values == null || !p_values.ContainsKey(p_key) || p_values[p_key] == null)
            {
                return false;
            }
            return int.TryParse(p_values[p_key].ToString(), out p_result);
        }

        protected bool RetrieveStringResult(Hashtable p_values, string p_key, out string p_result)
        {
            // Unlike the int version, any present non-null value counts as found, including "".
            // Callers that need real text also check Length.
            p_result = string.Empty;
            if (p_values == null || !p_values.ContainsKey(p_key) || p_values[p_key] == null)
            {
                return false;
            }
            p_result = p_values[p_key].ToString();
            return true;
        }

        /// <summary>
        /// The agent version and product of the side: they set its release mask, and the release's
        /// attributes are turned on.
        /// </summary>
        protected void UpdateAgentVersionValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool isLocal = IsLocal(p_communityType);
                Hashtable values = ValuesOf(p_communityType);
                int intValue;
                string strValue;
                // A value is stored only when it parses, or when it is non-empty for the two
                // strings; otherwise the previous one stays. The release check then runs on
                // whatever versions are stored.
                if (RetrieveIntResult(values, ATTR_AGENT_MAJOR_VERSION, out intValue))
                {
                    BasicValueWrapper.IsValueChanged(isLocal ? m_localMajorAgentVersion : m_remoteMajorAgentVersion, intValue);
                }
                if (RetrieveIntResult(values, ATTR_AGENT_MINOR_VERSION, out intValue))
                {
                    BasicValueWrapper.IsValueChanged(isLocal ? m_localMinorAgentVersion : m_remoteMinorAgentVersion, intValue);
                }
                if (RetrieveStringResult(values, ATTR_ODU_PRODUCT_ID, out strValue) && strValue.Length > 0)
                {
                    BasicValueWrapper.IsValueChanged(isLocal ? m_localProductID : m_remoteProductID, strValue);
                }
                if (RetrieveStringResult(values, ATTR_SYS_OBJECT, out strValue) && strValue.Length > 0)
                {
                    if (isLocal) m_localSysObejctId = strValue; else m_remoteSysObejctId = strValue;
                }

                // Only a known release goes on to CheckFeatureActivationStatus and then
                // UpdateMIBIndicesArrays, in that order.
                if (UpdateSupportedFeaturesObj(p_communityType))
                {
                    CheckFeatureActivationStatus(p_communityType);
                    UpdateMIBIndicesArrays(p_communityType);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>The management IP parameters and the trap destinations of the side.</summary>
        protected void UpdateIpParams(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool isLocal = IsLocal(p_communityType);
                Hashtable values = ValuesOf(p_communityType);
                string ip, mask, gateway;
                // The results are not checked: an absent address, mask or gateway becomes "" in
                // the IP object.
                RetrieveStringResult(values, ATTR_IP_ADDRESS, out ip);
                RetrieveStringResult(values, ATTR_IP_MASK, out mask);
                RetrieveStringResult(values, ATTR_IP_GATEWAY, out gateway);

                var hosts = new List<TrapHosts>();
                foreach (string index in m_trapHostsTableMIBAttrIndices)
                {
                    string hostIp, hostPort;
                    // A row is skipped only when its IP key is absent. A registered row still
                    // unanswered gives a host with an empty IP. Example: rows 1 to 10 registered
                    // and only row 2 answered give ten hosts, and hosts[0] is row 1 with an empty
                    // IP.
                    if (!RetrieveStringResult(values, ATTR_TRAP_HOST_IP + index, out hostIp))
                    {
                        continue;
                    }
                    RetrieveStringResult(values, ATTR_TRAP_HOST_PORT + index, out hostPort);
                    var host = new TrapHosts { Index = Convert.ToInt32(index), IP = hostIp, Port = hostPort };
                    // Called once per kept row with the side's whole value table; the base version
                    // does nothing.
                    UpdateV3DestinationParams(values, host, Convert.ToInt32(index));
                    hosts.Add(host);
                }
                // The first kept row's IP serves as the single trap destination, or "" when no row
                // was kept.
                string trapDestination = hosts.Count > 0 ? hosts[0].IP : string.Empty;

                CIPParamsObj ipParams = isLocal ? m_localIPParamsObj : m_remoteIPParamsObj;
                // Created on the first update of the side and updated in place afterwards, so a
                // reference taken from get_IPParamsObj stays current. The trap host list is
                // replaced each time.
                if (ipParams == null)
                {
                    ipParams = new CIPParamsObj(ip, gateway, mask, trapDestination);
                    if (isLocal) m_localIPParamsObj = ipParams; else m_remoteIPParamsObj = ipParams;
                }
                else
                {
                    ipParams.UpdateData(ip, gateway, mask, trapDestination);
                }
                ipParams.TrapHosts = hosts;

                // The other side's object learns this side's IP. If the other side has not been
                // read yet, nothing is passed, and its next update does not pick this IP up until
                // this side updates again.
                CIPParamsObj opposite = isLocal ? m_remoteIPParamsObj : m_localIPParamsObj;
                if (opposite != null)
                {
                    opposite.UpdateOppositeIP(ip);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>The outdoor unit's inventory (product, revisions, serial number, capacity, CPU).</summary>
        protected void UpdateODUValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool isLocal = IsLocal(p_communityType);
                Hashtable values = ValuesOf(p_communityType);
                var data = new SODUInventoryData();
                string text;
                int cpu;
                // The product type falls back to the product name when the type is absent or
                // empty, and to "" when both are absent.
                data.ProductType = RetrieveStringResult(values, ATTR_ODU_PRODUCT_TYPE, out text) && text.Length > 0 ? text
                                 : (RetrieveStringResult(values, ATTR_PRODUCT_NAME, out text) ? text : string.Empty);
                data.ODUHWRevision = RetrieveStringResult(values, ATTR_ODU_HW_REV, out text) ? text : string.Empty;
                data.ODUSWRevision = RetrieveStringResult(values, ATTR_ODU_SW_REV, out text) ? text : string.Empty;
                data.ODUSerialNumber = RetrieveStringResult(values, ATTR_ODU_SERIAL_NUMBER, out text) ? text : string.Empty;
                data.ODUAggregatedCapacity = RetrieveStringResult(values, ATTR_ODU_AGGREGATED_CAPACITY, out text) ? text : string.Empty;
                // The MAC address is read from row "1" of its table.
                data.ODUMacAddress = RetrieveStringResult(values, ATTR_ODU_MAC_ADDRESS + "1", out text) ? text : string.Empty;
                // The CPU id is set only when its text parses as a number; otherwise it keeps its
                // default in the new SODUInventoryData.
                if (RetrieveIntResult(values, ATTR_CPU_ID, out cpu))
                {
                    data.CPUId = (GlobalConsts.eCPUId)cpu;
                }
                // The stored product name changes only when a non-empty name was read.
                if (RetrieveStringResult(values, ATTR_PRODUCT_NAME, out text) && text.Length > 0)
                {
                    if (isLocal) m_localProductName = text; else m_remoteProductName = text;
                }

                // One CODU per side, created once and given the fresh inventory through InitData
                // on every update.
                CODU odu = isLocal ? m_localODUObj : m_remoteODUObj;
                if (odu == null)
                {
                    odu = new CODU();
                    if (isLocal) m_localODUObj = odu; else m_remoteODUObj = odu;
                }
                odu.InitData(data);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>The management VLAN of the side.</summary>
        protected void UpdateVLANValues(GlobalConsts.eCommunityType p_communityType)
        {
            Hashtable values = ValuesOf(p_communityType);
            int value;
            // Each value changes only when its text parses, so an empty or unanswered key keeps
            // the previous value, at first -1.
            if (RetrieveIntResult(values, ATTR_VLAN_ID, out value))
            {
                if (IsLocal(p_communityType)) m_localVLANId = value; else m_remoteVLANId = value;
            }
            if (RetrieveIntResult(values, ATTR_VLAN_PRIORITY, out value))
            {
                if (IsLocal(p_communityType)) m_localVLANPriority = value; else m_remoteVLANPriority = value;
            }
        }

        /// <summary>Asks the unit how many recent events it keeps.</summary>
        protected void RetrieveHistoryEventsCounter(GlobalConsts.eCommunityType p_communityType)
        {
            // It only queues the counter's stage; the value is handled by
            // UpdateHistoryEventsCounter once it arrives. Nothing is queued when no mapped
            // attribute has that name.
            GlobalConsts.eQueryStages stage = StageOf(ATTR_HISTORY_EVENTS_COUNTER);
            if (stage != GlobalConsts.eQueryStages.NONE)
            {
                SetRepairItem(stage, IsLocal(p_communityType));
            }
        }

        /// <summary>The number of recent events; their rows (1..N) are then read.</summary>
        protected void UpdateHistoryEventsCounter(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool isLocal = IsLocal(p_communityType);
                int counter;
                // An unparsable or negative counter returns before anything changes, so the
                // previous rows and events stay.
                if (!RetrieveIntResult(ValuesOf(p_communityType), ATTR_HISTORY_EVENTS_COUNTER, out counter) || counter < 0)
                {
                    return;
                }
                List<string> indices = isLocal ? m_HistoryEventsAttrIndicesLocal : m_HistoryEventsAttrIndicesRemote;
                indices.Clear();
                // Example: a counter of 3 gives the rows "1", "2", "3", which the next SendQuery
                // of the text stage reads and registers keys for.
                indices.AddRange(Enumerable.Range(1, counter).Select(i => i.ToString()));
                if (isLocal) m_localHistoryEventsCounter = counter; else m_remoteHistoryEventsCounter = counter;

                GlobalConsts.eQueryStages stage = StageOf(ATTR_HISTORY_EVENTS_TEXT);
                // With a positive counter but no mapped text attribute, the rows are set yet
                // nothing is queued, so the event list stays as it was.
                if (counter > 0 && stage != GlobalConsts.eQueryStages.NONE)
                {
                    SetRepairItem(stage, isLocal);
                }
                else if (counter == 0)
                {
                    // No events kept: the (empty) list is read, as its rows would be.
                    if (isLocal) m_localHistoryEvents = new List<STrap>(); else m_remoteHistoryEvents = new List<STrap>();
                    // With zero events no rows are read, so this completion is reported here for
                    // HistoryEventsQuery.
                    RaiseQueryStageUpdated(GlobalConsts.eQueryStages.HistoryEventsQuery, p_communityType);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>The recent events of the side, from the rows read.</summary>
        protected void UpdateHistoryEvents(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool isLocal = IsLocal(p_communityType);
                Hashtable values = ValuesOf(p_communityType);
                var events = new List<STrap>();
                // The loop runs over a copy, so a counter update that refills the row list during
                // the loop does not break it.
                foreach (string index in (isLocal ? m_HistoryEventsAttrIndicesLocal : m_HistoryEventsAttrIndicesRemote).ToList())
                {
                    string text, time;
                    int severity;
                    if (!RetrieveStringResult(values, ATTR_HISTORY_EVENTS_TEXT + index, out text))
                    {
                        // A row is skipped only when its text key is absent; an unanswered row
                        // still yields an event with empty text.
                        continue;
                    }
                    RetrieveStringResult(values, ATTR_HISTORY_EVENTS_TIME + index, out time);
                    RetrieveIntResult(values, ATTR_HISTORY_EVENTS_SEVERITY + index, out severity);
                    // Severity example: an absent key gives -1 and an empty value gives 0;
                    // Math.Max turns both into 0 before the cast.
                    events.Add(new STrap { Index = Convert.ToInt32(index), Text = text, Time = time, Severity = (GlobalConsts.eTrapType)Math.Max(severity, 0) });
                }
                // A new list replaces the old one, so a list fetched earlier through
                // get_HistoryEvents keeps its old content.
                if (isLocal) m_localHistoryEvents = events; else m_remoteHistoryEvents = events;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>The interfaces table of the side (row -> description), from a table walk.</summary>
        protected void UpdateInterfacesTable(GlobalConsts.eCommunityType p_communityType, Dictionary<int, SNMPVariables> p_table)
        {
            try
            {
                var table = new Dictionary<int, string>();
                if (p_table != null)
                {
                    // Each row keeps only its first variable's value; rows with no variables are
                    // left out. A null table gives an empty dictionary.
                    foreach (KeyValuePair<int, SNMPVariables> row in p_table)
                    {
                        if (row.Value != null && row.Value.Count > 0)
                        {
                            table[row.Key] = row.Value[0].Value;
                        }
                    }
                }
                // The dictionary is replaced rather than updated, so earlier references keep the
                // previous table.
                if (IsLocal(p_communityType)) m_localInterfaceTable = table; else m_remoteInterfaceTable = table;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region Accessors for the reflections

        /// <summary>
        /// Each accessor returns the local or the remote field as it stands. The object-valued ones
        /// are null until the matching update has run for that side, and the wrapped values read -1
        /// or "" until they are read.
        /// </summary>
        public CBasicDataObj get_BasicDataSiteObj(bool p_isLocal) { return p_isLocal ? m_localBasicDataSiteObj : m_remoteBasicDataSiteObj; }
        public CMonitorDataObj get_MonitorDataObj(bool p_isLocal) { return p_isLocal ? m_localMonitorDataObj : m_remoteMonitorDataObj; }
        public CSupportedFeaturesObj get_SupportedFeaturesObj(bool p_isLocal) { return p_isLocal ? m_localSupportedFeaturesObj : m_remoteSupportedFeaturesObj; }
        public CSiteConfiguration get_SiteConfig(bool p_isLocal) { return p_isLocal ? m_localSiteConfig : m_remoteSiteConfig; }
        public CHSSState get_HSSState(bool p_isLocal) { return p_isLocal ? m_localHSSState : m_remoteHSSState; }
        public List<CCBWItemWrapper> get_AvailableChannelBandwidths(bool p_isLocal) { return p_isLocal ? m_localAvailableChannelBandwidths : m_remoteAvailableChannelBandwidths; }
        public int get_VLANId(bool p_isLocal) { return p_isLocal ? m_localVLANId : m_remoteVLANId; }
        public int get_VLANPriority(bool p_isLocal) { return p_isLocal ? m_localVLANPriority : m_remoteVLANPriority; }
        public string get_SysObejctId(bool p_isLocal) { return p_isLocal ? m_localSysObejctId : m_remoteSysObejctId; }
        public string get_ReadCommunity(bool p_isLocal) { return p_isLocal ? m_localReadCommunity : m_remoteReadCommunity; }
        public string get_ProductName(bool p_isLocal) { return p_isLocal ? m_localProductName : m_remoteProductName; }
        public string get_ProductID(bool p_isLocal) { return p_isLocal ? m_localProductID.AttrValue : m_remoteProductID.AttrValue; }
        public string get_GeneralCookie(bool p_isLocal) { return p_isLocal ? m_localGeneralCookie : m_remoteGeneralCookie; }
        public bool get_TelnetOn(bool p_isLocal) { return p_isLocal ? m_localTelnetOn : m_remoteTelnetOn; }
        public DateTime get_RebootTime(bool p_isLocal) { return p_isLocal ? m_localRebootTime : m_remoteRebootTime; }
        public int get_OduSetMode(bool p_isLocal) { return p_isLocal ? m_localOduSetMode.AttrValue : m_remoteOduSetMode.AttrValue; }
        public CODU get_ODUObj(bool p_isLocal) { return p_isLocal ? m_localODUObj : m_remoteODUObj; }
        public CIPParamsObj get_IPParamsObj(bool p_isLocal) { return p_isLocal ? m_localIPParamsObj : m_remoteIPParamsObj; }
        public Dictionary<int, string> get_InterfaceTable(bool p_isLocal) { return p_isLocal ? m_localInterfaceTable : m_remoteInterfaceTable; }
        public List<STrap> get_HistoryEvents(bool p_isLocal) { return p_isLocal ? m_localHistoryEvents : m_remoteHistoryEvents; }
        public int get_HistoryEventsCounter(bool p_isLocal) { return p_isLocal ? m_localHistoryEventsCounter : m_remoteHistoryEventsCounter; }

        /// <summary>A side is read-only while the adapter is (read-only community, or the temporary flag).</summary>
        public bool get_ReadOnly(bool p_isLocal)
        {
            // The answer comes from the adapter's two flags and is false without an adapter.
            // p_isLocal does not enter into it.
            return m_BL_CLAdapterRef != null && (m_BL_CLAdapterRef.ReadOnlyMode || m_BL_CLAdapterRef.TempReadOnly);
        }

        #endregion
    }
}
