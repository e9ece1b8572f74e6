/*
 * Holds the BTS-side device logic shared by the derived device classes, as one part of the partial
 * class. The constructor creates the per-device holders and subscribes to settings changes and HSU
 * auto-configuration requests. UpdateInternalData is the entry point when results for a query
 * stage arrive. It switches on the stage and parses the Results dictionary into those holders,
 * using keys made of an attribute name plus an index suffix, and passes unknown stages to the base
 * class. Some stages feed later ones: the bridge-table counter stage sets the indices that the
 * bridge-table data stage reads, and the band-index stage queues the band-details stage. Failures
 * are written to ErrorLogger and not rethrown, so a bad reply leaves earlier data in place.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Runtime.Serialization;
using LogoFX.Async;
using Caliburn.Micro;
using Caliburn.Micro.Logging;
using System.Windows.Threading;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces;
using WmuxCommonCS;
using Array = System.Array;
using LogoFX.Client.Mvvm.ViewModel;
using LogoFX.Client.Core;
using WmuxDALCommon;
#endregion

namespace WmuxDALImpl
{
    public abstract partial class BtsCommon : CMpDeviceBase, IBts
    {
        /* Constants */

        private const int WIZARD_PAGES_NUMBER = 4;

        public const int BTS_DEFAULT_CENTERAL_ANGLE = 900;
        protected const int MAX_NUMBER_OF_LINKS_FOR_EIRP_LIMITATION = 4;
        protected const int STATIC_MONITOR_INTERVAL = 60000;

        /* Class Members */
        #region Field
        protected Dictionary<int, ValueWrapperInt> m_cpesChangesCounter;        
        /// <summary>
        /// Starts as null and is not assigned in the constructor, so code reading it must allow for
        /// null.
        /// </summary>
        private List<int> _registeredIndicies = null;
        /// <summary>
        /// Nested map from mobility type to mobility level to a list of integers; the constructor
        /// sets it to an empty dictionary, so it is never null after construction.
        /// </summary>
        private Dictionary<BLConsts.MobilityTypes, Dictionary<BLConsts.MobilityLevels, List<int>>> _mobilityLevelsStructure = null;


        /// <summary>
        /// Null until it is assigned elsewhere in the partial class.
        /// </summary>
        protected string _originalBandDescription = null;
        /// <summary>
        /// True only while a GET_RAW_MONITOR_VALUES result is being applied; UpdateInternalData
        /// clears it on the restricted-mode return, on normal completion and after a caught
        /// exception.
        /// </summary>
        private bool _monitorDataUpdating;
        private int m_numberOfLinks;
        private NumOfResources _numberOfResources;
        protected int _maxNumOfLinks;
        private BLConsts.eBtsStates _status;
        private string m_bandDescription;
        protected HssData m_hssData;
        private IVlanConfig m_vlanConfig;

        /// <summary>
        /// Asymmetric config
        /// </summary>
        protected CAsymmetric m_asymmetricConfig;

        /// <summary>
        /// Qos BTS Data
        /// </summary>
        protected QosBtsData _qosBtsData;
        /// <summary>
        /// Qos CPE Data
        /// </summary>
        protected QosCpeData _qosCpeData;

        /// <summary>
        /// Common bands
        /// </summary>
        protected List<IBand> _commonBands;

        /// <summary>
        /// Igmp
        /// </summary>
        protected Igmp _igmp;

        /// <summary>
        /// Sync Serivce
        /// </summary>
        protected Holders.SyncServiceBts _syncService;

        /// <summary>
        /// WiMax
        /// </summary>
        protected WiMax _wiMax;

        /// <summary>
        /// Global Data BTS
        /// </summary>
        private readonly GlobalDataBts _globalDataBts;

        /// <summary>
        /// Automatic Realignment Conf
        /// </summary>
        private readonly Holders.AutomaticRealignmentConfig _automaticRealignmentConf;

        /// <summary>
        /// The constructor starts every instance as HbsOperationType.HBS_BASE.
        /// </summary>
        protected HbsOperationType _hbsType;

        /// <summary>
        /// Row count of the bridge unicast table, taken from the scalar counter attribute;
        /// UpdateBridgeTableData reads rows 1 through this value.
        /// </summary>
        protected int m_bridgeTableCounter;
        /// <summary>
        /// Rebuilt from scratch on each bridge-table data result, then sorted and numbered.
        /// </summary>
        protected ITableDataList<IBridgeTableItem> m_bridgeTableItems;

        private readonly Radius _radiusAuthenticationDotx;
        /// <summary>
        /// Decremented each time a GET_CPE_REGISTER_CONFIG result is handled; UpdateInternalData
        /// compares it with MAX_WAINTING_LINK_CONFIG_QUERIES to decide whether to queue that stage
        /// again.
        /// </summary>
        private int _waitingLinkConfigQueriesCount;
        private const int MAX_WAINTING_LINK_CONFIG_QUERIES = 5;
        #endregion

        #region Events Delegates

        /// <summary>
        /// Raised by UpdateCurrentRegConfigData with the stage GET_CPE_INCOMING_CONFIRMATION, the
        /// parsed link-quality data and the CPE index.
        /// </summary>
        internal event EventHandler<BtsDataUpdatedEventArgs> BtsDataUpdated;
        internal event Action HbsBitFailedDetected;

        #endregion
        /// <summary>
        /// Bridge-table rows whose MAC address string equals this value are skipped by
        /// UpdateBridgeTableData.
        /// </summary>
        protected string MAC_ADDRESS_NULL_VALUE = "00:00:00:00:00:00";

        /* Constructor */
        protected internal BtsCommon(IBLService blService)
            : base(blService)
        {
       
            // The session id is also passed when this class queues follow-up query stages.
            SessionId = "0";

            m_communityType = GlobalConsts.eCommunityType.BTS;
            m_projectType = GlobalConsts.eProjectType.BANDIT; //set project type to Bandit for lab purpose
            m_stateMachine = new BtsStateMachine(this);
            m_productObj = new ProductDataMp();
            m_ethernet = new EthernetBts();
            m_support = new SupportBts();
            m_hssData = new HssData();
            m_asymmetricConfig = new CAsymmetric();
            _security = new SecurityBts();
            _qosBtsData = new QosBtsData();
            _qosCpeData = new QosCpeData();
            _geoInformation = new BtsGeoInformation();
            _globalDataBts = new GlobalDataBts();
            _mobilityLevelsStructure = new Dictionary<BLConsts.MobilityTypes, Dictionary<BLConsts.MobilityLevels, List<int>>>();
            m_vlanConfig = new Holders.CVlanConfig();
            _syncService = new Holders.SyncServiceBts();
            _wiMax = new WiMax();
            _automaticRealignmentConf = new Holders.AutomaticRealignmentConfig();
            _hbsType = HbsOperationType.HBS_BASE;
            _radiusAuthenticationDotx = new Radius();
            // The base-class global data reference points at the same GlobalDataBts object, so
            // changes through either field are visible through both.
            m_globalData = _globalDataBts;
            _igmp = new Igmp();
            // The restore-data object receives this device instance in its constructor.
            _deviceDataForRestore = new VxWorksRestoreData(this);

            m_bridgeTableItems = new BridgeTableItemList();

            RadiusServerItems = new List<Classes.Helpers.RadiusServerCollectionItem>();

            // Subscribes to events on m_settings and m_appAdminService, so both must already be
            // set when this runs; RemoveEvents undoes the same two subscriptions.
            AddEvents();
            _waitingLinkConfigQueriesCount = 0;
        }

        /* Get/Set Methods */
        #region Properties

        [DataMember(EmitDefaultValue = false)]
        public virtual int NumberOfLinks
        {
            get
            {
                return m_numberOfLinks;
            }
            internal set
            {
                m_numberOfLinks = value;
                // Raises a change notification on every set, even when the value is unchanged.
                OnPropertyChanged(() => NumberOfLinks);
            }
        }
        [DataMember(EmitDefaultValue = false)]
        public INumOfResources NumOfResources => _numberOfResources;

        [DataMember(EmitDefaultValue = false)]
        public int MaxNumOfLinks
        {
            get
            {
                return _maxNumOfLinks;
            }
            set
            {                
                _maxNumOfLinks = value;
                OnPropertyChanged(() => MaxNumOfLinks);
            }
        }

        [DataMember(EmitDefaultValue = false)]
        public int MaxNumOfTimeSlots
        {
            get
            {
                // The value is kept in a static member of CCpeManagerRemote, so it is shared by
                // every instance rather than stored per device.
                return CCpeManagerRemote.SMaxNumOfTimeSlots;
            }
          private  set
            {
                // Writing here changes the shared static for all devices, and only this instance
                // raises the change notification.
                CCpeManagerRemote.SMaxNumOfTimeSlots = value;
                OnPropertyChanged(() => MaxNumOfTimeSlots);
            }
        }


        [DataMember(EmitDefaultValue = false)]
        public IChannelManager ChannelManager
        {
            get { return m_channelMngr; }
        }

        [DataMember(EmitDefaultValue = false)]
        public BLConsts.eBtsStates Status
        {
            get { return _status; }
            protected set
            {
                _status = value;
                OnPropertyChanged(() => Status);
            }
        }
        public string BandDescription
        {
            get { return m_bandDescription; }
            protected set
            {
                m_bandDescription = value;
                OnPropertyChanged(() => BandDescription);
            }
        }

        [DataMember(EmitDefaultValue = false)]
        public IQosBtsData Qos
        {
            get { return _qosBtsData; }
        }

        [DataMember(EmitDefaultValue = false)]
        public  IHssData HssData
        {
            get
            {
                return m_hssData;
            }
        }
        [DataMember(EmitDefaultValue = false)]
        public ISupportBts Support
        {
            // The constructor creates m_support as a SupportBts, so the cast succeeds unless the
            // field is later given an object of another type.
            get { return (ISupportBts)m_support; }
        }
        [DataMember(EmitDefaultValue = false)]
        public IAsymmetric AsymmetricConfig
        {
            get
            {
                return m_asymmetricConfig;
            }
        }

        [DataMember(EmitDefaultValue = false)]
        public IHsuConnectionTable HsuConnectionTable { get; set; }

        public ISyncServiceBts SyncService
        {
            get { return _syncService; }
        }

        [DataMember(EmitDefaultValue = false)]
        public IWiMax WiMax
        {
            get { return _wiMax; }
        }
        #endregion
       

        #region Methods

        /// <summary>
        /// Must stay paired with RemoveEvents; a handler left subscribed keeps being called for
        /// this instance.
        /// </summary>
        private void AddEvents()
        {
            m_settings.PropertyChanged += m_settings_PropertyChanged;
            m_appAdminService.HsuAutoConfigurationRequest +=
                OnHsuAutoConfigurationRequest;
        }

        /// <summary>
        /// Handles an HSU auto-configuration request by setting the up and total timeslot counts
        /// for HSU hsuId to the same value. For example, numOfTs 8 for hsuId 3 stores 8 in both
        /// attributes for index 3 before the set request is sent.
        /// </summary>
        private void OnHsuAutoConfigurationRequest(string name, int hsuId, int numOfTs)
        {
            SetAttributeData(MibAttributes.CpeNumberOfTsUp, numOfTs, hsuId);
            SetAttributeData(MibAttributes.CpeNumberOfTs, numOfTs, hsuId);
            // Both attributes are stored first because the set request sends the values held by
            // then.
            SetDataRequest(BLConsts.eMPBLInterrupts.BCPE_NO_C_TSUP, null);

            // A failure while adding the informational trap is only logged; the attribute set
            // request has already been issued and is not undone.
            try
            {
                IoC.Get<IDataAccess>().MpTrapCatcherManager
                    .AddInternalTrapToList(
                        string.Format(GlobalResource.HsuResourcesAligned,
                            name),
                        GlobalConsts.eTrapType.TRAP_INFO);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }     

        }

        /// <summary>
        /// Virtual so derived classes can detach their own handlers; an override should still call
        /// this to remove the two subscriptions made in AddEvents.
        /// </summary>
        protected virtual void RemoveEvents()
        {
            m_settings.PropertyChanged -= m_settings_PropertyChanged;
            m_appAdminService.HsuAutoConfigurationRequest -=
                OnHsuAutoConfigurationRequest;
        }
        /// <summary>
        /// Points every query of the GET_REGISTERED_CPES_INIT_DATA stage at a single CPE index, so
        /// the next run of that stage fetches data for that CPE only. Returns without change when
        /// no query stages exist or that stage has none.
        /// </summary>
        internal void UpdateCpeRegisterConfigIndicies(string index)
        {
            if (_queries == null || !_queries.ContainsKey(GlobalConsts.eQueryStages.GET_REGISTERED_CPES_INIT_DATA))
            {
                return;
            }

            // One list instance is assigned to all queries of the stage, so later changes to it
            // through any query are seen by all of them.
            List<string> newIndex = new List<string>(1);
            newIndex.Add(index);

            foreach (var queryName in _queries[GlobalConsts.eQueryStages.GET_REGISTERED_CPES_INIT_DATA].Keys)
            {
                _queries[GlobalConsts.eQueryStages.GET_REGISTERED_CPES_INIT_DATA][queryName].Indices = newIndex;
            }
        }
        /// <summary>
        /// Dispatches a completed query stage to its parser. Stages not listed go to the base
        /// implementation. Any exception from a parser is logged here and not passed to the caller.
        /// </summary>
        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = 0, int index = 0)
        {
            try
            {
                switch (e.QueryStage)
                {

                    case GlobalConsts.eQueryStages.GET_RAW_MONITOR_VALUES:
                        _monitorDataUpdating = true;
                        try
                        {
                            // In the disconnected state only restricted monitor values are
                            // applied, and the method returns at once, after clearing the updating
                            // flag.
                            if (Status == BLConsts.eBtsStates.DISCONNECTED) // restricted mode
                            {
                                UpdateRestrictedMonitorValues();
                                _monitorDataUpdating = false;
                                return;
                            }
                            UpdateMonitorValues(); // update monitor values and all related information  
                            //   if we are inside channel list select wizard we can't change any values
                            if (_queries.ContainsKey(e.QueryStage) 
                                && _queries[e.QueryStage].ContainsKey(MibAttributes.CurrentTxPower) 
                                && _queries[e.QueryStage][MibAttributes.CurrentTxPower].Activated)
                            {
                                UpdateConfigurationMonitorValues(); // update configuration data in order to enable/disable features                    
                            }
                        }
                        catch (Exception ee)
                        {
                            ErrorLogger.addToLog(
                                 "failed to update monitor data... " + ee.StackTrace, ee.Message);
                        }
                        // Reached after success and after a caught exception, so the flag is never
                        // left set by this stage.
                        _monitorDataUpdating = false;
                        break;

                    case GlobalConsts.eQueryStages.GET_CPE_REGISTER_CONFIG:
                        // Counts a pending link-configuration query as answered; the stage is
                        // queued again only while the remaining count is above the limit.
                        _waitingLinkConfigQueriesCount--;
                        GlobalMethods.Log("UpdateInternalData : _waitingLinkConfigQueriesCount is "+ _waitingLinkConfigQueriesCount);
                        if (_waitingLinkConfigQueriesCount >  MAX_WAINTING_LINK_CONFIG_QUERIES)
                        {
                            InsertQueryToQueue(GlobalConsts.eQueryStages.GET_CPE_REGISTER_CONFIG, SessionId);
                        }
                        break;

                    case GlobalConsts.eQueryStages.GET_INITIAL_VALUES:
                        UpdateInitValues();

                        try
                        {
                            IoC.Get<IDataAccess>().MpTrapCatcherManager
                                .AddInternalTrapToList(
                                    GlobalResource.frmMDIMsg_ConnectedTo + " " + Name + (IoC.Get<IRuntimeSettings>().WithProxy ? " " + GlobalResource.frmMainMsg_CONNECT_VIA_Proxy_INFO_single : "") +
                                    ".",
                                    IoC.Get<IRuntimeSettings>().WithProxy ? GlobalConsts.eTrapType.TRAP_INFO : GlobalConsts.eTrapType.TRAP_WARNING);
                        }
                        catch (Exception ee)
                        {
                            // A trap failure does not undo UpdateInitValues, which has already
                            // run.
                            ErrorLogger.addToLog("Failed to throw connected trap",
                                ee.Message,
                                LogLevel.Error);
                        }
                        break;

                    case GlobalConsts.eQueryStages.GET_COUNTER_VALUES:
                        UpdateCounterValues();

                        break;
                    case GlobalConsts.eQueryStages.GET_CPES_VALUES:
                        UpdateCpesValues(GlobalConsts.eQueryStages.GET_CPES_VALUES);

                        break;
                    case GlobalConsts.eQueryStages.GET_REGISTERED_CPES_INIT_DATA:
                        UpdateCpesValues(GlobalConsts.eQueryStages.GET_REGISTERED_CPES_INIT_DATA);

                        break;
                    case GlobalConsts.eQueryStages.GET_INIT_ESTABLISH_ACTIVATION_VALUES:
                        UpdateActivationWizardValues();
                        break;

                    case GlobalConsts.eQueryStages.GET_CPE_REGISTER_PARAMS:
                        UpdateCpeRegisterParams();
                        break;
                    case GlobalConsts.eQueryStages.GET_PERFMON_THRESH:
                        UpdatePerfMonThresh(index);
                        break;
                    case GlobalConsts.eQueryStages.GET_VLAN_CONFIGURATION:
                        UpdateVlanConfiguration(index);
                        break;
                    case GlobalConsts.eQueryStages.GET_REGISTERED_INDICIES:
                        UpdateRegisteredIndicies();
                        break;
                    case GlobalConsts.eQueryStages.GET_MOBILITY_LEVELS_STRUCTURE:
                        UpdateMobilityLevelsStructure();
                        break;
                    case GlobalConsts.eQueryStages.GET_HSS_ASSOCIATED_HSCS_INDICIES:
                        UpdateHssAssociatedHscsIndicies();
                        break;
                    case GlobalConsts.eQueryStages.GET_HSS_ASSOCIATED_HSCS_DATA:
                        UpdateHssAssociatedHscsData();
                        break;
                    case GlobalConsts.eQueryStages.GET_HSS_DISCOVERY_INDICIES:
                        UpdateHssDiscoveryIndicies();
                        break;
                    case GlobalConsts.eQueryStages.GET_HSS_DISCOVERY_DATA:
                        UpdateHssDiscoveryData();
                        break;
                    case GlobalConsts.eQueryStages.GET_AUTOMATIC_REALIGNMENT_CONFIG:
                        UpdateAutomaticRealignmentConfiguration(index);
                        break;
                    case GlobalConsts.eQueryStages.GET_CHANNEL_ADMIN_STATE:
                        UpdateChannelAdminState();
                        break;
                    case GlobalConsts.eQueryStages.GET_CHANGE_BAND_INDEXES_LIST:
                        // Band data is decompressed before the index lists are built from it, and
                        // the details stage is queued only after the lists exist.
                        DecompressBandDataValues();
                        UpdateChangeBandIndexesLists();
                        // Unlike the other stages, this one chains straight into the next stage
                        // with the WMUX client business-logic type.
                        InsertQueryToQueue(GlobalConsts.eQueryStages.GET_CHANGE_BAND_DETAILS, SessionId, GlobalConsts.eBusinessLogicTypes.eBLT_WMUX_CLIENT);
                        break;
                    case GlobalConsts.eQueryStages.GET_CHANGE_BAND_DETAILS:
                        UpdateBandDetails();
                        break;
                    case GlobalConsts.eQueryStages.GET_EXTEND_BAND_DATA:
                        ExtendBandData(index);
                        break;
                    case GlobalConsts.eQueryStages.GET_BRIDGE_TABLE_COUNTER:
                        UpdateBridgeTableCounter();
                        break;
                    case GlobalConsts.eQueryStages.GET_BRIDGE_TABLE_DATA:
                        UpdateBridgeTableData();
                        break;

                    default:
                        base.UpdateInternalData(e, ref counter, interrupType, index);
                        break;
                }
            }
            catch (Exception es)
            {
                ErrorLogger.addToLog(es.StackTrace, es.Message);
            }
        }
        /// <summary>
        /// Reads the table size from the scalar attribute key with suffix "0". The stored counter
        /// and the data-stage indices change only when that key exists and parses as an integer, so
        /// a missing or bad value keeps the previous counter.
        /// </summary>
        protected void UpdateBridgeTableCounter()
        {
            int tmpValue;
            if (Results.ContainsKey(MibAttributes.HbsBridgeUnicastTableSize + "0") && int.TryParse(Results[MibAttributes.HbsBridgeUnicastTableSize + "0"].Value, out tmpValue))
            {
                m_bridgeTableCounter = tmpValue;
                // Must run after the counter is stored, because the new indices are built from it.
                UpdateBridgeTableIndices();
            }
        }
        /// <summary>
        /// Gives every query of the GET_BRIDGE_TABLE_DATA stage a fresh index list built from the
        /// current counter; does nothing if that stage is not configured.
        /// </summary>
        private void UpdateBridgeTableIndices()
        {
            if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.GET_BRIDGE_TABLE_DATA))
            {
                foreach (var queryName in _queries[GlobalConsts.eQueryStages.GET_BRIDGE_TABLE_DATA].Keys)
                {
                    _queries[GlobalConsts.eQueryStages.GET_BRIDGE_TABLE_DATA][queryName].Indices = CreateIndexesList(m_bridgeTableCounter);
                }
            }
        }
        /// <summary>
        /// Rebuilds the bridge table from rows 1 to m_bridgeTableCounter. A row is used only if
        /// both its interface id and MAC address keys exist and are non-empty. It is also skipped
        /// when the MAC equals the null value or is already in the list, so the first row seen for
        /// a MAC wins.
        /// </summary>
        private void UpdateBridgeTableData()
        {
            try
            {
                // With no list there is nothing to fill, and the previous contents cannot be
                // cleared.
                if (m_bridgeTableItems == null) return;

                m_bridgeTableItems.Clear();

                for (int i = 1; i <= m_bridgeTableCounter; i++)
                {
                    if (Results.ContainsKey(MibAttributes.HbsBridgeUnicastTableInterfaceID + i) && Results.ContainsKey(MibAttributes.HbsBridgeUnicastTableMACAddress + i) &&
                        string.IsNullOrEmpty(Results[MibAttributes.HbsBridgeUnicastTableInterfaceID + i].Value) == false && string.IsNullOrEmpty(Results[MibAttributes.HbsBridgeUnicastTableMACAddress + i].Value) == false)
                    {
                        // Convert.ToInt32 throws on a non-numeric id; the catch below then stops
                        // the rebuild, leaving the rows added so far unsorted and unnumbered.
                        int interfaceId = Convert.ToInt32(Results[MibAttributes.HbsBridgeUnicastTableInterfaceID + i].Value);
                        string macAddress = Results[MibAttributes.HbsBridgeUnicastTableMACAddress + i].Value;
                        if (macAddress != MAC_ADDRESS_NULL_VALUE && !m_bridgeTableItems.Any(item => item.MacAddress == macAddress))
                        {

                            var tmpBridgeItem = new BridgeTableItem
                            {
                                MacAddress = macAddress,
                                InterfaceId = interfaceId,
                            };

                            FillCpeDataForBridgeTableItem(tmpBridgeItem);
                            m_bridgeTableItems.Add(tmpBridgeItem);
                        }
                    }

                }

                // Rows are sorted by the display name set in FillCpeDataForBridgeTableItem, not by
                // MAC or interface id.
                m_bridgeTableItems.Sort((item1, item2) => item1.CpeName.CompareTo(item2.CpeName));
                for (int i = 0; i < m_bridgeTableItems.Count; i++)
                {
                    // Numbers are 1-based and follow the sorted order; for example three rows
                    // sorted by name get Number 1, 2 and 3.
                    m_bridgeTableItems[i].Number = i + 1;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// Derives a display name and location for a bridge row from its interface id. Ids 101 to
        /// 164 map to the CPE whose CpeId is the id minus 100; for example 105 looks up CPE 5. Any
        /// other id uses the BTS location, with ids 1 and 2 given LAN names and the rest keeping
        /// the numeric id as the name.
        /// </summary>
        private void FillCpeDataForBridgeTableItem(IBridgeTableItem item)
        {
            ISector sector = IoC.Get<IDataAccess>().Sector;

            string tmpLocation = string.Empty;
            // The numeric id stays as the name when a CPE-range id has no matching CPE; the
            // location is then left empty.
            string tmpCpeName = item.InterfaceId.ToString();

            if (item.InterfaceId >= 101 && item.InterfaceId <= 164)
            {
                int cpeId = item.InterfaceId - 100;
                ICpeRemote tmpCpeRef = sector.Cpes.FirstOrDefault(c => c.CpeId == cpeId);
                if (tmpCpeRef != null)
                {
                    tmpLocation = tmpCpeRef.Location;
                    string tmpCpeIp = tmpCpeRef.IpParams.IPAddress;
                    tmpCpeName = string.IsNullOrEmpty(tmpCpeIp) ? tmpCpeRef.Name : string.Format("{0}_{1}", tmpCpeRef.Name, tmpCpeIp);
                }
            }
            else
            {
                switch (item.InterfaceId)
                {
                    case 1:
                        tmpCpeName = "HBS LAN1";
                        break;
                    case 2:
                        tmpCpeName = "HBS LAN2";
                        break;
                }
                // Every id outside the CPE range, including ids other than 1 and 2, gets the BTS
                // location.
                tmpLocation = sector.Bts.Location;

            }

            item.Location = tmpLocation;
            item.CpeName = tmpCpeName;
        }

        /// <summary>
        /// Builds a CpeConfigData holding the current downlink and uplink link-quality values of
        /// the CPE at index. Either value keeps its default when its key is missing or not an
        /// integer. The data is passed only through BtsDataUpdated, so nothing happens when that
        /// event has no subscribers.
        /// </summary>
        protected void UpdateCurrentRegConfigData(int index)
        {
            CpeConfigData configData = new CpeConfigData();

            int val;
            if (TryExtractIntVal(Results, MibAttributes.LinkQualityHsuCurrentDownlink + index, out val))
            {
                configData.LqdCurrentDl = val;
            }
            
            if (TryExtractIntVal(Results, MibAttributes.LinkQualityHsuCurrentUplink + index, out val))
            {
                configData.LqdCurrentUl = val;
            }

            if (BtsDataUpdated != null)
            {
                BtsDataUpdated(this, new BtsDataUpdatedEventArgs(GlobalConsts.eQueryStages.GET_CPE_INCOMING_CONFIRMATION, configData, index));
            }
        }
       
        /// <summary>
        /// Rebuilds the VLAN port list, so VlanPorts[0] is always the first port and VlanPorts[1]
        /// exists only when the second LAN is supported.
        /// </summary>
        private void UpdateVlanConfiguration(int index)
        {
            m_vlanConfig.Clear();
            m_vlanConfig.VlanPorts.Add(CreateVlanConfiguration(index, 0));
            if (Support.Lan2Supported)
            {
                m_vlanConfig.VlanPorts.Add(CreateVlanConfiguration(index, 1));
            }
        }
        /// <summary>
        /// An empty string counts as a value and is passed to UpdateData; only a missing or
        /// unreadable key leaves the previous realignment configuration.
        /// </summary>
        private void UpdateAutomaticRealignmentConfiguration(int index)
        {
            string tmpVal;
            if (!TryExtractStringValEmptyAllowed(Results, MibAttributes.AutoRealignmentConfiguration + index, out tmpVal))            
            {
                return;
            }
            _automaticRealignmentConf.UpdateData(tmpVal);
        }
        /// <summary>
        /// Reads one port's VLAN settings. VlanMibDictionary maps each field and port number to an
        /// attribute name, and the key is that name plus index. Every field is optional: a missing
        /// or non-integer value leaves the new port's default.
        /// </summary>
        private Holders.CVlanPort CreateVlanConfiguration(int index, int port)
        {
            var tmpPort = new Holders.CVlanPort();
            int tmpIntVal;
            string tmpStrVal;
            if (Results.ContainsKey(tmpPort.VlanMibDictionary[VlanMibsFields.VlanMode][port] + index) && int.TryParse(Results[tmpPort.VlanMibDictionary[VlanMibsFields.VlanMode][port] + index].Value, out tmpIntVal))
            {
                try
                {
                    tmpPort.VlanMode = (eVlanMode)tmpIntVal;
                }
                catch (InvalidCastException e)
                {
                    ErrorLogger.addToLog(e.Message, e.StackTrace);
                }
            }

            if (Results.ContainsKey(tmpPort.VlanMibDictionary[VlanMibsFields.VlanProviderVlanId][port] + index) && int.TryParse(Results[tmpPort.VlanMibDictionary[VlanMibsFields.VlanProviderVlanId][port] + index].Value, out tmpIntVal))
            {
                // The provider VLAN id is copied into the tag VLAN id as well, so both start from
                // the same value.
                tmpPort.ProviderVlanId = tmpIntVal;
                tmpPort.TagVlanId = tmpIntVal;
            }
            if (Results.ContainsKey(tmpPort.VlanMibDictionary[VlanMibsFields.VlanProviderVlanPriority][port] + index) && int.TryParse(Results[tmpPort.VlanMibDictionary[VlanMibsFields.VlanProviderVlanPriority][port] + index].Value, out tmpIntVal))
            {
                // Priority follows the same rule, setting both the provider and tag priority.
                tmpPort.ProviderVlanPriority = tmpIntVal;
                tmpPort.TagVlanPriority = tmpIntVal;
            }
            if (Results.ContainsKey(tmpPort.VlanMibDictionary[VlanMibsFields.VlanEgressMode][port] + index) && int.TryParse(Results[tmpPort.VlanMibDictionary[VlanMibsFields.VlanEgressMode][port] + index].Value, out tmpIntVal))
            {
                try
                {
                    tmpPort.EgressMode = (eVlanEgressMode)tmpIntVal;
                }
                catch (InvalidCastException e)
                {
                    ErrorLogger.addToLog(e.Message, e.StackTrace);
                }
            }

            if (Results.ContainsKey(tmpPort.VlanMibDictionary[VlanMibsFields.VlanIngressMode][port] + index) && int.TryParse(Results[tmpPort.VlanMibDictionary[VlanMibsFields.VlanIngressMode][port] + index].Value, out tmpIntVal))
            {
                try
                {
                    tmpPort.IngressMode = (eVlanIngressMode)tmpIntVal;
                }
                catch (InvalidCastException e)
                {
                    ErrorLogger.addToLog(e.Message, e.StackTrace);
                }
            }
            if (TryExtractIntVal(Results, tmpPort.VlanMibDictionary[VlanMibsFields.VlanFilter1][port] + index, out tmpIntVal))
            {
                tmpPort.TagVlanFilter1 = tmpIntVal;
            }
            if (TryExtractIntVal(Results, tmpPort.VlanMibDictionary[VlanMibsFields.VlanFilter2][port] + index, out tmpIntVal))
            {
                tmpPort.TagVlanFilter2 = tmpIntVal;
            }
            if (TryExtractIntVal(Results, tmpPort.VlanMibDictionary[VlanMibsFields.VlanFilter3][port] + index, out tmpIntVal))
            {
                tmpPort.TagVlanFilter3 = tmpIntVal;
            }
            if (TryExtractIntVal(Results, tmpPort.VlanMibDictionary[VlanMibsFields.VlanFilter4][port] + index, out tmpIntVal))
            {
                tmpPort.TagVlanFilter4 = tmpIntVal;
            }
            if (TryExtractIntVal(Results, tmpPort.VlanMibDictionary[VlanMibsFields.VlanUntagFilteredFramesEnable][port] + index, out tmpIntVal))
            {
                // The untag-filtered value is a bitmap, passed whole to the port to unpack.
                tmpPort.UpdateUntagFilteredBitmap(tmpIntVal);
            }

            if (TryExtractStringVal(Results, tmpPort.VlanMibDictionary[VlanMibsFields.VlanTpidProviderLsbConnection][port] + index, out tmpStrVal))
            {
                tmpPort.VlanProviderTpid = tmpStrVal;
            }
            // The TPID list is read from the scalar key with suffix "0" whatever the index and
            // port, so every port built here gets the same list.
            if (TryExtractStringVal(Results, MibAttributes.VlanProviderTPIDList + "0", out tmpStrVal))
            {
                tmpPort.VlanProviderTpidList = CreateTpidList(tmpStrVal);
            }
            // Support for this field comes from the device support data, not from the query
            // results.
            tmpPort.VlanTpidSupported = SupportInternal.VlanTpidSupported;
            return tmpPort;
        }
        /// <summary>
        /// Splits a '|'-separated list and drops empty entries and entries equal to "FFFFFFFF"; for
        /// example "A|FFFFFFFF||B" gives A and B.
        /// </summary>
        private List<string> CreateTpidList(string stringVal)
        {
            return stringVal.Split('|').ToList().Where(a => !a.Equals("FFFFFFFF") && !string.IsNullOrEmpty(a)).ToList();

        }
        /// <summary>
        /// An index above zero is handled by the remote-threshold path. Index zero reads the local
        /// high-traffic threshold from its scalar key.
        /// </summary>
        protected override void UpdatePerfMonThresh(int index = 0)
        {
            Thresholds tmpPerfMonTresh = new Thresholds();
            if (index > 0)
            {
                UpdatePerfMonThreshRemote(index);
                return;
            }
            int trafficTresh;
            if (TryExtractIntVal(Results, MibAttributes.PerfMonHighTrafficThreshKbps + "0", out trafficTresh))
            {
                tmpPerfMonTresh.TrafficThresh = trafficTresh.ToString();
            }
            // m_tresholds is always replaced, so a missing or non-integer threshold leaves the new
            // object's TrafficThresh at its default instead of keeping the old value.
            m_tresholds = tmpPerfMonTresh;
        }
        #endregion    
    }
}
