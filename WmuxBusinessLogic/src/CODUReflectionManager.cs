using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

using WmuxCommonCS;
using WmuxMVCInterfaces;
using WmuxDALImpl;
using WmuxDALCommon;
using WmuxBusinessLogic;
using System.Linq;
using WmuxDALIntefaces;
using GlobalConsts = WmuxCommonCS.GlobalConsts;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// this class should represent the one local and one Remote peers of wMux in a point to point peers equiptment.
    /// the local and remote itmes should keep the information as it was fetched from the equiptment that is currently being configured
    /// the changes are kept in a separate internal structures that are pushed to the captured buffer only after we confirm that the captured buffer is up to date.
    /// once we do not have any noResponse we will confirm that the info we captured is unmodified and there is no need to update it according to the captured buffer.
    /// </summary>
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager, IDeviceReflectionManager
    {
        #region Members

        private bool m_disposed;

        protected CProductID m_localProductIDRef;
        protected CProductID m_remoteProductIDRef;
        protected GlobalConsts.eCommunityType m_masterCommunityType;
        #region Desired Values
        /// <summary>
        /// A value of -1 means the trunk count has not been read from the device yet. The same
        /// convention holds for the T1, active and desired trunk counts.
        /// </summary>
        protected int m_availableTrunks = -1;
        /// <summary>
        /// ARA Available Services key = MIB service identification code
        /// </summary>
        protected SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper> m_ARAAvailableServices = new SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper>();
        protected int m_availableTrunksT1 = -1;
        /// <summary>
        /// ARA possible services key = MIB service identification code
        /// </summary>
        protected Dictionary<int, SPossibleServices> m_possibleServicesMaster;
        protected SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper> m_ARAPossibleServices;
        protected bool m_ethAvailable;
        private bool m_ethActive;
        /// <summary>
        /// Each value wrapper is created with -1, or an empty string, as its "not yet received"
        /// value, and with the flag set to true. Readers that get the raw AttrValue see that
        /// placeholder until a response replaces it.
        /// </summary>
        private ValueWrapperInt m_TDMLineCoding = new ValueWrapperInt(-1, true);
        protected int m_minAvailableRateIndex;
        protected int m_maxAvailableRateIndex;


        protected CARAServiceWrapper m_activeServiceObj;
        /// <summary>
        /// which clock Master Slave
        /// </summary>
        protected ValueWrapperInt m_TXClockAvailableState = new ValueWrapperInt(-1, true);

        private GlobalConsts.eLinkStatus m_currentLinkState;

        private CBRSObj m_BRSObj;
        protected List<BLConsts.eObjFields> m_monitorConfigAttributesArr;
        /// <summary>
        /// Remaining rates as one entity!
        /// </summary>
        protected List<double> m_remainingRatesMaster;

        // desired service index is the service that the radio link is desired to perform
        protected string m_userDesiredTDMServiceIndex;
        protected int m_activeTrunks = -1;
        private int m_desiredTrunks = -1;
        /// <summary>
        /// column A1 index is Ring Index and column A2 is the TXClck for Ring Index
        /// </summary>
        protected SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> m_TXClockTable;
        private CARAServiceWrapper m_unavailableE1Service;
        private CARAServiceWrapper m_unavailableT1Service;
        #endregion
        #region Local Values

        #region ManagerMembers

        /// <summary>
        /// The current transmit power starts at -50 on both sides instead of the -1 used by the
        /// other wrappers, so a reader sees -50 until the first response.
        /// </summary>
        protected ValueWrapperInt m_localCurrentTxPowerValue = new ValueWrapperInt(-50, true);

        private ValueWrapperInt m_localLinkWorkingMode = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_localChangesCounter = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_localTDMType = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_localMaxEIRP = new ValueWrapperInt(-1, true);
        private ValueWrapperStr m_localSfpProperties = new ValueWrapperStr(string.Empty, true);
        private ValueWrapperStr m_localSwitchSubBand = new ValueWrapperStr(string.Empty, true);
        protected ValueWrapperInt m_localFrameFillModeMode = new ValueWrapperInt(-1, true);
        /// <summary>
        /// The chat index starts at 0, not -1, unlike the other integer wrappers.
        /// </summary>
        protected ValueWrapperInt m_localChatCurrentIndex = new ValueWrapperInt(0, true);
        /// <summary>
        /// Bridge mode starts as Unsupported for both sides until the device reports otherwise.
        /// </summary>
        private GlobalConsts.eOduBridgeMode m_localHUBBridgeMode = GlobalConsts.eOduBridgeMode.Unsupported;
        /// <summary>
        /// The bridge mode flag defaults to true on both sides.
        /// </summary>
        protected bool m_localBrigdeMode = true;

        protected ArrayList m_localAvailableRates;
        protected Dictionary<int, int> m_localMaxTXPowerValues;
        protected int m_localCurrentChannelBandwidthValue;
        private int m_localCurrentRateIndex;
        private int m_localMinTxPowerValue;
        private int m_localTxPowerValue;
        private bool m_localTxPowerEnabled;
        private int m_localARARemoteTDMQuality;
        private int m_localARARemoteTDMEvalQuality;
        private int m_localARAEthThroughput;
        /// <summary>
        /// The distance from ODU
        /// </summary>
        private int m_localLinkDistance;
        private int m_localMaxEthernetInfoRate;
        private int m_localAirFrequency;
        private int m_localAirFrequencyResolution;
        private int m_localBuzzerAdminState;

        /// <summary>
        /// Major version received from the master ODU
        /// </summary>
        private int m_localCommonMajorLinkVersion;
        /// <summary>
        /// Minor version of the remote ODU received from the master ODU
        /// </summary>
        private int m_localCommonMinorLinkVersion;
        private int m_localAirMinFrequency;
        private int m_localAirMaxFrequency;
        private CTDMJBObj m_localTDMJBObj;
        protected CIDU m_localIDUObj;
        protected CAntennaParamsObj m_localAntennaParams;
        /// <summary>
        /// column A1 index is Ring Index and column A2 is the loopback state for Ring Index
        /// </summary>
        protected SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> m_localLoopbackTable;
        /// <summary>
        /// The number of SFP ports
        /// </summary>
        protected int m_localNumOfSfpPorts;
        private int m_localDFSType;
        #region datamodel
        private int m_localChannelsNumber;
        private bool m_localDFSEnabled;
        private bool m_localACSEnabled;
        protected int m_localIDUDetectionMode;
        /// <summary>
        /// InterfaceTableData
        /// </summary>
        private SortedList<string, BLConsts.SComboInfo> m_localComboInfoList;
        private int m_localSubBandNumber;
        private string m_localLicenseKey;
        /// <summary>
        /// HSS related params
        /// </summary>
        private CHotStandby m_localHotStandbyObj;
        protected int m_localMinAvailableRateIndex;
        protected int m_localMaxAvailableRateIndex;
        protected int m_localMaxMir;
        //Chat
        private List<CChatMessage> m_localChatMessages;
        //RingData 
        private CRingDataObj m_localRingDataObj;
        protected CVLANTaggingData m_localVLANTagging;
        #endregion
        #endregion
        #endregion
        #region RemoteValues

        /// <summary>
        /// Remote values mirror the local block field for field. Each get_ accessor picks one or
        /// the other with p_isLocal, so a field added to one side needs its twin on the other.
        /// </summary>
        protected ValueWrapperInt m_remoteCurrentTxPowerValue = new ValueWrapperInt(-50, true);
        private ValueWrapperInt m_remoteLinkWorkingMode = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_remoteChangesCounter = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_remoteTDMType = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_remoteMaxEIRP = new ValueWrapperInt(-1, true);
        private ValueWrapperStr m_remoteSfpProperties = new ValueWrapperStr(string.Empty, true);
        private ValueWrapperStr m_remoteSwitchSubBand = new ValueWrapperStr(string.Empty, true);
        protected ValueWrapperInt m_remoteFrameFillModeMode = new ValueWrapperInt(-1, true);
        protected ValueWrapperInt m_remoteChatCurrentIndex = new ValueWrapperInt(0, true);
        private GlobalConsts.eOduBridgeMode m_remoteHUBBridgeMode = GlobalConsts.eOduBridgeMode.Unsupported;
        protected bool m_remoteBrigdeMode = true;

        protected ArrayList m_remoteAvailableRates;
        protected Dictionary<int, int> m_remoteMaxTXPowerValues;
        protected int m_remoteCurrentChannelBandwidthValue;
        private int m_remoteCurrentRateIndex;
        private int m_remoteMinTxPowerValue;
        private int m_remoteTxPowerValue;
        private bool m_remoteTxPowerEnabled;
        private int m_remoteARARemoteTDMQuality;
        private int m_remoteARARemoteTDMEvalQuality;
        private int m_remoteARAEthThroughput;
        /// <summary>
        /// The distance from ODU
        /// </summary>
        private int m_remoteLinkDistance;
        private int m_remoteMaxEthernetInfoRate;
        private int m_remoteAirFrequency;
        private int m_remoteAirFrequencyResolution;
        private int m_remoteBuzzerAdminState;

        /// <summary>
        /// Major version received from the master ODU
        /// </summary>
        private int m_remoteCommonMajorLinkVersion;
        /// <summary>
        /// Minor version of the remote ODU received from the master ODU
        /// </summary>
        private int m_remoteCommonMinorLinkVersion;
        private int m_remoteAirMinFrequency;
        private int m_remoteAirMaxFrequency;
        private CTDMJBObj m_remoteTDMJBObj;
        protected CIDU m_remoteIDUObj;
        protected CAntennaParamsObj m_remoteAntennaParams;
        /// <summary>
        /// column A1 index is Ring Index and column A2 is the loopback state for Ring Index
        /// </summary>
        protected SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> m_remoteLoopbackTable;
        /// <summary>
        /// The number of SFP ports
        /// </summary>
        protected int m_remoteNumOfSfpPorts;
        private int m_remoteDFSType;
        #region datamodel
        private int m_remoteChannelsNumber;
        private bool m_remoteDFSEnabled;
        private bool m_remoteACSEnabled;
        protected int m_remoteIDUDetectionMode;
        /// <summary>
        /// InterfaceTableData
        /// </summary>
        private SortedList<string, BLConsts.SComboInfo> m_remoteComboInfoList;
        private int m_remoteSubBandNumber;

        private string m_remoteLicenseKey;
        /// <summary>
        /// HSS related params
        /// </summary>
        private CHotStandby m_remoteHotStandbyObj;
        protected int m_remoteMinAvailableRateIndex;
        protected int m_remoteMaxAvailableRateIndex;
        protected int m_remoteMaxMir;
        //Chat
        private List<CChatMessage> m_remoteChatMessages;
        protected CVLANTaggingData m_remoteVLANTagging;
        private CRingDataObj m_remoteRingDataObj;
        #endregion
        #region possible Rate Index

        #endregion
        #endregion

        #endregion
        #region OthersMembers
        /// <summary>
        /// indicate if a TX Power value is being saved to ODU
        /// </summary>
        protected bool m_IsAirBeingModified;
        protected bool m_isLicenseKeyModified;
        /// <summary>
        /// Rate Page
        /// </summary>
        protected List<string> m_RateMIBAttrIndices;
        protected List<string> m_TDMBackupMIBAttrIndices;
        protected List<string> m_TDMLineMIBAttrIndices;
        protected List<string> m_HSSRfpAttrIndices;
        protected List<string> m_ARAServicesMIBAttrIndices;
        protected List<string> m_ChannelsLocalMIBAttrIndices;
        protected List<string> m_ChannelsRemoteMIBAttrIndices;
        protected List<string> m_TDMTxClockLoopbackMIBAttrIndices;
        protected List<string> m_comboInfoLocalMIBAttrIndices;
        protected List<string> m_comboInfoRemoteMIBAttrIndices;
        protected List<string> m_chatDataLocalMIBAttrIndices;
        protected List<string> m_chatDataRemoteMIBAttrIndices;
        protected List<string> m_ethernetPortsLocalIndices;
        protected List<string> m_ethernetPortsRemoteIndices;
        private List<string> m_externalAlarmTableMIBAttrIndices;
        protected List<string> m_RingVLANIDMIBAttrIndices;
        /// <summary>
        /// this indication makes sure that we will not enable channels selection in the middle of rate selection transition. some of the time this special transition state is unavoidable!
        /// </summary>
        protected bool m_TDMEvaluationBeingSet;

        protected CBLStateMachine.StateID m_formerState;
        /// <summary>
        /// min index for ARA services
        /// </summary>
        private const int MIN_ARA_SERVICE_INDEX = 1;
        /// <summary>
        /// max index for ARA services
        /// </summary>
        private const int MAX_ARA_SERVICE_INDEX = 4;
        /// <summary>
        /// Master pre-defined value
        /// </summary>
        protected const int MASTER_VALUE = 1;

        /// <summary>
        /// index of adaptive rate
        /// </summary>
        protected const int ADAPTIVE_RATE_INDEX = 0;

        /// <summary>
        /// The upper limit on attributes handled for one combo entry.
        /// </summary>
        private const int MAX_NUM_OF_ATTRIBUTES_COMBO = 35;


        /// <summary>
        /// indicate an ambiguous state
        /// </summary>
        private const int CBW_STATE_NOT_AVAILABLE = 1;

        private const int CBW_STATE_MANUAL = 2;

        private const int CBW_STATE_WITH_ACS = 3;
        /// <summary>
        /// Multiple value of channel bandwidth before transmitting to device.
        /// </summary>
        private const int CBW_FORMAT_MULT = 1000;

        /// <summary>
        /// A rate index whose state reads "2" is available. State values are compared as strings,
        /// the form in which they come from the device.
        /// </summary>
        protected const string RATE_INDEX_STATE_AVAILABLE = "2";

        /// <summary>
        /// Transmit power state strings: "1" means enabled and "2" means disabled.
        /// </summary>
        private const string TX_POWER_STATE_ENABLED = "1";
        private const string TX_POWER_STATE_DISABLED = "2";

        /// <summary>
        /// This is the time interval for getting information about the qualities and active service during evaliation mode (i.e. wating for choosing service)
        /// </summary>
        private const int TDM_EVALUATION_TIMER_INTERVAL = 1100;

        /// <summary>
        /// A quality value of -1 means evaluation is still running, not that a result was measured.
        /// </summary>
        private const int TDM_EVALUATING_VALUE = -1;

        /// <summary>
        /// A value of 2 means Ethernet is available. Active Ethernet uses the same value, kept as a
        /// separate constant.
        /// </summary>
        private const int ETHERNET_AVAILABLE_VALUE = 2;
        protected const int ETHERNET_ACTIVE_VALUE = 2;

        /// <summary>
        /// ARA possible services with eth index
        /// </summary>
        protected const int ARA_POSSIBLE_SERVICES_ETH_INDEX = 0;

        protected const int ARA_POSSIBLE_SERVICES_NONE_INDEX = -1;
        /// <summary>
        /// maximum number of subband allowed (max 0-25)
        /// </summary>
        private const int MAX_SUB_BAND_INDEX = 25;

        /// <summary>
        /// Ring VLAN ID indices run from 1 to 4, both ends included.
        /// </summary>
        public const int MIN_RING_VLANID_INDEX = 1;

        public const int MAX_RING_VLANID_INDEX = 4;

        #endregion

        #region Constructors and Destructors

        /// <summary>
        /// Builds the manager for one local and one remote peer. The state machine, site
        /// configurations and mapping tables are created before AddHandlers, so no adapter response
        /// can arrive while the tables it would update are still null. The repair queues are
        /// created just before LoadAllQueriesForRepair, which fills them. Any exception is only
        /// logged, so a failed step leaves a partly built object behind, not a thrown constructor.
        /// </summary>
        protected CODUReflectionManager(ICommunicationAdapter p_BLNetwork, CProductID p_localProductIDRef, CProductID p_remoteProductIDRef) : base(p_BLNetwork)
        {
            try
            {


                this.m_localProductIDRef = p_localProductIDRef;
                this.m_remoteProductIDRef = p_remoteProductIDRef;
                this.m_masterCommunityType = GlobalConsts.eCommunityType.INVALID;
                this.m_currentLinkState = GlobalConsts.eLinkStatus.Inactive;


                this.m_stateMachine = new CBLStateMachine(this);
                this.m_localSiteConfig = new CSiteConfiguration();
                this.m_remoteSiteConfig = new CSiteConfiguration();
                // The initialisation calls run in a fixed order. The MIB index arrays and the OID
                // mapping and monitor tables come before the attribute value table and the monitor
                // configuration list. Moving one of these calls ahead of the table it reads would
                // leave that table empty or null.
                this.InitCBWMappingTable();
                this.InitMIBIndicesArrays();
                this.InitOIDMappingTable();
                this.InitOIDMonitorTable();
                this.InitMonitorQueryStages();
                this.InitAttributesValuesTable();
                this.InitMonitorConfigurationAttributesList();
                // IDU and TDM monitor attributes start out inactive. They are switched on later,
                // when the link state calls for them, so the first polls do not ask for IDU or TDM
                // data.
                this.ActivateIduMonitorAttributes(false);
                this.ActivateTDMMonitorAttributes(false);
                this.EnableFirstAttributesSupport();
                // Handlers are attached last, after every table is built, because adapter events
                // can fire as soon as they are subscribed.
                this.AddHandlers();

                // There is one repair queue for each community. A repair item for the local unit
                // never waits behind queries for the remote unit, and the reverse holds too.
                this.m_localRepairQueue = new BLQueue<CBLQueryObj>();
                this.m_remoteRepairQueue = new BLQueue<CBLQueryObj>();
                this.LoadAllQueriesForRepair();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Dispose the resources we used.
        /// </summary>
        /// <param name="disposing">indication wheter disposing is permitted</param>
        protected override void Dispose(bool disposing)
        {
            // This guard makes Dispose idempotent. A second call returns before RemoveHandlers or
            // freeResources runs again.
            if (m_disposed)
            {
                return;
            }

            // Handlers are detached before the resources are freed. A late adapter event therefore
            // cannot reach a handler that would touch released objects.
            if (disposing)
            {
                this.RemoveHandlers();

                this.freeResources();
            }

            base.Dispose(disposing);
            // The flag is set only after base.Dispose returns. If base.Dispose throws, a later
            // call will try the whole sequence again.
            m_disposed = true;
        }

        #endregion

        #region Events && Handlers

        /// <summary>
        /// attach all the neccessary handlers for communication events with the adapter.
        /// </summary>
        private void AddHandlers()
        {
            try
            {
                // A null adapter means nothing is subscribed. RemoveHandlers checks the same
                // condition, so the two methods stay symmetric.
                if (this.m_BL_CLAdapterRef != null)
                {
                    this.m_BL_CLAdapterRef.BLAsynchronizedResponse += this.BLAsynchronizedResponse;
                    this.m_BL_CLAdapterRef.BLMajorFailure += this.m_BLNetwork_BLMajorFailure;
                    this.m_BL_CLAdapterRef.BLNoResponse += this.BLNoResponseHanlder;
                    this.m_BL_CLAdapterRef.TableAsynchResponse += this.TableAsynchResponse;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Only interfaces table responses are handled here, and every other query stage is
        /// ignored. After the table is stored, the Ethernet ports configuration is marked for
        /// repair on the same side, chosen by the community of the response: a Local response marks
        /// the local unit, anything else marks the remote unit.
        /// </summary>
        private void TableAsynchResponse(object sender, ResponseTableEventArgs<Dictionary<int, SNMPVariables>> e)
        {
            if (e.QueryStage == GlobalConsts.eQueryStages.InterfacesTable)
            {
                this.UpdateInterfacesTable(e.Community, e.MessageData);
                // The repair item is set after UpdateInterfacesTable. The repair query can then
                // work from the interface data that has just arrived.
                this.SetRepairItem(GlobalConsts.eQueryStages.EthernetPortsConfig, e.Community == GlobalConsts.eCommunityType.Local);
            }
        }

        /// <summary>
        /// once the Adapter is detracted dispose it from listeneres and unregister all events
        /// </summary>
        protected override void RemoveHandlers()
        {
            // The base handlers are removed first, then this class's own adapter subscriptions.
            // Each subscription here must mirror one in AddHandlers, or the adapter keeps this
            // object reachable after Dispose.
            try
            {
                base.RemoveHandlers();
                if (this.m_BL_CLAdapterRef != null)
                {
                    this.m_BL_CLAdapterRef.BLAsynchronizedResponse -= this.BLAsynchronizedResponse;
                    this.m_BL_CLAdapterRef.BLMajorFailure -= this.m_BLNetwork_BLMajorFailure;
                    this.m_BL_CLAdapterRef.BLNoResponse -= this.BLNoResponseHanlder;
                    this.m_BL_CLAdapterRef.TableAsynchResponse -= this.TableAsynchResponse;
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        public event MonitorStoppedEventHandler MonitorStopped;

        public event TDMEvaluatedEventHandler TDMEvaluated;

        public event TDMQualityUpdatedEventHandler TDMQualityUpdated;

        public event TDMEvalQualityUpdatedEventHandler TDMEvalQualityUpdated;

        public event EthThroughputUpdatedEventHandler EthThroughputUpdated;

        public event ChannelsDataUpdatedEventHandler ChannelsDataUpdated;

        #endregion

        #region Properties

        /// <summary>
        /// Gets the master community type.
        /// </summary>
        public GlobalConsts.eCommunityType MasterCommunityType => this.m_masterCommunityType;

        /// <summary>
        /// Gets the minimum index of available rates.
        /// </summary>
        public abstract int MinRateIndex
        {
            get;
        }

        /// <summary>
        /// Gets the maximum index of available rates.
        /// </summary>
        public abstract int MaxRateIndex
        {
            get;
        }

        /// <summary>
        /// Gets the available rates.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public ArrayList get_AvailableRates(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localAvailableRates;
            }
            else
            {
                return this.m_remoteAvailableRates;
            }
        }

        /// <summary>
        /// Gets the max tx power values.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public Dictionary<int, int> get_MaxTxPowerValues(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localMaxTXPowerValues;
            }
            else
            {
                return this.m_remoteMaxTXPowerValues;
            }
        }

        /// <summary>
        /// Gets the minimum tx power value.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_MinTxPowerValue(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localMinTxPowerValue;
            }
            else
            {
                return this.m_remoteMinTxPowerValue;
            }
        }

        /// <summary>
        /// Gets the tx power value.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_TxPowerValue(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localTxPowerValue;
            }
            else
            {
                return this.m_remoteTxPowerValue;
            }
        }

        /// <summary>
        /// Gets the current tx power value.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_TxPowerCurrentValue(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localCurrentTxPowerValue.AttrValue;
            }
            else
            {
                return this.m_remoteCurrentTxPowerValue.AttrValue;
            }
        }

        /// <summary>
        /// returns whether the Tx Power is enabled or disabled
        /// </summary>
        /// <param name="p_isLocal"></param>
        /// <returns></returns>
        public bool get_TxPowerEnabled(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localTxPowerEnabled;
            }
            else
            {
                return this.m_remoteTxPowerEnabled;
            }
        }

        /// <summary>
        /// get current ChannelBandwidth value. in kHz
        /// </summary>
        /// <param name="p_isLocal"></param>
        /// <returns></returns>
        public int get_CurrentChannelBandwidthValue(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localCurrentChannelBandwidthValue;
            }
            else
            {
                return this.m_remoteCurrentChannelBandwidthValue;
            }
        }

        /// <summary>
        /// Gets the index of the current rate.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_CurrentRateIndex(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localCurrentRateIndex;
            }
            else
            {
                return m_remoteCurrentRateIndex;
            }
        }

        /// <summary>
        /// Gets the possible services values.
        /// </summary>
        public Dictionary<int, SPossibleServices> PossibleServicesValues => this.m_possibleServicesMaster;

        /// <summary>
        /// Gets the remote TDM quality.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_RemoteTDMQuality(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localARARemoteTDMQuality;
            }
            else
            {
                return m_remoteARARemoteTDMQuality;
            }
        }

        /// <summary>
        /// Gets the remote TDM eval quality.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_RemoteTDMEvalQuality(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localARARemoteTDMEvalQuality;
            }
            else
            {
                return this.m_remoteARARemoteTDMEvalQuality;
            }
        }

        /// <summary>
        /// Gets the eth throughput.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_EthThroughput(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localARAEthThroughput;
            }
            else
            {
                return m_remoteARAEthThroughput;
            }
        }

        /// <summary>
        /// Gets the ARA available services values.
        /// </summary>
        internal SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper> ARAAvailableServicesValues => this.m_ARAAvailableServices;

        /// <summary>
        /// Gets the ARA possible services values.
        /// </summary>
        public SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper> ARAPossibleServicesValues => m_ARAPossibleServices;

        /// <summary>
        /// Gets the available trunks.
        /// </summary>
        public int AvailableTrunks => m_availableTrunks;

        /// <summary>
        /// Gets a value indicating whether [ethernet available].
        /// </summary>
        public bool EthernetAvailable => m_ethAvailable;

        /// <summary>
        /// Gets the active service value.
        /// </summary>
        public CARAServiceWrapper ActiveService => this.m_activeServiceObj;


        /// <summary>
        /// Gets the link distance.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_LinkDistance(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localLinkDistance;
            }
            else
            {
                return m_remoteLinkDistance;
            }
        }

        /// <summary>
        /// Gets the max eth info rate.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_MaxEthInfoRate(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localMaxEthernetInfoRate;
            }
            else
            {
                return m_remoteMaxEthernetInfoRate;
            }
        }

        /// <summary>
        /// Gets the air frequency.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_AirFrequency(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localAirFrequency;
            }
            else
            {
                return m_remoteAirFrequency;
            }
        }

        /// <summary>
        /// Gets the air frequency resolution.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_AirFrequencyResolution(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localAirFrequencyResolution;
            }
            else
            {
                return m_remoteAirFrequencyResolution;
            }
        }

        public CBRSObj BRSObj
        {
            get
            {
                // The BRS object is created lazily on first read, so this property never returns
                // null. There is no locking, so two threads reading it for the first time could
                // each create an instance.
                if (m_BRSObj == null)
                {
                    m_BRSObj = new CBRSObj();
                }
                return m_BRSObj;
            }
        }
        /// <summary>
        /// Gets the buzzer admin state.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_BuzzerAdminState(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localBuzzerAdminState;
            }
            else
            {
                return m_remoteBuzzerAdminState;
            }
        }

        /// <summary>
        /// Gets the state of the link working mode.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public CProductID.eMismatch get_LinkWorkingMode(bool p_isLocal)
        {
            if (p_isLocal)
            {
                // The raw working mode is cast to eMismatch. Before the device answers, the value
                // is still the -1 placeholder, which may not match any named member.
                return (CProductID.eMismatch)this.m_localLinkWorkingMode.AttrValue;
            }
            else
            {
                return (CProductID.eMismatch)this.m_remoteLinkWorkingMode.AttrValue;
            }
        }

        /// <summary>
        /// Gets the major link version.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_CommonMajorLinkVersion(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localCommonMajorLinkVersion;
            }
            else
            {
                return m_remoteCommonMajorLinkVersion;
            }
        }

        /// <summary>
        /// Gets the minor link version.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_CommonMinorLinkVersion(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localCommonMinorLinkVersion;
            }
            else
            {
                return m_remoteCommonMinorLinkVersion;
            }
        }


        /// <summary>
        /// Gets the BL Net work obj.
        /// </summary>
        /// <value>The BL Net work obj.</value>
        public ICommunicationAdapter BLNetworkObj => m_BL_CLAdapterRef;

        /// <summary>
        /// Gets the desire trunks.
        /// </summary>
        public int DesireTrunks => this.m_desiredTrunks;


        /// <summary>
        /// clarifying: every call to this function must be recognized as action by the user!
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_AirMinFrequency(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localAirMinFrequency;
            }
            else
            {
                return m_remoteAirMinFrequency;
            }
        }

        /// <summary>
        /// clarifying: every call to this function must be recognized as action by the user!
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_AirMaxFrequency(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localAirMaxFrequency;
            }
            else
            {
                return m_remoteAirMaxFrequency;
            }
        }

        /// <summary>
        /// Gets the BLT DM routing obj.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public CTDMJBObj get_TDMJBObj(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localTDMJBObj;
            }
            else
            {
                return this.m_remoteTDMJBObj;
            }
        }

        /// <summary>
        /// Gets the iDU obj.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public CIDU get_IDUObj(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localIDUObj;
            }
            else
            {
                return this.m_remoteIDUObj;
            }
        }

        /// <summary>
        /// Gets the antenna params obj.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public CAntennaParamsObj get_AntennaParamsObj(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localAntennaParams;
            }
            else
            {
                return m_remoteAntennaParams;
            }
        }

        /// <summary>
        /// Gets the max EIRP.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_MaxEIRP(bool p_isLocal)
        {
            // Returns the raw wrapper value, which stays -1 until the device reports the maximum
            // EIRP.
            return p_isLocal ? this.m_localMaxEIRP.AttrValue : this.m_remoteMaxEIRP.AttrValue;
        }

        /// <summary>
        /// Gets the remaing rates master.
        /// </summary>
        public List<double> RemaingRatesMaster => this.m_remainingRatesMaster;

        /// <summary>
        /// Gets the available trunks T1.
        /// </summary>
        public int AvailableTrunksT1 => this.m_availableTrunksT1;


        /// <summary>
        /// Gets the TDM line coding.
        /// </summary>
        internal int TDMLineCoding => this.m_TDMLineCoding.AttrValue;

        /// <summary>
        /// Gets the TX clock table.
        /// </summary>
        internal SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> TXClockTable => this.m_TXClockTable;

        /// <summary>
        /// Gets the TX clock available state - if clocks can be changed per line.
        /// </summary>
        internal int TXClockAvailableState => this.m_TXClockAvailableState.AttrValue;

        /// <summary>
        /// Gets the unavailable E1 service.
        /// </summary>
        internal CARAServiceWrapper UnavailableE1Service => this.m_unavailableE1Service;

        /// <summary>
        /// Gets the unavailable T1 service.
        /// </summary>
        internal CARAServiceWrapper UnavailableT1Service => this.m_unavailableT1Service;

        /// <summary>
        /// Gets the loopback table.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> get_LoopbackTable(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localLoopbackTable;
            }
            else
            {
                return this.m_remoteLoopbackTable;
            }
        }

        /// <summary>
        /// Gets the active trunks.
        /// </summary>
        internal int ActiveTrunks => this.m_activeTrunks;

        /// <summary>
        /// Gets the SFP properties.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal string SfpProperties(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localSfpProperties.AttrValue;
            }
            else
            {
                return this.m_remoteSfpProperties.AttrValue;
            }
        }

        /// <summary>
        /// Gets the number of SFP ports.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int NumOfSfpPorts(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localNumOfSfpPorts;
            }
            else
            {
                return this.m_remoteNumOfSfpPorts;
            }
        }

        /// <summary>
        /// Gets the type of the DFS.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        public int get_DFSType(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localDFSType;
            }
            else
            {
                return m_remoteDFSType;
            }
        }

        /// <summary>
        /// Gets the channels number.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal int get_ChannelsNumber(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localChannelsNumber;
            }
            else
            {
                return this.m_remoteChannelsNumber;
            }
        }

        /// <summary>
        /// Gets a value indicating whether [ACS enabled].
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal bool get_ACSEnabled(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return m_localACSEnabled;
            }
            else
            {
                return this.m_remoteACSEnabled;
            }
        }

        /// <summary>
        /// Gets a value indicating whether [DFS enabled].
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal bool get_DFSEnabled(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localDFSEnabled;
            }
            else
            {
                return this.m_remoteDFSEnabled;
            }
        }

        /// <summary>
        /// Gets the IDU detection mode.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal int get_IDUDetectionMode(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localIDUDetectionMode;
            }
            else
            {
                return this.m_remoteIDUDetectionMode;
            }
        }

        /// <summary>
        /// Gets a value indicating whether [local IDU ready].
        /// </summary>
        /// <value><c>true</c> if [local IDU ready]; otherwise, <c>false</c>.</value>
        private bool LocalIduReady => this.m_localIDUObj != null && this.m_localIDUObj.IsLoaded;

        /// <summary>
        /// Gets a value indicating whether [remote IDU ready].
        /// </summary>
        /// <value><c>true</c> if [remote IDU ready]; otherwise, <c>false</c>.</value>
        private bool RemoteIduReady => this.m_remoteIDUObj != null && this.m_remoteIDUObj.IsLoaded;

        /// <summary>
        /// Gets a value indicating whether [both IDU ready].
        /// </summary>
        /// <value><c>true</c> if [both IDU ready]; otherwise, <c>false</c>.</value>
        protected bool BothIduReady => this.LocalIduReady && this.RemoteIduReady;

        /// <summary>
        /// Gets the combo information list.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal SortedList<string, BLConsts.SComboInfo> get_ComboInfoList(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localComboInfoList;
            }
            else
            {
                return this.m_remoteComboInfoList;
            }
        }

        /// <summary>
        /// Gets the sub band number.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal int get_SubBandNumber(bool p_isLocal)
        {
            return p_isLocal ? m_localSubBandNumber : m_remoteSubBandNumber;
        }

        /// <summary>
        /// Gets the switch sub band.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal string get_SwitchSubBand(bool p_isLocal)
        {
            return p_isLocal ? this.m_localSwitchSubBand.AttrValue : this.m_remoteSwitchSubBand.AttrValue;
        }

        /// <summary>
        /// Gets the license key.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal string get_LicenseKey(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localLicenseKey;
            }
            else
            {
                return this.m_remoteLicenseKey;
            }
        }

        /// <summary>
        /// Gets the hot standby obj.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal CHotStandby get_HotStandbyObj(bool p_isLocal)
        {
            if (p_isLocal)
            {
                return this.m_localHotStandbyObj;
            }
            else
            {
                return this.m_remoteHotStandbyObj;
            }
        }

        /// <summary>
        /// Gets the frame fill mode.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal int get_FrameFillMode(bool p_isLocal)
        {
            return p_isLocal ? m_localFrameFillModeMode.AttrValue : m_remoteFrameFillModeMode.AttrValue;
        }

        /// <summary>
        /// Gets the max802 m1r.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal int get_MaxMir(bool p_isLocal)
        {
            return p_isLocal ? m_localMaxMir : m_remoteMaxMir;
        }

        /// <summary>
        /// Gets the chat messages.
        /// </summary>
        /// <param name="p_isLocal">if set to <c>true</c> [is local].</param>
        /// <returns></returns>
        internal List<CChatMessage> get_ChatMessages(bool p_isLocal)
        {
            return p_isLocal ? m_localChatMessages : m_remoteChatMessages;
        }
        #endregion
        #region ODU HOOKS

        #region CALLED FROM FSM
        /// <summary>
        /// Sets the max tx power values.
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        protected abstract void SetMaxTxPowerValues(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Updates the IDU values.
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        protected abstract void UpdateIDUValues(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Updates the rates values.
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        protected abstract void UpdateRatesValues(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Searches for available rate min max indices.
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        protected abstract void SearchForAvailableRateMinMaxIndices(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Updates the ARA services.
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        protected abstract void UpdateARAServices(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Updates the possible services values.
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        protected abstract void UpdatePossibleServicesValues(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Updates the antenna values.
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        protected abstract void UpdateAntennaValues(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Calculates the remaining rates.
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        /// <returns></returns>
        protected abstract bool CalculateRemainingRates(GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Updates the sevices indices.
        /// </summary>
        /// <param name="p_activeTrunks">The p_active trunks.</param>
        protected abstract void UpdateSevicesIndices(int p_activeTrunks);

        /// <summary>
        /// Updates the active service.
        /// </summary>
        /// <param name="p_activeTrunks">The p_active trunks.</param>
        protected abstract void UpdateActiveService(int p_activeTrunks);


        /// <summary>
        /// Gets the max service index in devices.
        /// </summary>
        public abstract int MaximalService
        {
            get;
        }

        /// <summary>
        /// Gets the maximum number of mounted trunks in devices
        /// </summary>
        public abstract int MaximalMountedTrunks
        {
            get;
        }
        #endregion
        internal abstract bool IsSingleStream { get; }
        internal abstract int get_TotalTxPower(bool p_isLocal);
        internal abstract CSpectrumAnalysis get_SpectrumAnalysis(bool p_isLocal);
        internal abstract List<double> RemaingRates(bool p_isLocal);
        internal abstract IQoSDataModel get_QoSDataModel(bool p_isLocal);
        internal abstract bool GetIduGbeSupported(bool p_isLocal);
        internal abstract BLConsts.ePortConnectionType GetPortConnectionsConfiguration(bool isLocal);
        internal abstract COduPortVlanConfig GetOduVlanConfigurations(bool isLocal);
        internal abstract IVlanMembershipConfig GetVlanMembershipConfig(bool m_isLocal);
        internal abstract int GetSyncLossThreshold(bool isLocal);
        internal abstract List<int> GetPreferedChannelsList(bool m_isLocal);
        internal abstract CrcDataHolder GetCrcData(bool isLocal);
        internal abstract Dictionary<int, CTDMBackupState> TDMBackupStates { get; }
        internal abstract int get_CapacityDirection(bool p_isLocal);
        internal abstract BLConsts.STdmParameters1000 TdmParamsData { get; }
        internal abstract void LinkOn(object[] args);
        internal abstract void LinkOff(object[] args);
        internal abstract void ConnectionOff(object[] args);
        #endregion
    }
}
