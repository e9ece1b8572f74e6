/*
 * Models a base-station device for software upgrade and fills in its inventory through staged SNMP
 * queries. UpdateInternalData routes each finished query stage to a handler. The agent-version
 * handler reads basic attributes, then builds and queues the stage-2 query, setting its indices
 * and marking which attributes the agent version supports. The stage-2 handler reads that query's
 * values, including capability flags and per-HSU serials and timeslot counts, then decides whether
 * to validate the community string and whether to queue a manager-IP query. The link stage parses
 * each link's configuration into HsusDict.
 */
#region using

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using System.Threading;
using BLConsts = WmuxCommonCS.BLConsts;
#endregion

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuDeviceBts : SwuSnmpBasedDeviceBase, ISwuDeviceBts
    {
        #region Protected filedes
        /// <summary>
        /// Sets how many port indices (1 and 2) are read from PortOperationStatus into LanStatus.
        /// </summary>
        protected const int NumOfPortsInDuo = 2;
        #endregion

        #region
        private bool _isAccessable;
        /// <summary>
        /// Reset to 16 on every agent-version pass before MaxNumOfHSUs is read. It bounds the
        /// residential list and the CpeNumberOfTs indices, and a value of 1 keeps HbsGen3 false.
        /// </summary>
        private int _maxNumOfHsus = 16;
        /// <summary>
        /// Filled only by UpdateResourceAllocation; while it is null, GetResidentialList returns
        /// "na".
        /// </summary>
        private List<int> _residentialIds;
        /// <summary>
        /// Per-HSU timeslot counts in the order they were extracted, created on first use;
        /// GetResidentialList reads entry i-1 for HSU i.
        /// </summary>
        private List<int> _hsuResources;
        /// <summary>
        /// Taken from NumberOfLinks during the agent-version pass; zero or no reply keeps HbsGen3
        /// false.
        /// </summary>
        private int _numberOfLinks;
        /// <summary>
        /// Cleared in UpdatePostAgentVersionValues and then set from the capability string, so
        /// CheckSwForManagerIp, which runs after that method, sees only the current reply.
        /// </summary>
        private bool _supportManagerIp = false;
        /// <summary>
        /// Zero-based character position in the SoftwareCapabilities string; a '1' there enables
        /// manager IP.
        /// </summary>
        private const int SWU_CAPABILITY_LINUX = 25; // Linux Image Capability in manage swu
        /// <summary>
        /// Zero-based character position in the SoftwareCapabilities string; a '1' there marks
        /// indirect support and also enables manager IP.
        /// </summary>
        private const int SWU_CAPABILITY_INDIRECT = 27; // InDirect Capability in manage swu
        #endregion

        public override bool IsAccessible
        {
            get { return _isAccessable; }
            protected set
            {
                // The field is stored before the change notification so listeners read the new
                // value.
                _isAccessable = value;
                NotifyOfPropertyChange(() => IsAccessible);
            }
        }
        public override bool IsDuoDevice
        {
            get
            {
                return CpuType == GlobalConsts.eCPUId.eAD3CPU;
            }
        }
        public int AvailTimeSlots { get; private set; }

        public bool Full64TsAllocated
        {
            get
            {
                // Only agent versions from the 64-timeslot minimum up to, but not including, the
                // DBA minimum give a meaningful answer; other versions report false.
                if (AgentVersion < MIN_AGENT_VERSION_64_TS_TYPE || AgentVersion >= MIN_AGENT_VERSION_DBA) return false;
                // AvailTimeSlots starts at -1, so this stays false until stage 2 has returned a
                // value.
                return AvailTimeSlots == 0;
            }
        }


        public SortedDictionary<string, string> HsusDict { get; set; }

        public bool HbsGen3
        {
            get 
            {
                // True only for agent versions from the DBA minimum up to, but not including, 4.6
                // Gen4, with more than one HSU and at least one link.
                if( AgentVersion < AV_4_6_Gen4 && AgentVersion >= MIN_AGENT_VERSION_DBA
                    && _maxNumOfHsus > 1 //_maxNumOfHsus > 1 -> BTS-1900 has MaxNumOfHsus = 1
                    && _numberOfLinks > 0)
                    return true;
                return false;
            }
        }
        public GlobalConsts.IpStack IpStack { get; set; }
        public GlobalConsts.ExtendedImageSupportModes ExtendedImageMode { get; protected set; }

        public void UpdateResourceAllocation(int hsuId)
        {
            // Created lazily, so a device that never gets an allocation keeps the "na" result.
            if (_residentialIds == null)
                _residentialIds = new List<int>();
            // Duplicate ids are added again; GetResidentialList only checks membership, so repeats
            // do not change its output.
            _residentialIds.Add(hsuId);
        }

        public string GetResidentialList()
        {
            if (_residentialIds == null)
                return "na";

            string resList = string.Empty;

            // HSU ids are 1-based. Example: max 3, residential {2}, resources [4,0]. HSU 1 has 4 >
            // 0 and gives "0,", HSU 2 gives "2,", and HSU 3 has no entry at index 2 and gives
            // "-1,". The result is "0,2,-1," wrapped in double quotes.
            for (int i = 1; i <= _maxNumOfHsus; i++)
            {
                if (_residentialIds.Contains(i))
                    resList += "2,";
                else
                    resList += _hsuResources != null && i - 1 < _hsuResources.Count && _hsuResources[i-1] > 0 ? "0," : "-1,";
            }

            // The trailing comma stays, and the whole list is wrapped in literal double quotes.
            return string.Format("\"{0}\"", resList);
        }

        public List<string> HsusSnList { get; private set; }

        public IVxWorksRestorable DeviceDataForRestore { get; private set; }
        public List<int> LanStatus { get; protected set; }

        public void InsertQueryToQueue(GlobalConsts.eQueryStages query)
        {
            // Queues the stage once, using this device's session id.
            InsertQueryToQueue(query, SessionId, GlobalConsts.eBusinessLogicTypes.BLUpdateOnce);
        }

        public string GetLanStatusListAsString()
        {
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < LanStatus.Count; i++)
            {
                // Values are separated by single spaces with none after the last, so [1,2] becomes
                // "1 2" and an empty list becomes an empty string.
                string status = i == LanStatus.Count - 1 ? LanStatus[i].ToString() : LanStatus[i].ToString() + " ";
                sb.Append(status);
            }
            return sb.ToString();
        }

        #region Constructors
        public SwuDeviceBts(IBLService snmpService, string ipAddress, string community, string snmpUserName, string snmpPassword, string sessionId = "0", GlobalConsts.eCommunityType communityType = GlobalConsts.eCommunityType.eSWUAdGen4Community)
            : base(snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
        {
            // Sets up product, support and restore objects and the default state before any query
            // runs.
            m_productObj = new ProductDataMp();
            m_projectType = GlobalConsts.eProjectType.eBaseStationSW;

            DeviceTypeState = DeviceTypeState.Pelterel;
            _mibDeviceType = MibDeviceTypes.BtsSwu;
            // -1 marks that the available timeslot count has not been read yet.
            AvailTimeSlots = -1;
            HsusDict = new SortedDictionary<string, string>();
            LinkHsusDict = new SortedDictionary<string, ISwuDeviceCpeForIndirectConnection>();
            HsusSnList = new List<string>();
            ActualConnectMode = GlobalConsts.ActualConnectMode.Managed;
            m_support = new SupportBtsSwu();
            // The restore helper gets this device so it can reach the device's own data.
            DeviceDataForRestore = new VxWorksRestoreDataSwu(this);
            VxWorks2LinuxStatus = GlobalConsts.VxWorks2LinuxStatus.NONE;
            LanStatus = new List<int>();
            ExtendedImageMode = GlobalConsts.ExtendedImageSupportModes.ExtendedImageNotSupported;
        }
        #endregion

        #region Overrides of SwuSnmpBasedDeviceBase
        /// <summary>
        /// Dispatches on the stage whose results just arrived; unhandled stages fall through to the
        /// base class.
        /// </summary>
        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.INT_NONE, int index = 0)
        {
            try
            {
                switch (e.QueryStage)
                {
                    case GlobalConsts.eQueryStages.eUpdateAgentVersion:
                        UpdateAgentVersionValues();
                        break;
                    case GlobalConsts.eQueryStages.eUpdateAttributesStage2:
                        UpdatePostAgentVersionValues();
                        // Because of operator precedence this means (not indirect and not
                        // indirect-for-radius) or no links. For example, indirect mode with two
                        // links skips validation here; validation then runs after the link stage
                        // instead.
                        if (!IsIndirectMode && !IsIndirectForSnmpRadius || _numOfLinks == 0)
                            ValidateCommunityString();
                        // Runs after UpdatePostAgentVersionValues has set _supportManagerIp from
                        // the capabilities.
                        CheckSwForManagerIp();
                        break;
                    case GlobalConsts.eQueryStages.eUpdateCpeManagerIp:
                        UpdateManagerIp();
                        break;
                    case GlobalConsts.eQueryStages.eUpdateInventoryForCPE:
                        UpdateInventoryValues();
                        break;
                    case GlobalConsts.eQueryStages.eUpdateLinkMp:
                        UpdateLinks();
                        ValidateCommunityString();
                        break;
                    case GlobalConsts.eQueryStages.eSwRevertRemoteIp:
                        UpdateRemoteIpAddres();
                        break;
                    default:
                        base.UpdateInternalData(e, ref counter, interrupType, index);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Only the initial stages are filled here; stage 2 is filled later, once the support mask
        /// is known.
        /// </summary>
        protected override void FillQueriesWithAttributes()
        {
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eUpdateAgentVersion, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eUpdateVxWorksInventory, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eUpdateCpeMacAddress, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eUpdateCpeSoftwareVersion, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eLlockateVxWorksInventory, _mibDeviceType);
        }

        /// <summary>
        /// Only the band-validation and one-time-password interrupts return data; any other type
        /// returns null.
        /// </summary>
        protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType)
        {
            object resObject = null;

            if (dataType == BLConsts.eMPBLInterrupts.INT_COMBO_BAND_VALIDATION)
            {
                resObject = m_bandsValidation;
            }

            if (dataType == BLConsts.eMPBLInterrupts.INT_UPDATE_OT_PASSWORD)
            {
                resObject = _otPassword;
            }
            return resObject;
        }

        protected override void UpdateAgentVersionValues()
        {
            int res;
            string strRes;

            // The MAC address is read at index 1, while the other scalars use index 0.
            if (TryExtractStringVal(Results, MibAttributes.MacAddress + "1", out strRes))
                MacAddress = strRes;

            if (TryExtractStringVal(Results, MibAttributes.SectorId + "0", out strRes))
                ServiceSetId = strRes;

            if (TryExtractStringVal(Results, MibAttributes.HwRevision + "0", out strRes))
                HwVersion = strRes;

            if (TryExtractStringVal(Results, MibAttributes.ProductId + "0", out strRes))
                ProductId = strRes;

            // Reset before the read so a value from an earlier pass does not carry over when the
            // agent omits it.
            _maxNumOfHsus = 16; //default value is 16 
            if (TryExtractIntVal(Results, MibAttributes.MaxNumOfHSUs + "0", out res))
                _maxNumOfHsus = res;

            base.UpdateAgentVersionValues();

            UpdateSupportedFeaturesObj();

            UpdateStatusAccordingAgentVersion();

            // Stage 2 is filled only after the supported-features object is updated, so its mask
            // applies. The lookups into _queries below depend on this fill having run.
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eUpdateAttributesStage2, _mibDeviceType, m_support.SupportedMask);

            if (TryExtractIntVal(Results, MibAttributes.ComboBandNumber + "0", out res))
            {
                // Combo band indices are 0-based, so 3 bands give "0","1","2".
                List<string> tindices = new List<string>(res);
                for (int i = 0; i < res; i++)
                {
                    tindices.Add(i.ToString());
                }

                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.eUpdateAttributesStage2,
                                             new List<string>
                                             {
                                                 MibAttributes.ComboBandId,
                                                 MibAttributes.ComboBandAdminState
                                             },
                                             tindices);
            }

            // Number of links for Gen 3
            if (TryExtractIntVal(Results, MibAttributes.NumberOfLinks + "0", out res))
            {
                // This value and _maxNumOfHsus must be set before HbsGen3 is evaluated below.
                _numberOfLinks = res;

                if (_numberOfLinks > 0)
                {
                    List<string> indices = new List<string>(res);

                    // Link indices are 1-based, so 2 links give "1","2".
                    for (int i = 1; i <= res; i++)
                    {
                        indices.Add(i.ToString((CultureInfo.InvariantCulture)));
                    }

                    _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.eUpdateAttributesStage2,
                                                 new List<string> { MibAttributes.HsuSerialInHbs },
                                                 indices);
                }
            }

            // Residentals for Gen 3
            if (HbsGen3)
            {                
                // One CpeNumberOfTs index per possible HSU, from 1 to _maxNumOfHsus.
                List<string> indices = new List<string>(_maxNumOfHsus);

                for (int i = 1; i <= _maxNumOfHsus; i++)
                {
                    indices.Add(i.ToString((CultureInfo.InvariantCulture)));
                }

                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.eUpdateAttributesStage2,
                              new List<string> { MibAttributes.CpeNumberOfTs },
                              indices);
            }

            // Each lookup expects the attribute to be present in stage 2; a missing key throws,
            // the handler stops, and the stage is not queued.
            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.DeviceTypeState].Supported = AgentVersion >= MIN_AGENT_VERSION_PTP;

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.AggregateCapacity].Supported = AgentVersion >= AV_3_4;

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.Aes256Supported].Supported = AgentVersion >= AV_3_4_80;

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.SrvSync1588TCSupport].Supported = AgentVersion >= AV_4_2;

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.SrvSyncESupport].Supported = AgentVersion >= AV_4_2;

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.SshProtocol].Supported = AgentVersion >= AV_4_2;

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.RadioRevision].Supported = AgentVersion >= AV_4_2_20;

            // Agent version 4.5.20 keeps the HbsType flag as filled; UpdatePostAgentVersionValues
            // supplies its own value for that version.
            if (AgentVersion != AV_4_5_20 && _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2].ContainsKey(MibAttributes.HbsType))
            {
                _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.HbsType].Supported = AgentVersion >= AV_4_9;
            }

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.HsuSerialInHbs].Supported = HbsGen3;

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.CpeNumberOfTs].Supported = HbsGen3;

            if (AgentVersion != AV_4_5_20 && _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2].ContainsKey(MibAttributes.SecurityMode))
            {
                _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.SecurityMode].Supported = AgentVersion >= AV_4_9_15;
            }

            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.IPStackMode].Supported = AgentVersion >= AV_4_9_35;
            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.SoftwareCapabilities].Supported = AgentVersion >= AV_4_9_35;
            // Port status is requested only for these two exact versions, not for a version range.
            _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.PortOperationStatus].Supported = (AgentVersion == AV_4_9_32) || (AgentVersion == AV_4_5_20);

            // Queues stage 2 with the gating above applied; its results come back through the
            // eUpdateAttributesStage2 case.
            InsertQueryToQueue(GlobalConsts.eQueryStages.eUpdateAttributesStage2, "0");
        }

        protected override void UpdatePostAgentVersionValues()
        {
            string strRes;
            int res;

            if (TryExtractStringVal(Results, MibAttributes.SysObjectID + "0", out strRes))
                SysObjectId = strRes;

            if (TryExtractIntVal(Results, MibAttributes.AvailTimeSlots + "0", out res))
                AvailTimeSlots = res;

            if (TryExtractIntVal(Results, MibAttributes.DeviceTypeState + "0", out res))
                DeviceTypeState = (DeviceTypeState)res;

            if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out strRes))
                CurrentBandId = strRes;

            if (TryExtractIntVal(Results, MibAttributes.Aes256Supported + "0", out res))
                Aes256Encryption = (res == 2).ToString();

            if (TryExtractStringVal(Results, MibAttributes.AggregateCapacity + "0", out strRes))
                AggregateCapacity = strRes;

            StringBuilder sb = new StringBuilder();
            // The count follows the combo band indices set during the agent-version pass.
            int loop = _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.ComboBandId].Indices.Count;
            for (int i = 0; i < loop; i++)
            {
                if (TryExtractStringVal(Results, MibAttributes.ComboBandId + i, out strRes) &&
                    TryExtractIntVal(Results, MibAttributes.ComboBandAdminState + i, out res) && res == 1)
                {
                    // Only bands with admin state 1 are kept. Example: A with state 1 and B with
                    // state 2 gives "A," with a trailing comma.
                    sb.Append(strRes + ",");
                }
            }
            // If no band is enabled, DeviceBandIds keeps its earlier value.
            if (sb.Length > 0)
            {
                DeviceBandIds = sb.ToString();
            }

            if (TryExtractIntVal(Results, MibAttributes.SshProtocol + "0", out res))
                SshProtocol = (GlobalConsts.SshProtocol)res;

            if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCSupport + "0", out res))
                TcSupported = (res == 2).ToString();

            if (TryExtractIntVal(Results, MibAttributes.SrvSyncESupport + "0", out res))
                SynceSupported = (res == 2).ToString();

            if (TryExtractStringVal(Results, MibAttributes.RadioRevision + "0", out strRes))
                RadioRevision = strRes;

            // Update HBS type
            if (TryExtractIntVal(Results, MibAttributes.HbsType + "0", out res))
                HbsType = (res == 2).ToString();
            else if (AgentVersion == AV_4_5_20)
            {
                // value 4.5.20 is not fit to hlarchy structure
                res = 2;
                // res is forced to 2 above, so this stores "True" for 4.5.20.
                HbsType = (res == 2).ToString();
            }

            if (TryExtractIntVal(Results, MibAttributes.SecurityMode + "0", out res))
                SecurityMode = res;
            else if (AgentVersion == AV_4_5_20)
            {
                // For 4.5.20, which is not gated for this attribute, the mode defaults to 1 when
                // the agent gives no value.
                SecurityMode = 1;
            }

            if (HbsGen3)
            {
                // Runs only when the per-HSU serial and timeslot attributes were marked supported.
                UpdateHsuSerialsAndTypes();                
            }

            if (TryExtractStringVal(Results, MibAttributes.ManagerIp + "0", out strRes))
                ManagerIp = strRes;

            if (TryExtractIntVal(Results, MibAttributes.OduSupportExtendedImage + "0", out res))
                ExtendedImageMode = (GlobalConsts.ExtendedImageSupportModes)res;

            if (TryExtractIntVal(Results, MibAttributes.IPStackMode + "0", out res))
            {
                IpStack = (GlobalConsts.IpStack)res;
                // An IPv6 stack in indirect mode marks the device as unsupported for upgrade.
                if (GlobalConsts.IpStack.IPv6 == IpStack && IsIndirectMode)
                    Status = SwuStatus.NotSupportIPv6ForIndirect; // Indirect mode don't support IPv6
            }

            // Ports 1 and 2 are appended in order; entries are added to whatever the list already
            // holds.
            for (int i = 1; i <= NumOfPortsInDuo; ++i)
            {
                if(TryExtractIntVal(Results,MibAttributes.PortOperationStatus + i, out res))
                    LanStatus.Add(res);
            }

            // Initialize firstly
            _supportManagerIp = false;

            // update supported features based on SoftwareCapabilities
            UpdateValuesFromCapabilities();

            // Runs last, after the capabilities have been read.
            AddLinksConfigQuery();
        }

        private void UpdateValuesFromCapabilities()
        {
            string capabilitiesStr;
            if (TryExtractStringVal(Results, MibAttributes.SoftwareCapabilities + "0", out capabilitiesStr))
            {
                // Capability flags are read by character position, so a string shorter than a
                // position means that flag is absent.
                char[] cArray = capabilitiesStr.ToCharArray();

                if (IsIndirectMode) // Indirect Mode
                {
                    // When the string is too short to hold the indirect flag, agent 4.9.35 and
                    // later are treated as supporting indirect mode.
                    if (cArray.Length > SWU_CAPABILITY_INDIRECT)
                        InDirectSupported = cArray[SWU_CAPABILITY_INDIRECT].Equals('1');
                    else if (AgentVersion >= AV_4_9_35)
                        InDirectSupported = true; // enabled since it's the always case
                    // Skipped for radius-indirect connections, which keep their current status.
                    if (!InDirectSupported && !IsIndirectForSnmpRadius)
                        Status = SwuStatus.NotSupportIndirect;
                }
                // Either the indirect flag or the Linux flag enables the manager-IP query.
                if (cArray.Length > SWU_CAPABILITY_INDIRECT && cArray[SWU_CAPABILITY_INDIRECT].Equals('1'))
                    _supportManagerIp = true; // enabled ManagerIp capability
                if (cArray.Length > SWU_CAPABILITY_LINUX && cArray[SWU_CAPABILITY_LINUX].Equals('1'))
                    _supportManagerIp = true; // enabled ManagerIp capability
            }
        }

        private void CheckSwForManagerIp()
        {
            // Get CPE number through Manager
            if (_supportManagerIp)
            {
                // The stage is filled and queued at index "0"; its results reach UpdateManagerIp.
                _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eUpdateCpeManagerIp, _mibDeviceType);
                InsertQueryToQueue(GlobalConsts.eQueryStages.eUpdateCpeManagerIp, "0");
            }
        }

        private void UpdateManagerIp()
        {
            string strRes;
            if (TryExtractStringVal(Results, MibAttributes.ManagerIp + "0", out strRes))
                ManagerIp = strRes;
        }

        protected override void UpdateInventoryValues()
        {
            int res;
            // The connect mode from the reply replaces the default set in the constructor.
            if (TryExtractIntVal(Results, MibAttributes.ActualConnectMode + "0", out res))
                ActualConnectMode = (GlobalConsts.ActualConnectMode)res;

            base.UpdateInventoryValues();

            // update counters as quickly as possible
            InvokeFinishInitForPeriodicLogging();
        }

        protected override void UpdateLinksConfig()
        {
            // Link indices are 1-based, matching the indices set on this stage.
            int loop = _queries[GlobalConsts.eQueryStages.eUpdateLinkMp][MibAttributes.LinksConfigComp].Indices.Count;

            for (int i = 1; i <= loop; i++)
            {
                string strLinkConfig;
                if (TryExtractStringVal(Results, MibAttributes.LinksConfigComp + i, out strLinkConfig) &&
                    !string.IsNullOrEmpty(strLinkConfig))
                {
                    //strLinkConfig is a cancatenated string of IP address and community value for indirect mode
                    //IP is a group of HEX values. Convert it to decimal values called 'IpPart'
                    //There is an exception that may be failed inside the function Convert.ToInt32() 
                    //     if the value of Ip address isn't valid
                    string[] tokensInStrLinkConfig = strLinkConfig.Split(',');
                    string strIp = tokensInStrLinkConfig[1];
                    int ipPart1 = Convert.ToInt32(strIp.Substring(0 * 2, 2), 16);
                    int ipPart2 = Convert.ToInt32(strIp.Substring(1 * 2, 2), 16);
                    int ipPart3 = Convert.ToInt32(strIp.Substring(2 * 2, 2), 16);
                    int ipPart4 = Convert.ToInt32(strIp.Substring(3 * 2, 2), 16);

                    string linkIpAddress = string.Format("{0}.{1}.{2}.{3}", ipPart1, ipPart2, ipPart3, ipPart4);
                    string linkCommunity = tokensInStrLinkConfig[5];

                    if(!string.IsNullOrEmpty(linkIpAddress) && !string.IsNullOrEmpty(linkCommunity))
                        HsusDict[linkCommunity] = linkIpAddress;
                }
            }

            // update counters as quickly as possible
            InvokeFinishInitForPeriodicLogging();
        }

        private void UpdateHsuSerialsAndTypes()
        {
            // The count follows the link indices set during the agent-version pass.
            int loop = _queries[GlobalConsts.eQueryStages.eUpdateAttributesStage2][MibAttributes.HsuSerialInHbs].Indices.Count;
            for (int i = 1; i <= loop; i++)
            {
                string strSerial;
                if (TryExtractStringVal(Results, MibAttributes.HsuSerialInHbs + i, out strSerial))
                {
                    // Serials are appended in link order, and links that return no value are
                    // skipped.
                    HsusSnList.Add(strSerial);
                }
            }

            if(_hsuResources == null)
                _hsuResources = new List<int>();

            // A missing reply for an HSU adds no entry, which shifts later counts toward lower
            // positions in the list.
            for (int i = 1; i <= _maxNumOfHsus; i++)
            {
                int tCpeNumberOfTs;
                if (TryExtractIntVal(Results, MibAttributes.CpeNumberOfTs + i, out tCpeNumberOfTs))
                {
                    _hsuResources.Add(tCpeNumberOfTs);
                }
            }
        }
        #endregion

        /// <summary>
        /// Requests the common product values once, with the connect-mode attribute gated by agent
        /// version.
        /// </summary>
        public void GetProductAttributes()
        {
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.eUpdateCommonValuesFromMp, _mibDeviceType);

            _queries[GlobalConsts.eQueryStages.eUpdateCommonValuesFromMp][MibAttributes.ActualConnectMode].Supported = AgentVersion >= MIN_AGENT_VERSION_PTP;

            InsertQueryToQueue(GlobalConsts.eQueryStages.eUpdateCommonValuesFromMp, "0", GlobalConsts.eBusinessLogicTypes.BLUpdateOnce);
        }
    }
}
