/*
 * Serves a device reached over SNMP during software upgrade, backup and KPI collection: it builds
 * staged queries, queues them on the shared SNMP service and turns each stage's answers into
 * device properties. Init registers the device for results, fills the query table and queues the
 * first stage, the multiple-attribute get. DeviceDataUpdated receives every answer: errors end the
 * device, timeouts are resent, and successful answers go to the base handling. UpdateInternalData
 * then dispatches on the query stage to the matching Update method, some of which queue the next
 * stage. Writes are staged in m_dirtyAttributes with SetAttributeData and sent together by
 * SetDataRequest, whose callback is posted back to the caller's context. One retry counter,
 * _numOfRetries, is shared by every stage, and Dispose deregisters the device and clears its
 * queries.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon.Helpers;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.RW_Tools;
using GlobalConsts = WmuxCommonCS.GlobalConsts;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public abstract class SwuSnmpBasedDeviceBase : SwuDeviceBase, ISnmpBasedDeviceForSwu
    {
        #region Constants

        /// <summary>
        /// Agent-version thresholds. They are compared with AgentVersion, which
        /// UpdateAgentVersionValues computes as major*100 + minor, so major 31 and minor 35 reach
        /// 3135.
        /// </summary>
        protected const int MIN_AGENT_VERSION_64_TS_TYPE = 3040;
        protected const int MIN_AGENT_VERSION_DBA = 3060;
        protected const int MIN_AGENT_VERSION_PTP = 3065;
        protected const int AV_3_4 = 3055;
        protected const int AV_3_4_80 = 3070;
        protected const int AV_4_2 = 3135;
        protected const int AV_4_2_20 = 3140;
        protected const int AV_4_6_Gen4 = 3160;
        protected const int AV_4_9 = 3170;
        protected const int AV_4_9_15 = 3175;
        protected const int AV_4_5_20 = 3181;
        protected const int AV_4_9_20 = 3185; // AggregateCapacity
        protected const int AV_4_9_35 = 3190; // BeamsSync
        protected const int AV_4_9_32 = 3182; // Get64_256QamTsSymbolRate
        protected const int AV_4_9_58 = 3225; // HighMaxTransmitPower
        protected const int AV_4_9_34 = 3305; // Get128_256QamTsSymbolRate
        protected const int AV_5_0_50 = 3325; // Support of aes256EncryptionSupported
        #endregion Constants

        #region Private Constants
        /// <summary>
        /// Value written to MibAttributes.Reset by SetReset.
        /// </summary>
        private const int RESET_PARAMETER = 3;
        #endregion Private Constants

        #region Members

        /// <summary>
        /// Links number,
        /// the number of links configuration entries.
        /// </summary>
        protected int _numOfLinks;

        #endregion Members

        #region Constants

        /// <summary>
        /// Text written to SysDescription by ValidateCommunityString; that write only probes
        /// whether the current credentials are allowed to set values.
        /// </summary>
        private const string DESCRIPTION = "Description";

        /// <summary>
        /// Index suffix appended to attribute names to key scalar values in Results, as in
        /// MibAttributes.SysName + MAIN_DEVICE_ID.
        /// </summary>
        protected const string MAIN_DEVICE_ID = "0";
        protected const GlobalConsts.eCommunityType LOCAL_COMMUNITY = GlobalConsts.eCommunityType.Local;

        #endregion Constants

        #region Private Members

        /// <summary>
        /// The _num of retries.
        /// </summary>
        protected int _numOfRetries;

        /// <summary>
        /// Fills _queries with a stage's attributes for _mibDeviceType before that stage is queued;
        /// the constructor sets it to a SwuQueriesHelper.
        /// </summary>
        protected QueriesHelper _queriesHelper;

        /// <summary>
        /// Band ids whose admin state is on, rebuilt by UpdateBandsValidationList on each
        /// STAGE_COMBO_BAND_VALIDATION answer.
        /// </summary>
        protected List<string> m_bandsValidation;

        /// <summary>
        /// Result of BLMethods.ProcessOneTimePassword on the device's one-time password and MAC
        /// address, set by UpdateSwuOtp.
        /// </summary>
        protected string _otPassword;

        #endregion Private Members

        #region Events

        /// <summary>
        /// Raised by UpdateUpTimeValue, and by DeviceDataUpdated when the uptime stage times out
        /// with no retries left; GetUpTime adds the subscribers.
        /// </summary>
        public event Action<IDeviceForSwu> LocalRequestUpTimeFinished;

        #endregion

        #region Properties

        /// <summary>
        /// Links read from STAGE_GETTING_LINKS_CONFIGURATION, keyed by the decimal link id. The
        /// default string comparer orders keys as text, so "10" sorts before "2", and for a
        /// duplicate id the first entry is kept.
        /// </summary>
        public SortedDictionary<string, ISwuDeviceCpeForIndirectConnection> LinkHsusDict { get; set; }

        /// <summary>
        /// Write-only; sets the remaining retry budget that TryToSelfRecovery decrements on each
        /// timeout.
        /// </summary>
        internal int NumOfRetries
        {
            set { _numOfRetries = value; }
        }

        /// <summary>
        /// Gets or sets ActualConnectMode.
        /// </summary>
        /// <remarks>Actaul mode that was tried to connect to the device</remarks>
        public GlobalConsts.ActualConnectMode ActualConnectMode
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets AuthMode.
        /// </summary>
        public GlobalConsts.AuthenticationMode AuthMode
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets PrivacyMode.
        /// </summary>
        public GlobalConsts.SnmpV3PrivacyMode PrivacyMode
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets CurrentBandId.
        /// </summary>
        public string CurrentBandId
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets DeviceBands.
        /// </summary>
        public string DeviceBandIds
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets AggregateCapacity.
        /// </summary>
        public string AggregateCapacity
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets aes256EncryptionSupported.
        /// </summary>
        public string Aes256Encryption
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets TcSupported.
        /// </summary>
        public string TcSupported
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets SynceSupported.
        /// </summary>
        public string SynceSupported
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets ProductId.
        /// </summary>
        public string ProductId
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets HwVersion.
        /// </summary>
        public string HwVersion
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets RadioRevision.
        /// </summary>
        public string RadioRevision
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets AgentVersion.
        /// </summary>
        public int AgentVersion
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets a value indicating whether IsFinishedSuccessfully.
        /// </summary>
        public bool IsFinishedSuccessfully
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets CpuType.
        /// </summary>
        public GlobalConsts.eCPUId CpuType
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets ServiceSetId.
        /// </summary>
        public string ServiceSetId
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets OperationProgress.
        /// </summary>
        public int OperationProgress
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets BackupFileName.
        /// </summary>
        public string BackupFileName
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets ManagerIp.
        /// </summary>
        public string ManagerIp
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets SessionId.
        /// </summary>
        public string SessionId
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets OriginalManagerIp.
        /// </summary>
        public string OriginalManagerIp
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets SnmpMode.
        /// </summary>
        public GlobalConsts.SnmpMode SnmpMode
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the DeviceTypeState.
        /// </summary>
        public DeviceTypeState DeviceTypeState
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets Community.
        /// </summary>
        public string Community
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets SnmpUserName.
        /// </summary>
        public string SnmpUserName
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets SnmpPassword.
        /// </summary>
        public string SnmpPassword
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets Frequency.
        /// </summary>
        public double Frequency
        {
            get;
            private set;
        }

        public GlobalConsts.SwuProviderMode ProviderMode { get; set; }

        public List<string> FilesToDelete
        {
            get;
            protected set;
        }

        public List<string> FilesToUpload
        {
            get;
            protected set;
        }

        public List<string> ConfigFiles
        {
            get;
            protected set;
        }

        public List<string> TextFiles { get; protected set; }

        public List<string> IduBinFiles
        {
            get;
            protected set;
        }

        public List<string> OduBinFiles
        {
            get;
            protected set;
        }

        public VersionNumber ReleaseNumber { get; set; }

        public bool SshSftpSupport
        {
            get
            {
                // SSH/SFTP counts as supported from AV_4_2 on: major 31 and minor 35 give 3135 and
                // return true, while 3134 returns false.
                return AgentVersion >= AV_4_2;
            }
        }

        public GlobalConsts.SshProtocol SshProtocol { get; set; }

        /// <summary>
        /// Gets or sets SysUpTime.
        /// </summary>
        public double SysUpTime
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets SysObjectId.
        /// </summary>
        public string SysObjectId
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets ProductName.
        /// </summary>
        public string ProductName
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets SerialNumber.
        /// </summary>
        public string SerialNumber
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets ConnectionType.
        /// </summary>
        public LinkConnectionTypes ConnectionType
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets PeriodicLoggingData
        /// </summary>
        public IPeriodicLoggingData PeriodicLoggingData
        {
            get;
            set;
        }

        /// <summary>
        /// Kpi data .
        /// </summary>
        public IKpiData KpiData
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets HbsType.
        /// </summary>
        public string HbsType
        {
            get;
            set;
        }

        public bool SecurityModeEnabled
        {
            get
            {
                // Only SecurityMode values 2 and 3 count as enabled; the value is set from
                // outside, because its getter is private.
                return SecurityMode == 2 || SecurityMode == 3;
            }
        }

        public int SecurityMode { private get; set; }

        public bool IsIndirectMode
        {
            get
            {
                // The result depends on the provider. The remote software upgrade provider follows
                // the IndirectSoftwareUpgrade setting, the backup/restore provider follows
                // IndirectBackup, and any other provider mode gives false. The settings are
                // resolved through IoC on each read.
                return ((this.ProviderMode == GlobalConsts.SwuProviderMode.REMOTE_SW_UPGRADE_PROVIDER && IoC.Get<ISwuSettings>().IndirectSoftwareUpgrade) ||
                       (GlobalConsts.SwuProviderMode.BACK_UP_RESTORE_PROVIDER == this.ProviderMode && IoC.Get<ISwuSettings>().IndirectBackup));
            }
        }

        public bool IsIndirectForSnmpRadius
        {
            get
            {
                // Read from the ISwuSettings registered in IoC on every access, not cached.
                return IoC.Get<ISwuSettings>().IsIndirectForSnmpRadius;
            }
        }

        /// <summary>
        /// The event is arisen when the local request is finished.
        /// </summary>
        public event Action<bool> LocalRequestFinished;

        public ISupportMp Support
        {
            get
            {
                // Null when m_support does not implement ISupportMp.
                return m_support as ISupportMp;
            }
        }

        public IBand CurrentBand { get; internal set; }

        public GlobalConsts.VxWorks2LinuxStatus VxWorks2LinuxStatus { get; protected set; }

        public string VxWorks2LinuxErrorData { get; protected set; }

        #endregion Properties

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the SwuSnmpBasedDeviceBase class.
        /// </summary>
        /// <param name="snmpService">Input param.
        /// The snmp service that is used by current device instance.
        /// The service provides it with network service. </param>
        /// <param name="ipAddress">Input param.
        /// The IP address of a device. </param>
        /// <param name="community">Input param.
        /// A community String. </param>
        /// <param name="snmpUserName"></param>
        /// <param name="snmpPassword"></param>
        /// <param name="sessionId"> The session id.</param>
        /// <param name="communityType">Input param.
        /// Community type (r/w, r/o). </param>
        /// <remarks></remarks>
        protected SwuSnmpBasedDeviceBase(IBLService snmpService, string ipAddress, string community, string snmpUserName, string snmpPassword, string sessionId, GlobalConsts.eCommunityType communityType)
            : base(snmpService, ipAddress, community, snmpUserName, snmpPassword)
        {
            // The device starts valid and accessible. Init and InitForKpi return early once
            // m_isValid has been cleared by an error or a failed community check.
            this.m_isValid = true;
            IsAccessible = true;
            this.m_communityType = GlobalConsts.eCommunityType.DEFAULT_DYNAMIC; // invalid community type
            // The retry budget starts at MAX_NUM_OF_RETRIES and is shared by every stage this
            // instance queues.
            this._numOfRetries = MAX_NUM_OF_RETRIES;
            this.m_communityType = communityType;
            this.SessionId = sessionId;
            this.ServiceSetId = string.Empty;
            this.IsFinishedSuccessfully = false;
            this.IsInitialized = false;
            // SNMP v2 and Telnet are the defaults until a caller sets SnmpMode and SshProtocol.
            this.SnmpMode = GlobalConsts.SnmpMode.SNMP_V2;
            this.DeviceTypeState = DeviceTypeState.UNKNOWN;
            this.Community = community;
            this.SnmpUserName = snmpUserName;
            this.SnmpPassword = snmpPassword;
            this.SshProtocol = GlobalConsts.SshProtocol.TELNET;
            // The queries helper and the link dictionary are created here, so FillQuery calls and
            // LinkHsusDict lookups already work before Init.
            _queriesHelper = new SwuQueriesHelper();
            LinkHsusDict = new SortedDictionary<string, ISwuDeviceCpeForIndirectConnection>();
        }

        #endregion Constructors

        #region Methods (Public)

        /// <summary>
        /// Init must run before the other stages. It registers the device to receive results, fills
        /// the query table, creates the file lists that ArrangeCopyDeleteFiles clears, and queues
        /// the first stage, whose answer UpdateInternalData passes to UpdateAgentVersionValues.
        /// </summary>
        public override void Init()
        {
            GlobalMethods.Log("Indirect - init device with ip: " + IpAddress + "_" + this.SessionId, false);
            // An invalid device is not registered, and its file lists stay null.
            if (!IsValid) return; // Do not need to continue validation process

            RegisterDeviceToSnmpService();
            FillQueriesWithAttributes();
            FilesToDelete = new List<string>();
            IduBinFiles = new List<string>();
            OduBinFiles = new List<string>();
            ConfigFiles = new List<string>();
            TextFiles = new List<string>();
            FilesToUpload = new List<string>();
            // Queued under SessionId, while the product-attribute and link stages pass
            // MAIN_DEVICE_ID as their session id.
            InsertQueryToQueue(GlobalConsts.eQueryStages.STAGE_UPGRADE_COMP_MULTIPLE_ATTR_GET, SessionId, GlobalConsts.eBusinessLogicTypes.MULTIPLE_ATTR_GET);
        }

        /// <summary>
        /// Runs Init first, then keeps its own copy of the feature map and mirrors it into Support
        /// when that object is a SupportMp.
        /// </summary>
        public override void InitWithCapabililites(Dictionary<SwFeature, ISwFeatureLogic> swCapabilitiesFeatures)
        {
            Init();
            SwCapabilitiesFeatures = new Dictionary<SwFeature, ISwFeatureLogic>(swCapabilitiesFeatures);
            var supportMp = Support as SupportMp;
            if (null != supportMp)
            {
                supportMp.SwCapabilitiesFeatures = new Dictionary<SwFeature, SwFeatureLogic>();
                foreach (var featureObj in this.SwCapabilitiesFeatures)
                {
                    // Each value must be a SwFeatureLogic; any other ISwFeatureLogic
                    // implementation makes this cast throw InvalidCastException.
                    supportMp.SwCapabilitiesFeatures.Add(featureObj.Key, (SwFeatureLogic)featureObj.Value);
                }
            }
        }

        public override void InitForKpi()
        {
            // KpiData is created before the validity check, so callers find an object even for a
            // device that is not queried.
            KpiData = new KpiData();
            if (!IsValid) return; // Do not need to continue validation process

            RegisterDeviceToSnmpService();
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.STAGE_GET_KPI_FILES, _mibDeviceType);
            // The answer is routed by UpdateInternalData to UpdateKpiFiles; a connectivity failure
            // on this stage goes through InvokeFinishConnectivityProblem instead.
            InsertQueryToQueue(GlobalConsts.eQueryStages.STAGE_GET_KPI_FILES, MAIN_DEVICE_ID, GlobalConsts.eBusinessLogicTypes.SIMPLE_GET);
        }

        public override void FileUploaded(string fileName)
        {
        }

        public override void Dispose()
        {
            // Deregisters from the service before _queries is cleared;
            // DeregisterDeviceFromSnmpService does nothing when m_service is null.
            DeregisterDeviceFromSnmpService();
            // Clear the SWU queries
            _queries.Clear();
        }

        public virtual bool IsDuoDevice
        {
            get
            {
                return false;
            }
        }

        public void UpdateOriginalIpAndComuunity()
        {
            // Restores IpAddress and Community from OriginalIp and OriginalCommunity, keeping the
            // current value whenever the original is null or empty.
            this.IpAddress = this.OriginalIp != null && !this.OriginalIp.Equals("") ? this.OriginalIp : this.IpAddress;
            this.Community = this.OriginalCommunity != null && !this.OriginalCommunity.Equals("") ? this.OriginalCommunity : this.Community;
        }

        /// <summary>
        /// Change the device Set Mode
        /// </summary>
        /// <param name="setMode">The mode to change the device to.</param>
        public void ChangeDeviceSetMode(GlobalConsts.eOduSetModes setMode)
        {
            // Set requests take two steps: SetAttributeData stages the value and SetDataRequest
            // sends everything staged. With a null callback the outcome is not reported back.
            this.SetAttributeData(MibAttributes.OduSetMode, (int)setMode);
            this.SetDataRequest(BLConsts.eMPBLInterrupts.SNMP, null);
        }

        public void ChangeDeviceSetModeWithCallback(GlobalConsts.eOduSetModes setMode, ResultCallback<IUIResponse> callback)
        {
            this.SetAttributeData(MibAttributes.OduSetMode, (int)setMode);
            // Same write as ChangeDeviceSetMode, but the callback receives the set response on the
            // caller's context.
            this.SetDataRequest(BLConsts.eMPBLInterrupts.SNMP, callback);
        }
        public void SetMngConnection(string specialString)
        {
            // Stages the string for SshMngConnection and sends it at once, with no callback.
            this.SetAttributeData(MibAttributes.SshMngConnection,specialString);
            this.SetDataRequest(BLConsts.eMPBLInterrupts.SNMP, null);
        }

        public void SetDisableSecurity(int specialString)
        {
            // Stages the integer for SecurityTempDisabled and sends it at once, with no callback.
            this.SetAttributeData(MibAttributes.SecurityTempDisabled, specialString);
            this.SetDataRequest(BLConsts.eMPBLInterrupts.SNMP, null);
        }

        public void GetProductAttributes()
        {
            // The stage is filled before queuing because InsertQueryToQueue builds its variables
            // from _queries and sends nothing for an empty stage. The answer goes to
            // UpdateInventoryValues.
            this._queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.STAGE_GET_PRODUCT_ATTRIBUTES, this._mibDeviceType);
            this.InsertQueryToQueue(GlobalConsts.eQueryStages.STAGE_GET_PRODUCT_ATTRIBUTES, MAIN_DEVICE_ID, GlobalConsts.eBusinessLogicTypes.SIMPLE_GET);
        }

        public void UpdateGen4UpgradeCompStatus()
        {
            // Only the two listed CPU types move to UpgradeCompWaitingForReset, and only from
            // READY; any other status is left unchanged.
            if (this.CpuType == GlobalConsts.eCPUId.IDU_DUNES || this.CpuType == GlobalConsts.eCPUId.IDU_SANDS)
            {
                if (this.Status == SwuStatus.READY)
                {
                    this.Status = SwuStatus.UpgradeCompWaitingForReset;
                }
            }
        }

        /// <summary>
        /// Empty by default; a derived device that tracks a package status overrides it.
        /// </summary>
        public virtual void UpdateUlcPackageStatus(SwuStatus status)
        {
        }

        public override void SetReset()
        {
            // RESET_PARAMETER is written to the Reset attribute and sent with the SNMP_RESTART
            // interrupt and no callback.
            this.SetAttributeData(MibAttributes.Reset, RESET_PARAMETER);
            this.SetDataRequest(BLConsts.eMPBLInterrupts.SNMP_RESTART, null);
        }

        /// <summary>
        /// Updates the UI with the new index
        /// </summary>
        protected override void UpdateIndexSwitch(BLConsts.eMPBLInterrupts type, int index)
        {
            // For the combo band switch interrupt, index is a count of bands. Index 3 sets the
            // indices of both combo attributes to "0","1","2", and UpdateBandsValidationList then
            // reads that many entries. Other interrupts go to the base handling.
            if (type == BLConsts.eMPBLInterrupts.SWITCH_BAND_ODU600)
            {
                // Nothing changes when the combo validation stage has not been filled into
                // _queries.
                if ((null != this._queries) && (this._queries.ContainsKey(GlobalConsts.eQueryStages.STAGE_COMBO_BAND_VALIDATION)))
                {
                    var indexChan = new List<string>(index);
                    for (var i = 0; i < index; i++)
                    {
                        indexChan.Add(i.ToString());
                    }

                    this._queries[GlobalConsts.eQueryStages.STAGE_COMBO_BAND_VALIDATION][MibAttributes.ComboBandId].Indices = indexChan;
                    this._queries[GlobalConsts.eQueryStages.STAGE_COMBO_BAND_VALIDATION][MibAttributes.ComboBandAdminState].Indices = indexChan;
                }
            }
            else
            {
                base.UpdateIndexSwitch(type, index);
            }
        }

        public override void SetDataRequest(BLConsts.eMPBLInterrupts type, ResultCallback<IUIResponse> callback)
        {
            // The operation is created on the calling thread, so the callback is posted to that
            // thread's synchronization context.
            var context = AsyncOperationManager.CreateOperation(null);

            EventHandler<MessageBaseEventArgs> setDataView = null;
            AsyncResponceEventArgs<IUIResponse> resp = null;
            // The handler ignores responses for other sessions and detaches itself on the first
            // matching one, so each call handles at most one set response.
            setDataView = (o, e) =>
                {
                    if (!IsMyResponse(e.SessionID))
                    {
                        return;
                    }

                    m_service.UISetResponseArrived -= setDataView;
                    resp = new AsyncResponceEventArgs<IUIResponse>(new UIResponse(null, e.Community, type, e.SessionID, e.ErrorStatus));
                    // Any status other than no-error attaches an Error, but the response still
                    // carries the status so the callback can inspect it.
                    if (e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.SNMP_ERROR_NO_ERROR)
                    {
                        resp.Error = new Error("Set Data request", new Exception("Failed to set data"));
                    }

                    resp.Responce.SnmpMsgID = e.Id;
                    if (null != callback)
                    {
                        context.Post(state => callback(resp), null);
                    }
                };

            // Each dirty attribute is built into a request entry, and entries that build to null
            // or empty are dropped. When none remain, no request is sent, no handler is attached
            // and the callback is not called.
            if ((null != this.m_dirtyAttributes) && (this.m_dirtyAttributes.Count > 0))
            {
                var sCurVal = string.Empty;
                var dataVals = new List<string>(this.m_dirtyAttributes.Count);

                foreach (var cObjItem in this.m_dirtyAttributes)
                {
                    sCurVal = BLMethods.BuildAttribute(cObjItem, true);
                    if (!string.IsNullOrEmpty(sCurVal))
                    {
                        dataVals.Add(sCurVal);
                    }
                }

                if (dataVals.Count > 0)
                {
                    // The handler is attached before SetObjData sends the request.
                    this.m_service.UISetResponseArrived += setDataView;
                    // Without a SessionId the set is tagged with MAIN_DEVICE_ID. Credentials and
                    // SNMP settings are taken from the device's current state.
                    var objQuery = new BLQueryMP(GlobalConsts.eQueryStages.STAGE_SET_RESPONSE, this.m_communityType, dataVals, SessionId ?? MAIN_DEVICE_ID, GlobalConsts.eBusinessLogicTypes.BL_SET_REQUEST)
                        {
                            CommunityString = this.m_community,
                            IPAddress = this.m_ipAddress,
                            SnmpMode = this.SnmpMode,
                            AuthMode = this.AuthMode,
                            SnmpUserName = this._snmpUserName,
                            SnmpPassword = this._snmpPassword,
                            PrivacyMode = this.PrivacyMode
                        };

                    this.m_service.SetObjData(objQuery);
                    // Clearing the staged values after sending means the next SetAttributeData
                    // calls start a fresh request.
                    this.m_dirtyAttributes.Clear();
                }
            }
            else
            {
                // With nothing staged, no request is sent, and the callback, if given, receives an
                // error response.
                resp = new AsyncResponceEventArgs<IUIResponse>("Set Data request", new Exception("Not valid set parameters"));

                if (null != callback)
                {
                    context.Post(state => callback(resp), null);
                }
            }

        }

        /// <summary>
        /// Sets CopyDelete Parameters in accordance with it's value (copy, delete).
        /// </summary>
        /// <param name="filesCopyDeleteList">The files copy delete list.
        /// dictionary where key is a file name and value is - copy or delete.</param>
        public void ArrangeCopyDeleteFiles(Dictionary<string, string> filesCopyDeleteList)
        {
            // Both lists are rebuilt from scratch, so Init must have created them first. Values
            // are compared after ToLower, so "Copy" and "COPY" both upload; values other than copy
            // or delete are ignored.
            FilesToDelete.Clear();
            FilesToUpload.Clear();
            filesCopyDeleteList.ForEach(file =>
            {
                if (file.Value.ToLower().Equals("delete"))
                {
                    FilesToDelete.Add(file.Key);
                }
                else if (file.Value.ToLower().Equals("copy"))
                {
                    FilesToUpload.Add(file.Key);
                }
            });
        }

        /// <summary>
        /// Triggers the event Local Request Finished
        /// </summary>	
        /// <param name="isFinished">Input param.
        /// Indication whether the request is finished successfully.</param>
        public void OnLocalRequestFinished(bool isFinished)
        {
            if (null != this.LocalRequestFinished)
            {
                this.LocalRequestFinished(true);
            }
        }

        #endregion Methods (Public)

        #region Methods (Protected)

        /// <summary>
        /// Raises LocalRequestFinished with the given value when a handler is attached.
        /// </summary>
        protected void RaiseLocalRequestFinished(bool val)
        {
            if (null != this.LocalRequestFinished)
            {
                this.LocalRequestFinished(val);
            }
        }

        public void SetCallBackLocalRequest(Action<bool> callback)
        {
            // Assigning the event field replaces any handlers already attached with this single
            // callback.
            this.LocalRequestFinished = callback;
        }

        protected void DeregisterDeviceFromSnmpService()
        {
            if (null == m_service)
            {
                return;
            }

            m_service.ResultsDeRegistration(this.IpAddress, SessionId);
        }

        protected void RegisterDeviceToSnmpService()
        {
            // Registers the Results store and DeviceDataUpdated under this IP address and session
            // id, passing the handler through WeakDelegate.From.
            this.m_service.ResultsRegistration(this.Results, IpAddress, SessionId, WeakDelegate.From<object, MessageBaseEventArgs>(this.DeviceDataUpdated));
        }


        protected override void InsertQueryToQueue(GlobalConsts.eQueryStages stage, string sessionId, GlobalConsts.eBusinessLogicTypes type = GlobalConsts.eBusinessLogicTypes.SIMPLE_GET)
        {
            // Builds the variable list for the stage from _queries. An empty list means nothing is
            // queued, so the stage has to be filled first.
            var variables = BuildVariablesList(stage);
            if (variables.Count > 0)
            {
                // A "-remote" session id is appended once to the stored community, and the suffix
                // stays on m_community for later queries.
                if (sessionId.Equals("-remote") && (m_community == null || !m_community.EndsWith(sessionId, StringComparison.Ordinal)))
                {
                    m_community += sessionId;
                }
                // Each query takes the community, address and SNMP v3 settings current at queuing
                // time, so later changes to them affect only later queries.
                var objQuery = new BLQueryMP(stage, this.m_communityType, variables, sessionId, type)
                {
                    CommunityString = this.m_community,
                    IPAddress = this.m_ipAddress,
                    SnmpMode = this.SnmpMode,
                    AuthMode = this.AuthMode,
                    SnmpUserName = this.SnmpUserName,
                    SnmpPassword = this.SnmpPassword,
                    PrivacyMode = this.PrivacyMode
                };

                m_service.EnqueueQuery(objQuery, this.m_communityType);
            }
        }

        /// <summary>
        /// Updates the internal fields from <paramref name="e"/> according to currents <paramref name="stage"/>
        /// </summary>
        /// <param name="e">Input param.
        /// Messages base arguments, keeps list of variables and their values. Values are defined according to specified SNMP type </param>
        /// <param name="counter">Input param.
        /// Counter of</param>
        /// <param name="interrupType"></param>
        /// <param name="index"></param>
        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.SNMP, int index = 0)
        {
            // The base update runs first for every stage, then the stage-specific update below.
            // Exceptions from these updates are logged and not rethrown, so one bad answer does
            // not stop result processing.
            base.UpdateInternalData(e, ref counter, interrupType, index);

            try
            {

                switch (e.QueryStage)
                {
                    case GlobalConsts.eQueryStages.STAGE_UPGRADE_COMP_MULTIPLE_ATTR_GET:
                        this.UpdateAgentVersionValues();
                        break;

                    case GlobalConsts.eQueryStages.STAGE_UPGRADE_COMP_CHECK_COMMUNITY:
                        // After the community check stage, the post-version values are read and a
                        // write probe is sent; the probe's callback decides whether the device
                        // stays valid.
                        this.UpdatePostAgentVersionValues();
                        ValidateCommunityString();
                        break;

                    case GlobalConsts.eQueryStages.STAGE_GET_PRODUCT_ATTRIBUTES:
                        this.UpdateInventoryValues();
                        break;

                    case GlobalConsts.eQueryStages.STAGE_GETTING_LINKS_CONFIGURATION:
                        UpdateLinksConfig();
                        break;

                    case GlobalConsts.eQueryStages.STAGE_GETTING_REMOTE_IP_ADDRESS:
                        UpdateRemoteIpAddres();
                        break;
                    case GlobalConsts.eQueryStages.STAGE_GET_UP_TIME:
                        UpdateUpTimeValue();
                        break;
                    case GlobalConsts.eQueryStages.STAGE_GET_KPI_FILES:
                        UpdateKpiFiles();
                        break;
                    case GlobalConsts.eQueryStages.STAGE_GET_EQUIP_BAND_COMBO:
                        UpdatePreComboValues(interrupType);
                        // The combo band answer first sets the indices for the validation stage
                        // and then queues that stage, so the validation query covers every band
                        // the device reported.
                        this.InsertQueryToQueue(GlobalConsts.eQueryStages.STAGE_COMBO_BAND_VALIDATION, SessionId, GlobalConsts.eBusinessLogicTypes.PERIODIC_ATTR_SET);
                        break;
                    case GlobalConsts.eQueryStages.STAGE_COMBO_BAND_VALIDATION:
                        UpdateBandsValidationList();
                        break;
                    case GlobalConsts.eQueryStages.STAGE_TC_CRC_SSH_SECURE_SUPPORT:
                        UpdateSwuOtp();
                        break;
                    case GlobalConsts.eQueryStages.STAGE_GET_VX_WORKS_2_LINUX_STATUS:
                        UpdateSwuVxWorks2LinuxStatus();
                        break;
                    default:
                        base.UpdateInternalData(e, ref counter, interrupType, index);
                        break;
                }
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.Message, err.StackTrace);
            }
        }

        protected virtual void UpdatePreComboValues(BLConsts.eMPBLInterrupts interrupType)
        {
            // ComboBandNumber, when present, resizes the combo validation indices through
            // UpdateIndexSwitch; the switch band value, when present, becomes CurrentBand.
            var ind = 0;
            if (TryExtractIntVal(Results, MibAttributes.ComboBandNumber + MAIN_DEVICE_ID, out ind))
            {
                UpdateIndexSwitch(interrupType, ind);
            }

            string comboSwitchId;
            if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + MAIN_DEVICE_ID, out comboSwitchId))
            {
                CurrentBand = new CBandSwu() { BandId = comboSwitchId };
            }
        }

        protected virtual void UpdateBandsValidationList()
        {
            try
            {
                // The list is created on first use and cleared on later answers, so it holds only
                // the latest validation results.
                if (null == m_bandsValidation)
                {
                    m_bandsValidation = new List<string>();
                }
                else
                {
                    m_bandsValidation.Clear();
                }

                // The bound is the index count set by UpdateIndexSwitch, and entry i is read as
                // attribute name plus i to match its 0-based indices. A band is kept only when its
                // id and admin state are both present and the state equals RFUnitTxOpStatusOn.
                var indicesCounter = _queries[GlobalConsts.eQueryStages.STAGE_COMBO_BAND_VALIDATION][MibAttributes.ComboBandId].Indices.Count;
                string strComboVal;
                int intVal;
                for (var i = 0; i < indicesCounter; i++)
                {
                    if (TryExtractStringVal(Results, MibAttributes.ComboBandId + i, out strComboVal) &&
                        TryExtractIntVal(Results, MibAttributes.ComboBandAdminState + i, out intVal) && intVal == (int)TxOpStatus.RFUnitTxOpStatusOn)
                    {
                        m_bandsValidation.Add(strComboVal);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        protected virtual void UpdateSwuOtp()
        {
            string otRes;
            // The raw one-time password is combined with MacAddress by
            // BLMethods.ProcessOneTimePassword. Without an answer, _otPassword keeps its previous
            // value.
            if (TryExtractStringVal(Results, MibAttributes.OduAdmOneTimePassword + MAIN_DEVICE_ID, out otRes))
            {
                this._otPassword = BLMethods.ProcessOneTimePassword(otRes, this.MacAddress);
            }
        }

        private void UpdateSwuVxWorks2LinuxStatus()
        {
            string statusStrRespons;
            if (TryExtractStringVal(Results, MibAttributes.ulcSwCommand + MAIN_DEVICE_ID, out statusStrRespons))
            {

                GlobalMethods.Log("SWU UpdateSwuStatus: " + statusStrRespons, false);
                // The status is parsed from the ulcSwCommand answer. Error data is extracted only
                // for VxWorks2LinuxFail and is set to empty otherwise.
                VxWorks2LinuxStatus = BLMethods.GetVxWorks2LinuxStatus(statusStrRespons);

                VxWorks2LinuxErrorData = VxWorks2LinuxStatus == GlobalConsts.VxWorks2LinuxStatus.VxWorks2LinuxFail
                                          ? BLMethods.GetErrorDataFromString(statusStrRespons)
                                          : string.Empty;
            }
        }

        /// <summary>
        /// Separate values from multiple queries results and assign appropriate fields
        /// </summary>
        protected override void UpdateAgentVersionValues()
        {
            string strValues;
            int intVal;

            // Each value is assigned only when it is present in Results, so a missing attribute
            // keeps the value from an earlier answer.
            if (TryExtractIntVal(Results, MibAttributes.MajorAgentVersion + MAIN_DEVICE_ID, out intVal))
            {
                m_productObj.MajorVersion = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.MinorAgentversion + MAIN_DEVICE_ID, out intVal))
            {
                m_productObj.MinorVersion = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.OduCpuType + MAIN_DEVICE_ID, out intVal))
            {
                this.CpuType = (GlobalConsts.eCPUId)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.OduSetMode + MAIN_DEVICE_ID, out intVal))
            {
                OduSetMode = (GlobalConsts.eOduSetModes)intVal;
            }

            if (TryExtractStringVal(Results, MibAttributes.SwRevision + MAIN_DEVICE_ID, out strValues))
            {
                Release = strValues;
            }

            if (TryExtractStringVal(Results, MibAttributes.SysName + MAIN_DEVICE_ID, out strValues))
            {
                SiteName = strValues;
            }

            if (TryExtractStringVal(Results, MibAttributes.SysLocation + MAIN_DEVICE_ID, out strValues))
            {
                SiteLocation = strValues;
            }

            // ReleaseNumber is parsed from Release even when SwRevision was missing, in which case
            // the earlier Release is parsed.
            this.ReleaseNumber = VersionNumber.TryParse(Release);
            // For example, major 31 and minor 35 give 3135, which equals AV_4_2 and turns
            // SshSftpSupport on.
            this.AgentVersion = m_productObj.MajorVersion * 100 + m_productObj.MinorVersion;
        }

        protected void AddLinksConfigQuery()
        {
            int numLinks;
            // Links are queried only when NumberOfLinks is present in Results. Link indices are
            // 1-based and formatted with the invariant culture, so 3 links give "1","2","3".
            if (TryExtractIntVal(Results, MibAttributes.NumberOfLinks + MAIN_DEVICE_ID, out numLinks))
            {
                _numOfLinks = numLinks;
                if (_numOfLinks > 0)
                {
                    var indices = new List<string>(numLinks);
                    for (var i = 1; i <= numLinks; i++)
                    {
                        indices.Add(i.ToString(CultureInfo.InvariantCulture));
                    }
                    _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.STAGE_GETTING_LINKS_CONFIGURATION, _mibDeviceType);
                    _queries[GlobalConsts.eQueryStages.STAGE_GETTING_LINKS_CONFIGURATION][MibAttributes.LinksConfigComp].Indices = indices;
                    // The answer goes through UpdateInternalData to UpdateLinksConfig, which reads
                    // the same indices back.
                    InsertQueryToQueue(GlobalConsts.eQueryStages.STAGE_GETTING_LINKS_CONFIGURATION, MAIN_DEVICE_ID, GlobalConsts.eBusinessLogicTypes.SIMPLE_GET);
                }
                else
                {
                    // With no links there is no link stage to wait for, so the community write
                    // probe is sent and LocalRequestFinished is raised with true at once.
                    this.ValidateCommunityString();

                    if (this.LocalRequestFinished != null)
                    {
                        this.LocalRequestFinished(true);
                    }
                }
            }
        }

        protected virtual void UpdateStatusAccordingAgentVersion()
        {
            // Status changes only when the set mode is read-only; the new status then comes from
            // BLMethods.GetStatusFromReadonlyMode.
            if (BLMethods.IsSetModeReadonly(this.OduSetMode))
            {
                Status = BLMethods.GetStatusFromReadonlyMode(this.OduSetMode);
            }
        }

        /// <summary>
        /// Separate values from multiple queries.
        /// Updates sys up Time, system's object id, product name, system serial number,
        /// connection type and current frequency.
        /// </summary>
        protected override void UpdateInventoryValues()
        {
            string strValues;
            double doubleValues;

            // SysUpTime is stored only when the string parses as a double under the current
            // culture.
            if (TryExtractStringVal(Results, MibAttributes.SysUpTime + MAIN_DEVICE_ID, out strValues) && double.TryParse(strValues, out doubleValues))
            {
                SysUpTime = doubleValues;
            }

            if (TryExtractStringVal(Results, MibAttributes.SysObjectID + MAIN_DEVICE_ID, out strValues))
            {
                SysObjectId = strValues;
            }

            if (TryExtractStringVal(Results, MibAttributes.ProductName + MAIN_DEVICE_ID, out strValues))
            {
                ProductName = strValues;
            }

            if (TryExtractStringVal(Results, MibAttributes.SerialNumber + MAIN_DEVICE_ID, out strValues))
            {
                SerialNumber = strValues;
            }

            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.ConnectionType + MAIN_DEVICE_ID, out intVal))
            {
                ConnectionType = (LinkConnectionTypes)intVal;
            }

            // CurrentFrequency is read as an integer and stored in the double Frequency.
            if (TryExtractIntVal(Results, MibAttributes.CurrentFrequency + MAIN_DEVICE_ID, out intVal))
            {
                Frequency = intVal;
            }
        }

        public void GetUpTime(Action<IDeviceForSwu> callbackFinish)
        {
            // Each call adds callbackFinish to the event before the uptime stage is filled and
            // queued under SessionId; every subscriber added so far is invoked when the answer
            // arrives.
            LocalRequestUpTimeFinished += callbackFinish;
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.STAGE_GET_UP_TIME, _mibDeviceType);
            InsertQueryToQueue(GlobalConsts.eQueryStages.STAGE_GET_UP_TIME, SessionId);
        }

        public void UpdateUpTimeValue()
        {
            string strValue;
            if (TryExtractStringVal(Results, MibAttributes.SysUpTime + MAIN_DEVICE_ID, out strValue))
            {
                var intVal = 0D;
                if (double.TryParse(strValue, out intVal))
                {
                    SysUpTime = intVal;
                }
            }

            // The event is raised even when the uptime is missing or does not parse, so
            // subscribers learn that the request ended; SysUpTime then keeps its previous value.
            if (LocalRequestUpTimeFinished != null)
            {
                LocalRequestUpTimeFinished(this);
            }
        }

        /// <summary>
        /// Parse the device values used for print the device to file.
        /// </summary>
        /// <returns>Input param.
        /// String that contains required params for print.</returns>
        /// <remarks>Parsing that performed org result must be in this order.</remarks>
        public override string ToString()
        {
            GlobalMethods.Log("SwuSnmpBasedDeviceBase ToString() enter", false);
            // The original IP and community take precedence over the current ones when they are
            // non-empty; the community then falls back to m_community and finally to
            // DEFAULT_RO_COMMUNITY.
            var ip = this.OriginalIp != null && !this.OriginalIp.Equals("") ? this.OriginalIp : this.IpAddress;
            var comm = this.OriginalCommunity != null && !this.OriginalCommunity.Equals("") ? this.OriginalCommunity : (this.m_community ?? DEFAULT_RO_COMMUNITY);

            // The auth and privacy columns are empty for SNMP v2 or when the mode is NONE, so a v2
            // line ends with two empty fields.
            var snmpV3AuthMode = this.SnmpMode != GlobalConsts.SnmpMode.SNMP_V2 && this.AuthMode != GlobalConsts.AuthenticationMode.NONE
                                     ? this.AuthMode.ToString()
                                     : string.Empty;
            var snmpV3PrivacyMode = this.SnmpMode != GlobalConsts.SnmpMode.SNMP_V2 && this.PrivacyMode != GlobalConsts.SnmpV3PrivacyMode.NONE
                                     ? this.PrivacyMode.ToString()
                                     : string.Empty;

            // Six comma-separated fields in a fixed order: address, community, SNMP user, SNMP
            // password, auth mode and privacy mode, the order the remarks above require.
            return $"{ip},{comm},{this._snmpUserName},{this._snmpPassword},{snmpV3AuthMode},{snmpV3PrivacyMode}";
        }

        protected override void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
            // A null event, or any status other than timeout and no-error, ends the device: it is
            // marked invalid and flagged ConnectivityProblem, and both finish notifications are
            // raised.
            if (e == null || NotSuccessAndNotTimeout(e.ErrorStatus))
            {
                this.m_isValid = false;
                Status = SwuStatus.ConnectivityProblem;
                InvokeFinishConnectivityProblem(e);
                InvokeFinishInitialization();
                return;
            }

            // Timeouts are retried through TryToSelfRecovery. Once the budget is spent, an uptime
            // stage ends by notifying uptime subscribers, and a software upgrade stage on a
            // SwuDeviceUlcBase ends through that device's own connectivity update. Every other
            // case reaches TryToSelfRecovery, which then reports the failure.
            if (GlobalConsts.ErrorStatusSNMP.SNMP_TIMEOUT == e.ErrorStatus)
            {
                if (_numOfRetries <= 0)
                {
                    if (GlobalConsts.eQueryStages.STAGE_GET_UP_TIME == e.QueryStage)
                    {
                        LocalRequestUpTimeFinished(this);
                        return;
                    }

                    if (GlobalConsts.eQueryStages.STAGE_SW_UPGRADE == e.QueryStage)
                    {
                        GlobalMethods.Log("DeviceDataUpdated, raise connectivity problem after max num of retries: " + UlcSmStatuses.Error, false);
                        if ((this is SwuDeviceUlcBase))
                        {
                            ((SwuDeviceUlcBase)this).UpdateSwuStatusConectivityProblem();
                            return;
                        }
                    }
                }

                this.TryToSelfRecovery(e.QueryStage);
                return;
            }

            // Only successful answers reach the base handling.
            base.DeviceDataUpdated(sender, e);
        }

        protected void ValidateCommunityString()
        {
            // Check if community string is valid and able to write
            SetAttributeData(MibAttributes.SysDescription, DESCRIPTION);
            // The write probe sets SysDescription to DESCRIPTION through a set request;
            // ValidateCommunityCallBack judges the response.
            SetDataRequest(BLConsts.eMPBLInterrupts.VALID_COMMUNITY, ValidateCommunityCallBack);
        }

        protected virtual void ValidateCommunityCallBack(AsyncResponceEventArgs<IUIResponse> e)
        {
            // Any status other than SNMP_READONLY clears m_isValid and sets a failure status
            // chosen by SNMP mode; SNMP modes not listed leave Status unchanged. Initialization is
            // reported finished in every case.
            if (e.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.SNMP_READONLY)
            {
                this.m_isValid = false;

                switch (SnmpMode)
                {
                    case GlobalConsts.SnmpMode.SNMP_V2:
                        this.Status = SwuStatus.CommunityWRFail;
                        break;

                    case GlobalConsts.SnmpMode.SNMP_V3:
                        this.Status = SwuStatus.UserWRFail;
                        break;
                }
            }

            this.InvokeFinishInitialization();
        }

        /// <summary>The links stage (STAGE_GETTING_LINKS_CONFIGURATION) fills LinkHsusDict; base stations read their own stage.</summary>
        protected override void UpdateLinksConfig()
        {
            UpdateLinks();
        }

        /// <summary>Only devices that read their remote side's address (JalnoVia) keep it.</summary>
        protected override void UpdateRemoteIpAddres()
        {
        }

        /// <summary>Devices without answer objects of their own answer with the interrupt only.</summary>
        protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType)
        {
            return null;
        }

        protected override void UpdateLinks()
        {
            // The bound comes from the indices set in AddLinksConfigQuery, and i runs from 1 to
            // match those 1-based indices.
            var indicesCounter = _queries[GlobalConsts.eQueryStages.STAGE_GETTING_LINKS_CONFIGURATION][MibAttributes.LinksConfigComp].Indices.Count;
            for (var i = 1; i <= indicesCounter; i++)
            {
                string curVal;
                if (TryExtractStringVal(Results, MibAttributes.LinksConfigComp + i, out curVal) && !string.IsNullOrEmpty(curVal))
                {
                    // Each entry is comma-separated: field 0 is the link id in hex, field 1 the
                    // remote IPv4 address as eight hex digits, field 2 the MAC address and field 5
                    // the link name. For example, "0A,C0A80101,..." gives link id "10" and remote
                    // IP 192.168.1.1. An entry with fewer fields throws here; UpdateInternalData
                    // logs the exception, and the remaining links are skipped.
                    var temSplit = curVal.Split(',');
                    var linkId = Convert.ToInt32(temSplit[0], 16).ToString();
                    var strremoteIP = temSplit[1];
                    var remoteIp1 = Convert.ToInt32(strremoteIP.Substring(0, 2), 16);
                    var remoteIp2 = Convert.ToInt32(strremoteIP.Substring(2, 2), 16);
                    var remoteIp3 = Convert.ToInt32(strremoteIP.Substring(4, 2), 16);
                    var remoteIp4 = Convert.ToInt32(strremoteIP.Substring(6, 2), 16);

                    var remoteIp = $"{remoteIp1}.{remoteIp2}.{remoteIp3}.{remoteIp4}";
                    var macAddress = temSplit[2];
                    var linkName = temSplit[5];//String => linkName
                    ISwuDeviceCpeForIndirectConnection linkHsu = new SwuDeviceCpeForIndirectConnection(linkId, macAddress, remoteIp);

                    // A link is kept only when it has a non-empty name and an id not yet in
                    // LinkHsusDict; for a repeated id the first entry is kept.
                    if (!string.IsNullOrEmpty(remoteIp) && !string.IsNullOrEmpty(linkName) && !LinkHsusDict.ContainsKey(linkId))
                    {
                        LinkHsusDict.Add(linkId, linkHsu);
                    }
                }
            }
        }

        protected void UpdateKpiFiles()
        {
            // Passes Results, this device and the current local time to the helper.
            SwuSnmpBasedDeviceBaseHelper.UpdateKpiFiles(Results, this, DateTime.Now);
        }

        protected override void InvokeFinishConnectivityProblem(MessageBaseEventArgs e)
        {
            // For the KPI stage, the device's address is recorded as unavailable before the base
            // connectivity handling runs.
            if (e != null && GlobalConsts.eQueryStages.STAGE_GET_KPI_FILES == e.QueryStage)
            {
                SwuSnmpBasedDeviceBaseHelper.UpdateKpiFilesForNotAvailableDevices(IpAddress, DateTime.Now);
            }
            base.InvokeFinishConnectivityProblem(e);
        }

        #endregion Methods (Protected)

        #region Methods (Private)

        private void TryToSelfRecovery(GlobalConsts.eQueryStages queryStage)
        {
            // With no retries left the stage is given up: the connectivity problem and the
            // initialization finish are raised, Status is set and the timeout is logged. For
            // example, with a budget of 2 the first two timeouts each resend the stage and the
            // third ends it.
            if (_numOfRetries <= 0)
            {
                // Get all query data. Indication of error
                InvokeFinishConnectivityProblem(new MessageBaseEventArgs { QueryStage = queryStage });
                InvokeFinishInitialization();
                Status = SwuStatus.ConnectivityProblem;
                ErrorLogger.addToLog("Time out occurred. Failed to DeviceDataUpdated()", string.Format("{0}_{1}", Name, IpAddress));
                return;
            }
            _numOfRetries--;
            // The two upgrade-comp stages are resent as multiple-attribute gets; other stages are
            // resent with the default type, a simple get.
            if (queryStage == GlobalConsts.eQueryStages.STAGE_UPGRADE_COMP_MULTIPLE_ATTR_GET
                || queryStage == GlobalConsts.eQueryStages.STAGE_UPGRADE_COMP_CHECK_COMMUNITY)
            {
                InsertQueryToQueue(queryStage, SessionId, GlobalConsts.eBusinessLogicTypes.MULTIPLE_ATTR_GET);
                return;
            }

            InsertQueryToQueue(queryStage, SessionId);
        }

        private bool NotSuccessAndNotTimeout(GlobalConsts.ErrorStatusSNMP status)
        {
            // True for any status other than timeout and no-error.
            return status != GlobalConsts.ErrorStatusSNMP.SNMP_TIMEOUT && status != GlobalConsts.ErrorStatusSNMP.SNMP_ERROR_NO_ERROR;
        }

        #endregion Methods (Private)
    }
}
