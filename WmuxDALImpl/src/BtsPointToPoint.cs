/*
 * Models a point-to-point base-station device that works as the local unit by default, or as the
 * remote end of the link after SetRemoteCommunity. Query results land in the shared Results
 * dictionary, and UpdateInternalData routes each query stage to a parser that copies attribute
 * values into the channel, antenna, Ethernet, QoS, sync-service and asymmetric-ratio models.
 * GetDataRequestSwitch queues the queries whose results feed those parsers. On the remote side,
 * link state from UpdateOverTheAirData drives a state machine whose action methods either start
 * the capability and init query chain or tear it down. Backup and restore run through a
 * BackupService or RestoreService, optionally over a local FTPS server, and report through one
 * stored callback.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Globalization;
using System.Linq.Expressions;
using System.Net;
using Caliburn.Micro;
using WmuxDALImpl.Helpers;
using LogoFX.Data.UnitOfWork;
using LogoFX.Core;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Services;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using LogoFX.Data;
using System.Text;
using System.Net.NetworkInformation;
using System.Diagnostics;
using ZalmeRio.Ftps;
using System.IO;
using static WmuxCommonCS.BLConsts;


namespace WmuxDALImpl
{
    /// <summary>
    /// Adds point-to-point behavior on top of BtsCommon; the constructor fixes the maximum link
    /// count at one, which NumberOfLinks and UpdateLinksMonitorIndicies rely on.
    /// </summary>
    public class BtsPointToPoint : BtsCommon, IBtsPtp, IRestorable, ILinuxBackupRestore
    {
        /// <summary>
        /// CPE-side Ethernet settings (MIR uplink and downlink, LAN port connection) filled from
        /// the index-1 attributes of StartReadPtPConfigServ and returned, cloned, on the General
        /// config page.
        /// </summary>
        protected EthernetCpe m_ethernetCpe;
        /// <summary>
        /// Contains PTP agent version - before communicator registered!!!
        /// </summary>
        private Int32 _agentVersion;

        /// <summary>
        /// Last link state, set by UpdateOverTheAirData or UpdateRemoteStateOnConnectionOff; for a
        /// remote-community device it decides IsAccessible and which events UpdateRemoteState
        /// sends.
        /// </summary>
        private eCpeStates _linkSate;
        /// <summary>
        /// Set only by RegisterCommunicator; UpdateRemoteInitData, UpdateRemoteData and the local
        /// GetConfigData path dereference it directly, so registration has to happen before those
        /// run.
        /// </summary>
        private IPointToPointDeviceCommunicotor _communicator;
        /// <summary>
        /// Short-lived SWU device created in each GetManagerIp call and disposed inside its
        /// completion callback.
        /// </summary>
        private ISwuDeviceUlc _ulcDevice;      

        /// <summary>
        /// Holds either a BackupService or a RestoreService; BackupRestoreProccessFinished and
        /// StartProcess branch on its runtime type, and RestoreData casts it to RestoreService, so
        /// ValidateRestoreData must have created it first.
        /// </summary>
        private SwChangeServiceBase _backupRestoreService = null;
        /// <summary>
        /// Resolved from IoC on first use in StartFtpServer and reused afterwards;
        /// CleanUpAfterFinish stops it but keeps the reference.
        /// </summary>
        private FtpsServerWrapper _ftpsServer = null;

        /// <summary>
        /// Local restore file path recorded by RestoreData; StartProcess and
        /// UploadPackageToFtpServer read it later, once the FTPS server and manager IP steps have
        /// completed.
        /// </summary>
        private string _backupFilePath = null;

        /// <summary>
        /// Value written to the SecurityTempDisabled attribute by OpenSecurityAndFtpForBts.
        /// </summary>
        private const int DISABLE_SECURITY = 2;
        /// <summary>
        /// One callback shared by backup, restore validation and restore; each entry point
        /// overwrites it, so only the most recently started operation is notified.
        /// </summary>
        private Action<bool, string> _callbackAction;
             
        /// <summary>
        /// Reflects _hasRegisteredHsu, which UpdateRemoteInitData and
        /// UpdateRemoteServiceChangedQuery recompute and ClearInternalData resets to false on link
        /// off.
        /// </summary>
        public bool IsCpeReplaceAllowed
        {
            get { return _hasRegisteredHsu; }
        }

        private bool _hasRegisteredHsu;
        internal Boolean HasRegisteredHsu
        {
            set { _hasRegisteredHsu = value; }
        }
               
        /// <summary>
        /// Computed on every read rather than stored: a remote-community device counts as
        /// accessible in any link state except Off, a local one whenever Status is neither
        /// Unconfigured nor Unknown.
        /// </summary>
        public override bool IsAccessible
        {
            get
            {
                if (m_communityType == GlobalConsts.eCommunityType.RemoteHsu)
                    return ((_linkSate != eCpeStates.Off) ? true : false);
                else
                    return ((Status != eBtsStates.Unconfigured && Status != eBtsStates.Unknown) ? true : false);
            }
            // The assigned value is ignored; the setter only raises change notifications for
            // IsAccessible and ReadOnlyModeState. Callers must therefore update _linkSate or
            // Status first, as UpdateRemoteStateOnConnectionOff and the link actions do, and then
            // assign to trigger a refresh.
            protected set
            {
                OnPropertyChanged(() => IsAccessible);
                OnPropertyChanged(() => ReadOnlyModeState);
            }
        }

        /// <summary>
        /// A remote device that is reachable reports exactly one link; any other case falls back to
        /// the base count.
        /// </summary>
        public override int NumberOfLinks
        {
            get
            {
                if (!IsLocal && IsAccessible)
                    return 1;

                return base.NumberOfLinks;
            }
        }

        /// <summary>
        /// Set true at the end of UpdateRemoteInitData and back to false in
        /// LinkOffStateRemoteAction, with a change notification each time.
        /// </summary>
        private bool _isInitialized;
        public bool IsInitialized
        {
            get { return _isInitialized; }
            private set
            {
                _isInitialized = value;
                OnPropertyChanged(() => IsInitialized);
            }
        }

        public BtsPointToPoint(IBLService blService) : base(blService)
        {
            // One link at most; UpdateLinksMonitorIndicies passes this maximum instead of the live
            // link count.
            _maxNumOfLinks = 1;
            _hasRegisteredHsu = false;

            _mibDeviceType = MibDeviceTypes.ptp;

            // Starts in the local community with a non-high-resolution channel manager;
            // UpdateRemoteInitData may later replace it with the high-resolution variant.
            m_ethernetCpe = new EthernetCpe();

            m_communityType = GlobalConsts.eCommunityType.LocalHsu;
            m_channelMngr = new ChannelManagerBts();
            m_txRxRate = new TxRxRatePtP();
        }

        /// <summary>
        /// Change Device Community to Remote
        /// </summary>
        public void SetRemoteCommunity()
        {
            // The CPE state machine is created only here, so for a local device m_stateMachine
            // stays null and both SendRemoteEvent overloads return without doing anything.
            m_communityType = GlobalConsts.eCommunityType.RemoteHsu;
            m_stateMachine = new CpeStateMachine(this);
            // Starting from Off makes IsAccessible false until UpdateOverTheAirData reports a live
            // link.
            _linkSate = eCpeStates.Off;

            _isLocal = false;
            // The CPE flag is ORed into the existing ptp flag; the combined value is what
            // RunNextQueryAfterLinkOn passes to FillQuery when it builds the remote queries.
            _mibDeviceType |= MibDeviceTypes.cpe;
            SessionId = "-1";
        }

        /// <summary>
        /// Adds per-channel-bandwidth indexes to four StartReadPtPConfigServ attributes, one index
        /// per supported bandwidth; UpdatePtpServiceConfigParams then reads the min and max ratios
        /// with suffixes 1 up to NumberOfSupportedCbw.
        /// </summary>
        protected override void UpdateIndexesLists()
        {
            base.UpdateIndexesLists();

            var listIndexesHSU = new List<string>
            {
                MibAttributes.AsymmetricCbwMinRatio,
                MibAttributes.AsymmetricCbwMaxRatio,
                MibAttributes.ChannelBwAvailable,
                MibAttributes.HSSATDDConflictPerCBW
            };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.StartReadPtPConfigServ, listIndexesHSU, CreateIndexesList(NumberOfSupportedCbw));
        }

        /// <summary>
        ///Set Device monitor Values = 0 When Connection With Cpe = off  
        /// </summary>
        public void UpdateRemoteStateOnConnectionOff()
        {
            // Setting Off before the refresh makes the computed IsAccessible read false for a
            // remote device, and UpdateRemoteState then sends LinkOff to the state machine.
            _linkSate = eCpeStates.Off;
            IsAccessible = false;
            UpdateRemoteState();
        }

        /// <summary>
        /// Subscribes three handlers; RemoveEvents unsubscribes the same three, so the two must
        /// stay in step.
        /// </summary>
        internal void RegisterCommunicator(IPointToPointDeviceCommunicotor communicator)
        {
            _communicator = communicator;
            _communicator.DeviceFrequencyUpdated += UpdateDeviceFrequency;
            _communicator.SpectrumHbsCommonDataUpdated += SpectrumCommonDataUpdated;
            _communicator.RemoteDataRequested += RemoteDataRequested;
        }

        private void UpdateDeviceFrequency(double frequency)
        {
            m_channelMngr.Frequency = frequency;
        }

        /// <summary>
        /// Handles requests raised through the communicator. A remote data query is queued at once;
        /// a changes-counter request is deferred through the scheduler, and
        /// ServiceScheduleTimerFired later queues BTSRemoteChanges_RMC.
        /// </summary>
        private void RemoteDataRequested(GlobalConsts.eQueryStages query)
        {
            switch (query)
            {
                case GlobalConsts.eQueryStages.PTP_RemoteDataQuery://remote redundancy group(link 1 only)
                    InsertQueryToQueue(GlobalConsts.eQueryStages.PTP_RemoteDataQuery, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
                    break;
                case GlobalConsts.eQueryStages.BTSRemoteChanges_RMC:
                    // The scheduler entry Id combines the action name with the current
                    // millisecond, for example ChangeCount_437, so ServiceScheduleTimerFired can
                    // remove this one entry by Id after it fires.
                    string id = String.Format("{0}_{1}", eMpScheduleActions.ChangeCount, DateTime.Now.Millisecond);
                    var data = new SchedulerData(eMpScheduleActions.ChangeCount) { Id = id };
                    Action<object> callback = WeakDelegate.From<object>(new Action<object>(ServiceScheduleTimerFired));
                    // Scheduled with a delay of 1000 and a callback wrapped by WeakDelegate.From.
                    m_service.AddActionToScheduler(data, 1000, callback);
                    break;
            }
        }

        /// <summary>
        /// Answers data requests with clones of the internal models, so callers receive copies
        /// rather than the live objects.
        /// </summary>
        protected override Object GetResponseDataObject(eMPBLInterrupts dataType)
        {
            Object output = null;
            switch (dataType)
            {            
                case eMPBLInterrupts.QosGetCurrData:
                    output = new List<Object>() { _qosCpeData.Clone(), _qosBtsData.Clone() };
                    break;
                case eMPBLInterrupts.GetConfigData:
                    // General holds antenna, asymmetric ratio and CPE Ethernet settings; MP holds
                    // the BTS global data.
                    var data = new Dictionary<eConfigPages, List<IModel>>
                    {
                        { eConfigPages.General, new List<IModel>{ m_antenna.Clone(), AsymmetricConfig.Clone(),  m_ethernetCpe.Clone()} },
                        { eConfigPages.MP,new List<IModel>{ (m_globalData as GlobalDataBts).Clone()}}
                    };
                    // The power-control page carries whichever channel manager type matches the
                    // resolution flag; WiMax data is added only for the non-high-resolution
                    // manager, and only when both WiMax and RFP-D are supported.
                    if (m_productObj.IsHighResolution)
                        data.Add(eConfigPages.PwrCtrl,new List<IModel>{(m_channelMngr as ChannelManagerBtsHR).Clone()});
                    else
                    {
                        data.Add(eConfigPages.PwrCtrl, new List<IModel> { (m_channelMngr as ChannelManagerBts).Clone() });
                        if (SupportInternal.WiMaxSupported && RfpDSupported)
                            data[eConfigPages.PwrCtrl].Add(_wiMax.Clone());
                    }
                    // The sync-service page is added only when that feature is supported, so
                    // consumers must handle its absence.
                    if (SupportInternal.SyncServiceSupported)
                        data.Add(eConfigPages.SyncService, new List<IModel>() { _syncService.Clone() });

                    output = data;
                    break;
                default:
                    output = base.GetResponseDataObject(dataType);
                    break;
            }

            return output;
        }

        /// <summary>
        /// Reads site-level attributes at index 0 and calls the base implementation last, after
        /// these PTP values are in place.
        /// </summary>
        protected override void UpdateSiteConfigValues()
        {
            if (TryExtractIntVal(Results, MibAttributes.Buzzer + "0", out var iBuzzerMode))
                m_globalData.BuzzerMode = (GlobalConsts.BuzzerMode)iBuzzerMode;

            UpdateMinMaxFreqResolution();
            // Depends on the resolution just set by UpdateMinMaxFreqResolution, so the two calls
            // must keep this order; any resolution above 100 counts as high resolution.
            m_productObj.IsHighResolution = m_channelMngr.Resolution > 100;
            // The reported bandwidth is divided by 1000 with integer division, for example 20000
            // becomes 20.
            if (TryExtractIntVal(Results, MibAttributes.ChannelBW + "0", out var iResult))
                m_channelMngr.ChannelBW = iResult / 1000;
            if (Results.ContainsKey(MibAttributes.SectorId + "0"))
            {
                var s = Results[MibAttributes.SectorId + "0"].Value;
                if (s != null)
                {
                    SectorId = s;
                    m_system.SectorId = SectorId;
                }
            }
            if (Results.ContainsKey(MibAttributes.DFSState + "0"))
            {                
                if (int.TryParse(Results[MibAttributes.DFSState + "0"].Value, out iResult))
                    m_globalData.IsDFSOn = iResult > 0;
            }
            if (Results.ContainsKey(MibAttributes.HssPulseType + "0"))
            {
                if (Int32.TryParse(Results[MibAttributes.HssPulseType + "0"].Value, out var hssPulseType))
                    m_hssData.ExternalPulseType = (GlobalConsts.eHSSExtPulseTypes) hssPulseType;
            }
            string sVal = "";
            if (TryExtractStringVal(Results, MibAttributes.ManagerIp + "0", out sVal))
                m_ipParams.ManagerIP = sVal;
            base.UpdateSiteConfigValues();
        }

        /// <summary>
        /// Handles BTSMonitor_MRC results: the shared monitor update first, then the remote
        /// real-time clock, HSS state and changes counter.
        /// </summary>
        private void UpdateRemoteConfigurationMonitorValues()
        {
            UpdateConfigurationMonitorValues();
            if (Results.ContainsKey(MibAttributes.RealTimeAndDate + "0"))
            {
                byte[] res = Results[MibAttributes.RealTimeAndDate + "0"].ValueBytes;
                // A null or empty octet string leaves the stored date untouched.
                if (res != null && res.Length != 0)
                    m_dateTime.RealDateTime = GlobalMethods.ConvertOctetToDate(res);
            }

            if (Results.ContainsKey(MibAttributes.HssCurrentState + "0"))
            {
                UpdateHssMonitorData();
            }

            if (TryExtractIntVal(Results, MibAttributes.ChangesCounter + "0", out var iResult))
                m_globalData.ChangesCounter = iResult;
        }
        
        /// <summary>
        /// Parses StartReadPtPConfigServ results into the channel, antenna, Ethernet,
        /// asymmetric-ratio, HSS, sync-service, band and cookie models. Sector-level attributes use
        /// index 0, while link and CPE attributes use index 1, so the key for MirUpLink is the
        /// attribute name followed by 1.
        /// </summary>
        private void UpdatePtpServiceConfigParams()
        {
            int iResult;

            const Int32 indexHSU = 1;
            const Int32 indexCPE = 1;
            // Refreshes resolution before the channel bandwidth and channel list are read, because
            // the branch below depends on IsHighResolution.
            UpdateMinMaxFreqResolution();
            if (TryExtractIntVal(Results, MibAttributes.ChannelBW + "0", out iResult))
                m_channelMngr.ChannelBW = iResult / 1000;

            if (m_productObj.IsHighResolution)
                UpdateCbwListHR(m_channelMngr as ChannelManagerBtsHR);
            else
            {
                // The channel count exists only for the standard-resolution manager; the
                // high-resolution path builds its list from other results in UpdateCbwListHR.
                if (TryExtractIntVal(Results, MibAttributes.NumberOfChannels + "0", out iResult))
                    (m_channelMngr as ChannelManagerBts).NumOfChannels = iResult;

                UpdateCbwList(m_channelMngr as ChannelManagerBts);
            }
            
            if (TryExtractIntVal(Results, MibAttributes.DFSState + "0", out iResult))
                m_globalData.IsDFSOn = iResult > 0;

            if (Results.ContainsKey(MibAttributes.SectorId + "0"))
            {
                var sectorId = Results[MibAttributes.SectorId + "0"].Value;
                if (sectorId != null)
                {
                    SectorId = sectorId;
                    m_system.SectorId = SectorId;
                }
            }

            if (Results.ContainsKey(MibAttributes.AntennaAirTxMode + indexHSU))
            {
                // A value that does not parse sets the TX mode to Unknown, while a missing key
                // leaves the previous mode as it was.
                if (int.TryParse(Results[MibAttributes.AntennaAirTxMode + indexHSU].Value, out var val))
                    m_antenna.AntennaTxMode = (GlobalConsts.eAntennaTxMode)val;
                else
                    m_antenna.AntennaTxMode = GlobalConsts.eAntennaTxMode.Unknown;
            }
                
            if (TryExtractIntVal(Results, MibAttributes.DelaySensitivity + "0", out iResult))
                ((IGlobalDataBts)m_globalData).DelaySensitivity = (GlobalConsts.DelaySensitivities)iResult;

            if (TryExtractIntVal(Results, MibAttributes.MirUpLink + indexCPE, out iResult))
                m_ethernetCpe.MIRUpLink = iResult;

            if (TryExtractIntVal(Results, MibAttributes.MirDownLink + indexCPE, out iResult))
                m_ethernetCpe.MIRDownLink = iResult;

            // Only the value 1 counts as connected; any other number is stored as false.
            if (TryExtractIntVal(Results, MibAttributes.LanPortsConnection + indexCPE, out iResult))
                m_ethernetCpe.LanPortsConnection = (iResult == 1);

            if (TryExtractIntVal(Results, MibAttributes.AsymmetricMinBoundTxRatio + "0", out iResult))
                m_asymmetricConfig.MinTxRatio = iResult;
            if (TryExtractIntVal(Results, MibAttributes.AsymmetricMaxBoundTxRatio + "0", out iResult))
                m_asymmetricConfig.MaxTxRatio = iResult;
            if (TryExtractIntVal(Results, MibAttributes.AsymmetricCurentTxRatio + "0", out iResult))
                m_asymmetricConfig.CurrentRatio = iResult;
            if (Int32.TryParse(Results[MibAttributes.TxRatioDesired + "0"].Value, out iResult))
                m_asymmetricConfig.DesiredRatio = iResult;

            // Maps the 1-based bandwidth index to its bandwidth value: index 1 gives 5, index 3
            // gives 20, index 6 gives 7. Only the first NumberOfSupportedCbw entries are used.
            var listCbws = new List<Int32> {5, 10, 20, 40, 80, 7, 14};
            // Both collections are emptied before refilling, so a repeated read starts from
            // nothing instead of adding to the previous entries.
            m_asymmetricConfig.MinSupportedRatioPerCbw.Clear();
            m_asymmetricConfig.MaxSupportedRatioPerCbw.Clear();
            for (var i = 1; i <= NumberOfSupportedCbw; i++)
            {
                if (TryExtractIntVal(Results, MibAttributes.AsymmetricCbwMinRatio + i, out iResult))
                    m_asymmetricConfig.MinSupportedRatioPerCbw.Add(listCbws[i - 1], iResult);

                if (TryExtractIntVal(Results, MibAttributes.AsymmetricCbwMaxRatio + i, out iResult))
                    m_asymmetricConfig.MaxSupportedRatioPerCbw.Add(listCbws[i - 1], iResult);
            }
            UpdateSectorSupportedCbw();

            if (TryExtractIntVal(Results, MibAttributes.HssRfpPhase + "0", out iResult))
                m_hssData.TransmissionPhase = (GlobalConsts.eTxPhase)iResult;
            if (TryExtractIntVal(Results, MibAttributes.HssDesiredSyncProtocol + "0", out iResult))
                m_hssData.DesiredSyncProto = (GlobalConsts.HssSyncProtocols)iResult;
            if (TryExtractIntVal(Results, MibAttributes.HssCurrentState + "0", out iResult))
                ((HssMonitorData)m_hssData.HssMonitorData).UpdateHssCurrentState((GlobalConsts.eHSSOperatingStates)iResult);

            // LAN2 VLAN attributes are activated only when LAN2 is supported and the device
            // reports more than one Ethernet port.
            if (Support.Lan2Supported && m_ethernet.NumberOfPorts > 1)
                AcivateLan2VlanAttributes();

            if (TryExtractIntVal(Results, MibAttributes.UcbpSharingPercentage + "0", out iResult))
                ((IGlobalDataBts)m_globalData).SharingPercentage = iResult;
            if (TryExtractIntVal(Results, MibAttributes.UcbpMinCSLength + "0", out iResult))
                ((IGlobalDataBts)m_globalData).MinCSLength = iResult;

            if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCEnable + "0", out iResult))
                _syncService.TcState = (SyncSrvStates)iResult;
            if (TryExtractIntVal(Results, MibAttributes.SrvSyncEEnable + "0", out iResult))
                _syncService.SyncEState = (SyncSrvStates)iResult;
            // Only the value 2 enables SSM generation; every other value disables it.
            if (TryExtractIntVal(Results, MibAttributes.SrvSyncESSMGeneration + "0", out iResult))
                _syncService.SsmGenerationEnabled = iResult == 2;
            // The comma-separated list drops empty entries, so "a,,b" yields two clocks.
            if (TryExtractStringVal(Results, MibAttributes.SrvSyncESupportedReferenceClock + "0", out string s))
                _syncService.ReferenceClockList = s.Split(new[] { ','}, StringSplitOptions.RemoveEmptyEntries).ToList();
            if (TryExtractStringVal(Results, MibAttributes.SrvSyncEDesiredReferenceClock + "0", out s))
                _syncService.ReferenceClock = s;

            if (TryExtractIntVal(Results, MibAttributes.HbsAirSecuredSyncType + "0", out iResult))
                ((IGlobalDataBts)m_globalData).SecuritySyncType = (GlobalConsts.SecuritySyncTypes)iResult;

            if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out s))
            {
                // A band object is created on demand; if CurrentBand holds some other type, the
                // as-cast gives null and the band id is not stored.
                if (CurrentBand == null)
                    CurrentBand = new CBand();
                var pBand = CurrentBand as CBand;
                if (pBand != null)
                    pBand.BandId = s;
            }
            // The cookie is refreshed before WiMax reads its configuration from m_generalCookie,
            // so this order has to stay.
            UpdateCookie();

            if (SupportInternal.WiMaxSupported)
            {
                _wiMax.ReadValueFromCookie(m_generalCookie.WiMaxConfiguration);
            }
        }

        /// <summary>
        /// Fills BTS QoS from StartRead8021pPolicyCfg results, then the CPE side at index 1. The
        /// mode integer is turned into its string and parsed back as the enum, so 2 yields the
        /// member whose value is 2.
        /// </summary>
        protected void UpdateQosConfiguration(int index)
        {
            if (TryExtractIntVal(Results, MibAttributes.QosMode + "0", out var qosMode))
                _qosBtsData.Mode = (GlobalConsts.eQoSMode)Enum.Parse(typeof(GlobalConsts.eQoSMode), qosMode.ToString());
            string pr;
            if (TryExtractStringVal(Results, MibAttributes.QosVlanPriorities + "0", out pr))
            {
                var prArray = pr.Split(new[] {','}, StringSplitOptions.RemoveEmptyEntries);
                // More than four VLAN entries switch the priority table to the eight-entry layout;
                // four or fewer keep the four-entry layout, for example "1,2,3,4".
                if (prArray.Length > 4)
                {
                    _qosBtsData.UpdatePrioritiesFor8();
                    _qosBtsData.PrioritiesData[0].VlanPriority = Int32.Parse(prArray[0]);
                    _qosBtsData.PrioritiesData[1].VlanPriority = Int32.Parse(prArray[1]);
                    _qosBtsData.PrioritiesData[2].VlanPriority = Int32.Parse(prArray[2]);
                    _qosBtsData.PrioritiesData[3].VlanPriority = Int32.Parse(prArray[3]);
                    _qosBtsData.PrioritiesData[4].VlanPriority = Int32.Parse(prArray[4]);
                    _qosBtsData.PrioritiesData[5].VlanPriority = Int32.Parse(prArray[5]);
                    _qosBtsData.PrioritiesData[6].VlanPriority = Int32.Parse(prArray[6]);
                    _qosBtsData.PrioritiesData[7].VlanPriority = Int32.Parse(prArray[7]);
                }
                else
                {
                    _qosBtsData.UpdatePrioritiesFor4();
                    _qosBtsData.PrioritiesData[0].VlanPriority = Int32.Parse(prArray[0]);
                    _qosBtsData.PrioritiesData[1].VlanPriority = Int32.Parse(prArray[1]);
                    _qosBtsData.PrioritiesData[2].VlanPriority = Int32.Parse(prArray[2]);
                    _qosBtsData.PrioritiesData[3].VlanPriority = Int32.Parse(prArray[3]);
                }
            }

            // The DiffServ list reuses whichever table layout the VLAN list selected above, since
            // it does not resize the table itself.
            if (TryExtractStringVal(Results, MibAttributes.QosDiffServPriorities + "0", out pr))
            {
                var prArray = pr.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                if (prArray.Length > 4)
                {
                    _qosBtsData.PrioritiesData[0].DiffServPriotrity = Int32.Parse(prArray[0]);
                    _qosBtsData.PrioritiesData[1].DiffServPriotrity = Int32.Parse(prArray[1]);
                    _qosBtsData.PrioritiesData[2].DiffServPriotrity = Int32.Parse(prArray[2]);
                    _qosBtsData.PrioritiesData[3].DiffServPriotrity = Int32.Parse(prArray[3]);
                    _qosBtsData.PrioritiesData[4].DiffServPriotrity = Int32.Parse(prArray[4]);
                    _qosBtsData.PrioritiesData[5].DiffServPriotrity = Int32.Parse(prArray[5]);
                    _qosBtsData.PrioritiesData[6].DiffServPriotrity = Int32.Parse(prArray[6]);
                    _qosBtsData.PrioritiesData[7].DiffServPriotrity = Int32.Parse(prArray[7]);
                }
                else
                {
                    _qosBtsData.PrioritiesData[0].DiffServPriotrity = Int32.Parse(prArray[0]);
                    _qosBtsData.PrioritiesData[1].DiffServPriotrity = Int32.Parse(prArray[1]);
                    _qosBtsData.PrioritiesData[2].DiffServPriotrity = Int32.Parse(prArray[2]);
                    _qosBtsData.PrioritiesData[3].DiffServPriotrity = Int32.Parse(prArray[3]);
                }
            }
            UpdateQosCpeConfiguration(1);
        }

        /// <summary>
        /// A local device runs the base capability handling only. A remote device prepares
        /// capabilities and queries, activates channel admin, which needs the capability results,
        /// and then continues the remote chain with PTP_RemoteInitData.
        /// </summary>
        protected override void UpdateSwCapabilitiesQuery()
        {
            if (IsLocal)
            {
                base.UpdateSwCapabilitiesQuery();//Calling the base process first
                return;
            }

            PrepareSwCapabilityAndQueries();
            //The next query must be run with results from the capabilities query.
            ActivateChannelAdmin();
            InsertQueryToQueue(GlobalConsts.eQueryStages.PTP_RemoteInitData, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
        }

        /// <summary>
        /// Handles PTP_RemoteInitData, the step after capabilities in the remote chain that starts
        /// in RunNextQueryAfterLinkOn. It fills identity, ports, sync service, band and uptime,
        /// queues the interrupt-status query, and finally marks the device initialized.
        /// </summary>
        private void UpdateRemoteInitData()
        {
            //Init variables - CPE
            if (TryExtractIntVal(Results, MibAttributes.Buzzer + "0", out var iBuzzerMode))
                m_globalData.BuzzerMode = (GlobalConsts.BuzzerMode)iBuzzerMode;
            if (TryExtractStringVal(Results, MibAttributes.HsuInLinkMacAddress + "1", out var macAddresses))
                _communicator.UpdateMacAddress(macAddresses);

            if (TryExtractIntVal(Results, MibAttributes.LanPortsConnection + "1", out var iResult))
                _communicator.UpdateLanPortConnection((iResult == 1));

            // The channel manager is recreated with the type that matches the resolution flag set
            // by UpdateOverTheAirData, which discards any values the previous manager held.
            m_channelMngr =  m_productObj.IsHighResolution? new ChannelManagerBtsHR() : (CChannelManager)new ChannelManagerBts();

            // Passed as the error text to both TryExtractIntVal calls below.
            var error = String.Format("CpeId 1, Num of Time Slot not a number!!!");
            if (TryExtractIntVal(Results, MibAttributes.CpeNumberOfTs + "1", out iResult, error))
                _hasRegisteredHsu = iResult > 0;
            // When both values are present the resource type wins: a time-slot count of 4 with
            // resource type 3 leaves no registered HSU.
            if (TryExtractIntVal(Results, MibAttributes.HsuResourceType + "1", out iResult, error))
                _hasRegisteredHsu = (iResult != 3);
            if (TryExtractStringVal(Results, MibAttributes.SerialNumber + "0", out string sTmpResult))
                m_productObj.SerialNumber = sTmpResult;
            if (TryExtractStringVal(Results, MibAttributes.ProductId + "0", out sTmpResult))
                m_productObj.ProductId = sTmpResult;
            if (TryExtractIntVal(Results, MibAttributes.NumberOfEthernetPorts + "0", out iResult))
                m_ethernet.NumberOfPorts = iResult;

            // When the capability query is not supported this step was skipped in
            // UpdateSwCapabilitiesQuery, so it is done here instead.
            if (!Support.SwCapabilitySupported)
                PrepareSwCapabilityAndQueries();

            if (!m_productObj.IsHighResolution)
                ActivateRemoteCommonChannelsAttributes();

            if (TryExtractIntVal(Results, MibAttributes.BsaOperationMode + "0", out iResult))
                m_globalData.BsaOperationMode = (BsaOperationModes)iResult;

            if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCEnable + "0", out iResult))
                _syncService.TcState = (SyncSrvStates)iResult;
            if (TryExtractIntVal(Results, MibAttributes.SrvSyncEEnable + "0", out iResult))
                _syncService.SyncEState = (SyncSrvStates)iResult;
            if (TryExtractStringVal(Results, MibAttributes.SrvSyncEDesiredReferenceClock + "0", out string s))
                _syncService.ReferenceClock = s;

            // Sync service is offered only when the feature flag is set and at least one of TC or
            // SyncE is not reported as Unsupported.
            _syncService.IsSupported = SupportInternal.SyncServiceSupported && (_syncService.TcState != SyncSrvStates.Unsupported || _syncService.SyncEState != SyncSrvStates.Unsupported);

            // Comma-separated hex fields; the 0-based fields 12 and 13 hold the 1588 and SyncE
            // flags, so at least 14 fields are needed. Field 12 equal to "1" and field 13 equal to
            // "0" means 1588 on and SyncE off.
            var linkCoumpVals = Results[MibAttributes.LinksConfigComp + "1"].Value.Split(new[] { ',' });
            if (linkCoumpVals.Length > 13)
            {
                bool ptp1588SyncOn = Convert.ToInt32(linkCoumpVals[12], 16) == 1;
                bool syncESrvSyncOn = Convert.ToInt32(linkCoumpVals[13], 16) == 1;
                _communicator.UpdateSyncServiceData(syncESrvSyncOn, ptp1588SyncOn);
            }

            if (SupportInternal.WiMaxSupported)
                if (TryExtractStringVal(Results, MibAttributes.HssRfpStr + "0", out sTmpResult))
                    RfpDSupported = IsRfpDSupported(sTmpResult);

            // Uptime text that does not parse as a number leaves the reboot time unchanged.
            if (TryExtractStringVal(Results, MibAttributes.SysUpTime + "0", out sTmpResult))
            {
                double uptimeTemp;
                if (double.TryParse(sTmpResult, out uptimeTemp))
                    _rebootTime = GlobalMethods.CalcSysUpTime(uptimeTemp);
            }

            // The band is replaced only when a band id is present; a missing frequency band id
            // leaves FreqId empty.
            if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out sTmpResult))
            {
                string bandId = sTmpResult;
                string freqbandId = string.Empty;

                if (TryExtractStringVal(Results, MibAttributes.FrequencyBandID + "0", out sTmpResult))
                {
                    freqbandId = sTmpResult;
                }

                CurrentBand = new CBand()
                {
                    BandId = bandId,
                    FreqId = freqbandId,
                };
            }

            InsertQueryToQueue(GlobalConsts.eQueryStages.PTP_RemoteGetInterruptStatus, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);

            // Set after the interrupt-status query is queued, not when its results arrive.
            IsInitialized = true;
        }

        /// <summary>
        /// Entry point of the remote query chain, called from LinkOnStateRemoteAction.
        /// _agentVersion must already have been taken from the static data in UpdateOverTheAirData;
        /// if UpdateSupportedFeatures rejects it, nothing is registered or queued.
        /// </summary>
        private void RunNextQueryAfterLinkOn()
        {
            if (!m_support.UpdateSupportedFeatures(_agentVersion))
                return;

            m_support.SetSupportedFeatures();
            // Results are registered against the proxy address when a proxy is configured,
            // otherwise against the device address; ClearInternalData deregisters with the same
            // choice.
            var ip = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;
            m_service.ResultsRegistration(Results, ip, SessionId,
                WeakDelegate.From<object, MessageBaseEventArgs>(new Action<object, MessageBaseEventArgs>(DeviceDataUpdated)));

            // With capability support the chain continues through the SwCapabilities handler,
            // which queues PTP_RemoteInitData; without it, both remote stages are filled here and
            // init data is queued directly.
            if (Support.SwCapabilitySupported)
            {
                _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.SwCapabilities, _mibDeviceType, m_support.SupportedMask);
                InsertQueryToQueue(GlobalConsts.eQueryStages.SwCapabilities, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
                return;
            }

            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.PTP_RemoteInitData, _mibDeviceType, m_support.SupportedMask);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.PTP_RemoteGetInterruptStatus, _mibDeviceType, m_support.SupportedMask);
            ActivateChannelAdmin();
            InsertQueryToQueue(GlobalConsts.eQueryStages.PTP_RemoteInitData, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
        }

        /// <summary>
        /// Gives ChannelAdminState one index per supported bandwidth in the interrupt-status stage,
        /// and activates it only for standard-resolution devices.
        /// </summary>
        private void ActivateChannelAdmin()
        {
            var listChannelAdmin = new List<string> { MibAttributes.ChannelAdminState };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.PTP_RemoteGetInterruptStatus, listChannelAdmin, CreateIndexesList(NumberOfSupportedCbw));
            if (!m_productObj.IsHighResolution)
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.PTP_RemoteGetInterruptStatus, listChannelAdmin, true);
        }

        /// <summary>
        /// Does the same as the ActivateCommonChannelsAttributes override below, callable from
        /// UpdateRemoteInitData; only the presence of the config stage is checked before its three
        /// entries are switched on.
        /// </summary>
        private void ActivateRemoteCommonChannelsAttributes()
        {
            base.ActivateCommonChannelsAttributes();
            if (_queries.ContainsKey(GlobalConsts.eQueryStages.StartReadPtPConfigServ))
            {
                _queries[GlobalConsts.eQueryStages.StartReadPtPConfigServ][MibAttributes.NumberOfChannels].Activated = true;
                _queries[GlobalConsts.eQueryStages.StartReadPtPConfigServ][MibAttributes.ChannelDefaultFreq].Activated = true;
                _queries[GlobalConsts.eQueryStages.StartReadPtPConfigServ][MibAttributes.ChannelAllowabilityStr].Activated = true;
            }
        }

        protected override void ActivateCommonChannelsAttributes()
        {
            base.ActivateCommonChannelsAttributes();
            if (_queries.ContainsKey(GlobalConsts.eQueryStages.StartReadPtPConfigServ))
            {
                _queries[GlobalConsts.eQueryStages.StartReadPtPConfigServ][MibAttributes.NumberOfChannels].Activated = true;
                _queries[GlobalConsts.eQueryStages.StartReadPtPConfigServ][MibAttributes.ChannelDefaultFreq].Activated = true;
                _queries[GlobalConsts.eQueryStages.StartReadPtPConfigServ][MibAttributes.ChannelAllowabilityStr].Activated = true;
            }
        }

        /// <summary>
        /// Dispatches parsed results by query stage. Nothing happens when Results is null or empty
        /// or the object is disposed; any exception is logged and swallowed, so a parser that
        /// throws leaves the rest of its assignments undone.
        /// </summary>
        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, eMPBLInterrupts interrupType = default(eMPBLInterrupts), int index = 0)
        {
            if (Results == null || Results.Count == 0 || IsDisposed)
                return;

            try
            {
                switch (e.QueryStage)
                {
                    case GlobalConsts.eQueryStages.StartReadPtPConfigServ:
                        UpdatePtpServiceConfigParams();
                        break;
                    case GlobalConsts.eQueryStages.StartRead8021pPolicyCfg:
                        UpdateQosConfiguration(index);
                        break;
                    case GlobalConsts.eQueryStages.PTP_RemoteInitData:
                        UpdateRemoteInitData();
                        break;
                    case GlobalConsts.eQueryStages.BTSMonitor_MRC:
                        UpdateRemoteConfigurationMonitorValues();
                        break;
                    case GlobalConsts.eQueryStages.PTP_RemoteServiceGroupRedundancy:
                        UpdateRemoteServiceChangedQuery();
                        break;
                    case GlobalConsts.eQueryStages.ReadEnableSncGmt:
                        UpdateMonitorChangesCounterRemoteQuery();
                        break;
                    case GlobalConsts.eQueryStages.PTP_RemoteDataQuery:
                        UpdateRemoteData();
                        break;
                    case GlobalConsts.eQueryStages.BTSRemoteChanges_RMC:
                        UpdateBtsRemoteChangesCounterData();
                        break;
                    case GlobalConsts.eQueryStages.ReadUlcSwStatus:
                        UpdateSwuStatus();
                        break;
                    case GlobalConsts.eQueryStages.ReadUlcSwError:
                        // Passing null makes UpdateSwuError read the error text from Results
                        // instead of using a caller-supplied description.
                        UpdateSwuError(null);
                        break;
                    case GlobalConsts.eQueryStages.ReadUlcSwMetadata:
                        UpdateSwuMetadata();
                        break;
                    case GlobalConsts.eQueryStages.SwCapabilities:
                        UpdateSwCapabilitiesQuery();
                        break;
                    default:
                        base.UpdateInternalData(e, ref counter, interrupType, index);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Handles BTSRemoteChanges_RMC, queued by the scheduler after a changes-counter request,
        /// refreshing sync service, channel allowability and the security sync type.
        /// </summary>
        private void UpdateBtsRemoteChangesCounterData()
        {
            int iResult;
            if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCEnable + "0", out iResult))
                _syncService.TcState = (SyncSrvStates)iResult;
            if (TryExtractIntVal(Results, MibAttributes.SrvSyncEEnable + "0", out iResult))
                _syncService.SyncEState = (SyncSrvStates)iResult;

            string sVal;
            if (TryExtractStringVal(Results, MibAttributes.SrvSyncEDesiredReferenceClock + "0", out sVal))
                _syncService.ReferenceClock = sVal;

            var channelManager = m_channelMngr as IChannelManagerBts;
            // Channel allowability is applied only when the manager implements IChannelManagerBts.
            if (channelManager != null && TryExtractStringVal(Results, MibAttributes.ChannelAllowabilityStr + "0", out sVal))
                channelManager.UpdateAcsState(sVal);

            if (TryExtractIntVal(Results, MibAttributes.HbsAirSecuredSyncType + "0", out iResult))
            {
                var globalData = m_globalData as GlobalDataBts;
                if (globalData != null)
                    globalData.SecuritySyncType = (GlobalConsts.SecuritySyncTypes)iResult;
            }
        }

        /// <summary>
        /// Maps each data request to one queued query stage and reports a count of one; other
        /// request types go to the base class.
        /// </summary>
        protected override void GetDataRequestSwitch(eMPBLInterrupts type, out int queriesCounter)
        {
            switch (type)
            {
                case eMPBLInterrupts.GetConfigData:
                    // A local device also asks the communicator to request PTP_RemoteDataQuery, so
                    // remote link data is fetched alongside the local configuration.
                    if (IsLocal)
                        _communicator.InsertRemoteDataRequest(GlobalConsts.eQueryStages.PTP_RemoteDataQuery);
                    InsertQueryToQueue(GlobalConsts.eQueryStages.StartReadPtPConfigServ, SessionId, GlobalConsts.eBusinessLogicTypes.Configuration);
                    queriesCounter = 1;
                    break;
                case eMPBLInterrupts.QosGetCurrData:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.StartRead8021pPolicyCfg, SessionId, GlobalConsts.eBusinessLogicTypes.Configuration);
                    queriesCounter = 1;
                    break;
                case eMPBLInterrupts.GetChangesCounterValue:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.ReadEnableSncGmt, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
                    queriesCounter = 1;
                    break;
                default:
                    base.GetDataRequestSwitch(type, out queriesCounter);
                    break;
            }
        }

        /// <summary>
        /// Receives the remote monitor and static data read over the air. It parses rates,
        /// asymmetric ratio, rate index, bandwidth, SGI and SyncE performance from a byte block,
        /// then location, IP, mask, antenna, agent version and name from a comma string, and
        /// finally sends the state machine events.
        /// </summary>
        public void UpdateOverTheAirData(Dictionary<string, SNMPVariable> results, eCpeStates newState)
        {
            _linkSate = newState;
            // With the link Off on a remote device the data is not parsed; only the LinkOff event
            // is sent.
            if (!IsAccessible)
            {
                UpdateRemoteState();
                return;
            }

            var data = results[MibAttributes.CpeRemoteMonitorComp + 0].ValueBytes;
            if (data == null)
                return;

            // Byte blocks shorter than 30 skip every rate and ratio field, but the static string
            // is still parsed.
            if (data.Length >= 30)
            {
                CTxRxRate txRx;
                // Blocks longer than 94 bytes carry separate LAN1 and LAN2 rates at offsets 63 and
                // 79; shorter ones use offset 30 for both the combined and LAN1 entries.
                if (data.Length > 94)
                    txRx = BtsSnmpParseHelper.ParseRxTxValues(new List<EthPortRates>
                    {
                        new EthPortRates { ParseIndex = 30, Port = EthPorts.Both },
                        new EthPortRates { ParseIndex = 63, Port = EthPorts.Lan1 },
                        new EthPortRates { ParseIndex = 79, Port = EthPorts.Lan2 }
                    }, data);

                else
                    txRx = BtsSnmpParseHelper.ParseRxTxValues(new List<EthPortRates>
                    {
                        new EthPortRates { ParseIndex = 30, Port = EthPorts.Both },
                        new EthPortRates { ParseIndex = 30, Port = EthPorts.Lan1 },
                    }, data);
                m_txRxRate.UpdateData(txRx);


                if (data.Length > 55)
                {
                    // Formatting the two bytes as hex and reparsing equals data[54] * 256 +
                    // data[55]: bytes 0x01 and 0x2C give "012c", which is 300.
                    string sData = string.Format("{0:x2}", Convert.ToUInt32(data[54].ToString(CultureInfo.InvariantCulture)));
                    sData += string.Format("{0:x2}", Convert.ToUInt32(data[55].ToString(CultureInfo.InvariantCulture)));
                    m_asymmetricConfig.CurrentRatio = (Int32)Convert.ToUInt32(sData, 16);
                }

                if (data.Length > 60)
                {
                    // Bytes 59 and 60 form the rate index in the same big-endian way.
                    string sData = string.Format("{0:x2}", Convert.ToUInt32(data[59].ToString(CultureInfo.InvariantCulture)));//rate Index
                    sData += string.Format("{0:x2}", Convert.ToUInt32(data[60].ToString(CultureInfo.InvariantCulture)));
                    ((TxRxRatePtP)m_txRxRate).RateIndex = Convert.ToInt32(sData, 16);
                }

                if (data.Length > 62)
                {
                    // Byte 61 is the current bandwidth index; byte 62 equal to 1 marks short guard
                    // interval.
                    string sData = string.Format("{0:x2}", Convert.ToUInt32(data[61].ToString(CultureInfo.InvariantCulture)));
                    ((TxRxRatePtP)m_txRxRate).CurrentCbwInd = Convert.ToInt32(sData, 16);
                    sData = string.Format("{0:x2}", Convert.ToUInt32(data[62].ToString(CultureInfo.InvariantCulture)));
                    ((TxRxRatePtP)m_txRxRate).IsSgi = Convert.ToInt32(sData, 16) == 1;
                }

                if (data.Length > 95)
                    ((EthernetBts)m_ethernet).SyncEPerformance = (SyncSrvSyncEPerfStates)data[95];
            }
            // Static fields: 0 location, 1 IP, 2 subnet mask, 3 antenna type, 4 agent version, 5
            // name. A string with fewer than two fields returns early, which skips the resolution
            // check and UpdateRemoteState.
            string id = MibAttributes.CpeRemoteStaticComp + 0;
            if (results[id].Value != null)
            {
                var resultStat = results[id].Value.Split(new[] { ',' });
                if (resultStat.Length <= 1)//error
                    return;

                if (resultStat.Length >= 1 && !string.IsNullOrEmpty(resultStat[0]))
                    Location = resultStat[0];

                if (resultStat.Length >= 2 && !string.IsNullOrEmpty(resultStat[1]))
                {
                    IPAddress ip;
                    // The hex field is converted to a 64-bit integer and its decimal text handed
                    // to IPAddress.TryParse, which reads a single number as a whole IPv4 value.
                    if (IPAddress.TryParse(Convert.ToInt64(resultStat[1], 16).ToString(), out ip))
                        m_ipParams.IPAddress = ip.ToString();
                }

                if (resultStat.Length >= 3 && !string.IsNullOrEmpty(resultStat[2]))
                {
                    IPAddress ip;
                    var val = Convert.ToInt64(resultStat[2], 16);
                    // A zero mask is ignored, so the stored mask is kept.
                    if (val > 0 && IPAddress.TryParse(val.ToString(), out ip))
                        m_ipParams.SubnetMask = ip.ToString();
                }

                if (resultStat.Length >= 6 && !string.IsNullOrEmpty(resultStat[5]))
                {
                    try
                    {
                        Name = resultStat[5];
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.addToLog("BTS agent version Parsing error - " + ex.Message,
                            "UpdateMonitorValues: " + ex.StackTrace);
                    }
                }

                try
                {
                    // A missing or non-numeric field 3 throws here and is caught, which sets the
                    // antenna type to Unknown.
                    m_antenna.AntennaType = (GlobalConsts.eAntennaType)Convert.ToInt32(resultStat[3]);
                }
                catch (Exception ex)
                {
                    m_antenna.AntennaType = GlobalConsts.eAntennaType.Unknown;
                    ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                }
                // The agent version packs major and minor as major * 100 + minor: 1203 gives major
                // 12 and minor 3. RunNextQueryAfterLinkOn later passes this value to
                // UpdateSupportedFeatures.
                _agentVersion = Convert.ToInt32(resultStat[4]);
                m_productObj.MajorVersion = _agentVersion/100;
                m_productObj.MinorVersion = _agentVersion%100;
            }
            // The resolution flag is set before UpdateRemoteState, so a LinkOn action and the
            // UpdateRemoteInitData that follows see the current value.
            if (TryExtractIntVal(results, MibAttributes.FrequencyResolution + "0", out var iResult))
                m_productObj.IsHighResolution = (iResult > 100);

            UpdateRemoteState();
        }

        /// <summary>
        /// Only the authentication and 802.1X radius types are served; any other type returns null.
        /// </summary>
        public override IRadiusBase GetRadius(RadiusServerType radiusType)
        {
            switch (radiusType)
            {
                case RadiusServerType.Authentication:
                    return _radiusAuthentication;
                case RadiusServerType.Dotx:
                    return RadiusAuthenticationDotx;
                default:
                    return null;
            }
        }

        #region Timer Monitor Action

        /// <summary>
        /// A local device uses the base monitor. A remote device only reacts to the ICS page: it
        /// activates all BTSMonitor_MRC attributes and schedules periodic monitor queries at the
        /// runtime monitor interval.
        /// </summary>
        public override void StartConfigMonitor(eConfigPages page)
        {
            if (IsLocal)
            {
                base.StartConfigMonitor(page);
                return;
            }
            if (page == eConfigPages.ICS) //when the User is in Monitor Page & Remote - update Monitor
            {
                if (_queries.ContainsKey(GlobalConsts.eQueryStages.BTSMonitor_MRC))
                    foreach (var singleAttribute in _queries[GlobalConsts.eQueryStages.BTSMonitor_MRC])
                        singleAttribute.Value.Activated = true;
                ActivateWiFiMonitorAttributes(m_ethernet.WiFiPowerMode != WiFiPowerModes.Off);
                var data = new SchedulerData(eMpScheduleActions.RunMonitorQueryInterval);
                m_service.AddActionToScheduler(data, IoC.Get<IRuntimeSettings>().MonitorInterval, ServiceScheduleTimerFired);
            }
        }

        /// <summary>
        /// The base stop always runs; for the ICS page the MRC attributes are also deactivated and
        /// the interval action removed, which RunConfigMonitor then sees as monitoring off.
        /// </summary>
        public override void StopConfigMonitor(eConfigPages page)
        {
            base.StopConfigMonitor(page);
            if (page == eConfigPages.ICS) //when the User is NOT in Monitor Page & Remote - 
            {
                if (_queries.ContainsKey(GlobalConsts.eQueryStages.BTSMonitor_MRC))
                    foreach (var singleAttribute in _queries[GlobalConsts.eQueryStages.BTSMonitor_MRC])
                        singleAttribute.Value.Activated = false;
                if (m_service != null)
                    m_service.RemoveActionFromScheduler(eMpScheduleActions.RunMonitorQueryInterval);
            }
        }

        /// <summary>
        /// The base handler runs first. A monitor tick queues the MRC query; a changes-counter tick
        /// queues BTSRemoteChanges_RMC once and removes its own entry by Id when one was set,
        /// otherwise by action name.
        /// </summary>
        protected override void ServiceScheduleTimerFired(object data)
        {
            base.ServiceScheduleTimerFired(data);
            var scheduler = data as SchedulerData;
            if (scheduler == null)
                return;
            switch (scheduler.ActionName)
            {
                case eMpScheduleActions.RunMonitorQueryInterval:
                    RunConfigMonitor();
                    break;
                case eMpScheduleActions.ChangeCount:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.BTSRemoteChanges_RMC, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
                    if (scheduler.Id == null)
                        m_service.RemoveActionFromScheduler(scheduler.ActionName);
                    else
                        m_service.RemoveActionFromScheduler(scheduler.Id);
                    break;
            }
        }
        #endregion
        #region Remote


        /// <summary>
        /// The activation of CurrentTxPower in the MRC stage serves as the marker that monitoring
        /// is on; the query is queued only when that attribute exists and is active.
        /// </summary>
        protected void RunConfigMonitor()
        {
            //if Monitor page, update monitor values
            if (_queries.ContainsKey(GlobalConsts.eQueryStages.BTSMonitor_MRC) && 
                _queries[GlobalConsts.eQueryStages.BTSMonitor_MRC].ContainsKey(MibAttributes.CurrentTxPower) && 
                _queries[GlobalConsts.eQueryStages.BTSMonitor_MRC][MibAttributes.CurrentTxPower].Activated)
                InsertQueryToQueue(GlobalConsts.eQueryStages.BTSMonitor_MRC, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
            
        }

        /// <summary>
        /// Handles PTP_RemoteServiceGroupRedundancy. Unlike UpdateRemoteInitData, a resource type
        /// counts as registered only when it is 1 or 2, so a value of 0 gives false here.
        /// </summary>
        private void UpdateRemoteServiceChangedQuery()
        {
            var error = String.Format("CpeId 1, Num of Time Slot not a number!!!");

            if (TryExtractIntVal(Results, MibAttributes.CpeNumberOfTs + "1", out var iResult, error))
                _hasRegisteredHsu = (iResult > 0);

            if (TryExtractIntVal(Results, MibAttributes.HsuResourceType + "1", out iResult, error))
                _hasRegisteredHsu = ((iResult == 1) || (iResult == 2));
        }

        /// <summary>
        /// Turns the link state into state-machine events: Off sends LinkOff; Down and Up send
        /// LinkOn then LinkUp; the three service states send LinkOn then ServiceChanged; both
        /// configured states send only LinkOn. Any other state is logged.
        /// </summary>
        private void UpdateRemoteState()
        {
            switch (_linkSate)
            {
                case eCpeStates.Off:
                    SendRemoteEvent(CpeRemoteEventID.LinkOff);
                    break;
                case eCpeStates.Down:
                case eCpeStates.Up:
                    SendRemoteEvent(CpeRemoteEventID.LinkOn);
                    SendRemoteEvent(CpeRemoteEventID.LinkUp);
                    break;
                case eCpeStates.ServiceOff:
                case eCpeStates.ServiceUp:
                case eCpeStates.ServiceDown:
                    SendRemoteEvent(CpeRemoteEventID.LinkOn);
                    SendRemoteEvent(CpeRemoteEventID.ServiceChanged);
                    break;
                case eCpeStates.ConfiguredDisabled:
                case eCpeStates.ConfiguredEnabled:
                    SendRemoteEvent(CpeRemoteEventID.LinkOn);
                    break;
                default:
                    ErrorLogger.AddToLog("ERROR::UpdateRemoteState - Incorrect LinkState received ({0})", _linkSate);
                    break;
            }
        }

        /// <summary>
        /// Starts the remote query chain and then marks the device Up; the IsAccessible assignment
        /// only raises notifications.
        /// </summary>
        public void LinkOnStateRemoteAction(object[] args)
        {
            RunNextQueryAfterLinkOn();
            Status = eBtsStates.Up;
            IsAccessible = true;
        }

        /// <summary>
        /// Resets everything built on link on: queries, result registration, bandwidth admin
        /// states, rates and the HSU flag, then status, initialization flag, busy flag and pending
        /// requests, so the next link on starts from scratch.
        /// </summary>
        public void LinkOffStateRemoteAction(object[] args)
        {
            ClearInternalData();
            Status = eBtsStates.Unknown;
            IsAccessible = false;
            IsInitialized = false;
            _isSnmpBusy = false;
            m_requestQueue.Clear();
        }

        /// <summary>
        /// Service off and service on both re-read registration through the redundancy query.
        /// </summary>
        public void ServiceOffStateRemoteAction(object[] args)
        {
            InsertQueryToQueue(GlobalConsts.eQueryStages.PTP_RemoteServiceGroupRedundancy, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
        }

        public void ServiceOnStateRemoteAction(object[] args)
        {
            InsertQueryToQueue(GlobalConsts.eQueryStages.PTP_RemoteServiceGroupRedundancy, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
        }

        /// <summary>
        /// Does nothing for a local device, which has no state machine; Send queues the event and
        /// Execute runs it, with any exception logged rather than thrown.
        /// </summary>
        internal void SendRemoteEvent(CpeRemoteEventID e)
        {
            try
            {
                if (m_stateMachine == null)
                    return;
                m_stateMachine.Send((int) e, null);
                m_stateMachine.Execute();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Same as the overload above but forwards the arguments with the event.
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
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Clears all queries, so RunNextQueryAfterLinkOn must refill them. Results are
        /// deregistered only when the PTP data layer's local device is not an ICpe.
        /// </summary>
        private void ClearInternalData()
        {
            _queries.Clear();
            var device = IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice;
            if (!(device is ICpe))
            {
                var ip = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;

                m_service.ResultsDeRegistration(ip, SessionId);
            }
            if (m_channelMngr is IChannelManagerCommon && (m_channelMngr as IChannelManagerCommon).CbwAdminStates != null)
                (m_channelMngr as IChannelManagerCommon).CbwAdminStates.Clear();
            m_txRxRate.Clear();
            _hasRegisteredHsu = false;
        }

        /// <summary>
        /// Resets the changes counter for CPE 1 to -1 with a false flag.
        /// </summary>
        internal void ResetCpeCounter()
        {
            if (m_cpesChangesCounter != null)
                m_cpesChangesCounter[1] = new ValueWrapperInt(-1, false);
        }

        internal void ClearMonitorData()
        {
            // Monitor-only reset; unlike ClearInternalData it keeps queries and registration.
            m_txRxRate.Clear();
            SyncService.Clear();
        }

        /// <summary>
        /// Detaches the handlers added in RegisterCommunicator before the base cleanup, and only
        /// when a communicator was registered.
        /// </summary>
        protected override void RemoveEvents()
        {
            if (_communicator != null)
            {
                _communicator.DeviceFrequencyUpdated -= UpdateDeviceFrequency;
                _communicator.SpectrumHbsCommonDataUpdated -= SpectrumCommonDataUpdated;
                _communicator.RemoteDataRequested -= RemoteDataRequested;
            }
            base.RemoveEvents();
        }

        protected override void UpdatePreSpectrumViewData()
        {
            base.UpdatePreSpectrumViewData();
            // A local device pushes its bandwidth and frequency to the communicator for the shared
            // spectrum data.
            if (IsLocal)
                _communicator.UpdateHsuSpectrumCommonData(ChannelManager.ChannelBW, ChannelManager.Frequency);
        }

        /// <summary>
        /// Overridden with an empty body so the base RSS update does not run; RSS values are set in
        /// SpectrumCommonDataUpdated.
        /// </summary>
        protected override void UpdateSpectrumRssData()
        {
            ;
        }

        /// <summary>
        /// A local device only takes the RSS height; a remote device also adopts the bandwidth and
        /// frequency, writing each to both antennas and to the channel manager.
        /// </summary>
        void SpectrumCommonDataUpdated(int cbw, double rss, double frequency)//cbw and frequency from first Remote BTS taken for spectrum common data
        {
            if (IsLocal)
            {
                SpectrumData.AntenaA.CBWHeight = rss;
                SpectrumData.AntenaB.CBWHeight = rss;
                return;
            }
            SpectrumData.AntenaA.CBW = ChannelManager.ChannelBW = cbw;
            SpectrumData.AntenaB.CBW = ChannelManager.ChannelBW = cbw;

            SpectrumData.AntenaA.CBWHeight = rss;
            SpectrumData.AntenaB.CBWHeight = rss;

            SpectrumData.AntenaA.WorkingFrequency = ChannelManager.Frequency = frequency;
            SpectrumData.AntenaB.WorkingFrequency = ChannelManager.Frequency = frequency;
        }

        protected override void UpdateMonitorValues()
        {
            base.UpdateMonitorValues();
            int iResult;

            // The rate index is forced to 0 whenever NumberOfLinks is 0.
            if (TryExtractIntVal(Results, MibAttributes.RateIndexCurrent + "0", out iResult))
                ((TxRxRatePtP)m_txRxRate).RateIndex = (NumberOfLinks > 0 ? iResult : 0);

            // Radius servers 1 and 2 map to Servers[0] and Servers[1]; a server is skipped when
            // its value is missing, the attribute is inactive, or no servers exist.
            for (var i = 1; i <= 2; i++)
            {
                var id = MibAttributes.UserAuthenticationRadiusServerConnectivity;
                if (!TryExtractIntVal(Results, id + i, out iResult) || !_queries[GlobalConsts.eQueryStages.StartBTSMonitor][id].Activated)
                    continue;
                if (_radiusAuthentication.Servers == null || !_radiusAuthentication.Servers.Any())
                    continue;
                _radiusAuthentication.Servers[i - 1].RadiusServerConnectivity = (RadiusServerConnectivityStatus)iResult;
            }
        }

        private void UpdateMonitorChangesCounterRemoteQuery()
        {
            int iResult;
            if (TryExtractIntVal(Results, MibAttributes.ChangesCounter + "0", out iResult))
                m_globalData.ChangesCounter = iResult;
        }

        protected override void UpdatePreComboValues(eMPBLInterrupts interrupType)
        {
            base.UpdatePreComboValues(interrupType);
            if (TryExtractIntVal(Results, MibAttributes.ChangesCounter + "0", out var iResult))
                m_globalData.ChangesCounter = iResult;
        }

        /// <summary>
        /// Only a remote device reads the WiFi power mode here, and it activates the WiFi
        /// attributes unless the mode is Off.
        /// </summary>
        protected override void UpdatePreSiteConfigValues()
        {
            base.UpdatePreSiteConfigValues();
            if (IsLocal)
                return;
            if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + "0", out var iResult))
            {
                m_ethernet.WiFiPowerMode = (WiFiPowerModes)iResult;
                ActivateWiFiAttributes(m_ethernet.WiFiPowerMode != WiFiPowerModes.Off);
            }
        }

        protected override void UpdateInitValues()
        {
            base.UpdateInitValues();
            // The current rate index attribute is monitored only on devices without AC support.
            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.StartBTSMonitor, new List<string> { MibAttributes.RateIndexCurrent}, !Support.AcSupported);
        }

        /// <summary>
        /// Ignores the passed link count and always sizes monitor indexes for MaxNumOfLinks.
        /// </summary>
        protected override void UpdateLinksMonitorIndicies(int numOfLinks)
        {
            base.UpdateLinksMonitorIndicies(MaxNumOfLinks);
        }

        /// <summary>
        /// Updates the local rate display from link data instead of from device attributes.
        /// </summary>
        internal void UpdateLocalMonitorFromLinkData(LinksCompData monitoringData)
        {
            ((TxRxRatePtP)m_txRxRate).RateIndex = monitoringData.BtsRateIndex;
            ((TxRxRatePtP)m_txRxRate).CurrentCbwInd = monitoringData.BtsCurrentCbwInd;
            ((TxRxRatePtP)m_txRxRate).IsSgi = monitoringData.BtsIsSGI;
        }

        /// <summary>
        /// Handles PTP_RemoteDataQuery results; only the value 1 reports the LAN ports as
        /// connected.
        /// </summary>
        private void UpdateRemoteData()
        {
            if (TryExtractIntVal(Results, MibAttributes.LanPortsConnection + "1", out var iResult))
                _communicator.UpdateLanPortConnection(iResult == 1);
        }

        #endregion
  
        #region Backup & Restore

        /// <summary>
        /// Starts a backup; the device is first reached through the FTPS server when FTP transfer
        /// applies to this device, otherwise the process starts directly. The result arrives
        /// through BackupRestoreProccessFinished.
        /// </summary>
        public void BackupData(string filePath, Action<bool, string> callbackAction)
        {            
            _backupRestoreService = new BackupService(this, true) {BackupFileName = filePath};

            GlobalMethods.Log("Backup Started");
            _callbackAction = callbackAction;

            bool downloadFileUsingFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
            if (BLMethods.UseFtpForDevice(this, downloadFileUsingFtp))
            {
                StartFtpServer();
            }
            else
            {
                StartProcess();
            }
        }

        /// <summary>
        /// Completion point for backup and restore. A successful FTP backup still has to download
        /// the file, and a failed download turns the result into a failure with its own message;
        /// both paths then call the callback and clean up.
        /// </summary>
        public void BackupRestoreProccessFinished(bool succeed, string errMsg)
        {
            if (_backupRestoreService is BackupService)
            {
                GlobalMethods.Log($"Backup form ULC finished successfully? {succeed}, {errMsg}");
                if (succeed)
                {
                    bool downloadFileUsingFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
                    if (BLMethods.UseFtpForDevice(this, downloadFileUsingFtp))
                    {
                        succeed = FtpHelperMethods.DownloadBackupFromFtpServer((_backupRestoreService as BackupService).BackupFileName,RemoteFilePath);                        
                    }

                    if (!succeed)
                    {
                        errMsg = "Failed to download backup file.";
                    }
                }
                if (_callbackAction != null)
                    _callbackAction(succeed, errMsg);

                CleanUpAfterFinish();
            }
            else
            {
                GlobalMethods.Log($"Restore finished successfully? {succeed}, {errMsg}");
                if (_callbackAction != null)
                    _callbackAction(succeed, errMsg);
                CleanUpAfterFinish();
            }
        }

        /// <summary>
        /// Stops the FTPS server and disposes the service; both references are kept.
        /// </summary>
        private void CleanUpAfterFinish()
        {
            if (_ftpsServer != null)
            {
                _ftpsServer.StopServer();
            }
            if (_backupRestoreService != null)
            {
                _backupRestoreService.Dispose();
            }
        }

        /// <summary>
        /// Creates the RestoreService that RestoreData later relies on, and starts validation; the
        /// result arrives in RestoreValidationFinished.
        /// </summary>
        public void ValidateRestoreData(string filePath, Action<bool, string> callbackAction)
        {            
            _backupRestoreService = new RestoreService(this);

            GlobalMethods.Log("Restore validation Started");
            _callbackAction = callbackAction;
            _backupRestoreService.SendEvent(SwuUlcEventIds.Start);
        }

        public void RestoreValidationFinished(bool succeed, string errMsgOrMetadata)
        {
            GlobalMethods.Log($"Restore validation finished successfully? {succeed}, {errMsgOrMetadata}");
            if (_callbackAction != null)
                _callbackAction(succeed, errMsgOrMetadata);
        }

        /// <summary>
        /// Requires ValidateRestoreData to have run so the service is a RestoreService. A null path
        /// restores from a file already on the device and skips the FTP steps.
        /// </summary>
        public void RestoreData(Action<bool, string> callbackAction, string filePath, bool preserveIp)
        {
            GlobalMethods.Log("Restore Started");

            _callbackAction = callbackAction;

            (_backupRestoreService as RestoreService).PreserveIp = preserveIp;

            //start restore through separate ftp server
            if (filePath == null)
            {
                //use backup/restore file already uploaded to device
                _backupRestoreService.SendEvent(SwuUlcEventIds.BackupRestoreUsbFile);
                return;
            }
            _backupFilePath = filePath;

            bool downloadFileUsingFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
            if (BLMethods.UseFtpForDevice(this, downloadFileUsingFtp))
            {
                StartFtpServer();
            }
            else
            {
                StartProcess();
            }
        }

        public void InsertQueryToQueue(GlobalConsts.eQueryStages query)
        {
            // Queues a stage for this device as a utility query.
            InsertQueryToQueue(query, SessionId, GlobalConsts.eBusinessLogicTypes.Utility);
        }

        public void CleanBackupRestoreResources()
        {
            CleanUpAfterFinish();
        }

        /// <summary>
        /// Set in StartFtpsCallback before StartProcess: the local device's configured manager IP,
        /// or for a remote device the IP returned by GetManagerIp.
        /// </summary>
        public string ManagerIp
        {
            get;
            private set;
        }

        /// <summary>
        /// Reuses a running FTPS server and goes straight to the callback; otherwise it starts one
        /// with a generated password and the callback runs when it is up.
        /// </summary>
        private void StartFtpServer()
        {
            if (_ftpsServer == null)
            {
                _ftpsServer = IoC.Get<FtpsServerWrapper>();
            }
            if (!_ftpsServer.IsRunning)
            {
                string password = FtpSecurityHelper.GetPassword(true);
                _ftpsServer.StartServer(StartFtpsCallback, "swu_and_backup", password, 0);
            }
            else
            {
                StartFtpsCallback(true, null);
            }
        }

        /// <summary>
        /// On failure the stored callback gets the port or firewall message. On success a remote
        /// device must first fetch its manager IP over SNMP; a failed lookup ends in
        /// CommunicationProblem instead of StartProcess.
        /// </summary>
        private void StartFtpsCallback(bool succeed, string errMsg)
        {
            if (succeed)
            {
                ManagerIp = m_ipParams.ManagerIP;
                if (!IsLocal)
                {
                    GetManagerIp("public", (bool succees, string ip) =>
                    {
                        if (succees)
                        {
                            ManagerIp = ip;
                            StartProcess();
                        }
                        else
                        {
                            CommunicationProblem();
                        }
                    });
                }
                else
                {
                    StartProcess();
                }
            }
            else
            {
                GlobalMethods.Log("StartFtpsCallback: can not start ftp server");
                if (_callbackAction != null)
                {
                    _callbackAction(false, GlobalResource.FtpFailedPortOrFirewall);
                }
            }
        }

        protected void CommunicationProblem()
        {
            GlobalMethods.Log("StartFtpsCallback: can't get manager ip");
            if (_callbackAction != null)
            {
                _callbackAction(false, GlobalResource.genMsg_WmuxUnableToCommunicate);
            }
        }

        /// <summary>
        /// Restore over FTP uploads the package, stores its size and starts the restore; a failed
        /// upload reports an error and does not start. Restore without FTP hands over the local
        /// path. Backup sends UploadPackage.
        /// </summary>
        private void StartProcess()
        {
            if (_backupRestoreService is RestoreService)
            {
                bool downloadFileUsingFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
                if (BLMethods.UseFtpForDevice(this, downloadFileUsingFtp))
                {
                    long packageSize;
                    if (UploadPackageToFtpServer(out packageSize))
                    {
                        (_backupRestoreService as RestoreService).PackageSizeInBytes = packageSize;//need it only for restore because check is different
                        _backupRestoreService.SendEvent(SwuUlcEventIds.BackupRestoreStart);
                        return;
                    }
                    else
                    {
                        GlobalMethods.Log("StartFtpsCallback: can not upload package to ftp server");
                        if (_callbackAction != null)
                        {
                            _callbackAction(false, "Failed to upload package");
                        }
                    }
                }
                else
                {
                    (_backupRestoreService as RestoreService).BackupFileName = _backupFilePath;
                    _backupRestoreService.SendEvent(SwuUlcEventIds.BackupRestoreStart);
                }
            }
            else
            {
                _backupRestoreService.SendEvent(SwuUlcEventIds.UploadPackage);
            }
        }

        /// <summary>
        /// Uploads the restore file to the FTP server on the local machine, port 21, under a name
        /// built from the process id, for example backup_4242.bin. fileSize stays 0 when the
        /// connection fails.
        /// </summary>
        private bool UploadPackageToFtpServer(out long fileSize)
        {
            fileSize = 0;
            bool result;
            var serverIp = "127.0.0.1"; //localhost
            using (FtpsUploadHelper ftp = new FtpsUploadHelper())
            {
                string password = FtpSecurityHelper.GetPassword(false);
                result = ftp.Connect(serverIp, "oduswu", password, 21);
                if (result)
                {
                    ErrorLogger.addToLog("Connected to FTP server " + serverIp,
                             "UploadPackageToFtpServerAsync", LogLevel.Info);
                    fileSize = new FileInfo(_backupFilePath).Length;
                    var renameTo = string.Format("backup_{0}.bin", Process.GetCurrentProcess().Id);
                    result = ftp.Upload(_backupFilePath, renameTo);
                    if (result)
                    {
                        ErrorLogger.addToLog("File " + _backupFilePath + " uploaded to server.",
                            "UploadPackageToFtpServerAsync", LogLevel.Info);
                    }
                    else
                    {
                        ErrorLogger.addToLog("ERROR - Could not upload " + _backupFilePath + " to server.",
                             "UploadPackageToFtpServerAsync", LogLevel.Error);
                    }
                }
                else
                {
                    ErrorLogger.addToLog("ERROR - Could not communicate to server",
                             "UploadPackageToFtpServerAsync", LogLevel.Error);
                }
            }
            return result;
        }
        /// <summary>
        /// Remote path used by BackupRestoreProccessFinished to download the finished backup over
        /// FTP.
        /// </summary>
        public string RemoteFilePath { get; set; }
        #endregion

        #region Seccurity for SWU
        /// <summary>
        /// Skipped for ULC products; otherwise temporarily disables security on the given device,
        /// sends the request, then pings it with a 32-byte payload and a timeout of 50. Any
        /// exception is logged and swallowed.
        /// </summary>
        internal void OpenSecurityAndFtpForBts(IDevice device)
        {
            try
             {

                 if (device.IsUlcProduct)
                     return;

                 device.SetAttributeData(MibAttributes.SecurityTempDisabled, DISABLE_SECURITY);
                 device.SetDataRequest();

                 //need to warm up the device. 
                 Ping myPingSender = new Ping();
                 byte[] buffer = Encoding.ASCII.GetBytes("abcdefghijklmnopqrstuwvabcdefghi");
                 myPingSender.Send(device.IpParams.IPAddress, 50, buffer);
             }
             catch (Exception ex)
             {
                 ErrorLogger.addToLog(ex.StackTrace, ex.Message);
             }
        }
        #endregion

        #region SWU update device state methods

        /// <summary>
        /// Passes the ULC status code from ReadUlcSwStatus results to the active backup or restore
        /// service.
        /// </summary>
        private void UpdateSwuStatus()
        {
            if (TryExtractIntVal(Results, MibAttributes.ulcSwStatus + "0", out var status))
            {
                GlobalMethods.Log("SWU UpdateSwuStatus: " + status);
                _backupRestoreService.UlcDeviceSwuStatus = (UlcSmStatuses)status;
            }
        }

        /// <summary>
        /// Always ends the running backup or restore as a failure. An explicit description wins;
        /// otherwise the device error text is read, and an empty value is allowed.
        /// </summary>
        public void UpdateSwuError(string description = null)
        {
            if (description == null)
            {
                if (TryExtractStringValEmptyAllowed(Results, MibAttributes.ulcSwError + "0", out string val))
                    Description = val;
            }
            else
            {
                Description = description;
            }
            BackupRestoreProccessFinished(false, Description);
        }

        public Boolean DeviceSwuWithoutIpSupported { get; private set; }

        public void GetRestoreMetadata(Action<bool, string> callbackAction)
        {
            //nop for device side
        }

        public void CancelRestore(Action<bool, string> callbackAction)
        {
            //nop for device side
        }

        public Boolean IsCancel { get; set; }

        /// <summary>
        /// Metadata with at least four comma-separated fields, such as "a,b,c,d", goes to the
        /// callback as success; the service is told about the update either way.
        /// </summary>
        private void UpdateSwuMetadata()
        {
            if (TryExtractStringVal(Results, MibAttributes.ulcSwMetadate + "0", out string val))
            {
                if (val.Split(',').Length > 3/*min number of commas for full metada*/ && _callbackAction != null)
                {
                    _callbackAction(true, val);
                }

                _backupRestoreService.MetadataUpdated();                
            }
        }

        /// <summary>
        /// Builds a temporary SWU device at this device's IP with the runtime SNMP settings, asks
        /// it for the manager IP, and disposes it after forwarding the result.
        /// </summary>
        private void GetManagerIp(string community, Action<bool, string> callback)
        {
            _ulcDevice = new SwuDeviceHsuUlc(m_service, IpParams.IPAddress, IoC.Get<IRuntimeSettings>().ReadWriteCommunity,
                IoC.Get<IRuntimeSettings>().SnmpUserName, IoC.Get<IRuntimeSettings>().SnmpPassword, "0", GlobalConsts.eCommunityType.LocalHsu)
            { SnmpMode = IoC.Get<IRuntimeSettings>().SnmpWorkingMode };

            _ulcDevice.GetManagerIp(delegate (bool succeed)
            {
                GlobalMethods.Log(IpParams.IPAddress +
                (succeed ? "" : "not ") + "start backup with IP");
                callback(succeed, _ulcDevice.ManagerIp);
                _ulcDevice.Dispose();
            });
        }
        #endregion
    }
}
