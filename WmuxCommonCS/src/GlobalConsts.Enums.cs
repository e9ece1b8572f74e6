// The nested enums of GlobalConsts, with the members the callers use. Values: where the code
// shows one (converters, comparisons, masks) it is used and noted above the enum; names that
// mean the same thing (other spellings, Wmux/Lanmera, None/NONE/eNone ...) are written as
// aliases of one member, so every part gets the same value; the rest are consecutive.
// Members that differ only in case share a value wherever Visual Basic (011, 026) names them:
// VB binds either spelling then, without an ambiguity error (it reports one only when the
// values differ). C# switch labels and dictionary keys that name two spellings keep them apart.
namespace WmuxCommonCS
{
    public static partial class GlobalConsts
    {
        public enum ActualConnectMode { Ptp, Indirect, Managed, MULTIUSER_BTS, MULTIUSER_CPE, MULTIUSER_PTP }
        public enum AuthenticationMode { NONE, None = NONE, usm, sha, Sha = sha, MD5, Md5 = MD5, DES, Kerberos, NoAuthNoPriv, Sha1, NoAlgorithm }
        public enum BackupRestoreModes { Backup, Restore, RestoreFull, FullBackup }
        public enum BackwardsCompatibilityModeState { Enabled, Disabled }
        public enum BulkUploadTypes { Bulk, CheckPoint, Undefind }
        public enum BuzzerMode { Undefined, disabled, enabled, auto, AutoMode = auto, BuzzerAuto = auto, advanced_auto, On, BuzzerOn = On, Off,
            BuzzerOff = Off, AlwaysOn, AlwaysOff, bzMode_Auto, bzMode_On, bzMode_Off, ManualOn, ManualOff }
        public enum ColumnNames { DeviceName, DEVICE_NAME = DeviceName, IpAddress, IpV6Address, IPv6Address = IpV6Address, Location,
            LOCATION = Location, RxTxRates, GpsState, GPS_STATE = GpsState, GpsData, GPS_DATA = GpsData, ExternalPulses, NumOfEhscs, IP, IPV6,
            RSS_HBS, RssHbs = RSS_HBS, RSS_HSU, RssHsu = RSS_HSU, RSS_EXTENDED, RssExtended = RSS_EXTENDED, TPUT_HBS, TputHbs = TPUT_HBS, TPUT_HSU,
            TputHsu = TPUT_HSU, PEAK_TPUT_HBS, PEAK_TPUT_HSU, TX_RX_RATES, LAN1_TX_RX_RATES, LAN2_TX_RX_RATES, RATE_HBS, RateHbs = RATE_HBS,
            RATE_HSU, RateHsu = RATE_HSU, SYNCE_PERFORMANCE, TC_PERFORMANCE, ExtendedRss, Lan1RxTxRates, Lan2RxTxRates, MaxTputHbs, MaxTputHsu,
            RxTxRatesLan1, RxTxRatesLan2, Type, Level, Range, TimeSlotsDl, TimeSlotsUl, GpsStatus, BsaAzimuth, SyncePerformanceHbs,
            SyncePerformanceHsu, TcPerformanceHsu, ServiceCategoryId }
        public enum CpeOperation { CpeDeregistration, CpeRegistrationGen3, CpeRegistrationGen2, Create, CreateCpe = Create, Add, Register,
            RegisterCpe = Register, EnterTputMode, ExecTptTest, AcsSetParam, AuthenticateNow, CGO_ADD_SM_EX_WITH_PAYLOAD, CGO_ADD_OR_SET, ConfirmInstallation,
            CGO_UNREGISTER, eCauseAuthenticNow, Suspend, SUSPEND = Suspend, UnRegister, eChangeMobilityProperties,
            CpeReplacement, TurnOff, Replace, SCAN_FREQ, LOCAL_SPECTRUM, REMOTE_SPECTRUM,
            // The names 016's dialogs (speed test, estimate throughput, registration) and 009's site survey give the
            // commands that BLConsts.CpeOperationCmd.ToString formats.
            EvaluationStart, StartEvaluation = EvaluationStart, Evaluation = EvaluationStart, EVALUATION = EvaluationStart,
            EvaluationStop, StopEvaluation = EvaluationStop, STOP_EVALUATION = EvaluationStop,
            EstimateTput, OPERATION_ESTIMATED_TPUT = EstimateTput, Registration, RegistrationGen4, LinkSuspend, SpectrumStart, SpectrumStop, SpectrumStartSingle, CpeRegistrationMobile,
            CpeRegistrationMobileGen4, StartSiteWalkTputTest, StopSiteWalkTputTest, AuthorizateNow, UnRegisterAndSuspend, EvaluationStartRemote,
            EvaluationStopRemote, DfsAndAcsDisable, HsuInstallationConfirmation, UpdateResources,
            RegisterWithHsuDelaySensitivityAndHsuResourceType = RegistrationGen4, ChangeHsuParameters = UpdateResources }
        public enum DelaySensitivities { Normal, DelaySensitive, ThroughputOptimized }
        public enum eAdminState { asEnable, Enabled = asEnable, Activate = asEnable, on = asEnable, eEnabled = asEnable, asEnabled = asEnable,
            asDisable, off = asDisable, eDisabled = asDisable, asDisabled = asDisable, Disabled = asDisable }
        public enum eAlertIds { e_ALERT_SECURITY, e_ALERT_CHANGE_ALARM_PORT, e_ALERT_CHANGE_ETH_MTU_FROM_JUMBO, e_ALERT_CHANGE_ETH_MTU_TO_JUMBO,
            ALRT_HSS_SYNC_ACHIEVED, ALRT_HSS_SYNC_LOST, ALRT_HSS_POSSIBLE_HOLDOVER, ALRT_HSS_CONFIRMED_HOLDOVER, CONFIG_MIR_CHANGE,
            eAntennaTypeMismatch, eAntennaGainSettingMismatch, hssOperatingStateIsActivated, CHANGE_LEVEL_IN_NOT_EXIST, ADD_NOT_EXIST_CPE_NOMADIC,
            CHANGE_SUB_TYPE2, CHANGE_ALLOWABLE_LOW, MIR_SET_FOR_MOBILITY_CPE,
            Change_Channel_BW_required_for_most_of_sector_modules_may_take_over_1_minute, Change_Channel_BW_required_for_CPE_may_take_over_1_minute,
            Changing_Frequency_may_take_up_to_20_Sec_for_Base, Changing_Frequency_may_Take_0_10_Sec_for_CPE, Page_dependency_identified,
            WifiPageChanged, CHANGE_LEVEL_IN_NOT_ACTIVE_FOR_HSU, CHANGE_NULL_IN_NOT_ACTIVE_FOR_HSU, AsymRatioOutside, BspSwitchSyncEMaster,
            DEVICE_IP_WARNING, DEVICE_IP_WARNING_CPE, VLAN_SYNC, VLAN_DISABLED, VLAN_CHANGE, DEFAULT, SNMP_MODE_AND_SHE1_AUTH_CHANGE,
            SNMP_MODE_CHANGE, V3_AUTH_MODE_CHANGE, hssCheckConditions, changePmpChannel, changeOperationChannel, Resync, DisableRealignmentOnStartup,
            WiMaxBsConfigWarningAlarm, eConfigSiteAlert48, eConfigSiteAlert49, eConfigSiteAlert50, eConfigSiteAlert57, eConfigSiteAlert51,
            eConfigSiteAlert55, eConfigSiteAlert56, eConfigSiteAlert52, eConfigSiteAlert53, eConfigSiteAlert54, eAirAlert22, eAirAlert23,
            eConfigSiteAlert60, eConfigSiteAlert61, eConfigSiteAlert62, eConfigSiteAlert63, eConfigSiteAlert64, eConfigSiteAlert65,
            eConfigSiteAlert66, eConfigSiteAlert67, eConfigSiteAlert69, eConfigSiteAlert70, eConfigSiteAlert72, eConfigSiteAlert71,
            eConfigSiteAlert73, eHSS_Partial_Sync, eCBW_Modification, eMonitor_Changes, eCbw_Unsynchronize, ODU_FCC_MASTER_STATE, HSS_RFP_CHANGED,
            HSSTimingConstraints = eConfigSiteAlert63, ChannelBandWidthAroundFreqCentralChannelNotAllowedInEtsiCntry = eConfigSiteAlert73, ChannelBandWidthDirtyMsg = HSS_RFP_CHANGED + 3,
            ChannelBandWidthForFiveMhzDirtyMsg, ChannelBandWidthForHssDirtyMsg, ChannelBandWidthForFiveMhzForHssDirtyMsg,
            ChannelBandWidthForHssMustNeedSecondChannelDirtyMsg, ChannelBandWidthForFiveMhzAfterChannel2StopedMsgForHssDirtyMsg,
            ModificatedAntennaTypeHasBeenSelectedDirtyMsg, ModificatedAntennaGainHasBeenSelectedDirtyMsg, AdministratorParametersModifiedDirtyMsg,
            NetworkSettingsModifiedDirtyMsg, VLANEnableDirtyMsg, VLANDisableDirtyMsg, VLANIDDirtyMsg, LinkLockDirtyMsg, LinkUnLockDirtyMsg,
            EnableIDUDetectionDirtyMsg, DisableIDUDetectionDirtyMsg, ResetDirtyMsg, ResyncDirtyMsg, TxPowerDirtyMsg, FecPortOperatingModeDirtyMsg,
            AleCnfgMilRTIP = eConfigSiteAlert53, AleCnfgMilRTVlanEnabled = eAirAlert22, AleCnfgMilRTVlanDisabled = eAirAlert23, AleCnfgMilRTVlanId = eConfigSiteAlert60, ACTION = FecPortOperatingModeDirtyMsg + 5, CBW_MODIFICATION,
            RFP_CHANNEL_WIDTH_NOT_COMPILED, RFP_CHANNEL_WIDTH_NOT_COMPILED_WITH_HSS, HSSServicesMisMatchAlert, HSSServicesMismatch,
            RFP_anyStateChanged, OperStateRfpOffDfs, alertHSSCurrentStateUnplugged, alertHSSCurrentStateOpen,
            alertHSSNotSupportedByDeviceOperationDial, alertHSSNotSupportedByDeviceOperationVoxDataPortCombo, alertDetectPulseFailed,
            alertHSSRequestDialNotSupored, alertHSSDetectInProgressReattempt,
            ApplyChanges_mitigations, ApplyChanges_mitigationsCPE, ApplyChanges_mitigationsBTS }
        public enum eAntennaConfigStatus { eAntennaConfigNone, Unknown, SingleToSingle, SingleToDual, DualToSingle, TwoSM, eDual }
        public enum eAntennaConnectionType { NONE, Incorrect, H, H2, V, Connected, eUnknown, IntegratedAntenna, Integrated = IntegratedAntenna,
            INTEGRATED = IntegratedAntenna, MIMO2x2, eGpsInternal, eEmbedded, EMBEDDED = eEmbedded, eExternalFlex, eTriple, externalConnector,
            externalConnectorWithQRShaking, externalConnectorTriple, EXTERNAL, RFIUSGbeCombined, ExternalAntennaNG }
        public enum eAntennaReAlignmentOptions { enable }
        public enum eAntennaTxMode { NONE, None = NONE, eNone = NONE, Unknown, UNKNOWN = Unknown, sInvalidTxMode, DIVERSITY, Diversity = DIVERSITY,
            eAntennaTxDiversity = DIVERSITY, eDiversity = DIVERSITY, eAntennaDiversityTx = DIVERSITY, MIMO, eMimo = MIMO, AUTO, Omni,
            eAntennaTxMultiCode, eAntennaTxSimmultaneous, SingleAntenna, DualAntennaForced, eSectorized, eAutoSelection,
            AutoSelection = eAutoSelection, SpatialMultiplexing, eAntennaClosedLoopTx, eATddMaster, eAntModeNone, eAntModeMimo, eAntModeDiversity,
            // The mode of a mobility level that no unit holds (009 LevelSettings), as the mobility settings file keeps it.
            NotSet = -1 }
        // no aliases: CRSSNotifier builds unique keys from Enum.GetValues names
        public enum eAntennaType { NONE, Single, SINGLE, single, Integral, Unknown, SINGLE_ANTENNA, DUAL_ANTENNA, etDualAntenna, DualPol, Internal,
            ePredefined, INT224_03_18, DUAL, RadomeElectronicNeg12DB, DualTx, eAntennaDual, eAntennaDiversity, External, EXTERNAL, triple, NotValid,
            eSingleStream, auto, multiPath, NOT_DEFINED, INTEGRATED, eTwoAntennas, eBoth, UNDEFINED, STANDARD, HPAR, CrossPolFullFunctionalAra,
            eAutoAntenna, eSystemAntennaII, eIntegrated, eExternal, eAntTypeDualFed, eAntTypeSingleFed, eAntTypeUndefined }
        public enum eBinaryDataVals { Enabled }
        public enum eBLInterruptTypes { oduGetQosData = HQOS, RequestRings = GET_RING_CONFIGURATION, EBLInterrupt_StartSpectrumAnalysis = 2, EBLInterrupt_GetSpectrumData,
            ComboBandOperationsIntr = COMBO_INFO, OduConfigurationAndStatus = 5, SPECTRUM_ANALYSIS, PORT_CONNECTION_QUERY, CODUReflWorkingModeIfNotCached,
            CODUReflTaggingModeIfNotCached, SET_PREFERRED_CHANNELS_QUERY, HssEthernetDiscover = SITE_DISCOVERY_PROCESS, RetrieveHsmMonitorData = SET_PREFERRED_CHANNELS_QUERY + 2, HssDiscovery, QUERY_ETH_SYNC,
            eIntChannelStateChange, GetODUData, AvailableChannelsChanged, WaitTimerError, NoActivity, ltRefreshCurrentBus,
            GeneralUpdated, SYNCHRONIZATION_LOSS_THRESHOLD, GetDeviceReflector, TerminteServices, RING_DETECTED,
            eBLInterruptTypes_AraBandWidthPercentmodified, eWizardInitialized, eInterruptServices, StopServices, ServicesUpdated,
            eBLInt_RefreshDFSChannelsList, eBLInt_UpdateARA, eChannelsSelechanged, ROAttemptFailedAfterConsecutiveExceptions, GET_ALL, trGetFullBasicData = GET_ALL,
            SERVICE_UPDATED, GET_USER_SERVICE, GET_CHANNELS, ADMIN_DATA, CONFIG_IN_WORK, COMBO_INFO, AIR_DATA, GET_CHAT_DATA, GET_SITE_CONFIGURATION,
            GET_VLANTAGGING_CONFIGURATION, GET_RING_CONFIGURATION, HISTORY_REQ, UPDATE_DETAILS_PARAM_REQ, GetAdjustedParams,
            // The diagnostics' (019 CGetDiagnosticsModel) site, Events Log and spectrum steps: the requests under the names the link managers handle.
            // Its site step's IDU VLAN chain: the inventory request ends with the IDU VLAN tagging read (the stage it waits for); the SFP ports are the IDU configuration's count of them.
            eRetrieveRingData = GET_RING_CONFIGURATION, eRetrieveQoS = HQOS, eRetrieveCrcData = GetAdjustedParams + 3,
            eRetrieveSyncLossThreshold = SYNCHRONIZATION_LOSS_THRESHOLD, eRetrieveInventory = GET_VLANTAGGING_CONFIGURATION,
            eRetrieveHistoryEvents = ADMIN_DATA, eRetrieveSpectrumData = PRE_SPECTRUM,
            eRetrieveIduVlanMembership = IDU_PORT_VLAN_MEMBERSHIP, eRetrievePortConnection = GetAdjustedParams + 9, eRetrieveOduVlan = ODU_PORT_VLAN_CONFIGURATIONS,
            eRetrieveOduVlanSfpPorts = CONFIG_IN_WORK, eRetrieveOduHubBridgeMode = GetAdjustedParams + 12,
            // Its HSS Ethernet step asks, as 025's HSM monitor does, for the site's associated units and for the HSS discovery.
            eRetrieveHssEthDiscovery = QUERY_ETH_SYNC, eRetrieveSnmpDiscoveryOperMode = HssDiscovery, PRE_SPECTRUM = GetAdjustedParams + 15, HQOS, BRIDGE_COLLECTION, ODU_PORT_VLAN_CONFIGURATIONS,
            IDU_PORT_VLAN_MEMBERSHIP, RADIO_TX_STATE, RADIO_TX_STATE2, CRC_ERRORS, TRANSMIT_DROPS, ETHERNET_PORTS_STATUS, SITE_DISCOVERY_PROCESS,
            linkStateRestart, CMI_MESSAGES, LoadEventsLog, UpdateLinkStatus, eSendChat = GET_CHAT_DATA }
        public enum eBusinessLogicTypes { eNone, none = eNone, eNORMAL_TYPE, BLUI, eSingle, eMulti, SwuPrimaryNmsMode,
            SwuReceiveHardwareManufacturingList, MULTIPLE_ATTR_GET, SIMPLE_GET, PERIODIC_ATTR_SET, HBS, Data, SoftwareUpgrade, BLMQueryResponse,
            BLUpdateOnce, blInit, Init, UI, SNMPGet,
            // The mobility upload's sets and reads (009 BtsUploadConfiguration) wait for their answers as the UI's.
            SNMPSet = BLUI,
            // The change band's bands' details (009 BtsCommon) answer the base unit's band list request.
            eBLT_WMUX_CLIENT = BLUI, Utility = SNMPGet + 3,
            // The point-to-point base unit's dialog reads (009 BtsPointToPoint's GetDataRequestSwitch).
            Configuration = BLUI, SERVICE_BL = Utility + 2,
            // The requests of the HSU's, the sync device's and the HSU-direct's dialogs (009 CCpeManagerRemote, SyncDevice, CCpeManager) wait for their answer as the UI's.
            CONFIG_BL = BLUI, UI_REQUEST = BLUI, ALWAYS_REQUEST = SERVICE_BL + 3, MPMainBL, StatusMsgs, Changes = BLUI, Other = StatusMsgs + 2, Undefined, SWU, eSWULogic = SWU, MultiGetType, Unknown,
            // 025's CWebUpdates reads the unit's up time as Device and waits for the answer as the UI's.
            eUnknown = Unknown, Device = UI, NOT_KNOWN = Unknown + 2, CLEAR_LOOPBACK, Wmux, Rtc, Status, DO_NOT_LOG, SystemSelection, BL_GET_REQUEST,
            BL_auto_manual, eDiagnostics,
            // 019's performance monitor: its counters are a multi-request, its thresholds are answered as the UI's.
            BLTypeCPM = MultiGetType, BLTypeAPM = UI,
            // The set that 019's detector waits on (the SNMP service answers the UI kind with UISetResponseArrived).
            BL_SET_REQUEST = BLUI,
            // The requests that wait for their answer (008 DeviceBase's gets and sets, 009 CCpeManagerDirect's
            // alignment reads): the service answers the UI kind through UIResponseArrived / UISetResponseArrived.
            eSNMP_TYPE = BLUI, MIB = BLUI,
            // The base unit's dialog reads (009 BtsCommon's GetDataRequestSwitch).
            GeneralConfigurationBL = BLUI }
        public enum eCBWACSStates { eCBWACSStateNone, NotSupported, NotSelected, Selected, Configured,
            // 026's older-line wizard lists the bandwidths in eCBWACSStateShouldBeAdded/eCBWACSStateAlreadyAssigned, which 019 keeps as ENABLED_NO_ACS/ENABLED_ACS_SUPPORTED.
            eCBWACSStateShouldBeAdded = ENABLED_NO_ACS, eCBWACSStateAlreadyAssigned = ENABLED_ACS_SUPPORTED,
            // 026's 2000 wizard lists the bandwidths in eEnabled/eRestricted, which 019 keeps as ENABLED_ACS_SUPPORTED/ENABLED_NO_ACS.
            eEnabled = ENABLED_ACS_SUPPORTED, ENABLED = eEnabled, eRestricted = ENABLED_NO_ACS, eAutoDisabled = 9, ENABLED_NO_ACS, ENABLED_ACS_SUPPORTED, CBW5,
            // 019's 2000 bandwidth state table names the unit's states 2 and 3 CBW10/CBW20; UpdateCBWValues accepts them as ENABLED_NO_ACS/ENABLED_ACS_SUPPORTED.
            CBW10 = ENABLED_NO_ACS, CBW20 = ENABLED_ACS_SUPPORTED, eCBWBlocked = CBW5 + 3 }
        public enum eChannelOperState { eEnabled, eDisabled }
        // designers set 101 as a site community (CType(101, eCommunityType))
        public enum eCommunityType { CommunityNone, NONE = CommunityNone, eNone = CommunityNone, Extended2, BTS = Local, CPE = Remote, FAP_W_Multi = Extended2 + 3, ComDefault,
            // The upgrade's reads (008 SoftwareUpgradeProvider) go through the queue of the unit they read, or of the
            // remote unit behind a base's session (the values after them are kept).
            eRead = Local, Read = Local, eSessionIdRead = P2pRemoteWrite, DEFAULT_DYNAMIC = ComDefault + 3, Local, LOCAL = Local, LocalHsu = Local, LOCAL_SPA = Local, Local_Site = Local,
            LOCAL_SITE = Local, eLocal = Local, LCT_Local = Local, LOCAL_COMM = Local, LocalSite = Local, cLocal = Local, LocalComm = Local,
            evpLocalCommunity = Local, LOCAL_COMMUNITY = Local, ST_SNMP_WRITE_COMMUNITY_LOCAL_SITE = Local, ctSingleLocal = Local, LOC = Local,
            eLocalSiteCommunityType = Local, cmtyLocal = Local, et_LocalSite = Local, LOCAL_200 = Local, LocalCommunity = Local, ctrLocal = Local,
            LOCALONTWO_S = Local, ctLocal = Local, eSNMPLocal = Local, community_local = Local, eLocalMember = Local, eCommunityTypeLocal = Local,
            PrimaryCommunityTypeRead, SnmpMo, eSWUAdGen4Community, P2pRemoteWrite, RemoteHsu = P2pRemoteWrite, REMOTE = P2pRemoteWrite,
            Remote = P2pRemoteWrite, Remote_Site = P2pRemoteWrite, REMOTE_SITE = P2pRemoteWrite, eRemote = P2pRemoteWrite, cRemote = P2pRemoteWrite,
            RemoteComm = P2pRemoteWrite, REMOTE_COMMUNITY = P2pRemoteWrite, ST_SNMP_WRITE_COMMUNITY_REMOTE_SITE = P2pRemoteWrite,
            eLinkRemoteOdu = P2pRemoteWrite, ctSingleRemote = P2pRemoteWrite, eRemoteSiteCommunityType = P2pRemoteWrite, RemoteSite = P2pRemoteWrite,
            RemoteEthernetModem = P2pRemoteWrite, et_RemoteSite = P2pRemoteWrite, REMOTE_200 = P2pRemoteWrite, RemoteCommunity = P2pRemoteWrite,
            ctrRemote = P2pRemoteWrite, REMOTE_A = P2pRemoteWrite, ctRemote = P2pRemoteWrite, eSNMPRemote = P2pRemoteWrite,
            community_remote = P2pRemoteWrite, eRemoteMember = P2pRemoteWrite, eCommunityTypeRemote = P2pRemoteWrite, MP = Local, BtsUploadConfiguration = Local,
            // The sync unit's community (009 SyncDevice) is the local site's, as the point-to-point HSU's (009 CpePointToPoint)
            // local link; its monitored remote is the remote site.
            read_write = Local, ReadWriteCommunity = read_write, eReadWrite = read_write,
            eCommunityTypeUsrPtpMonitor = P2pRemoteWrite, eCommunityTypeUsrPtpLink = Local, NotValid = eCommunityTypeRemote + 6,
            NULL, COMMUNITY_NULL = NULL, Undefined, eUndefined = Undefined, Session, comUNDEFINED, NA, Custom, nullLoginCommunity, ULC, ctCommunity1 = Local,
            // 025 names the local and the remote site so too (the values after them are kept).
            ctCommunity2 = P2pRemoteWrite, Public_Site2 = P2pRemoteWrite, Public_Site1 = Local, ELeft = Local, ERight = P2pRemoteWrite, Both = NONE, eBoth = Both, ODUAir1 = Local, ODUAir2 = P2pRemoteWrite, UNKNOW_COMM = ULC + 10, MASTER_SITE = Local, SLAVE_SITE = P2pRemoteWrite,
            CommunityA = Local, CommunityB = P2pRemoteWrite, ePublic = UNKNOW_COMM + 5, evpNone,
            // 011's live monitor (ctlMonitor.Monitoring) takes the local site's monitor answers under this name.
            Subscriber = evpNone + 2, Agent, Misc, ODU, CommunityAll = Local, community_all = ODU + 1, Administrator, Configuration,
            ReadOnlyCommunity, Community_1, Community_2, eGet_Set, cmtyPM, cmtyODU1, eLinkOdu, Unit, Radio, GSR_RT, eMILRT, GOLD_COMMUNITY = RemoteCommunity,
            READ_COMM = LocalCommunity, eCommunity1_Set = eMILRT + 3, ATPCMinimized, eCommL16000, eCommR1800, eCommPublicSite1, eCommPublicSite2, ideviceWriteCom, rwCMD, rwGET,
            Link, IDU1COMMunity, IDU2COMMunity, eCTSlave, eCTMaster, Farend, HSS, LSS, Unknown,
            SNMP_CONFIGURATION = Unknown + 2, CT_MODEM, CT_TRAFFIC_SWITCH, SMU, IDU_4E, ARA_SUPPLIER_POLICE, ARA_PIPELINE,
            // 019 starts a link's master community at INVALID, which it reads as not yet known (-1).
            eInvalidCommunity, INVALID = -1, EthernetModem = eInvalidCommunity + 1, NETMAN, TEST, ctManagedCommunity, ctProtectionCommunity, Transmitter,
            COMMUNITY_GLOBAL_NEW, COMMUNITY_GLOBAL_OLD, eMasterCom,
            // The local and the remote site of the link's diagnostics (019 CGetDiagnosticsModel).
            eCommunityType_101 = Local, eCommunityType_102 = P2pRemoteWrite, eSlaveCom = eMasterCom + 3, eSNMP_COMMUNITY_NAME_SET,
            eSNMP_COMMUNITY_NAME_SET2, eOtherCommunity, comOdu1, comOdu2, UNDEFINE, PvtIrus = UNDEFINE + 3, Write,
            PRIVATE, COMM_MASTER = Local, COMM_SLAVE = REMOTE, COMM_NA = PRIVATE + 3, wmPrivate, GENERAL, eCommunityTypeDevice, RemoteToSlave,
            // The 1000-series performance monitor (019 CPerformanceMonitorModel1000) names the local and the remote
            // site so; its model base and its form hand it these.
            communityPrivate = Local, communityPublic = P2pRemoteWrite,
            // The detector's queries (019 ProjectDetector) go through the queue of the unit at the login
            // address, which a proxy may stand in front of.
            WMUX_COMM_TYPE_PROXY = Local ,
            // The master and slave communities are the local and the remote site: 026's wizards write the local reflector
            // as the master and the remote one as the slave and compare a site's MasterCommunityType with them, and 011's
            // site configuration shows the remote site as the slave.
            Master = Local, eMasterCommunity = Local, MASTER_COMMUNITY_TYPE = Local,
            eSLAVE = P2pRemoteWrite, Slave = P2pRemoteWrite, eSlaveCommunity = P2pRemoteWrite, SLAVE_COMMUNITY_TYPE = P2pRemoteWrite,
            // The two sides of a link as the point-to-point manager (019) reads them.
            LocalInfo = Local, RemoteInfo = P2pRemoteWrite}
        public enum eConnectionTypes { UART, Hyper, ctV3, CONNECTION_TYPE_INDIRECT, Indoors, serial, DIRECT_COMMUNITY, LOCAL_COMMUNITY,
            NETWORK_COMMUNITY, NetworkConnection, RemoteConnection, LocalConnection, CT_Transparent, CT_Irus, wmuxInDirectConnection }
        // CPUs from CPU_ID_2 on support the web interface (frmSoftwareUpgradeMain)
        public enum eCPUId { NONE, None = NONE, eNone = NONE, CPU_NONE = NONE, CPU_MILAN_2X, CPU_ID_2, Cpu000FF, IDU_DUNES, IDU_SANDS,
            ULC_CPU_BCM56853, Intel_XScale_02B_DuoHSU, eAD3CPU, UNKNOWN, IXP, PQ2, PQ3, PQ2L, PQ2UL, P1010, EVNELIA_5250_PO, EVNELIA_5400 }
        public enum eDeviceMode { eRouter }
        public enum eDeviceStatusEnum { }
        public enum eDFSType { DFS_TYPE_NONE, Off, DFS_TYPE_UNKNOWN, DFS_TYPE_MALFUNCTION, ETSI, eETSI = ETSI, eDFS_FCC_5794, eDFS_FCC_5725,
            eDFS_IC_5250 }
        public enum eEAIStatus { isActive, isNotActive, notSet, CONNECTED, DISCONNECTED, NOT_AVAILABLE }
        public enum eErrorsNumbers { nNoErr, OP_OK, ERR_SEVER_GENERAL_FAILURE, IMAGE_NOT_FOUND, URL_INFO_NOT_FOUND, eOEMNewFailure,
            eInfoVersionIsMissing, eOEMSectionFailure, eNoError, NoError = eNoError, eEmptyProductID, eEmptyOEMInInfoRefresh, eEmptyAESInInfoRefresh,
            eEmptyOEMInInfoNew, eEmptyAESInInfoNew, eNullAESInInfoNew, eInfoNewFailure, eMissingInfoFile, eAESDecryptedFileMissing, eAESNewFailure,
            eAESReadFileEmptyContent, eAESReadFileFailure, InfoFileRequestErrorsMask }
        public enum eEthPortAdminState { GE, FE }
        // EMinor first: 012 reports a timed-out request with default(eFails), and the adapter raises a
        // missing response (BLNoResponse) for a minor failure.
        public enum eFails { EMinor, None, eNone = None, Response, EMajor, eWarningFail }
        public enum eFrameFillMode { Full, eFrameFillModeAll, FullMptChannel }
        public enum eGbeOduSupport { GbeSupported }
        public enum eGBESupport { eEnabled }
        public enum eGeneralCookie5K { SubProjectType, SUB_PROJECT_TYPE = SubProjectType, WiMaxConfiguration, COOKIE_STATE, WIMAX_CONFIG_USED }
        public enum eGSSLocationFormat { gssDegreesMinutesSeconds, gssDecimalDegrees, Degrees }
        public enum eHotStandByMode { enUnknownMode }
        public enum eHSSAlertsAdditionalConditions { NONE, ALRT_HSS_EXTERNAL_SYNC_LOST, ALRT_HSS_EXTERNAL_PULSE_NOT_DETECTED,
            ALRT_HSS_EXTERNAL_PULSE_DETECTED, DEFAULT, connectorNotInstalled, reattemptDetectPulses, detectionPassed, requestIsInConflict,
            requestIsSupported, requestNotSupported }
        public enum eHSSCapacityScenario { Fifteen_MHz, Thirty_MHz }
        public enum eHSSExtPulsesDetectionStatus { unknown, Unavailable, NotDetected, NOT_DETECTED = NotDetected, eNotDetected = NotDetected,
            Generating, GENERATING = Generating, GeneratingAndDetected, GeneratingAndImproperDetected, Detected, DETECTED = Detected,
            eDetected = Detected, ImproperDetected, IMPROPER_DETECTED = ImproperDetected, MultipleSourcesDetected,
            MULTIPLE_SOURCES_DETECTED = MultipleSourcesDetected, HSS_LOST_EXTERNAL_PULSES, HSS_LOST_BOTH_PULSES, HSS_INITIAL_EXT_PULSE_STATUS,
            HSS_EXTERNAL_PULSES_EXIST, HSS_EXTERNAL_SYNC_LOST, SampleAppNotRunning, MonitorFound, NetworkFound, NetworkQualifying,
            DETECTED_STATE_GEN, GENERATING_2_DETECTED, GENERATING_2_IMPROPER_DETECTED, eHSSHEPDNotDefined, eHSSHEPDNotDetected, eHSSHEPDGenerating,
            eHSSHEPDGeneratingAndDetected, eHSSHEPDGeneratingAndImproperDetected, eHSSHEPDImproperDetected, eHSSHEPDDetected,
            eHSSHEPDMultipleSourcesDetected, lost, nonGss, nms, AUTOMATED_EXCLUSION, EXTERNAL_PULSES_DETECTED_CONFIRMATION, MULTI_PULSES_DETECTED,
            eNotApplicable, eDegradedState, eFullyFunctioned, ERROR, MASTER_PULSE_DETECTED, CONFLICTING_PULSES_DETECTED, SLAVE_PULSE_DETECTED,
            SLAVE_PULSE_DETECTED_AND_CONFLICT, HSCExtPulsesNotDetected, MasterOnlyHSCDetected, MasterOnlyHscDetectedNotSupportVersion,
            RemoteOnlyHSCDetected, PARAM_STATUS_EXTERNAL_PULSES_TEMPERATURE_LOW, NotInitialized, Armed, Acquired, HoldOver1, HoldOver2,
            HSS_SNMP_DATA_UNKNOWN, m_detectionStatusNoData, failed, m_detectionStatusNone, search, inProgess, success }
        // HssRfpConverter: "1" is NA, "2".."6" are A..E; the RFP tables key rows by (type)(n + 2)
        public enum eHSSExtPulseTypes { NONE, None = NONE, eNone = NONE, NA, A, B, TypeB = B, C, D, E, eHssEpt_Gps1ppsAnd10Msec, eHssEpt_Rfp_1pps,
            IdfHssPulse_ONLY_FOR_WIMAX, WiMAX, eHSS_SIP_INVALID, eHSS_SIP_NONE, eHssExtPulsNotSupported, eHssExtPulsTypeA, eHSSEPTypeA, eHSSEPTypeB,
            eHSSEPTypeC, eHSSEPTypeD, eHSSEPTypeE, eHSSEPTypeF, eHSSEPTNotApplicable, eHSSEPTNotDefined, eExtPulse0TimeSlot, Type_Disabled,
            eHSSGenerating, eScramble, ePassClear, P2,
            // 019's 2000 distance table keys its five RFPs from EXT_DISTANCE_5TO10_MHZ on: the RFPs A-E (unit values 2-6, 008 HssRfpConverter).
            EXT_DISTANCE_5TO10_MHZ = A, HSS_SNMP_DATA_UNKNOWN = P2 + 2, m_ExtPulseUndefined, m_ExtPulseProtocol, voice,
            m_ExtPulseCombo, dial10, dial20 }
        // HssOpStatesConverter reads the states as the numbers 1-7; HSM/HSCCT/HSCDT/INU/ISU/GSS are the same states (018 Converters)
        public enum eHSSOperatingStates { Undefined, ungenStateNotSupported, NotSupported = ungenStateNotSupported,
            NOT_SUPPORTED = ungenStateNotSupported, ungenStateInu, INU = ungenStateInu, ungenStateHotStandby, HSM = ungenStateHotStandby,
            eHSM = ungenStateHotStandby, ungenStateHscTx, HSCCT = ungenStateHscTx, ungenStateHscRx, HSCDT = ungenStateHscRx, ungenStateSyncGpsTx,
            GSS = ungenStateSyncGpsTx, ungenStateIsu, ISU = ungenStateIsu, Unknown, HSS_OPERATING_STATE_STANDALONE, HSS_OPERATING_STATE_ACQUISITION,
            HSS_OPERATING_STATE_COMMON_SYNC, HSS_OPERATING_STATE_SYNC, slave, SLAVE = slave, master, MASTER = master, HSS_MASTER = master, Gated,
            Continuous, NotActive, InSoftware, RegularOp, Enabled, HSS_ENABLED = Enabled, Normal, RFPatriot, Shutdown, StandAlone, Base, DISABLED,
            Disabled = DISABLED, eDisabled = DISABLED, offLine, Internet, Geoposition, ATTDD, ATTDG, SYNC_ACQUISITION, SYNC_TRACKING,
            OperationalUnsynchronized, Operational, Enable, Error, HssStConnected, HssStOperational, HssStMarkForRecovery, FailoverOnRedundantCore,
            Protected, TemporaryOff, NoHSS, Active, eActive = Active, Client, CLIENT = Client, Experimental, MonitorOnly, MSG, SLAVE_FB, INDEPENDENT,
            Other, ManualSyncMaster, ManualSyncSlave, AutoSyncMaster, Stopped, Degraded, REMOTE, CU, Cold, Armed, Hot, Discovery, Probation,
            Protection, LOCKED_ON, LOSS_OF_LOCK, INITIAL_SWEEP, MasterARPRecovery, MasterSwitchReset, NOT_AVAILABLE, RFP, PRI, PRISA_SNDONLY,
            PRISA_SND_RCV, PRIFULLSTANDBY, eNotApplicable, eCII, eHSSCIIFault, eHSC_AUTO_HSM_STAMDBY, eHSC_MANUAL_HSM, eUnconfigured, eInactive,
            STANDBY, RECEIVING, eHSSOperatingStateOff, eHSSOperatingStateOn, sdInProgress, HSSStateEnabledAtdd, HSSStateDisabledAtsd,
            HSSStateEnabledAtbd, UnProtected, Protection_Started, Protection_Changed, Revertive_FastReturn, HSC, Standby_Master, SetChannelAndCBW,
            SetHSSVersion2Ver3, SetRFPModeWhileHSSMasterChangeKKI, SetHSSVersion2Ver2, FullOperation, HubSiteMaster, AutoConfig,
            ReceiverInhibitInputMode, StartUp, CURRENT_OPER_STATE_ENABLED, CURRENT_OPER_STATE_STANDBY, CURRENT_OPER_STATE_FAULT,
            CURRENT_OPER_STATE_DISABLED, CURRENT_OPER_STATE_INSTALLED, ePreScan, eScan, AtpcOnly, AtpcPlusHconfig, HSS_SNMP_DATA_UNKNOWN,
            HSS_CLIENT_SLAVE, HSS_CLIENT_MASTER, operStateUndefined, operStateDisabled, operStateUnplugged, operStateOpen, operStateLoop,
            operStateInitial }
        public enum eHSSSynchronizationStatus { eHSSSynchStatusSynchronized, eHSSSynchStatusNotSynchronized, eHSSSynchStatusNotApplicable,
            HSS_SNMP_DATA_UNKNOWN }
        public enum eInterSynchMode { Disabled, Enabled }
        public enum eIDUDetectionMode { NotEditable_Disabled, NotEditable_Enabled, Editable_Disabled, Editable_Enabled, NoDetection }
        public enum eLanCurrentStatus { eLANCurHalfDuplex10Mbps, eLANCurHalfDuplex100Mbps, eLANCurFullDuplex10Mbps, eLANCurFullDuplex100Mbps,
            eLANCurFullDuplex1Gbps, eLANCurHalfDuplex1Gbps, eLANCurNotConnected }
        public enum eLanDesiredStatus { Inactive, Disable, eLANDesHalfDuplex10Mbps, eLANDesHalfDuplex100Mbps, eLANDesFullDuplex10Mbps,
            eLANDesFullDuplex100Mbps, eLANDesFullDuplex1Gbps, eLANDesAuto, eLANCurAutoSense100Mbps, eLANDesDisable, eLANDesDisablePoe, Lan100FD,
            Lan10FD, Lan100HD, Lan10HD, AutoDetect, Disabled, AutoSense, Lan1GFD, w100_FD, w10_FD, w100_HD, w10_HD, wAutoDetect, wDisabled }
        public enum eLanFAStatus { eLANDesFullDuplex10Mbps, eLANDesHalfDuplex10Mbps, eLANDesNoAction, eLANDesDisconnected, Lan10FD, Lan10HD,
            NoAction, Disabled, w10_FD, w10_HD, wNoAction, wDisabled }
        public enum eLanPortsConnection { bridge, unbridge }
        public enum eLedColors { }
        public enum eLicenseState { isLicenseEnabled }
        public enum eLinkLock { Locked, Unlocked, LinkLockOn, LinkLockOff, SYNC_EMABLE, SYNC_DISABLE }
        public enum eLinkPasswordStatus { DEFAULT, DEFINED, MISMATCHED, NO_STATUS }
        public enum eLinkStatus { None, eLinkNone = None, NOT_RESPONDING, POST_ERR, POST_OK, LINK_SDOWN, USAGE_BUSY_OFF, USAGE_BUSY_ON, DDX_SCANNING,
            DDX_PROBING, DDX_TRANSMITTING, BIT_FAILED, ACTIVE_VERSION_MISMATCH, INSTALLATION_VERSION_MISMATCH, INACTIVE, Inactive = INACTIVE,
            INCOMPATIBLE_IDU, SPECTRUM_ANALYSIS, LINK_ACTIVE, ACTIVE = LINK_ACTIVE, INSTALL_FULL_COMP, Established, Connected,
            eConnected = Connected, RECOVERING_CONNECTION, CONNECTING, eConnecting = CONNECTING, ACQUIRING, BS_OD_ING_MISMATCH, IDU_LOOP_OK,
            MATE_LOOP_OK, ESTALISHMENT, IDLE, LinkModeOff, REFLECTION_FAILED, NOT_CONNECTED, LBIT, CONNECTED_PENDING, TX_MUTING_INTERRUPT, SCAN,
            PARK, PREPARE_TO_CONNECT, PREPARE_TO_SCAN, TRANSMITTING, eLinkStatus_Transmitting = TRANSMITTING, eTransmitting = TRANSMITTING,
            SPECTRUM_INTERFERENCE, SSNotRegistered, linkDown, DOWNLINK = linkDown, eLinkStatus_Down = linkDown, Down = linkDown, DOWN = linkDown,
            eLinkDown = linkDown, Potential_IBI_CONFLICT_ACTIVE, IBI_CONFLICT_DETECTED, Potential_HSS_CONFLICT, NOT_ACTIVE, LINK_LOCKED_MISMATCH,
            LINK_PASSWORD_MISMATCH, READY_FOR_SYNTHESIZER_SYNCH, NOT_LOCKED_ON, NO_LINK, noLink = NO_LINK, eNoLink = NO_LINK, LinkOn, InstallOn,
            ToTpSNMPcommunication = InstallOn + 7, ToTpConnecting,
            ToTpSwdpCommunication, ToTpWaitInt, ToRfUp, Unknown, eLinkStatus_Unknown = Unknown, eUnknown = Unknown, RecoveringSXU, RemotePMClear,
            NoConnection, Faulty, ToTpFault, CrossConnect, InstallMode, Activate, AtpcActive, AtpcInactive, InstalM, Normal, Failure, NotInstalled,
            VerIsNotMatched, Activating, lsConnected, lsPLUG, lsPLUGnPLAY, lsStarted, lsStartStopSupported, lsTransmitting, lsDownloading,
            lsLinkReset, lsStarting, lsStopped, lsStopping, lsUploading, lsDisconnected, lsPLAY, BUSY, FAULT, MESSAGE_ARRIVED, PENDING_CONFIG,
            SYNCHRONIZING, INITIALISING, INITIALIZED, POLLING, WAITING, WAITING_RECONNECT, ERROROCURED, NOSNMP, Status_Slave_mode,
            Status_Slave_mode_outgoing, Status_Link_is_up, Status_Link_is_up_NO_RTT, Status_software_upgrade_in_prgs,
            Status_software_upgrade_in_prgs_no_RTT, Status_Searching_for_link, Status_master_has_no_slave, Status_link_is_down,
            Status_link_is_down_outgoing, Status_link_is_down_IBS_down, Status_link_is_down_incoming,
            Status_link_is_down_software_upgrade_in_progress, Undefined, Status_master_secondary_bad, Status_slave_secondary_bad,
            eLinkStatus_Disconnecting, eDisconnecting = eLinkStatus_Disconnecting, eLinkStatus_MonitoringQuerySent, eLinkStatus_MonitoringConnected,
            eLinkStatus_ControlQuerySent, eLinkStatus_ControlConnected, eLinkStatus_VerboseQuerySent, eLinkStatus_VerboseConnected,
            eLinkStatus_Disconnected, eDisconnected = eLinkStatus_Disconnected, eLinkDisconnected = eLinkStatus_Disconnected, eLinkStatus_Discovery,
            eLinkStatus_AttemptReconnect, eLinkStatus_AttemptReconnect2, eLinkStatus_Reconnect2Idle, eLinkStatus_ErrorOccurredAttemptingConnection,
            eLinkStatus_ConnectInterrupted, eLinkStatus_Initializing, eLinkStatus_DeviceMissing, eLinkIDUMismatch, ENABLED, PENDING_ENABLED,
            InstallationMode_Disconnected, WaitingForLink, DisconnectingToAllowInstallation, UnknownState, Atpc, WaitRemoteConnecting,
            ScanForMinimalFreq, ScanForPreInstallFreq, InstallationMode_Connected, Configuration_Changing, FailedToSwitchToWaitingForLink,
            LS_PENDING_ON_ACTIVATE, LinkTFP, LinkTFPInstall, ePASSIVEHOLD, eTTHOLD, eLinkStatus_Probing,
            PROBING = eLinkStatus_Probing, eLinkStatus_Scanning, eScanning = eLinkStatus_Scanning, SCANNING = eLinkStatus_Scanning, eScanned,
            eSuspectLinkDown, TrunkConfigured, RemoteTrunkConfigured, Installed, RemoteInstalled, linked, linked_and_aligned, PartialUp, InSync, Up,
            WmuxLSActive, WmuxLSInstallFullComp, WmuxLSScanning, WmuxLSProbing, WmuxLSTransmitting, WmuxLSUpdating, WmuxLSSoftUpgrade,
            WmuxLSActiveWComp, WmuxLSInstallWComp, WmuxLSSpectrumAnalysis, WmuxNotResponding, WmuxLSDown, WmuxLSDisabled, WmuxLSBITFailed,
            WmuxLSInactive, WmuxLSIncompatibleIDU, NA, eDemoMode, eDeviceNotFound, eLinkBad, eNotAssociated, eResetting, eSlaveNotFound, eStarting,
            // 026's 2000 wizard names the 2000 link's active and installation states so too.
            eStopping, eStopped, eConnectingWR, eConnectingWR_Checking, eRadioActive, eSTEADYSTATE = eRadioActive, eRadioHW, eADMIN_LINK_HOLD = eRadioHW, eEthLink, eQAM, eLinkError, eEthLinkError,
            eNoMngStationsConnection, eUnitDown, eUnitUp, eESN1, eESN2, eEthBridge, eProductIDReset, eLinkLocalInitiating,
            eLinkLocalWaitingConnected, eLinkInitiating, eLinkRemoteNearConnected, eLinkRemoteFarConnected, eLinkAlarm, eLinkNoTraffic, eLinkOil,
            eLinkSquelch,
            // 011's 1000-series performance monitor takes these as the link up (both sites queried): the established
            // states that 019's link manager reads from the unit (IsLinkEstablished).
            Ready = eRadioActive, ToRfOff = eRadioHW, ToRfOn = eEthLink, ToTpIGECAligned = eQAM, ToTpModemAligned = eLinkError,
            ToTpRegistrationDone = eEthLinkError }
        public enum eLinkTTCState { NoOptionSelected, TTCDisableSelected }
        public enum eLoopback { eLoopbackNone, NONE = eLoopbackNone, eLoopbackNormal, eLoopbackReverse, reverse = eLoopbackReverse, eLoopbackLine,
            line = eLoopbackLine, eOff }
        public enum eLoopbackModes { eLoopbackModeNone, eLoopbackModeNormal, eLoopbackModeRemoteReverse, eLoopbackModeLocalReverse,
            eLoopbackModeRemoteLine, eLoopbackModeLocalLine, eLoopbackModeLine }
        public enum eMibValueTypes { }
        public enum eNodeNames { e_NONE, e_RF, e_HSS, e_Advanced_Ethernet, e_MNG, e_Mobility, e_Wifi, e_SyncService, NODE_HSS, eHSS = NODE_HSS,
            Hss = NODE_HSS, TYPE_MOPMP, ANTENNA_UNII_TRANSCEIVER, SIG, CPE_ID_STR, Cn, BTS, GPSA20, Btsoam, IP, ConnectionLevel, eConfigSite, eAir,
            eEthernet, eManagement, eSecurity, eAdvanced, eHSSWizard, Wizard_HSS, LINK_CLASS_NAME, DEVICE, HssDev, CPE }
        public enum eNotifyIcon { None, FB_RSSI_BALANCE_GR, FB_RSSI_BALANCE_YW, FB_RSSI_BALANCE_RD, ERROR, Error = ERROR, error = ERROR,
            ERROR_ICON = ERROR, INFO, info = INFO, INFO_ICON = INFO, QUESTION, notify_Arrow_Dwn_Alpha, eWarning, Warning = eWarning, eInformation,
            Information = eInformation, NOTIF_ERROR_ICON, MiniInfo, MiniSettings, Active, BRSLocked, Stopwatch, Notify, ACTIVATE, Error_6,
            iconReinstall, NOTIFICATION_ICON_INFO, BANDWIDTH_WARNING_ICON, JB_WARNING_ICON, RECOMMENDATION, Cancel, Exclamation, eNoIcon, eDanger,
            niPleaseSet, InfoBottomRight, NET_ICON_ERROR, NET_ICON_ATTENSION, NET_ICON_INFORMATION }
        public enum eODU_Reset { doReset }
        public enum eOduBridgeMode { HUB, Hub = HUB, Bridge, Bria, Unsupported }
        public enum eOduSetModes { Unknown, SOFTWARE_DOWNLOADING, SOFTWARE_INSTALLING, SOFTWARE_ACTIVATING, eAllow, firmwareBinaryDownload, normal,
            InputErrorSerial, InputErrorAntenna, InputErrorPower, InputErrorDualPort, InputErrorUnknown, ModeMissing, ModeTx, ModeV40, ModeX86,
            ModeWDBO, Single, Standalone, IfEquipped, FrequencyOnly, MinimalPower, eOperational, eConfig, readOnly, configurable, locked, MacBased,
            SWU_NOW, NORMAL_RUN_NO_UPDATE, NORMAL_RUN_UPDATED, OSM_Odu300 }
        public enum eOduVlanEgressMode { TRANSPARENT, Transparent = TRANSPARENT, TAG_INGRESS, TagIngress = TAG_INGRESS, PROVIDER_TAG,
            ProviderTag = PROVIDER_TAG, UnTagAll, MasterConfig, UNTAG }
        public enum eOduVlanIngressMode { TRANSPARENT, Transparent = TRANSPARENT, UNTAG_EGRESS, FILTER, UnTagFilteredVid, TransparentAllowVlans,
            UntagAll, UntagFilted }
        public enum eOperation { eConfig, MODIFY_Operation = eConfig, CONFIGURATION = eConfig, eConfiguration = eConfig, OT_CONFIG = eConfig,
            OP_CONFIGURATION = eConfig, operConfigure = eConfig, Config = eConfig, Configure = eConfig, Modify = eConfig, Install,
            INSTALLATION_Operation = Install, eInstallation = Install, OT_INSTALLATION = Install, OP_INSTALLATION = Install, Installation = Install,
            eOperaion_Installation = Install, operInstall = Install, enInstallation = Install, OP_INSTALL = Install, eInstallFrequency = Install,
            Troubleshoot, FullConfigure, NormalMode, enMaintenance = NormalMode, Normal = NormalMode, eOperaion_Expansion, eLinkBackup, Initialize,
            OP_EVALUATE, eFrequencyPlanning }
        public enum eOperationMode { Functionality, TroubleShoot, NormalMode, ConfigurationMode }
        public enum eProjectType { None, Washington, Lido, Hsu, Others, HsuUlc, Unknown, UNKNOWN = Unknown, eUnknown = Unknown,
            UnknownProject = Unknown, Gsu_Bts, Gen4, eBtsUnii, eUndetermined, eBtsUlc, eGsu, gsu = eGsu, TypeGSU = eGsu, eIsu, isu = eIsu,
            TypeISU = eIsu, eWave1, eAp5, eCpe, Cpe = eCpe, CPE = eCpe, TypeCPE = eCpe, eBeacon, eRdu, eRdths, eRu, GC_PROJECT_TYPE_HSU, Isu_Bts,
            DuoULC_Bts, Ulc_Bts, NotKnown, JalnoVia, UlcHsu, Unrecognized, BTS, TypeBTS = BTS, Cmts, Nvg300Hsu, Radius, EClr, bdApp, sbu,
            GC_PROJECT_TYPE_ODU, eBaseStationSW, Gss, GSS = Gss, TypeGSS = Gss, eGSS = Gss, PT_NA, PT_HALO2K, PT_NEPTUNE, PT_ORION, PT_VENUS,
            PT_URANUS_3K, PT_URANUS, PT_SEC,
            // The mobility upload (009 BtsUploadConfiguration) compares 012's detection of the unit with its hub base station.
            HubBaseStation = BTS, BANDIT = PT_SEC + 2, CPE_ULC, WMUX_GSU, WMUX_ISU, MP, TypeUGS, Type2K, _2K = Type2K,
            // 012's detection names the HSUs whose product id ends in .3 (and the maker's other ids) apart.
            TypeCPE_SLAVE = eCpe, TypeCPEt = eCpe, MANAGER = Type2K + 3, VSAT = Type2K, Satellite = TypeUGS, TDMA = MANAGER + 3, PTP, PMP, eptSingleSiteSmall, eptSingleSiteLarge, eptSingleSiteMedium, ePT7000,
            ePT9000E7_MD1_BandD, ePT9000E3, SLink, DLink, ETSI, HUBEVAL, IUEVAL, HarmonyCPE,
            // 013's upgrade factory names the package types that 013's package reader sets (swu.xml
            // project_type); GPS keeps the value it had after them.
            eMMX_BASE = SAVANNA, eMMX_PRO = AVALON, eDAG_4 = GEOS4, eWPP2_MAS_MMX = GEOS3,
            eMMX_STANDALONE = GPS, eWPP2_VMS = GPSWI, GPS = HarmonyCPE + 7, Gps = GPS, GEOS4, GEOS3, SAVANNA, AVALON, GPS_P50C, GPSWI, _1K, _5K, _7k, _5k_1k, _5k_2k, _5kAxc7k,
            Gs_600, S40_sway_620, SNMPc, ptMobile, Safran, SKYEDGE_II, PTP25600, TORLALIO, BRS, Fibber,
            DualLink, Hub, RADWINGSS, RENRELOR5000BS, RENRELOR5000SS, WMUX5000_GPS, WMUX5000, UNIT_UNKNOWN, WMUX4000, WMUX3000, ePTP800G20, ePMP450m, ePTP450, ePTP600, ePTP40G, BH_TDD_V2, BTS_FDD, EVNELIA_5378_BTS, BTS_UNKNOWN,
            CPE_WOD, ULC_HIGH, ULC_MIDDLE, ULC_LOW, EVNELIA_5250, BH_EVNELIA_5100, eSA,
            // 019's diagnostics (CGetDiagnosticsModel) names the 2000 and the 1000 series link so.
            WCT2KA = Type2K, WCT1K03 = TypeUGS, e800 = eSA + 3, BS, BS2K,
            Asn, Asn2K,
            // 019's controller picks the sync data layer by these names for the units 012 detects as TypeISU / TypeGSU.
            SyncUnit = eIsu, GeoSynchronizationUnit = eGsu, eSite1000 = Asn2K + 3, Sync, RpCpeRpCpe, RpCpes, BalancedRpCpeRpCpe, BalancedRpCpes, PtpLink,
            // One product family under the names its parts give it (012 detection, 009 detectors, 019 Link,
            // 011/013/017): the 2000 series point-to-point unit, and the 1000 series one.
            e2000FlexX = Type2K, e2000 = Type2K, prjMilRT2000 = Type2K, WMUX2000 = Type2K, RENRELOR2000 = Type2K, BH_TDD = Type2K,
            // 011 names the 2000 series SRM, LrStar, ePmW2W, ALTO_NT, TS12xx and eProjType_PCU, the 1000 series
            // SDM, ePmW2EHOP, ALTO, eTMC and eProjType_MCU, and the GPS sync unit prjGeneric, LrSc, ePmR2,
            // ALTO_AR and ePrjType_GSS.
            SRM = Type2K, LrStar = Type2K, ePmW2W = Type2K, ALTO_NT = Type2K, TS12xx = Type2K, eProjType_PCU = Type2K,
            SDM = TypeUGS, ePmW2EHOP = TypeUGS, ALTO = TypeUGS, eTMC = TypeUGS, eProjType_MCU = TypeUGS,
            prjGeneric = Gss, LrSc = Gss, ePmR2 = Gss, ALTO_AR = Gss, ePrjType_GSS = Gss,
            e1000 = TypeUGS, prjMilRT = TypeUGS, WMUX_1000 = TypeUGS, RENRELOR1000 = TypeUGS, BH_FDD = TypeUGS }
        // 025 frmQosConfig reads 019 CQoSDataModel's arrays under the names eWeight ... eMir.
        public enum eQoSDataArrays { itVLAN, itDiffServ, itMIR, itWei, eWeight = itWei, eVlanPriority = itVLAN, eDiffservDscpRange = itDiffServ, eMir = itMIR }
        public enum eQoSMode { None, NONE = None, eNone = None, Disabled, VLAN, Vlan = VLAN, eVlan = VLAN, VlanTagging, DiffServ,
            Diffserv = DiffServ, DIFFSERV = DiffServ, eDiffServ = DiffServ, eqmEnabled, LinkAggregation, DOT1P, TOS, MODE_STRICT, MODE_WEIGHTED,
            EthQosDscpVlanTunnelMode, EthQosSingleTommVlanMode, EthQosSingleTommDscp, E_802_11, AUTO, eNotActive, MIXED, eQoSMode_8Queues, Disable }
        // eRT..eBE are the rows 1..4 of the QoS table, (queue)(row - 1) (frmQosConfig)
        public enum eQoSQueues { RT, eRT = RT, eNRT, eCL, eBE, eqqNRT, eqqRT, eqqNRT1, eqqRT1, eqqNRT2, eqqRT2, eqqNRT3, eqqRT3, EF, PRIORITY_HQNM,
            PRIORITY_HQCS, PRIORITY_LQ, PRIORITY_ABE }
        public enum eQueryStages { NONE, None = NONE, MinMaxSpectrumFreqStage, eConfigDataVlanStage, VlanConfigData = eConfigDataVlanStage, GET_VLAN_CONFIGURATION = eConfigDataVlanStage, S0402BVlanTableSupported = eConfigDataVlanStage, eGeoInformationStage,
            GeoInformation = eGeoInformationStage, GeoInformationStage = eGeoInformationStage, eTimmiComponentUpDownStage, eConfigDataQosStage, daQosCPE = eConfigDataQosStage,
            eConfigDataPtpQosStage, eMobilityLevelsStructureStage, MobilityLevelsStructure = eMobilityLevelsStructureStage, eHssPreAssociatedStage, GET_HSS_ASSOCIATED_HSCS_INDICIES = eHssPreAssociatedStage, S0511HssAssosiatedCU = eHssPreAssociatedStage,
            HSS_PreAssociated = eHssPreAssociatedStage, eHssAssociatedStage, GET_HSS_ASSOCIATED_HSCS_DATA = eHssAssociatedStage, S0510HssAssosiatedCUDescription = eHssAssociatedStage, HSS_Associated = eHssAssociatedStage, eHssPreDiscoveryStage, GET_HSS_DISCOVERY_INDICIES = eHssPreDiscoveryStage, S0509HssDiscoverOdu = eHssPreDiscoveryStage,
            HSS_PreDiscovery = eHssPreDiscoveryStage, eHssDiscoveryStage, GET_HSS_DISCOVERY_DATA = eHssDiscoveryStage, S0512HssDiscoverOduDescription = eHssDiscoveryStage, HSS_Discovery = eHssDiscoveryStage, HssDiscoveryQuery = eHssDiscoveryStage,
            // The stages that 008's query catalogue fills (MonitorQuery, AgentQuery, ...) under the names that
            // 009's device models ask for, answer and pass on (sector and point-to-point data layers).
            Monitor, HbsGettingCompressedMonitor = Monitor, bts_regular = Monitor, LinksMonitor = Monitor,
            stMpHaveHeadConfig = Monitor, GET_RAW_MONITOR_VALUES = Monitor, wm_BpmpMpBasicHierarchyGet = Monitor,
            // 019's ODU managers read the remote side's monitor as SNMP_GET_PROD_ID.
            MonitoringAttributes = Monitor, MonitorQuery = Monitor, eMonitor = Monitor, monitor_stage = Monitor, SNMP_GET_PROD_ID = Monitor, Init_Bts = e_Init_BTS, Agent = Monitor + 2,
            AgtVersTest = Agent, stFirstTime = Agent, AGENT = Agent, PostAgent, PnmTestQuery = PostAgent,
            POST_AGENT = PostAgent, Site, Links, ChangesCounter_Bts, ChangesCounter_Cpe, CpeRegister, CPERegisterQuery = CpeRegister,
            PortConnections, daPortConnectionTableInit = PortConnections, PortConnectionsQuery = PortConnections, CpeRegisterConfig, CPERegisterConfigQuery = CpeRegisterConfig,
            PerfMonThresholdsRemote_Bts, PerfMonThresholdsRemoteBtsQuery = PerfMonThresholdsRemote_Bts, GeoInformationAgent,
            RegistrationTableView, QosConfigData_Sector = eConfigDataQosStage, QosConfigData_Ptp = RegistrationTableView + 2, PtpServiceConfiguration,
            STAGE_PTP_SERVICE_CONFIGURATION = PtpServiceConfiguration, cOMMON_Configuration, Service_RemoteBts,
            Monitor_ChangesCounter, MONITOR_CHANGES_COUNTER = Monitor_ChangesCounter, Init_DeviceRemote, INIT_DEVICE_REMOTE = Init_DeviceRemote,
            PreConfiguration, Interface_Relations, ActiveAlarm_Summary, ActiveAlarms_Details, HistoryCounter, HistoryEvents,
            HistoryEventsQuery = HistoryEvents, ComboInfo, ComboBands = ComboInfo, COMBO_INFO = InstallationWizardQuery, cOMMON_RestoreValidation = ComboInfo + 1, CheckUpdates,
            CheckUpdatesQuery = CheckUpdates, License, GetActivationKey = License, PerfMon_CurrentData, wm_BpmpMpBasicPerformanceCurrent = PerfMon_CurrentData, AgtPdmPmCurr = PerfMon_CurrentData, S0205ThresholdsPerfMonCurrent = PerfMon_CurrentData, PerfMonCurrentData = PerfMon_CurrentData, PerfMon_IntervalData, wm_BpmpMpBasicPerformanceInterval = PerfMon_IntervalData, AgtPdmPmInt = PerfMon_IntervalData, S0206ThresholdsPerfMon15MinutesInterval = PerfMon_IntervalData,
            PerfMonIntervalData = PerfMon_IntervalData, PerfMon_DayData, wm_BpmpMpBasicPerformanceDay = PerfMon_DayData, AgtPdmPmPrev = PerfMon_DayData, S0207ThresholdsPerfMon15MinutesIntervalDay = PerfMon_DayData, PerfMonDayData = PerfMon_DayData, PerfMonThreshold, SpectrumViewData,
            PreSpectrumViewData, SpectrumFrequencyData, BandPlanConfigData, PreSiteConfig, PreSiteConfigStage = PreSiteConfig,
            PreSiteConfigQuery = PreSiteConfig,
            // The base unit's general configuration read (009 CMpDeviceBase: CommonConfig, then SiteConfig).
            CommonConfig = PreSiteConfig, cookieData, MonitorRestricted, GPSData, GpsDataStage = GPSData, BandMismatch,
            BandMismatchStage = BandMismatch, Alignment_FinalData,
            AlignmentFinalDataStage = Alignment_FinalData, MobilityCpeIds = MobilityStage, ChangesCounter = Alignment_FinalData + 2, CbwInitData, PtpRemoteData,
            PTP_RemoteDataQuery = PtpRemoteData, FreqIdSubBands, SC_Get, SC_Init, ATPC_Init, daAtpcInitData = ATPC_Init, AtpcInit = ATPC_Init, AutomaticAlignment, GET_AUTOMATIC_REALIGNMENT_CONFIG = AutomaticAlignment, S0521AutoRealignmentConfigurationTable = AutomaticAlignment,
            ChangesCounter_BtsRemote, LocalChannelSetting, ComboChannelSettings, SoftwareUpgrade_Status, SoftwareUpgrade_Error,
            SoftwareUpgrade_Metadata, COMMON_RadiusAuthentication, PerfMon_ModulationData, BandDetails, BandConfig, SwCapability,
            eQS_SW_UPDATE_CAPABILITY = SwCapability, SwCapabilitiesQuery = SwCapability, SwCapabilities = SwCapability,
            SW_CAPABILITY = SwCapability, SoftwareUpgrade_UpTimeForSwuBackupRestore, LQD, SecuredSwuOtp, BridgeTableCounter, GET_BRIDGE_TABLE_COUNTER = BridgeTableCounter, BridgeTableRead, GET_BRIDGE_TABLE_DATA = BridgeTableRead,
            COMMON_RadiusAuthenticationAccess, COMMON_UserManagement, COMMON_InitialHandshaking, LocalConnectionModes, eQS_GET_COMPRESSED_BAND,
            eQS_SHOW_RADIUS_AUTHENTICATION, RadiusAuthenticationData = eQS_SHOW_RADIUS_AUTHENTICATION, SubProjectTypeStage, SUB_PROJECT_TYPE = SubProjectTypeStage, SubprojectType = SubProjectTypeStage,
            ChangesCounterCpesQuery, ChangesCounterLinkQuery, ReadConfSite, SiteConfig = ReadConfSite, BtsWizardConfiguration = ReadConfSite, ReadConfSiteTable, AlignmentLastReportStateStage, MobilityStage,
            Init_Sync, eQS_KPI_REPORT, eQUERY_PROG_REPORT_INFO, eQUERY_GET_AGENT_VERSION, eQUERY_GET_AGENT_VERSION_SIXTEEN,
            eQUERY_GET_SW_PRODUCT_INFO, eQUERY_DEVICE_IDENTIFICATION, eQUERY_DEVICE_FW_VERSION, eQUERY_AGENT_VERSION,
            AgentVersionQuery = eQUERY_AGENT_VERSION, eQUERY_MAINT_ODU, eQUERY_MAINT_ODU_HARDWARE, eQUERY_MAINT_IDU_PLM, eQUERY_MAINT_IDU,
            eQUERY_IDU_LICENSE_KEY, eQUERY_GENERATE_REQ_LICENSE_KEY, eQUERY_SNMP_MANAGMENT_COM, eQUERY_EXTERNAL_RT, eQUERY_RBL_BOARD_TELECOM,
            eQUERY_RBL_BOARD_HW_BASE_LINE, eQUERY_RBL_SFP_MODULE, eQUERY_RBL_SW_BASE_LINE, INTERFACE = Interface_Relations, InterfacesTable = INTERFACE,
            GetRFInfoNetworksListPerSub = eQUERY_RBL_SW_BASE_LINE + 2,
            GetRFInfoNetworksListPerBand, GetBlackList_D2D, GetMVPower, GetFirmwareVersion, GetL1NBRSignal, GetBTSInfo, GetL1AirStats, GetIPStats,
            GetInternetDVDUpload, GetCheckSetup, GetDownloadStatus, SetBandScan, GetCurrentPM, GetIPStatsTable, GetBTSInfo2, SetConfigParameters,
            GetAllPM, GetSystemInfo, SetDataBytes, GetTimeStamp, GetRFInfo, GetL1ServingCode, ScnDownloadFile, SetTimeStamp, EQS_BtsWizard, GET_INIT_ESTABLISH_ACTIVATION_VALUES = EQS_BtsWizard,
            RestrictedMonitorStage, EQS_ChangesCounterBtsWizard, RestoreValidation, FreqIdSubBandData,
            CheckUpdatesValidation = CheckUpdates, CheckUpdateGeneral = CheckUpdatesValidation, PerfMonThresholds = FreqIdSubBandData + 2, AgtPdmPmTresh = PerfMonThresholds, SpectrumNumberOfChannels, SpectrumViewPreData, eQS_GET_COMBO_FREQ_BAND_ID,
            HISTORYCOUNTER_TABLE, RecentEventsCounter = HISTORYCOUNTER_TABLE, EQS_Inventory, SetModeStage, SET_MODE = SetModeStage, eQS_UPDATE_UPTIME_FOR_SWU_BACKUP_RESTORE, eQS_LQD_REPORT, daLinkQualityDetectionData = eQS_LQD_REPORT,
            ACTIVEALARM_ROOT_TABLE, ActiveAlarmsPre = ACTIVEALARM_ROOT_TABLE, eQS_GET_COMBO_BAND, ComboBandsData = eQS_GET_COMBO_BAND, ACTIVEALARMS_TABLE, ActiveAlarms = ACTIVEALARMS_TABLE, ActiveAlarmsTableQuery = ACTIVEALARMS_TABLE,
            // 011's active-alarms form waits for the walk that 019's CActiveAlarmsModel starts.
            eQueryStage_ActiveAlarmsTable = eActiveAlarmsDataUpdated, SoftwareUpgrade_SwuVxWorks2Linux = ACTIVEALARMS_TABLE + 1, ConnectionTypeStage,
            CONNECTION_TYPE = ConnectionTypeStage, AlignmentAngleStage, MacAddressStage, MAC_ADDRESS = MacAddressStage, MacAddress = MacAddressStage,
            SERVICE_CHANGED_REMOTE_BTS, IpAddressStage, IP_ADDRESS = IpAddressStage, HISTORYEVENTS_TABLE, RecentEvents = HISTORYEVENTS_TABLE, CookieStage,
            PRE_COMBO, Combo = PRE_COMBO, DetectionStage, DETECTION = DetectionStage, e_Init_Sync, e_Init_BTS, e_Init_CPE,
            IpAddressInCpeStage, IP_ADDRESS_IN_CPE = IpAddressInCpeStage, CONFIG_MONITOR = cOMMON_Configuration, ConfigMonitor = CONFIG_MONITOR,
            EQS_LinksConfig = IpAddressInCpeStage + 2,
            BackupRestoreFinishedOnProblem, GetBackupSetData, UlcSwuStatus, linuxGetCfgLogCmd, checkComparingPackage, checkReset, SwuActivateImage,
            SwuSetImage, SwuFeatureInstall, SwuFeatureReset, RadiusPreConnect, STAGE_SW_UPGRADE, RadioControlSpecificData,
            Stage5Project, REMOTE_MANAGEMENT, GC_QUERY_STAND_ALONE_STATE, QUERY_MANAGER_IP, ManagerIp = QUERY_MANAGER_IP, eUpdateInventoryForCPE,
            eSwRevertRemoteIp, eUpdateVxWorksInventory, eUpdateCpeMacAddress, eUpdateCpeSoftwareVersion, eLlockateVxWorksInventory,
            eUpdateCommonValuesFromMp, ChangeChannelAdminState = LocalChannelSetting,
            LicensesTable = eUpdateCommonValuesFromMp + 2, UlcSwuMetadata, UlcSwuError, ServiceCategoryInitData, ServiceCategoryData, daServiceCategoriesData = ServiceCategoryData, ComboChangeChannelAdminState, LicensesTablePre,
            BtsChangesCounterRemote, daLinkQualityDetectionHsuData,
            // The base unit's advanced service categories (009 CBtsManager, RADIUS authorization) read the names and filters of the init stage.
            daServiceCategoriesAdvancedData = ServiceCategoryInitData, daUtilizationMonitorInit = daLinkQualityDetectionHsuData + 2, daAtpcMonitor,
            bts_register_only, cpe_static = CpeRegisterConfig, ModificationReset = bts_register_only + 2, InitAlignment, InterfacesTableQuery = InterfacesTable, LicencesIndicesQuery = LicensesTablePre, LicencesTable = LicensesTable, SysUpTimeQuery = eQS_UPDATE_UPTIME_FOR_SWU_BACKUP_RESTORE,
            RadiusAthenticationAccessResponse = InitAlignment + 4, RadiusSessionKeepAlive, ComboBandsValidation,
            ComboFreqIdSubBandsData, NumSpectrumChannels = SpectrumNumberOfChannels, SpectrumViewPre = SpectrumViewPreData, SpectrumView = SpectrumViewData, MinMaxSpectrumChannels = ComboFreqIdSubBandsData + 4, CookieUpdate, CloudLogin, ConfigurationMonitor = CONFIG_MONITOR,
            eConfigurationMonitor = ConfigurationMonitor, RemoteConfigurationMonitor = CloudLogin + 2, wm_BpmpMpP2pGetHubInfo = e_Init_BTS, wm_BpmpMpBasicLinkStatisticGet = EQS_ChangesCounterBtsWizard, wm_BpmpMpOduSetFreqGet = BandDetails,
            wm_BpmpMpBasicCpesSnmpGet = CloudLogin + 6, wm_BpmpMpBasicCpeDlAllocationIndicationGet, wm_BpmpMpDiagnosticBcuFramingErrorGet,
            wm_BpmpMpBasicWanNumberOfCpesGet, wm_BpmpMpBasicNetworkStatusGet, wm_BpmpMpBasicLowLevelHierarchyGet,
            wm_BpmpMpBasicServiceCategoryIndexPppoeGet, wm_BpmpMpBasicServiceCategoryPppoeGet, wm_BpmpMpDiagnosticBitHbsCpesGet,
            BtsGettingCpeStatusOpenLoop = wm_BpmpMpDiagnosticBitHbsCpesGet + 2, ReadCpeData,
            ReadCpeDataAndResource, ReadBtsStatus, StartTxPower, StartRSL, ReadGreenField, SRV_SYNC = EQS_ChangesCounterBtsWizard, BTS_LINK_CONFIG = EQS_LinksConfig, BTS_GPS_MONITOR = Monitor, CRP_REG_CONIG = CpeRegisterConfig,
            CPE_BIT_FAILED = MonitorRestricted, PRE_TILT = ReadGreenField + 6, CHANNEL_ADMIN_STATE = LocalChannelSetting,
            ChannelAdminState = CHANNEL_ADMIN_STATE, ComboPage = eQS_GET_COMBO_FREQ_BAND_ID, S0101ConfigCounter = ReadGreenField + 9,
            S0102SMRegistrationTimeout, S0209ThresholdsRemotePerfMonThreshold, S0519CpeGeoLocationsInfo = GeoInformationAgent,
            S0508HssUpaIpTable = S0209ThresholdsRemotePerfMonThreshold + 2, S0507HssMonitor, S0104DefaultValues, StMoThresholds, ComboBandCfgValidation,
            QosSyncStatus, ReadComplete,
            // The mobility upload's (009 BtsUploadConfiguration) stages, as the query catalogue (008 MpQueriesHelper) builds them.
            BTSUploadMethod = Agent, TestMethod = DetectionStage, BTSUploadMethod2 = PostAgent, BtsGetConfAllMethod = e_Init_BTS, BTSGetCurrStationMethod = MobilityStage,
            BtsGetStationLevelMethod = eMobilityLevelsStructureStage, SetDataMethod = SetConfigParameters, GET_REGISTERED_CPES_INIT_DATA = CpeRegisterConfig, GET_CPE_REGISTER_CONFIG = EQS_LinksConfig,
            GET_INITIAL_VALUES = e_Init_BTS, GET_COUNTER_VALUES = EQS_ChangesCounterBtsWizard, GET_CPES_VALUES = ReadComplete + 12, GET_CPE_REGISTER_PARAMS,
            GET_PERFMON_THRESH, GET_REGISTERED_INDICIES, GET_MOBILITY_LEVELS_STRUCTURE, GET_CHANNEL_ADMIN_STATE = LocalChannelSetting,
            // The base unit's change band (009 BtsCommon): the compressed band list, then the bands' details.
            GET_CHANGE_BAND_INDEXES_LIST = eQS_GET_COMPRESSED_BAND, GET_CHANGE_BAND_DETAILS = eQS_GET_COMBO_FREQ_BAND_ID, GET_EXTEND_BAND_DATA = GET_MOBILITY_LEVELS_STRUCTURE + 4, GET_CPE_INCOMING_CONFIRMATION, HssMonitorInfo, FrequencyInfo, ChannelInfo, ChannelInfo2,
            CpeQosConfigurationValues, StartReadPtPConfigServ = PtpServiceConfiguration,
            // The point-to-point base unit's remote side once its link is up (009 BtsPointToPoint): init data, channel admin
            // states, sync changes, configuration monitor (current Tx power) and service changes.
            BTSRemoteChanges_RMC = BtsChangesCounterRemote, PTP_RemoteInitData = Init_DeviceRemote, PTP_RemoteGetInterruptStatus = LocalChannelSetting,
            StartRead8021pPolicyCfg = eConfigDataPtpQosStage, BTSMonitor_MRC = cOMMON_Configuration, PTP_RemoteServiceGroupRedundancy = SERVICE_CHANGED_REMOTE_BTS, ReadEnableSncGmt = CpeQosConfigurationValues + 8, ReadUlcSwStatus, ReadUlcSwError,
            ReadUlcSwMetadata, StartBTSMonitor,
            // The HSU's (009 CCpeManagerRemote, CpePointToPoint, CCpeManagerDirect) and the sync device's (009 SyncDevice)
            // stages, as the query catalogue (008 MpQueriesHelper, SyncQueriesHelper) builds them.
            CPE_EMS = Agent, Cpe_EMS_SuppFutureSupport = PostAgent, CPE_MONITOR_CHANNELS_BANDS = LocalChannelSetting,
            CPE_RADIO_STATE_MACHINE = CpeRegister, CPE_GEO_INFO = GPSData, CPE_ANTENNA_ALIGNMENT_STATUS = AlignmentLastReportStateStage,
            CPE_ANTENNA_ALIGNMENT_FINAL_DATA = AlignmentFinalDataStage, CPE_PRE_SITE_CONFIG = PreSiteConfig, CPE_SITE_CONFIG = BtsWizardConfiguration,
            WIFI_MONITOR = CONFIG_MONITOR, CPE_CONFIG_PAGE = PreSiteConfig, Cpe_EMS_QosSupport = StartBTSMonitor + 1,
            MonitorCountersQuery = EQS_ChangesCounterBtsWizard, MonitorSiteConfigQuery = BtsWizardConfiguration, HistEventsQuery = HISTORYEVENTS_TABLE,
            HistEventCountQuery = HISTORYCOUNTER_TABLE, ActiveAlarmCountQuery = ACTIVEALARM_ROOT_TABLE, HssAssociatedHscQuery = eHssAssociatedStage,
            HssDiscoveredOdusNumber = eHssPreDiscoveryStage, GeneralCookieQuery = StartBTSMonitor + 4, PreInterfaceTableQuery = INTERFACE,
            PreHssAssociatedHscNumberQuery = Monitor, eRemoteInitStage = Init_DeviceRemote, eRemoteDataStage = PtpRemoteData,
            eConfig = ChangesCounterLinkQuery, eQos = StartBTSMonitor + 5,
            // The base unit's Tx check on transceiving reads its monitor; its HSUs' MIR and management reads (CRP_REG_CONIG's
            // indices) the HSUs' registration configuration.
            eJsonConfig, eQST_CHECK_TX = Monitor, stGeneric = eJsonConfig + 2, stBasicBroadcast = CpeRegisterConfig, stMpCpeMgmtGeneric = CpeRegisterConfig, stMpToBtsDiffParams = EQS_LinksConfig,
            stMpCpeRegsiterConfig = CpeRegisterConfig, Changes = eJsonConfig + 7, SwuGetUlcStatus, SwuGetUlcError, SwuGetUlcMetadata,
            PerffMonCurr = PerfMon_CurrentData, PerffMonInt = PerfMon_IntervalData, PerffMonHist = PerfMon_DayData,
            PerffMonCompressed = PerfMon_CurrentData, PreSiteConfigValues = BtsWizardConfiguration, AlarmsGet = SwuGetUlcMetadata + 1, Keepalive, eSTATICVARIABLES, NA, NetStatusNextGet, NextScannedNetworkTableGet,
            NextPPPTunnelInfoTableGet, PerformanceTableGet, WinTraxDataExtenderNextGet, WinTraxDataMonitoringNextGet, Unknown, oduGetQosData = GET_QOS_DATA,
            RingParameters = RingData, ESpectrum = GET_SPECTRUM_DATA, BLComboBands = InstallationWizardQuery, GetODUData = Unknown + 5, OduConfigurationAndStatus = OduVlanConfig, OduVlanConfiguration = OduVlanConfig, SPECTRUM_ANALYSIS = GetODUData + 3, QUERY_COMPLETE,
            GettPortStateConfig, OutgoingMPLSLink, SET_PREFERRED_CHANNELS_QUERY = GET_PREFERED_CHANNELS, HSS_MONITOR_IS_STATUS = OutgoingMPLSLink + 2, Basic_Complet, Extended_Success,
            StatusUpdate, RetrieveHssEthernetSyncStatus,
            // 025's HSM monitor waits for the stages in which 019 reads the associated units and the discovered units.
            RetrieveHssEthernetEhsTableStatus = GET_ASSOCIATED_HSS_DATA, RetrieveHssEthernetDomainIdTableStatus = GET_HSS_DISCOVERY,
            QUERY_ODU_BRAIN_READBACK_STATE_HSS = RetrieveHssEthernetSyncStatus + 3, QUERY_ODU_BRAN_BRAIN_LOGIC_VERSION, eProxyRegistration, PROXY_REGISTRATION = eProxyRegistration,
            eQueryStagesNone, BasicData, ExtraPrefData, EventDetails, SaveData, CompleteFirstTime = IDUConfigQuery, WrapperCurrentLock = SaveData + 2, GetupdateCurrentpacket, SetCM,
            PVGet, gotVersion, gotAPModes2, gotGpsJustSWU, gotLicenseKey, gotIduVlan = VLANTaggingData, gotOduCnt = gotLicenseKey + 2, gotAPModes = InitialQuery, getMgmtAccess = gotOduCnt + 2, gotSerialID,
            gotODUModeSelection, gotEthernet_2, getMib2, gotRFDate, gotNMForeignAddress, gotOrganizationNum, gotAcm, gotIDUInterfaceModel,
            gotRealTimeClock, GET_ACTIVE_ALARMS, QUERY_RETURN_CRITERIA, SET_BTF, DTC, QE_CMD_BACK_TO_FACTORY_SETTING, QueryStage_SlaveIDU_Complete,
            QueryStage_MasterODU_Complete, QueryStage_MasterIDU_failed, QueryStage_SlaveIDU_failed, ReadIDU, Completed, Background, Query_DeviceType,
            eIdu, eResetCard, eSWULocal, eNMI, eSWULocalCPUId, eSWULocalSetDescr, MONITOR_CONFIG, MonitorConfigQuery = MONITOR_CONFIG, ARA_SERVICES,
            // 019's site configuration monitor is one stage: StartConfigMonitor queues CONFIG_IN_WORK, its attributes are
            // read under siteMonitor_stage and their results are handled as MonitorConfigQuery (the values after them are kept).
            CHANNELS_STATE, CHANNELS_AVAIL_STATE, CHANNELS_DEFAULT, IDU_CONFIG, IDUConfigQuery = IDU_CONFIG, CONFIG_IN_WORK = MONITOR_CONFIG, SERVICES = IDU_CONFIG + 2,
            ServicesQuery = SERVICES, CBASIC_DATA, AIR_RSL_RADIO, AIR_ECC_RADIO, CONFIG_VLANTAGGING = VLANTaggingData, CONFIG_RING = RingData, siteMonitor_stage = MONITOR_CONFIG, eActiveAlarmsDataUpdated = AIR_ECC_RADIO + 4, GET_PRE_SPECTRUM_DATA, GET_SPECTRUM_DATA,
            GET_QOS_DATA, PortConfig, EhssConfig, EhssMembershipConfig, GET_SYNC_LOSS_THRESHOLD, GET_PREFERED_CHANNELS, GetCrcError,
            GetSpectrumTimeout, GET_PRE_ASSOCIATED_HSS_DATA, GET_ASSOCIATED_HSS_DATA, GET_PRE_HSS_DISCOVERY, GET_HSS_DISCOVERY, GetVlanTaggingConfig,
            // 019's ODU managers register the attributes that AirQuery's updaters read (bandwidths, Tx power, MIR,
            // jitter buffers) under QUERY_STAGE_COMMON.
            AirQuery, QUERY_STAGE_COMMON = AirQuery, AdvancedAirQuery, AvailableSerivcesQuery, InitialQuery, ChannelQuery,
            HistoryEventsCounterQuery, HistoryEventsCounter = HistoryEventsCounterQuery, InstallationWizardQuery, LicenseKey,
            eQueryStageLicenseKey = LicenseKey, ChatData, SiteConfigData, CONFIG_SITE = SiteConfigData, VLANTaggingData, RingData, SetData, QueryAndSetData, AlarmQuery,
            AlarmHistoryQuery, RouterQuery, RSTEvaluationTestData, ETSIEvaluationTestData, QUERY_STAGE_ZERO,
            AccessSiteParametersState, InitialConfiguration, RecentEventsState, InterfaceTableQuery,
            SetCommand, General, SetCommandAsync, VLANAdjustedParams,
            // The diagnostics' (019 CGetDiagnosticsModel, CGetDiagnosticsModelGSS) active-alarms step: 019's walk (CActiveAlarmsModel).
            eGetActAlarmSiteDesc = eActiveAlarmsDataUpdated, GetHistoryEvents = VLANAdjustedParams + 2,
            // Its Events Log, spectrum and site steps wait for the stages in which 019's link managers read the events' rows, the spectrum table and the sync loss threshold;
            // the site step's IDU VLAN chain for the IDU VLAN tagging, the IDU configuration (its SFP ports), the initial query (the ODU's hub/bridge mode) and the port connections.
            eGetHistoryEvents = HistoryEventsQuery, eSpectrumBinListRetrieved = GET_SPECTRUM_DATA, eGetIduVlanData = VLANTaggingData, eGetOduSfpPortsData = IDUConfigQuery, eOduHubBridgeModeRetrieved = InitialQuery, ePortConnectionRetrieved = PortConfig,
            // Its HSS Ethernet step waits for the stages in which 019 reads the number of units the HSS discovery found and their table.
            eAfterSyncLossThreshold = GET_SYNC_LOSS_THRESHOLD, eSnmpDiscovery = GET_PRE_HSS_DISCOVERY, eHssDiscoveryData = GET_HSS_DISCOVERY, eRetrieveCrcData = GetHistoryEvents + 9, eAfterCrcConfiguration, eRingConfigurationRetrieved,
            eQoSConfigurationRetrieved, RetrieveQoSConfig = GET_QOS_DATA, OduVlanConfig = EhssConfig, IduVlanMembershipConfig = eQoSConfigurationRetrieved + 3,
            // 019 asks for the associated units' table (UpdatePreHssAssociatedData) under this name.
            GetHssLocalAssociatedNum = GET_ASSOCIATED_HSS_DATA,
            // 019's HSS discovery reads, after the start (RetrieveScanEnv), the number of units found, then (GetHssRemoteDiscoveryTable) their table.
            GetHssRemoteDiscoveryTable = GET_HSS_DISCOVERY, EthernetPortsConfig = IduVlanMembershipConfig + 3, RetrieveBridgeCollection, RetrieveRadioTxState, RetrieveRadioTxState2, CrcErrors,
            TransmitDrops, RetrieveEthernetPortsStatus, linkStateRestarts, CMI_MESSAGES, RetrieveScanEnv = GET_PRE_HSS_DISCOVERY, ARA_SERVICES_LIST_LABEL_STATE = IduVlanMembershipConfig + 13, UPDATE_OS,
            UPGRADE_DATA, PERF_ALARMS, ADVANCED_ALARMS, ODU_SPECIFIC_ATTRIBUTES_INITIAL, eQEssentialData, eQEth, eQTDM, eDiagnostics, MIB_GENERAL,
            MAX_TX_POWER, TDM_BACKUP, LAN_INFO, SFP_INFO, MIB_SEMI_COMPLEX_1, TDM_LINES, MILLIWATT_MIB, CPM_MANAGER, GET_TABLE_CPM,
            GET_PM, SET_THRESHOLDS_APM, APM_MANAGER, GetActiveAlarmsTable = eActiveAlarmsDataUpdated, SetSignalQuality = APM_MANAGER + 2, ePreSpectrumData = GET_PRE_SPECTRUM_DATA, eSpectrumData = GET_SPECTRUM_DATA, Stage0_Q = SetSignalQuality + 3,
            Stage102_Q, CpeRemoteStaticIp = IpAddressInCpeStage, eQueryStage5 = Stage102_Q + 2, eQueryStage7, eQueryStageIdle,
            eQueryStageBATCH_SET_DONE, eQueryStageBATCH_GET_DONE, eQueryStageGeneveRing, eQueryStageEX8, eQueryStageEX4, eQueryStage8,
            eQueryStageStatus, eChatMessageUpdate = ChatData,
            // The SNMP adapter's (012) own detection read, answered through its DetectionResponse
            // event; a stage apart from the data layer's DetectionStage, whose answers go to the service.
            Detection = eQueryStageStatus + 2,
            // The agent version read that the point-to-point manager (019) calls "Connected".
            Connected = eQUERY_AGENT_VERSION,
            // The detection stages under the names 019's ProjectDetector gives them; the query catalogue
            // (008 MpQueriesHelper) builds them under the first names.
            DetectionData = DetectionStage, PROJECT_TYPE = DetectionStage, INITIAL_HANDSHAKING_DATA = COMMON_InitialHandshaking,
            LOCAL_CONNECTION_MODE_DATA = LocalConnectionModes, RADIUS_USER_AUTHENTICATION_ACCESS = COMMON_RadiusAuthenticationAccess,
            SNMP_USER_PROFILE_1 = COMMON_UserManagement,
            // The detection devices' (019) steps: the connection type, the unit's own address (read
            // through a transparent link), and the set mode, as the query catalogue (008) builds them;
            // the base unit's and HSU's agent version is the agent stage.
            Connection = ConnectionTypeStage, BroadcastIp = IpAddressStage, OduSetMode = SetModeStage, AgenVersion = Agent,
            // The detector's set of several attributes (019), answered as the UI set stage.
            UI_SET_MULTI = SetConfigParameters,
            // The software upgrade's stages (008 SwuQueriesHelper builds each under the key that its
            // query fills; the provider, the upgrade devices and 013 ask under their own names).
            SHDR_S_GATHER_PROJECT = DetectionStage, SHDR_S_GET_HARDWARE_ATTRIBUTES = SwCapability,
            STAGE_UPGRADE_COMP_MULTIPLE_ATTR_GET = Agent, SwuStartImage = Agent, GC_QUERY_META_DATA = Agent, eUpdateAgentVersion = Agent,
            UPDATE_AGENT_VERSION = PostAgent, STAGE_UPGRADE_COMP_CHECK_COMMUNITY = PostAgent, SwuCapabilities = PostAgent,
            eUpdateAttributesStage2 = PostAgent, GENERAL_CONFIG_QUERY_2 = PostAgent,
            INVENTORY = EQS_Inventory, STAGE_GET_PRODUCT_ATTRIBUTES = EQS_Inventory, SwuProductAttributes = EQS_Inventory,
            LINKS_CONFIG = EQS_LinksConfig, LinksConfig = EQS_LinksConfig, STAGE_GETTING_LINKS_CONFIGURATION = EQS_LinksConfig,
            eUpdateLinkMp = EQS_LinksConfig, INDIRECT_LINKS = EQS_LinksConfig, wm_BpmpMpDiagnosticBcuGetLinkStatus = EQS_LinksConfig,
            STAGE_GETTING_REMOTE_IP_ADDRESS = IpAddressStage, SwuRemoteIp = IpAddressStage,
            SWUPADTE_QUERY_BUR = eQS_UPDATE_UPTIME_FOR_SWU_BACKUP_RESTORE, STAGE_GET_UP_TIME = eQS_UPDATE_UPTIME_FOR_SWU_BACKUP_RESTORE,
            KPI = eQS_KPI_REPORT, STAGE_GET_KPI_FILES = eQS_KPI_REPORT, STAGE_GET_EQUIP_BAND_COMBO = PRE_COMBO,
            VALIDATION_RESTORE_BACKUP = RestoreValidation, STAGE_COMBO_BAND_VALIDATION = RestoreValidation,
            EXIT_SECURED_SWU = SecuredSwuOtp, STAGE_TC_CRC_SSH_SECURE_SUPPORT = SecuredSwuOtp,
            VXWORKS2LINUX = SoftwareUpgrade_SwuVxWorks2Linux, STAGE_GET_VX_WORKS_2_LINUX_STATUS = SoftwareUpgrade_SwuVxWorks2Linux,
            UPDATE_SWU_STATUS = UlcSwuStatus, ULC_SW_STATUS = UlcSwuStatus, UPDATE_SWU_ERROR = UlcSwuError, ULC_SW_ERROR = UlcSwuError,
            UPDATE_SWU_METADATA = UlcSwuMetadata, ULC_SW_METADATA = UlcSwuMetadata, SWUPDATE_CONFIRM = ManagerIp, eUpdateCpeManagerIp = ManagerIp,
            // The upgrade devices' sets and the data layer's (008 SwuSnmpBasedDeviceBase and DeviceBase
            // SetDataRequest), answered as the UI set stage.
            STAGE_SET_RESPONSE = SetConfigParameters, eQUERY_SET = SetConfigParameters,
            // The HSU-direct device's (009 CCpeManagerDirect) init and alignment reads, as the query
            // catalogue (008 MpQueriesHelper) builds them, and the catalogue's keys for those queries.
            Init_Cpe = e_Init_CPE, Alignment_AngleData = AlignmentAngleStage, Alignment_LastReportStateData = AlignmentLastReportStateStage,
            CPE_DEVICE_DATA_INIT = e_Init_CPE, ALIGNMENT_INIT = CbwInitData, ALIGNMENT_MANUAL_ANGLE = AlignmentAngleStage,
            ALIGNMENT_LAST_REPORT = AlignmentLastReportStateStage, ALIGNMENT_FINAL = AlignmentFinalDataStage,
            // Its monitor and counter reads: the catalogue's monitor stage and the link change-counter stage
            // (008 ChangesCounterQuery) that it fills with the HSU's names, addresses and channel bandwidth.
            CPE_STATS_UPDATE = Monitor, COUNTERS_UPDATE = ChangesCounterLinkQuery,
            // The sync device's (009 SyncDevice) first read: the agent stage, the capabilities stage and
            // the sync init stage (008 InitSyncQuery), as its catalogue (008 SyncQueriesHelper) builds them.
            AgentVersionCheckQuery = Agent, CapabilitiesQuery = SwCapability, InitValuesQuery = e_Init_Sync,
            // The ODU link managers' (019) attribute stages (the base table's QUERY_STAGE_*, the 2000 series' StageN_Q)
            // are the stages under which UpdateInternalData runs the updates that read their attributes.
            QUERY_STAGE_ONE = InitialQuery, QUERY_STAGE_TWO = ServicesQuery, QUERY_STAGE_FOUR = AvailableSerivcesQuery,
            QUERY_STAGE_SIX = AdvancedAirQuery, QUERY_STAGE_TWELVE = IDUConfigQuery, QUERY_STAGE_TWENTY_ONE = SiteConfigData,
            QUERY_STAGE_FIFTY = ChatData, Stage1_Q = InitialQuery, Stage2_Q = AirQuery, Stage3_Q = ServicesQuery,
            Stage4_Q = AvailableSerivcesQuery, Stage6_Q = AdvancedAirQuery, Stage12_Q = IDUConfigQuery, Stage13_Q = InstallationWizardQuery,
            Stage14_Q = HistoryEventsQuery, Stage15_Q = LicenseKey, Stage16_Q = HistoryEventsCounterQuery, Stage18_Q = GET_PRE_SPECTRUM_DATA,
            Stage19_Q = GET_SPECTRUM_DATA, Stage21_Q = SiteConfigData, Stage50_Q = ChatData, Stage52_Q = RingData, Stage53_Q = VLANTaggingData,
            Stage54_Q = PortConfig, Stage55_Q = GET_QOS_DATA, Stage81_Q = EhssConfig, Stage82_Q = EhssMembershipConfig,
            Stage85_Q = GET_SYNC_LOSS_THRESHOLD, Stage86_Q = GET_PREFERED_CHANNELS, Stage87_Q = GetCrcError, Stage88_Q = GetSpectrumTimeout,
            Stage98_Q = GET_PRE_ASSOCIATED_HSS_DATA, Stage99_Q = GET_ASSOCIATED_HSS_DATA, Stage100_Q = GET_PRE_HSS_DISCOVERY,
            Stage101_Q = GET_HSS_DISCOVERY, Stage114_Q = GetVlanTaggingConfig,
            // The channel list's attributes (operating, available and default state of each channel) are read
            // together under the stage whose results UpdateChannelsData turns into the list.
            QUERY_STAGE_TEN = ChannelQuery, QUERY_STAGE_ELEVEN = ChannelQuery, Stage9_Q = ChannelQuery,
            // The 2000 series' updates that read the services stage's attributes (ATDD limits, distance table, TDM
            // line parameters) and the monitor's antenna type, and the air stage read again while the air is modified.
            GET_PRE_ASSOCIATED_DATA = ServicesQuery, GET_ANTENNA = Monitor, eQueryStage2 = AirQuery }
        public enum eRFPState { SUPPORTED, UNSUPPORTED, Unmonitored, eRFPSNotDefined, PPSCanNotBeSupported, NVOL, OFF, EDONotAvailable }
        public enum eRFPStateGSS { eNotDefined }
        // SNMP error-status codes (RFC 3416: 0 noError, 2 noSuchName, 3 badValue, 4 readOnly, 5 genErr); the manager's own statuses from 100 on
        public enum ErrorStatusSNMP { ERR_NO_ERROR, NOERROR = ERR_NO_ERROR, NoError = ERR_NO_ERROR, noError = ERR_NO_ERROR, Success = ERR_NO_ERROR,
            SNMP_ERROR_NO_ERROR = ERR_NO_ERROR, SnmpNoError = ERR_NO_ERROR, ERR_NONE = ERR_NO_ERROR, eSNMPerrNoErr = ERR_NO_ERROR,
            SNMPERR_NoError = ERR_NO_ERROR, eSNMP_OK = ERR_NO_ERROR, NO_ERROR = ERR_NO_ERROR, eOK = ERR_NO_ERROR, None = ERR_NO_ERROR,
            SNMP_NO_ERROR = ERR_NO_ERROR, Succeed = ERR_NO_ERROR, eNoError = ERR_NO_ERROR, NO_SNMP_ERROR = ERR_NO_ERROR, NoSuchNameError = 2,
            NO_SUCH_NAME = NoSuchNameError, BadValue, SNMP_READONLY, ReadOnlyValue = SNMP_READONLY, READ_ONLY = SNMP_READONLY, GeneralError,
            SNMPERR_GeneralError = GeneralError, GenErr = GeneralError, ERROR_STATUS_GEN = GeneralError, NOREPLY = 100,
            // 012's adapter reports a request that timed out as SNMPERR_NoResponse; 009's devices read it as a timeout.
            SNMPERR_NoResponse = SNMP_TIMEOUT, ERR_ALL_QUERIES_FAILED = NOREPLY + 1, ERR_ITEM_NO_INSTANCES, CONNECTION_BROKEN, AcessToTunnelDenied, SNMP_TIMEOUT, Timeout = SNMP_TIMEOUT,
            RequestTimeout = SNMP_TIMEOUT, ZeroString, ExpectedValuesMissing, InvalidResponse,
            // The mobility upload's community check (009 BtsUploadConfiguration): the unit refuses the set of its read-only description.
            NoCommunity = SNMP_READONLY,
            // Its detection (009 BtsUploadConfiguration.DeviceDataUpdated) of an HBS that does not answer: the adapter's timeout.
            WrongOperationMode = SNMP_TIMEOUT, MacSecurityInvalid = InvalidResponse + 3,
            ProgramError, SNMPOperations, Response, UnknownErr }
        public enum eSavedMessages { OtaConnectDialogResult }
        public enum eScanParameterType { PLAN_PRE_TRANSITION, PLAN_POST_TRANSITION, PLAN_ALL, PLAN_LEGACY }
        public enum eServerParams { DefaultView, Ptp_current_channel_BW, Ptp_range_to_cpe, Ptp_estimated_DL_throughput, Ptp_estimated_UL_throughput,
            Ptp_resources, RSS_CPE, RSS_BS, AtpcRowData, CurCh, OTARange, DLLimit, ULLimit, DLResource, RSSBTS, RSSCPE, ATPCData, NMSVersion,
            QueryParameter, CultureID, Base_Flavor_ID, ProdID, SwVersion, HwVersion, VAR, SNO, UID, FreqID, UPTime, ManagerVersion, RequestID,
            NewURL, Language, ODUId, ODUSWVersion, ODUHWVersion, DISCAgent, ODUSN, IDUSN, SelectedODUSN, SelectedODUId, HSSState, PulseType,
            SysUpTimeLocal, AccumulatedUasLocal, IDUSWVersion, IDUHWVersion, IDUName, IDUType, Distance, Ports, EthRate, RSSBalance, ATPC,
            RemoteEthRate, CHBandwidthLocal, RemoteODUId, RemoteODUSWVersion, RemoteODUHWVersion, RemoteDISCAgent, RemoteODUSN, RemoteIDUSN,
            RemoteIDUSWVersion, RemoteIDUHWVersion, RemoteIDUName, RemoteIDUType, SysUpTimeRemote, AccumulatedUasRemote, RSSBalanceRemote }
        public enum eSeverities { INFO, eWarning, Warning = eWarning, warning = eWarning, Single, SEVERITY_BLOCKING, SEVERITY_CRITICAL, Minor,
            MINOR = Minor, eMinor = Minor, NORMAL, SEVERITY_WARNING, Warn, Clear, Major, eMajor = Major, eCritical, eInformational, Waiting, error,
            message, Information }
        // flags: local | remote = both (frmHSSConfigurationOld)
        public enum eSites { esNone, eNoSites = esNone, NONE = esNone, NEITHER_SITE = esNone, DISPLAY_SITES_NONE = esNone, Local, LOCAL = Local,
            esLocal = Local, eLocalSite = Local, LOCAL_SITE = Local, LocalSite = Local, LOC = Local, eLocal = Local, DISPLAY_LEFT_SITE = Local,
            LOCAL_ONLY = Local, Remote, REMOTE = Remote, esRemote = Remote, eRemoteSite = Remote, REMOTE_SITE = Remote, RemoteSite = Remote,
            RMT = Remote, DISPLAY_RIGHT_SITE = Remote, REMOTE_ONLY = Remote, eRemote = Remote, Both, esBoth = Both, eBoth = Both,
            LOCAL_AND_REMOTE_SITE = Both, LocalAndRemote = Both, LOCAL_AND_REMOTE = Both, eBothSites = Both, DISPLAY_SITES_BOTH = Both, ALL = Both,
            BothSides = Both, LOCAL_REMOTE = Both, bothSites = Both, BTS, CPE, BTS_AND_CPE, AT_BTS, AT_CPE,
            Site_100, ODU, IDU, IDU1, IDU2, enMaster, UnKnown,
            // 025's HSS site tab names the site it shows (local or remote) so, as eCommunityType does; 011's site
            // configuration and 025's HSS monitor window name them Master/Slave for the hot standby and HSS controls.
            MASTER_SITE = Local, SLAVE_SITE = Remote, Master = Local, Slave = Remote }
        public enum eSNMPcFeatures { BACKUP_LOG, KPIS, KPI_DAILY, KPI_MONTHLY, KPI_YEARLY, AGG_DAILY, AGG_MONTHLY, AGG_YEARLY, SWU, BULK_BACKUP,
            PREFERENCES, SHOW_RESTORE_ALL_TAB,
            // the periodic run that the tools' command line names "periodicBackup" (015)
            PERIODIC_LOGGING }
        public enum eStatuses { SUCCESS }
        public enum eSupportSnmpOptions { Basic }
        public enum eTaskName { }
        public enum eTDMAlarm { TDMServiceUp }
        // service codes: n E1 trunks = the low n bits; T1 = the same mask + 65536 (E1 < 65537 <= T1, CODUReflectionManager); Eth/eNone = -1 (no Ethernet service)
        public enum eTDMBitmask { Eth = -1, eNone = Eth, eEthernetOnly, eEthernetPlusOneIQ, eEthernetPlusTwoIQ = 3, eEthernetPlusThreeIQ = 7,
            eEthernetPlusFourIQ = 15, eEthernetPlusFiveIQ = 31, eEthernetPlusSixIQ = 63, eEthernetPlusSevenIQ = 127, eEthernetPlusEightIQ = 255,
            eEthernetPlusNineIQ = 511, eEthernetPlusTenIQ = 1023, eEthernetPlusElevenIQ = 2047, eEthernetPlusTwelveIQ = 4095,
            eEthernetPlusThirteenIQ = 8191, eEthernetPlusFourteenIQ = 16383, eEthernetPlusFifteenIQ = 32767, eEthernetPlusSixteenIQ = 65535,
            eEthernetPlusOneIQ_T1 = 65537, eEthernetPlusTwoIQ_T1 = 65539, eEthernetPlusThreeIQ_T1 = 65543, eEthernetPlusFourIQ_T1 = 65551,
            eEthernetPlusFiveIQ_T1 = 65567, eEthernetPlusSixIQ_T1 = 65599, eEthernetPlusSevenIQ_T1 = 65663, eEthernetPlusEightIQ_T1 = 65791,
            eEthernetPlusNineIQ_T1 = 66047, eEthernetPlusTenIQ_T1 = 66559, eEthernetPlusElevenIQ_T1 = 67583, eEthernetPlusTwelveIQ_T1 = 69631,
            eEthernetPlusThirteenIQ_T1 = 73727, eEthernetPlusFourteenIQ_T1 = 81919, eEthernetPlusFifteenIQ_T1 = 98303,
            eEthernetPlusSixteenIQ_T1 = 131071 }
        public enum eTelnetHTTPSetValues { ENABLE_TELNET_HTTPS, DISABLE_TELNET_HTTPS }
        // The units' severity codes (011 frmActiveAlarms: event 1, normal 2, warning 4, minor 8, major 16, critical 32).
        public enum eTrapType { Imret, WmuxDeviceUnreachable = 33, SystemSetupTrap, Info = 1, info = Info, INFO_TRAP = Info, MP_INFORMAL_WITH_PROXY = Info,
            MP_INFORMAL = Info, TRAP_INFO = Info, Information = Info, eTrapType_Info = Info, eInfoMsg = Info, TRAP_INFORMATIONAL = Info, ERROR_TRAP = 35,
            TRAP_WARNING = 4, warning = TRAP_WARNING, Warning = TRAP_WARNING, eTrapType_Warning = TRAP_WARNING, NormalProxyTrap = 2,
            NormalTrap = NormalProxyTrap, Normal = NormalProxyTrap, eTrapType_Normal = NormalProxyTrap, Unreachable = 36, notification, major = 16,
            Major = major, eTrapType_Major = major, TRAP_MAJOR = major, RESET = 38, WmuxLogMsg, Critical = 32, eTrapType_Critical = Critical, eOperational = 40,
            R_STATUS_NO_CHANGE, Comment, CLEAR_TRAP, TrapErr, STATUS_TRAP, eStatus = STATUS_TRAP, eTrapType_Minor = 8, Minor = eTrapType_Minor, Cleared = 46,
            Indeterminate }
        public enum eTrunkIndices { }
        public enum eTrunkStatus { NotAvailable, LineLoopBack, NoAlarm, AIS, LOS, ReverseLineLoopback }
        public enum eTrunksType { NONE, TDM_NONE = NONE, E1, TDM_E1 = E1, eE1Trunks = E1, T1, TDM_T1 = T1, eT1Trunks = T1, ET1, DS3E120, eInvalid,
            eUnknownTrunksType, TDM_UNKNOWN = eUnknownTrunksType, Undefine = eUnknownTrunksType, eEthernet, Ethernet = eEthernet }
        public enum eTXClockAvailableStates { NONE, eTXClockTransparentOnly, eTXClockFullSupport, NO_SERVICE, ALL_CLOCKS, eTXClockUnavailable }
        public enum eTXClockStates { NONE, eTXClockStateNotAvailable, eTXClockStateTransparent, eTXClockStateLocalLT, eTXClockStateRemoteLT,
            eTXClockStateLocalInternal, eTXClockStateRemoteInternal, eTxClockStateExtTTM1P544Mhz, eTxClockStateExtTTM2P048Mhz,
            eTxClockStateExtNTM1P544Mhz, eTxClockStateExtNTM2P048Mhz, RX2_TX2, RX4_TX4, RX8_TX8, RX16_TX16, RX32_TX32, eLocalAdaptRemote,
            eRemoteAdaptLocal, eIduAdaptRemote, eRemoteAdaptIdu }
        public enum eTxPhase { Phase_B_180Degrees, Alternating, Normal, NORMAL_PHASE = Normal, eNormal = Normal, txPhase2, Tdd, GSS_SHIFTED, eShifted }
        public enum eTXRFRateIndex { eTXRateIndex_15X }
        public enum eUnitOperatingState { CONFIG, NOT_INITIALIZED, PRIMARY, PRISA_SND_ONLY, PRISA_SND_RCV }
        public enum eUnitOperationModes { Installation }
        public enum eUnitOperationStates { UNKNOWN, NA, OPERATIONAL, INSTALL_MASTER, INSTALL_SLAVE, INSTALLED_UNDEFINE, INSTALLED, eInService,
            uosClientUnit, uosInitState, uosMasterUnit, uosSlaveUnit, Installation, Traffic, OperationalMode, UNIT_NOT_INITIALIZED,
            LINK_INITIALIZATION, MASTER, SLAVE, InstallationMode, Operating2, eActiveReadOnlyMode, MASTER_SLAVE, SISO, SIS0_MST, SIS0_SLV }
        public enum eUserType { Unknown, Installer, InstallerLevel = Installer, INSTALL = Installer, Expert, Operator, OPERATOR = Operator,
            utOperator = Operator, Administrator, ADMIN = Administrator, Admin = Administrator, Guest, Factory, eFactory = Factory, Support,
            eWISAInstaller, eRegularUserType, BackupTool, VIP_User, Supervisor, Viewer, READ_ONLY = Viewer, utObserver = Viewer, ReadOnly = Viewer,
            READ = Viewer, SUII, USER_PERMISSIONS_INTERNET, User, ENDUSER, Advanced }
        public enum eWISupportState { eWISupportStateOnlyFTP, Enabled_Https, ActiveOnly_Https, HttpsOnly, Both, Https, HttpAndHttps, UlcHttpsAndHTTP,
            eWINotSupportedNotChecked, eWINotSupportedChecked, eWISupportedChecked, eWISupportedNotChecked, OptEnabled, OptMandotory, OptDisabled,
            HttpsEnabled, HttpEnabled, HttpsAndHttpEnabled, AllDisabled, NotSupported, Disabled }
        public enum eWizardPages { eWPTDMPackup, eWPHSS, eWPBRS, eWPAntennaGain, eWPServices, eWPTDMParams, eWPAccessServices }
        public enum ExtendedImageSupportModes { Unknown, HighPri, Both, Standard, Maximum, NotSupported, ExtendedImageNotSupported = NotSupported,
            Off, NoExtendedImagingSupport, Valid }
        public enum GpsAntennaTypes { Unknown, NoGpsMounted, INVALID_ANTENNA, NotSupported, Internal, External, Sts, Screw }
        // HssEthernetSyncStatesConverter: "1", "2", "3", "6"
        public enum HssEthernetSyncStatuses { NA = 1, NoSynchronization, Synchronized, OutOfSync, StartSynch = 6 }
        // HssProtocolsConverter/HssTcModeConverter: "1".."4" are serial, ethernet, both, GPS; anything else disabled
        public enum HssSyncProtocols { HssDisabled, NA = HssDisabled, None = HssDisabled, HssSerial, Serial = HssSerial, HssEthernet,
            Ethernet = HssEthernet, HssSerialAndEthernet, SerialAndEthernet = HssSerialAndEthernet, HssGps, Gps = HssGps,
            GratsGpsAndEthernet = HssGps, HSS_SYNC_PROTO_ETHERNET_POWERED, HSS_SYNC_PROTO_ETHERNET_EXTERNAL_POWER, HSS_SYNC_PROTO_ETHERNET_BOTH,
            Sync_service, Outdoor_gps_sync, Optiway, Rfpd, Unknown, HSS_GSS_PROTOCOL, Ts, HssP3ESMC, HssP3Quantum, RSTP, MSTP, EthernetOnly, Any,
            PTPv1, PTPv2, PTP_V2 = PTPv2, RFTraffic, HSSOverUDP, RFTrafficAndHSSOverUDP, NTP_V4_V3, Ghss, legacy, HsPTP, HSS_OVER_1G, HSS_OVER_10G }
        public enum IpStack { V6_OnlyLL, IPSix, Ipv4, IpV4 = Ipv4, IPv4 = Ipv4, IPV4 = Ipv4, v4 = Ipv4, Ipv6Only, IPv6, Ipv6 = IPv6, IPV6 = IPv6,
            IpV6 = IPv6, v6 = IPv6, Version4 }
        public enum IPv6AddressFormat { FullIPv6, NoIPv6 }
        // IsuStateConverter: "1" active, "2" standby, anything else not an ISU
        public enum IsuState { NotIsu, None = NotIsu, ISUActive, ISUStandby }
        // port numbers compared with NumberOfPorts (CCpeManager)
        public enum LanPortNumber { Lan1 = 1, Lan2 }
        public enum LocalConnectionModes { ReadOnly, LOCAL_RESCUE_LINK, Yes, No }
        // the sector screen's HSU views (RuntimeSettings.DefaultView; 0 is the grid)
        public enum MainDefaultViewOption { Grid, Cards, Map }
        public enum MapDefaultViewOption { road, aerial, hybrid, OpenStreetMap }
        // role of a JalnoVia unit, cast from its SNMP value (005 ISwuDeviceJalnoVia, 008)
        public enum MasterSlaveMode { }
        public enum PeriodicLoggingMode { DecodedAndConfigOnly, BackupAndDecodedConfig }
        public enum PeriodicLoggingTimeType { }
        public enum PreferredIpDisplay { ShortIPv6, NoIPv6 }
        public enum RadiusAuthenticationProtocols { Snmp, Telnet, SNMPV3, SSH }
        public enum ResetType { SiteFullReset }
        public enum SecuritySyncTypes { AUTOMATIC, Enabled, Regular, NetworkID }
        public enum SelectionRestriction { None, MultipleDevices, Link, Multiple, ResetMultipleRestricted = 4 }
        public enum SnmpMode { None, SnmpMode_V2, SnmpV2c = SnmpMode_V2, SNMP_V2 = SnmpMode_V2, V2 = SnmpMode_V2, v2c = SnmpMode_V2,
            V2c = SnmpMode_V2, NoStatus, Snmpv3, SnmpV3 = Snmpv3, SNMP_V3 = Snmpv3, snmp_v3 = Snmpv3, V3 = Snmpv3, v3 = Snmpv3, eSNMPModeV3 = Snmpv3,
            SnmpV1, V1 = SnmpV1, v1 = SnmpV1, eSNMPModeV1 = SnmpV1, V3AuthNoPriv, SnmpOff, Auto, AUTO = Auto, mode1, mode3 = Snmpv3, Secure = mode1 + 2,
            v3_LocalDeliverAndWireless, Enabled, V1_V3_Combined, DEFAULT, Disabled, BOTH, NotSet, One, Undefined, UNDEFINED = Undefined,
            eSNMPModeV1AndV3, Alternate, Regular, DalSnmp, Unknown }
        public enum SnmpTrapMode { Snmpv2c, v1, SNMPv1 = v1, Disabled, SNMP3_1, v3 }
        public enum SnmpV3PrivacyMode { NONE, None = NONE, AES, aes = AES, NoPrivacy, DES, Des = DES, aes192, Des56 = DES, NoAuthNoPriv = aes192 + 2, Aes128, NoAes,
            Aes256 }
        public enum SshProtocol { TELNET, V1AndV2, Only, SshEnabled, SshDisabled }
        public enum StrictHttpsSupportStates { DISABLED, Disabled = DISABLED, Enabled }
        // ActualConnectMode 1 = PMP, 2 = PTP (DetectionDeviceBts)
        public enum SubProjectTypes { NONE, PMP_ProjectType, ptp, PTP = ptp, PTP_ProjectType = ptp, Conversion, PTPSU, PTP_CpeProjectType,
            FtaProject, WinLinkProject }
        public enum SwuProviderMode { REMOTE_SW_UPGRADE_PROVIDER, BACK_UP_RESTORE_PROVIDER, SoftwareUpgrade, BackupAndRestore, RESTORE,
            AUTHORIZED_RESTORE, Tool, PeriodicalLogging, ScheduledBackup }
        // syslog facilities (RFC 5424)
        public enum SysLogFacility { User = 1, USER = User, LocalUse0 = 16, LOCAL_USE_1 }
        // syslog severities (RFC 5424), sent as numbers by SysLogger
        public enum SysLogLevel { Error = 3, ERROR = Error, Informational = 6, INFORMATIONAL = Informational, Information = Informational }
        public enum TelnetSupportState { TKernel, TBreeze, tnSupported, tnOptEnabled, tnOptDisabled, tnNotSupported }
        // trunk masks of the low bits: the count is log2(value + 1) (CBasicDataSite1000.NbrOfTrunks)
        public enum Trunks { NOT_DEFINED = -1, None, NoTrunks = None, t1, t2 = 3, t3 = 7, t4 = 15 }
        public enum UnitOperationMode { Installation }
        public enum VariableTypeConstants { VariableTypeNONE, VariableTypeString, VariableTypeInteger }
        public enum VxWorks2LinuxStatus { NONE, Ready, Error, Upgrading, Completed, VxWorks2LinuxFail }
    }
}
