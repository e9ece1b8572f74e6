/*
 * Keeps the business-layer model of one remote CPE up to date from two sources: records the sector
 * pushes in (UpdateMonitorData, UpdateConfigData, UpdateUtilMonitorData), and SNMP query stages
 * queued with InsertQueryToQueue whose replies are parsed out of Results. Start-up runs the
 * CPE_EMS stage first, then UpdateAgentVersionValues queues the supported-features stage, and
 * UpdatePostAgentVersionValues marks the unit initialized and replays one parked request. Link and
 * service transitions are sent as events to a CpeStateMachine through SendEvent, and the
 * *StateRemoteAction methods register or tear down SNMP result delivery for the session. Site
 * configuration is a chain of two or three stages that UpdateInternalData links together and
 * GetDataRequestSwitch counts. Software-upgrade support resolves a manager IP either through the
 * sector's BTS or through a short-lived ULC device.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALImpl.AntennaAlignment;
using WmuxDALImpl.Helpers;
using WmuxDALIntefaces.AntennaAlignment;
using IBtsSector = WmuxDALIntefaces.IBtsSector;
using IServiceCategory = WmuxDALIntefaces.IServiceCategory;
using IUIResponse = WmuxDALIntefaces.IUIResponse;
using MibAttributes = WmuxDALIntefaces.MibAttributes;
using LogoFX.Data;


namespace WmuxDALImpl
{
    /// <summary>
    /// Remote CPE device that adds remote-only behaviour to CCpeManager. It overrides query stages,
    /// parsing and response objects, and implements ICpeRemote for link, resource and mobility data
    /// seen through the sector.
    /// </summary>
    public sealed class CCpeManagerRemote : CCpeManager, ICpeRemote
    {
        #region Constructor

        /// <summary>
        /// Capabilities of the serving BTS. They decide the resource model chosen in the
        /// constructor and gate asymmetric rate handling and link quality detection settings.
        /// </summary>
        ISupportBts m_supportBts;

        /// <summary>
        /// Shared by all instances. It sets the number of slots GetResourcesPerCpe lists: while it
        /// is 0 that method returns an empty list, and a negative value makes Enumerable.Range
        /// throw.
        /// </summary>
        internal static int SMaxNumOfTimeSlots;
        /// <summary>
        /// Sets up every remote-specific collaborator before any query runs. The session id
        /// defaults to "-1" until UpdateMonitorData replaces it with the sector's value.
        /// </summary>
        internal CCpeManagerRemote(WmuxDALCommon.IBLService blService, ISupportBts supportBts, string sessionId = "-1")
            : base(blService, sessionId)
		{
            // Marks SNMP access for this device as remote-to-slave, as opposed to a directly
            // connected unit.
            m_communityType = GlobalConsts.eCommunityType.RemoteToSlave;
            // The state machine gets this instance, so the events from SendEvent can drive the
            // link and service actions defined below.
            m_stateMachine = new CpeStateMachine(this);
            m_ethernet = new EthernetCpe();
            m_supportBts = supportBts;
            // The resource model is fixed for the object's lifetime. Gen4 BTS units count
            // resources as percentages, other units count time slots.
            if (m_supportBts.Gen4Supported)
            {
                _numberOfResources = new ResourcePercentage();
            }
            else
            {
                _numberOfResources = new NumOfTs();
            }
            _utilizationElement = new HsuUtilizationElement();
            _isLocal = false;
            _mibDeviceType = MibDeviceTypes.Cpe;
            m_txRxRate = new TxRxRateMp();

            // Prepares the CPE_EMS stage with a supported mask of 0 so that the first query after
            // link-on has a definition. CheckForRecovery and LinkOffStateRemoteAction rebuild the
            // same stage.
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.CPE_EMS, _mibDeviceType, 0);
        }

        #endregion
        /// <summary>
        /// Reports low throughput only while the link is in the Service state. In Service,
        /// InitSpectrumElement and UpdateSpectrumElement also show the serial number instead of the
        /// IP address.
        /// </summary>
        protected override bool IsLowThroughput
        {
            get { return m_linkState == BLConsts.eCpeStates.Service; }
        }

        #region Base Abstract Methods
        /// <summary>
        /// Runs after the base class has parsed the agent-version reply. It reads the IP address
        /// and frequency resolution, and then the supported-features stage is queued only if the
        /// support object could be updated; otherwise the failure is logged and no further stage is
        /// queued from here.
        /// </summary>
        protected override void UpdateAgentVersionValues()
        {
            base.UpdateAgentVersionValues();

            int tempVal;
            string tempStr;

            // IP Address (CPE)
            if(TryExtractStringVal(Results, MibAttributes.IpAddress + "0", out tempStr))
            {
                m_ipParams.IPAddress = tempStr;
            }

            // Frequency Resolution
            if (TryExtractIntVal(Results, MibAttributes.FrequencyResolution + "0", out tempVal))
            {
                // A resolution value above 100 counts as high resolution, so 100 gives false and
                // 101 gives true. That flag later chooses the channel manager type and how many
                // site-config stages run.
                m_productObj.IsHighResolution = tempVal > 100;
            }

            // Update Supported Features
            if (UpdateSupportedFeaturesObj())
            {
                // The stage is filled with the device's supported-feature mask, so only attributes
                // for features the unit reports are built into it.
                _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.Cpe_EMS_SuppFutureSupport, _mibDeviceType, m_support.SupportedMask);
                if (!m_productObj.IsHighResolution)
                {
                    // The channel allowability string is only fetched for units that are not high
                    // resolution. UpdatePostAgentVersionValues reads it under the same condition.
                    _queries[GlobalConsts.eQueryStages.Cpe_EMS_SuppFutureSupport][MibAttributes.ChannelAllowabilityStr].Activated = true;
                }
                InsertQueryToQueue(GlobalConsts.eQueryStages.Cpe_EMS_SuppFutureSupport, SessionId,
                                   GlobalConsts.eBusinessLogicTypes.SERVICE_BL);
                // Moves straight on to the stage that was just queued instead of waiting for
                // another trigger.
                RunNextQueryAfterAgent();
            }
            else
            {
                ErrorLogger.addToLog("Failed to update supported HSU features", "Session ID: " + SessionId, LogLevel.ERROR);
            }
        }

        /// <summary>
        /// Parses the supported-features reply. Every attribute is optional: a missing or
        /// unparsable value leaves the current field as it is, except IP stack, which falls back to
        /// v4. Once parsing ends, it marks the device initialized and replays one request that was
        /// parked while the agent was busy.
        /// </summary>
        protected override void UpdatePostAgentVersionValues()
        {
            base.UpdatePostAgentVersionValues();

           
            int tempVal;
            if (TryExtractIntVal(Results, MibAttributes.GpsState + "0", out tempVal))
            {
                _geoInformation.GpsState = (GpsStates)tempVal;
            }

            string tempStr;
            if (TryExtractStringVal(Results, MibAttributes.IPv6Address + "0", out tempStr))
            {
                // Lower-casing first means the unspecified address "::" is matched in any case and
                // stored as an empty string. The spectrum title code then skips the IPv6 part.
                m_ipParams.IPv6Address = tempStr.ToLower();
                if (m_ipParams.IPv6Address.Equals("::"))
                {
                    m_ipParams.IPv6Address = string.Empty;
                }
            }

            // IP stack
            if (TryExtractIntVal(Results, MibAttributes.IPStackMode + "0", out tempVal))
            {
                m_ipParams.IPStack = (GlobalConsts.IpStack)tempVal;
            }
            else
            {
                m_ipParams.IPStack = GlobalConsts.IpStack.v4;
            }

            
            if (!m_productObj.IsHighResolution &&
                TryExtractStringVal(Results, MibAttributes.ChannelAllowabilityStr + "0", out tempStr))
            {
                // Stored for ResetAllowableChannels, which needs the string's length. On
                // high-resolution units this field is never assigned here.
                _allowableChannelsStr = tempStr;
            }
            

            // number of ethernet port settings bts-150428-1
            if (TryExtractIntVal(Results, MibAttributes.NumberOfEthernetPorts + "0", out tempVal))
            {
                m_ethernet.NumberOfPorts = tempVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.BsaOperationMode + "0", out tempVal))
            {
                m_globalData.BsaOperationMode = (BsaOperationModes)tempVal;
            }

            double tempDoubleVal;
            if (TryExtractStringVal(Results, MibAttributes.SysUpTime + "0", out tempStr) &&
                double.TryParse(tempStr, out tempDoubleVal))
            {
                // SysUpTime arrives as a numeric string. Only a value that parses as a double
                // updates the reboot time; any other value leaves the previous one.
                _rebootTime = GlobalMethods.CalcSysUpTime(tempDoubleVal);
            }

            //24073A/B License Enabled
            if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCSupport + "0", out tempVal))
            {
                ((ProductDataMp)m_productObj).TcLicenseEnabled = tempVal == 2;
            }
            // As with the 1588 TC flag above, only the value 2 counts as licensed, and any other
            // number gives false.
            if (TryExtractIntVal(Results, MibAttributes.SrvSyncESupport + "0", out tempVal))
            {
                ((ProductDataMp)m_productObj).SynceLicenseEnabled = tempVal == 2;
            }
            //Link Failure Re-alignment
            if (TryExtractIntVal(Results, MibAttributes.ReAlignmentOnStartup + "0", out tempVal))
            {
                // The re-alignment flag also uses 2 for enabled.
                m_antenna.IsReAlignmentOnStartupEnabled = tempVal == 2;
            }

            //24073 Setting ui Sync Services support from device data
            ((EthernetCpe)m_ethernet).UpdateSyncServiceSupport(((ProductDataMp)m_productObj).SynceLicenseEnabled, ((ProductDataMp)m_productObj).TcLicenseEnabled);

            // On units without the software-capability feature, the software-upgrade capability
            // and its queries are prepared here.
            if (!Support.SwCapabilitySupported)
            {
                PrepareSwCapabilityAndQueries();
            }
            // The mode reported by the unit sets both the database-side MobilityType and the
            // in-CPE value. A residential mode also forces the HSU resource type to
            // ResidentialHsu.
            if (TryExtractIntVal(Results, MibAttributes.MobilTypeInCpe + "0", out tempVal))
            {
                MobilityType = (BLConsts.MobilityTypes)tempVal;
                MobilityTypeInCpe = MobilityType;
                if (GlobalMethods.IsResidentialHsu(MobilityTypeInCpe))
                {
                    HsuResourceType = BLConsts.HsuResourceTypes.ResidentialHsu;
                }
                
            }

            // Set before recovery runs, so that the replayed request and any monitor update that
            // compares change counters see an initialized device.
            IsInitialized = true;
            PerformRecoveryProcedure();
        }

        /// <summary>
        /// Replays at most one queued request, the oldest. It clears the SNMP busy flag first so
        /// that GetDataRequest does not park the request again. Any exception is logged and
        /// swallowed, so a failed replay leaves the rest of the queue in place.
        /// </summary>
        void PerformRecoveryProcedure()
        {
            try
            {
                if (m_requestQueue.Count > 0)
                {
                    RequestItem tempReqManager;
                    tempReqManager = m_requestQueue.Dequeue();
                    // Always inform the GUI to unlock itself on Agent timeout !!!
                    _isSnmpBusy = false;
                    // Send the request on the queue (it will be locked in ExecNextQuery)
                    GetDataRequest(tempReqManager.Interrupt, tempReqManager.Callback, tempReqManager.Index);
                }
            }
            catch (ArgumentException e)
            {
                ErrorLogger.addToLog(e.StackTrace, "Illegal Insert to Query was handled - " + e.Message);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, "CCpeManagerRemote::UpdateAgentVersionValues - " + e.Message);
            }
        }

        /// <summary>
        /// Supplies the object sent back to the UI for a completed interrupt. The site config page
        /// gets a newly built dictionary of clones; the alignment and band-mismatch cases return
        /// the stored instances; all other interrupts go to the base class.
        /// </summary>
        protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType)
        {
            switch (dataType)
            {
                case BLConsts.eMPBLInterrupts.SITE_CONFIG_PAGE:
                {
                    return CreateSiteConfigDict();
                }
                case BLConsts.eMPBLInterrupts.ANTENNA_TYPE:
                    return m_antenna.AntennaType;
                case BLConsts.eMPBLInterrupts.ANTENNA_ALIGNMENT_LAST_REPORT:
                    // The alignment update methods allocate a new data object on every reply, so a
                    // reference returned earlier keeps its old values instead of changing
                    // underneath the caller.
                    return _alignmentLastReportData;
                case BLConsts.eMPBLInterrupts.ANTENNA_ALIGNMENT_FINAL_DATA:
                    return _alignmentFinalData;
                case BLConsts.eMPBLInterrupts.BAND_MISMATCH:
                    return _bandMismatchData;
                default:
                    return base.GetResponseDataObject(dataType);
            }
        }


        /// <summary>
        /// Builds the site-configuration snapshot keyed by page. The five core pages are always
        /// present; the other pages appear only when the matching capability or mode is on. Each
        /// key is added once, since Dictionary.Add throws on a duplicate key.
        /// </summary>
        private object CreateSiteConfigDict()
        {
            var retVal = new Dictionary<BLConsts.eConfigPages, IModel>
                         {
                             {BLConsts.eConfigPages.CONFIG_PAGE_SYSTEM, m_system.Clone() },
                             {BLConsts.eConfigPages.CONFIG_PAGE_ANTENNA, m_antenna.Clone()},
                             {BLConsts.eConfigPages.CONFIG_PAGE_IP, m_ipParams.Clone()},
                             {BLConsts.eConfigPages.CONFIG_PAGE_PRODUCT, ((ProductDataCpe)m_productObj).Clone()},
                             {BLConsts.eConfigPages.CONFIG_PAGE_DATE_TIME, m_dateTime.Clone()}
                         };

            if (SupportInternal.PmSupported)
            {
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_ETHERNET, m_ethernet.Clone());
            }
            retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_FALSE_RADAR, _falseRadarData.Clone());

            if (SupportInternal.VlanSuppoted)
            {
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_VLAN, m_vlanManagement.Clone());
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_GLOBAL, m_globalData.Clone());
            }

            // The GHz page holds the channel manager cast to the type InitCpeChannelManager is
            // expected to create for the current resolution mode.
            if (m_productObj.IsHighResolution)
            {
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_GHZ, ((ChannelManagerHR)m_channelMngr).Clone());
            }
            else
            {
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_GHZ, ((ChannelManagerCommon)m_channelMngr).Clone());
            }

            // The RSS page is left out for residential HSUs even when Link32 is supported.
            if (Support.Link32Supported && !GlobalMethods.IsResidentialHsu(MobilityTypeInCpe))
            {
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_RSS, m_rss.Clone());
            }
            if (Support.MultiUserSnmpSupported)
            {
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_MANAGEMENT, _managementData.Clone());
            }
            // WiFi CPE - Split ON/OFF disable
            if (Support.WifiSupported && Ethernet.WiFiPowerMode != WiFiPowerModes.Disable)
            {
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_WIFI_CONFIG, _wiFiConfig.Clone());
            }

            if (Support.SecurityModeSupported)
            {
                retVal.Add(BLConsts.eConfigPages.CONFIG_PAGE_SECURITY, _security.Clone()); 
            }

            return retVal;
        }

        /// <summary>
        /// Turns a link state into a state-machine event. Init gives OFF, Service gives SERVICE_ON,
        /// and Up, Down and CommNetworkEntryWithAuth give LINK_ON. Any other state sends nothing.
        /// </summary>
        private void ChangeState(BLConsts.eCpeStates state)
        {
            switch (state)
            {
                case BLConsts.eCpeStates.Init:
                    SendEvent(CpeRemoteEventID.OFF);
                    break;
                case BLConsts.eCpeStates.Service:
                    SendEvent(CpeRemoteEventID.SERVICE_ON);
                    break;
                case BLConsts.eCpeStates.Up:
                case BLConsts.eCpeStates.CommNetworkEntryWithAuth:
                case BLConsts.eCpeStates.Down:
                    SendEvent(CpeRemoteEventID.LINK_ON);
                    break;
            }
        }

        /// <summary>
        /// After the base handling, a configuration-monitor schedule action starts
        /// RunConfigMonitor. Other actions, and data that is not SchedulerData, are left to the
        /// base class alone.
        /// </summary>
        protected override void ServiceScheduleTimerFired(object data)
        {
            base.ServiceScheduleTimerFired(data);
            SchedulerData schedulerData = data as SchedulerData;
            if (schedulerData != null)
            {
                var scheduleAction = schedulerData.ActionName;
                switch (scheduleAction)
                {
                    case BLConsts.eMpScheduleActions.CONFIGURATION_MONITOR:
                        RunConfigMonitor();
                        break;
                }
            }
        }

        /// <summary>
        /// This method is used to update the lists of indexes used
        /// in configuration monitor
        /// </summary>
        protected override void UpdateIndexesLists()
        {
            // The base lists are rebuilt first. Then the channel admin state attribute is indexed
            // once for each supported channel bandwidth. UpdatePreSiteConfigValues later narrows
            // this to the single configured bandwidth.
            base.UpdateIndexesLists();
            var ass = new List<string>
                      {
                          MibAttributes.ChannelAdminState
                      };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.CPE_MONITOR_CHANNELS_BANDS, ass,
                                                 CreateIndexesList(NumberOfSupportedCbw));
        }
        /// <summary>
        /// Dispatches a finished query stage to its parser. It does nothing when there are no
        /// results or the object is disposed, so an empty reply never clears existing data.
        /// </summary>
        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.NONE, int index = 0)
        {
            if (Results == null || Results.Count == 0 || IsDisposed)
            {
                return;
            }

            switch (e.QueryStage)
            {
                case GlobalConsts.eQueryStages.CPE_RADIO_STATE_MACHINE:
                    UpdateCpeRegisterValues();
                    break;
                case GlobalConsts.eQueryStages.CPE_GEO_INFO:
                    GpsDataParseHelper.ParceGpsData(Results, _geoInformation);
                    break;
                case GlobalConsts.eQueryStages.CPE_ANTENNA_ALIGNMENT_STATUS:
                    UpdateAlignmentLastReportState();
                    break;
                case GlobalConsts.eQueryStages.CPE_ANTENNA_ALIGNMENT_FINAL_DATA:
                    UpdateAlignmentFinalData();
                    break;
                case GlobalConsts.eQueryStages.CPE_PRE_SITE_CONFIG:
                    UpdatePreSiteConfigValues();
                    // Pre-site-config decides the chain length. High-resolution units go directly
                    // to site config; other units first read channel admin states, and that stage
                    // then queues site config itself.
                    InsertQueryToQueue(m_productObj.IsHighResolution ?
                        GlobalConsts.eQueryStages.CPE_SITE_CONFIG : GlobalConsts.eQueryStages.CPE_MONITOR_CHANNELS_BANDS,
                    SessionId, e.BLType);
                    break;
                case GlobalConsts.eQueryStages.CPE_MONITOR_CHANNELS_BANDS:
                    UpdateChannelAdminState();
                    InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_SITE_CONFIG, SessionId, e.BLType);
                    break;
                default:
                    base.UpdateInternalData(e, ref counter, interrupType, index);
                    break;
            }
        }

        /// <summary>
        /// Reads only the antenna type from the radio-state-machine stage. A missing or non-numeric
        /// value keeps the previous type.
        /// </summary>
        private void UpdateCpeRegisterValues()
        {
            int temp;
            if (Results.ContainsKey(MibAttributes.AntennaType + "0") && 
                int.TryParse(Results[MibAttributes.AntennaType + "0"].Value, out temp))
            {
                m_antenna.AntennaType = (GlobalConsts.eAntennaType)temp;
            }
        }

        /// <summary>
        /// Queues the first stage for an interrupt and reports in queriesCounter how many replies
        /// must arrive before the request is complete.
        /// </summary>
        protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
        {
            switch (type)
            {
                case BLConsts.eMPBLInterrupts.ANTENNA_TYPE:
                    {
                        InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_RADIO_STATE_MACHINE, SessionId, GlobalConsts.eBusinessLogicTypes.CONFIG_BL);
                        queriesCounter = 1;
                    }
                    break;
                case BLConsts.eMPBLInterrupts.ANTENNA_ALIGNMENT_LAST_REPORT:
                    {
                        InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_ANTENNA_ALIGNMENT_STATUS, SessionId, GlobalConsts.eBusinessLogicTypes.CONFIG_BL);
                        queriesCounter = 1;
                    }
                    break;
                case BLConsts.eMPBLInterrupts.ANTENNA_ALIGNMENT_FINAL_DATA:
                    {
                        InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_ANTENNA_ALIGNMENT_FINAL_DATA, SessionId, GlobalConsts.eBusinessLogicTypes.CONFIG_BL);
                        queriesCounter = 1;
                    }
                    break;
                case BLConsts.eMPBLInterrupts.SITE_CONFIG_PAGE:
                    {
                        InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_PRE_SITE_CONFIG, SessionId, GlobalConsts.eBusinessLogicTypes.CONFIG_BL);
                        // This matches the chain in UpdateInternalData. A high-resolution unit
                        // runs pre-site-config and site config, which is 2; other units also run
                        // the channel-bands stage, which is 3.
                        queriesCounter = m_productObj.IsHighResolution ? 2 : 3;
                        break;
                    }
                default:
                    base.GetDataRequestSwitch(type, out queriesCounter);
                    break;
            }
        }
        
        /// <summary>
        /// Decides whether the device can be recovered from the number of defined query stages.
        /// With at most one stage, CPE_EMS is rebuilt if needed and queued again, and true is
        /// returned. With exactly two stages, it returns true without queueing anything. With more
        /// stages, it returns false.
        /// </summary>
        protected override bool CheckForRecovery()
        {
            if (_queries.Count <= 1)
            {
                if (!_queries.ContainsKey(GlobalConsts.eQueryStages.CPE_EMS))
                {
                    _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.CPE_EMS, _mibDeviceType, 0);
                }
                InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_EMS, SessionId, GlobalConsts.eBusinessLogicTypes.SERVICE_BL);
                return true;
            }
            else if (_queries.Count == 2)
            {
                return true;
            }
            return false;
        }
        
        /// <summary>
        /// Frequency limits are stored before the base site-config parsing runs. The rest of the
        /// values are read after it.
        /// </summary>
        protected override void UpdateSiteConfigValues()
        {
            int tempVal;
            if (TryExtractIntVal(Results, MibAttributes.MinFrequency + "0", out tempVal))
                m_channelMngr.MinFrequency = tempVal;
            if (TryExtractIntVal(Results, MibAttributes.MaxFrequency + "0", out tempVal))
                m_channelMngr.MaxFrequency = tempVal;

            base.UpdateSiteConfigValues();
            //DFS flag
            if (Results.ContainsKey(MibAttributes.DFSState + "0") && int.TryParse(Results[MibAttributes.DFSState + "0"].Value, out tempVal))
            {
                m_globalData.IsDFSOn = tempVal > 0;
            }

            string indexStr = MibAttributes.MobilTypeInCpe + "0";
            if (Results.ContainsKey(indexStr))
            {
                // These two values use Int32.Parse instead of the TryExtract helpers, so a present
                // but non-numeric value throws rather than being skipped.
                MobilityTypeInCpe = (BLConsts.MobilityTypes)Int32.Parse(Results[indexStr].Value);
            }
            indexStr = MibAttributes.MobilLevelInCpe + "0";
            if (Results.ContainsKey(indexStr))
            {
                MobilityLevelInCpe = (BLConsts.MobilityLevels)Int32.Parse(Results[indexStr].Value);
            }

            // AES-256 support also counts as true only for the value 2. Status is cast straight to
            // the status enum.
            if (TryExtractIntVal(Results, MibAttributes.Aes256Supported + "0", out tempVal))
            {
                ((SecurityBts)_security).Aes256Supported = tempVal == 2;
            }
            if(TryExtractIntVal(Results, MibAttributes.Aes256Status + "0", out tempVal))
            {
                ((SecurityBts)_security).Aes256Status = (BLConsts.Aes256Statuses) tempVal;
            }
            // attached antenna type
            if (TryExtractIntVal(Results, MibAttributes.AttachedAntennaIndication + "0", out tempVal))
            {
                m_antenna.AttachedAntennaType = (AttachedAntennaTypes)tempVal;
            }
        }

        /// <summary>
        /// After the base parsing, the channel manager is initialized and the configured channel
        /// bandwidth is stored. The value is divided by 1000 with integer division, so 20000
        /// becomes 20.
        /// </summary>
        protected override void UpdatePreSiteConfigValues()
        {
            base.UpdatePreSiteConfigValues();
            InitCpeChannelManager();
            int configuredChannelBW;
            if (TryExtractIntVal(Results, MibAttributes.ChannelBW + "0", out configuredChannelBW))
            {
                m_channelMngr.ChannelBW = configuredChannelBW / 1000;
                if(!m_productObj.IsHighResolution)
                {
                    ActivateCommonChannelsAttributes();
                    // Finds the index whose mapped bandwidth equals the configured one. First
                    // throws if no entry matches. Both later stages are then narrowed to that
                    // single index, so they fetch data for only the bandwidth in use.
                    var index = GlobalConsts.CbwIndexMapping.First(a => a.Value == m_channelMngr.ChannelBW).Key;
                    _queries[GlobalConsts.eQueryStages.CPE_MONITOR_CHANNELS_BANDS][MibAttributes.ChannelAdminState].Indices =
                        new List<string> {index.ToString()};
                    _queries[GlobalConsts.eQueryStages.CPE_SITE_CONFIG][MibAttributes.ChannelBwAvailable].Indices =
                        new List<string> { index.ToString() };
                }
            }
            //WiFi CPE - Split ON/OFF disable
            if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + "0", out configuredChannelBW))
            {
                // The channel bandwidth variable is reused to hold the WiFi power mode. WiFi
                // attributes are active for every mode except Disable.
                m_ethernet.WiFiPowerMode = (WiFiPowerModes)configuredChannelBW;
                ActivateWiFiAttributes(m_ethernet.WiFiPowerMode != WiFiPowerModes.Disable);
            }
        }

        /// <summary>
        /// Copies the BTS channel bandwidth and frequency into both antenna entries of the spectrum
        /// element. A frequency above 10000 is divided by 1000, so 5800000 becomes 5800.0 while
        /// 5800 stays as it is. Any exception, including a missing sector or BTS, is logged and
        /// leaves the element partly filled.
        /// </summary>
        protected override void UpdatePreSpectrumViewData()
        {
            base.UpdatePreSpectrumViewData();

            try
            {
                var btsChannelManagerBaseObj = IoC.Get<WmuxDALIntefaces.IDataAccess>().Sector.Bts.ChannelManager; 
            
                _spectrumElement.AntenaA.CBW = btsChannelManagerBaseObj.ChannelBW;
                _spectrumElement.AntenaB.CBW = btsChannelManagerBaseObj.ChannelBW;

                //All RSS will convert Characteristics should be different for MP-20
                _spectrumElement.AntenaA.CBWHeight = RssData.RssCpe;
                _spectrumElement.AntenaB.CBWHeight = RssData.RssCpe;

                //Can see different frequencies for both of antennas!
                _spectrumElement.AntenaA.WorkingFrequency = (btsChannelManagerBaseObj.Frequency > 10000 ? btsChannelManagerBaseObj.Frequency / 1000.0 : btsChannelManagerBaseObj.Frequency);
                _spectrumElement.AntenaB.WorkingFrequency = (btsChannelManagerBaseObj.Frequency > 10000 ? btsChannelManagerBaseObj.Frequency / 1000.0 : btsChannelManagerBaseObj.Frequency);

                _spectrumElement.AntenaA.Title = GlobalResource.frmSpectrumViewTxt_mnuAntennaA;
                _spectrumElement.AntenaB.Title = GlobalResource.frmSpectrumViewTxt_mnuAntennaB;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Creates the spectrum element. Its title is the device name plus the serial number in
        /// Service state, or the IPv4 address otherwise, with a non-empty IPv6 address appended.
        /// UniqueName falls back to "0" when there is no serial number.
        /// </summary>
        protected override void InitSpectrumElement()
        {
            string title = (LinkState == BLConsts.eCpeStates.Service) ? Product.SerialNumber : IpParams.IPAddress;
            
            if (!string.IsNullOrEmpty(IpParams.IPv6Address))
            {
                title += " " + IpParams.IPv6Address;
            }

            _spectrumElement = new SpectrumElement
                                   {
                                       Title = Name + " - " + title,
                                       UniqueName = Product.SerialNumber ?? "0",
                                       DualMode = Antenna.AntennaType != GlobalConsts.eAntennaType.SINGLE_ANTENNA
                                   };
        }

        /// <summary>
        /// Refreshes the title and dual-mode flag with the same rules as InitSpectrumElement on the
        /// existing element, without replacing it.
        /// </summary>
        protected override void UpdateSpectrumElement()
        {
            string title = (LinkState == BLConsts.eCpeStates.Service) ? Product.SerialNumber : IpParams.IPAddress;

            if (!string.IsNullOrEmpty(IpParams.IPv6Address))
            {
                title += " " + IpParams.IPv6Address;
            }

            _spectrumElement.Title = Name + " - " + title;
            _spectrumElement.DualMode = Antenna.AntennaType != GlobalConsts.eAntennaType.SINGLE_ANTENNA;
        }


        #endregion

        #region Event Handlers

        /// <summary>
        /// A CPE_EMS reply without an error marks the device initialized before the base class
        /// handles the data.
        /// </summary>
        protected override void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
            if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR &&
                e.QueryStage == GlobalConsts.eQueryStages.CPE_EMS)
            {
                
                IsInitialized = true;
            }
            base.DeviceDataUpdated(sender, e);
        }

        protected override void ActivateCommonChannelsAttributes()
        {
            // Besides the base attributes, this turns on the channel admin state query, which
            // tells whether each channel is valid on the CPE.
            base.ActivateCommonChannelsAttributes();
            //Channel Admin State is used to determine if channel is valid in CPE
            var ass = new List<string>
                      {
                          MibAttributes.ChannelAdminState
                      };

            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.CPE_MONITOR_CHANNELS_BANDS, ass, true);            
        }

        protected override void ActivateWiFiMonitorAttributes(bool isActive)
        {
            var ass = new List<string>
                      {
                          MibAttributes.WifiApStatus,
                          MibAttributes.WifiRSSI,
                          MibAttributes.WifiMac,
                          MibAttributes.ulcWifiClients
                      };

            // When active, all attributes are switched on and then one group is deactivated. ULC
            // products drop RSSI and MAC, and other products drop the ULC client count.
            if (!isActive)
            {
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.WIFI_MONITOR, ass, false);
            }
            else
            {
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.WIFI_MONITOR, ass, true);
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.WIFI_MONITOR,
                                   !IsUlcProduct ? new List<string> { MibAttributes.ulcWifiClients }
                                                 : new List<string> { MibAttributes.WifiRSSI, MibAttributes.WifiMac }, false);
            }
            // Logs the result whichever branch ran.
            GlobalMethods.Log("WiFi monitor is " + (isActive ? "Activated" : "Deactivated"));
        }

        /// <summary>
        /// WiFi client data is refreshed after the base configuration values, on every
        /// configuration-monitor pass.
        /// </summary>
        protected override void UpdateConfigurationMonitorValues()
        {
            base.UpdateConfigurationMonitorValues();
            UpdateWifiClientsData();
        }
        #endregion Event Handlers

        #region Internal Methods
        /// <summary>
        /// Applies one monitor record from the sector. It sets link state, throughput, RSS, rates
        /// and other status values, and sets configuration fields only when withConfig is true. It
        /// then sends state-machine events in this order: ON unless the link is Init,
        /// RESTORE_REMOTE if the session changed, the event for the link state, and finally a GPS
        /// query.
        /// </summary>
        internal void UpdateMonitorData(LinksCompData data, bool withConfig)
        {
            bool isSessionSent = false;
            LastUpdated = true;
            LinkState = (BLConsts.eCpeStates)data.LinkState;
            WorkingMode = (CpeWorkingModes)data.WorkingMode;
            MgNumber = data.MgNumber;
            // The session comparison has to happen before SessionId is overwritten; it is what
            // later raises RESTORE_REMOTE.
            if(!SessionId.Equals(data.SessionId))
            { 
                isSessionSent = true;   
            }
            SessionId = data.SessionId;

            //Throughputs
            m_tput.DLThroughputRaw = data.BtsEhtTput;
            m_tput.ULThroughputRaw = data.CpeEhtTput;
            // Raw values are kept next to the figures computed by CalculateCurrentEthThroughput.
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
            //We cannot return to normal mode after the unit enabled RSS-Balance mode,
            //because SAiu have currently no interface for sending command "RSS-Balance reset".
            //We trust of indications from units in the Rss-Balance mode state only in MGM case.
            if (data.BtsAntennaType == GlobalConsts.eAntennaType.DUAL_ANTENNA
                 && data.CpeAntennaType == (int)data.BtsAntennaType
                 && (MobilityType != BLConsts.MobilityTypes.MGM
                     || IoC.Get<IRuntimeSettings>().IsRssBalanceIndicationEnabled == true))
            {
                m_rss.RssBalanceBts = data.BtsRssBal;
                m_rss.RssBalanceCpe = data.CpeRssBal;
            }
            else
            {
                m_rss.RssBalanceBts = 0;
                m_rss.RssBalanceCpe = 0;
            }

            // If either the CPE or the BTS lacks asymmetric support, rates come from the byte and
            // frame counters. Otherwise the record's rate block and peak throughputs are used.
            if (!Support.AsymmetricSupported || !m_supportBts.AsymmetricSupported)
            {
                m_txRxRate.RxRateBytes = m_txRxRate.GetRxBytes(data.CpeInBytes);
                m_txRxRate.TxRateBytes = m_txRxRate.GetTxBytes(data.CpeOutBytes);
                m_txRxRate.RxRateFrames = m_txRxRate.GetRxFrames(data.CpeInFrames);
                m_txRxRate.TxRateFrames = m_txRxRate.GetTxFrames(data.CpeOutFrames);
            }
            else
            {
                m_txRxRate.UpdateData(data.TxRxRate);
                m_tput.LimitedPeakDLThroughput = m_tput.CalculateCurrentEthThroughput(data.DLPeakTput);
                m_tput.LimitedPeakULThroughput = m_tput.CalculateCurrentEthThroughput(data.ULPeakTput);
            }

            ((TxRxRateMp) m_txRxRate).RateIndexCpe = data.CpeRateIndex;
            ((TxRxRateMp) m_txRxRate).CurrentCbwIndCpe = data.CpeCurrentCbwInd;
            ((TxRxRateMp) m_txRxRate).IsSgiCpe = data.CpeIsSGI;
            ((TxRxRateMp) m_txRxRate).RateIndex = data.BtsRateIndex;
            ((TxRxRateMp) m_txRxRate).CurrentCbwInd = data.BtsCurrentCbwInd;
            ((TxRxRateMp) m_txRxRate).IsSgi = data.BtsIsSGI;

            _geoInformation.BsaAzimuth = data.BsaAzimuth;

            ((EthernetCpe)m_ethernet).UpdateSyncServiceData(data.SyncEPerf, data.TcPerf);

            //ATPC Block
            _atpc.UpdateAtpcData(data.AtpcStatus);
            m_tput.DLThroughputEst = m_tput.CalculateCurrentEthThroughput(data.DLThroughputEst);
            m_tput.ULThroughputEst = m_tput.CalculateCurrentEthThroughput(data.ULThroughputEst);
            ((EthernetCpe)m_ethernet).LinkQualityDetection.CurrentDownlink = data.LqdCurrentDl;
            ((EthernetCpe)m_ethernet).LinkQualityDetection.CurrentUplink = data.LqdCurrentUl;

            CpeId = data.CpeId;

            if (withConfig)
            {
                //Configuration values (should only be read once since configuration simple)
                m_ipParams.IPAddress = data.Ip;
                Name = data.Name;
                Location = data.Location;
                m_productObj.SerialNumber = data.SerialNumber;
                m_productObj.MacAddress = data.MacAddress;
                Range = data.Range;

                m_tput.DLMaxThroughput = m_tput.CalculateCurrentEthThroughput(data.DLMaxTput);
                m_tput.ULMaxThroughput = m_tput.CalculateCurrentEthThroughput(data.ULMaxTput);
                m_tput.CapacityLimit = data.CapacityLimit;
                //Antenna is not identified
                if (data.CpeAntennaType > 0)
                {
                    m_antenna.AntennaType = (GlobalConsts.eAntennaType) data.CpeAntennaType;
                }
                m_productObj.AggregateCapacity = data.AggregateCapacity;

                // ESPI and 1588TC support update
                ((EthernetCpe)m_ethernet).UpdateSyncServiceSupport(data.SyncESupport, data.TcSupport);
            }
            // Check if counter increments.
            if (data.CpeChangeCounter != m_globalData.MonitorChangesCounter && IsAccessible && IsInitialized)
            {
                m_globalData.MonitorChangesCounter = data.CpeChangeCounter;
                InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_CONFIG_PAGE, SessionId, GlobalConsts.eBusinessLogicTypes.SERVICE_BL);
            }

            m_antenna.AntennaAlignmentState = data.AntennaAlignmentState;

            if (LinkState != BLConsts.eCpeStates.Init)
            {
                SendEvent(CpeRemoteEventID.ON);
            }

            if (isSessionSent)
            {
                SendEvent(CpeRemoteEventID.RESTORE_REMOTE);
            }

            ChangeState(LinkState);
            SendGpsRequest();
        }

        /// <summary>
        /// Called at the end of each monitor update.
        /// </summary>
        private void SendGpsRequest()
        {
            // A GPS query is queued on each monitor update unless GPS is disabled, as the direct
            // unit's GPS monitoring is.
            if (GeoInformation.GpsState == GpsStates.Disabled)
            {
                return;
            }
            InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_GEO_INFO, SessionId, GlobalConsts.eBusinessLogicTypes.SERVICE_BL);
        }

        /// <summary>
        /// Applies the database configuration record for this CPE. Resource counts are updated
        /// twice per direction, first the time-slot values with true, then the resource values with
        /// false.
        /// </summary>
        internal void UpdateConfigData(CpeConfigData data)
        {
            Name = data.Name;
            Location = data.Location;
            CpeId = data.CpeId;
            _numberOfResources.UpdateUpLinkResources(data.UpTs, true);
            _numberOfResources.UpdateDownLinkResources(data.DownTs, true);
            _numberOfResources.UpdateUpLinkResources(data.UpResources, false);
            _numberOfResources.UpdateDownLinkResources(data.DownResources, false);

            ((EthernetCpe)m_ethernet).MIRDownLink = data.DownMir;
            ((EthernetCpe)m_ethernet).MIRUpLink = data.UpMir;

            m_antenna.AntennaTxMode = (GlobalConsts.eAntennaTxMode) data.DualAntennaTxMode;

            // A non-positive mobility type is stored as 1. The level is forced to 0 for fixed and
            // residential HSUs and for non-positive input.
            MobilityType = (BLConsts.MobilityTypes)((data.MobilityType>0)?data.MobilityType:1);                        
            MobilityLevel = (BLConsts.MobilityLevels)((data.MobilityLevel > 0 && !GlobalMethods.IsFixedHsu(MobilityType) && !GlobalMethods.IsResidentialHsu(MobilityType)) ? data.MobilityLevel : 0);
            AirRate = data.RateIndex;

            if (!String.IsNullOrEmpty(data.MacAddrInBts))
            {
                ((ProductDataCpe)m_productObj).AirMacAddressInBts = string.Empty;
                foreach (string macStr in data.MacAddrInBts.Split(new[] { ":" }, StringSplitOptions.RemoveEmptyEntries))
                {
                    // Single-digit MAC octets are padded, so "a:1b" becomes "0a1b". The value is
                    // rebuilt from empty on each call.
                    if (macStr.Length == 1)
                    {
                        ((ProductDataCpe)m_productObj).AirMacAddressInBts += "0" + macStr;
                    }
                    else
                    {
                        ((ProductDataCpe)m_productObj).AirMacAddressInBts += macStr;
                    }
                }
            }

            ((EthernetCpe)m_ethernet).LanPortsConnection = data.LanPortsConnection;
            // This private setter raises a change notification for ServiceCategoryId.
            ServiceCategoryId = data.ServiceCategoryId;
            m_rss.RssHoMobilityThreshold = data.RssHoThreshold;
            HsuResourceType = (BLConsts.HsuResourceTypes)data.ResourceType;
            DelaySensitivity = (BLConsts.HsuDelaySensitivities)data.DelaySensitivity;

            // Update LQD
            if (m_supportBts.LinkQualityDetectionSupported)
            {
                ((EthernetCpe)m_ethernet).LinkQualityDetection.IsEnabled = data.LqdActive == 2;
                ((EthernetCpe)m_ethernet).LinkQualityDetection.BaseDownlink = data.LqdBaseDl;
                ((EthernetCpe)m_ethernet).LinkQualityDetection.BaseUplink = data.LqdBaseUl;
            }

            // Residential units configured with mobility type 1 and more than one slot in either
            // direction trigger auto-configuration through the admin service.
            if (GlobalMethods.IsResidentialHsu(MobilityTypeInCpe) && data.MobilityType == 1 &&
                (data.DownTs > 1 || data.UpTs > 1))
            {
                m_appAdminService.HsuAutoConfigurationRequired(Name, CpeId, 1); // aligned back to one slot each way
            }

            ((EthernetCpe)m_ethernet).PppoeFiltering = (BLConsts.PpoeFiltering)data.PppoeFilter;
            ((EthernetCpe)m_ethernet).DhcpFiltering = (BLConsts.DhcpPpoeFiltering)data.DhcpFilter;
        }

        /// <summary>
        /// Utilization is updated only in Up, Down or CommNetworkEntryWithAuth. In Init, Service
        /// and other states the element keeps its last values.
        /// </summary>
        internal void UpdateUtilMonitorData(SAiuDeviceData data)
        {
            if (LinkState == BLConsts.eCpeStates.Up || LinkState == BLConsts.eCpeStates.Down ||
                LinkState == BLConsts.eCpeStates.CommNetworkEntryWithAuth)
            {
                _utilizationElement.Update(data);
            }
        }

        #region Update Data

        /// <summary>
        /// Replaces the final alignment data with a new object built from the last-report uplink
        /// and downlink throughputs, each converted by AlignmentFinalData.CalculateTput. A missing
        /// attribute leaves that side at its default.
        /// </summary>
        void UpdateAlignmentFinalData()
        {
            _alignmentFinalData = new AlignmentFinalData();

            int tempVal;

            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportUpTput + "0", out tempVal))
            {
                _alignmentFinalData.UplinkTput = AlignmentFinalData.CalculateTput(tempVal);
            }

            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportDownTput + "0", out tempVal))
            {
                _alignmentFinalData.DownlinkTput = AlignmentFinalData.CalculateTput(tempVal);
            }
        }

        /// <summary>
        /// Builds a new polling snapshot from status, report state and the 3x3 step counters. Each
        /// attribute is optional and stays at its default when absent.
        /// </summary>
        void UpdateAlignmentLastReportState()
        {
            _alignmentLastReportData = new AlignmentPollingData();

            int tempVal;
            if (TryExtractIntVal(Results, MibAttributes.AlignmentStatus + "0", out tempVal))
            {
                _alignmentLastReportData.AlignmentStatus = (DeviceAlignmentStatuses)tempVal;
                
            }
            if (TryExtractIntVal(Results, MibAttributes.AlignmentLastReportState + "0", out tempVal))
            {
                _alignmentLastReportData.ReportStat = (AlignmentReportStates) tempVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.Alignment3x3Step + "0", out tempVal))
            {
                _alignmentLastReportData.Alignment3X3Step = tempVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.Alignment3x3TotalSteps + "0", out tempVal))
            {
                _alignmentLastReportData.Alignment3X3TotalSteps = tempVal;
            }
        }
        #endregion

        /// <summary>
        /// Returns a list of slots 1 to SMaxNumOfTimeSlots through the callback. With no downlink
        /// resources yet, a slot is marked per direction when its number is within the available
        /// count. Otherwise TimeSlotR marks slots up to own plus available: with 2 own and 3
        /// available downlink, slots 1 to 5 are marked.
        /// </summary>
        public void GetResourcesPerCpe(INumOfResources availableResources, ResultCallback<IList<ITimeSlot>> callback)
        {
            if (NumOfResources.DownLink == 0)
            {
                callback(new AsyncResponceEventArgs<IList<ITimeSlot>>(Enumerable.Range(1, SMaxNumOfTimeSlots)
                    .Select(a => (ITimeSlot) new TimeSlot(a, a <= availableResources.DownLink,
                                                          a <= availableResources.UpLink, Throughput)).ToList()));
            }
            else
            {
                callback(new AsyncResponceEventArgs<IList<ITimeSlot>>(Enumerable.Range(1, SMaxNumOfTimeSlots)
                    .Select(a => (ITimeSlot)new TimeSlotR(a, a <= NumOfResources.DownLink || a <= NumOfResources.DownLink + availableResources.DownLink,
                    a <= NumOfResources.UpLink || a <= NumOfResources.UpLink + availableResources.UpLink,
                                                      Throughput, NumOfResources.DownLink, NumOfResources.UpLink))
                                                      .ToList()));
            }
        }

        #endregion

        #region IntializeUiData

        /// <summary>
        /// Each read disposes the previous HsuResource and creates a new one, so an instance
        /// obtained earlier is disposed by the next read.
        /// </summary>
        public IHsuResource HsuResources
        {

            get
            {
                if (_hsuResources != null)
                {
                    _hsuResources.Dispose();
                    _hsuResources = null;
                }
                _hsuResources = new HsuResource(Throughput) { IsRegistered = LinkState != BLConsts.eCpeStates.Service };
                return _hsuResources;
            }
        }

        /// <summary>
        /// Accessibility is derived from LinkState: every state except Init counts as accessible.
        /// The setter ignores the assigned value and only raises the change notification.
        /// </summary>
        public override bool IsAccessible
        {
            get { return LinkState != BLConsts.eCpeStates.Init; }
            protected set { OnPropertyChanged(() => IsAccessible); }
        }

        internal bool LastUpdated { get; set; }

        /// <summary>
        /// Casts the shared support object to the CPE support type for the PM and VLAN flags.
        /// </summary>
        SupportCpe SupportInternal
        {
            get { return (SupportCpe)m_support; }
        }

        bool _isInitialized;

        /// <summary>
        /// Set from the CPE_EMS reply and after post-agent parsing. UpdateMonitorData needs it
        /// before it acts on configuration change counters.
        /// </summary>
        public bool IsInitialized
        {
            get { return _isInitialized; }
            private set
            {
                _isInitialized = value;
                OnPropertyChanged(()=> IsInitialized);
            } 
        }

        private HsuUtilizationElement _utilizationElement;

        public IHsuUtilizationElement UtilizationElement
        {
            get { return _utilizationElement; }
        }

        public IQosCpeData Qos { get; private set; }

        private int _serviceCategoryId;
        public int ServiceCategoryId
        {
            get
            {
                return _serviceCategoryId;
            }
            private set
            {
                _serviceCategoryId = value;
                NotifyOfPropertyChange(() => ServiceCategoryId);
            }
        }

        public IServiceCategory CurrentServiceCategory { get; private set; }
        
		/// <summary>
		/// Disposes the HsuResource created by the last HsuResources read, after the base cleanup.
		/// </summary>
		public override void Dispose()
        {
            base.Dispose();
            if (_hsuResources != null)
            {
                _hsuResources.Dispose();
                _hsuResources = null;
            }
        }

        
        /// <summary>
        /// Gets current cpe MobilityType stored in database.
        /// </summary>
        BLConsts.MobilityTypes _mobilityType;
        /// <summary>
        /// Returns the value reported by the unit while the device is accessible and that value is
        /// known. Otherwise it returns the database value. The setter changes only the database
        /// value, so a read right after a set can still return the unit's value.
        /// </summary>
        public BLConsts.MobilityTypes MobilityType 
        { 
            get
            {
                return  (!IsAccessible || _mobilityTypeInCpe == BLConsts.MobilityTypes.Unknown) ? _mobilityType : _mobilityTypeInCpe;
            }
            internal set
            {
                _mobilityType = value;
                OnPropertyChanged(() => MobilityType);
            }
        }

        /// <summary>
        /// Gets current cpe MobilityLevel stored in database.
        /// </summary>
        BLConsts.MobilityLevels _mobilityLevel;
        public BLConsts.MobilityLevels MobilityLevel
        {
            get
            {
                return _mobilityLevel;
            }
            internal set
            {
                _mobilityLevel = value;
                OnPropertyChanged(() => MobilityLevel);
            }
        }

        /// <summary>
        /// Gets current cpe actual MobilityType.
        /// </summary>
        BLConsts.MobilityTypes _mobilityTypeInCpe;
        /// <summary>
        /// A real change also raises a notification for SectorId before the new value is stored.
        /// </summary>
        public BLConsts.MobilityTypes MobilityTypeInCpe
        {
            get
            {
                return _mobilityTypeInCpe;
            }
            internal set
            {
                if (_mobilityTypeInCpe != value)
                {
                    OnPropertyChanged(() => SectorId);
                }
                _mobilityTypeInCpe = value;
                OnPropertyChanged(() => MobilityTypeInCpe);
            }
        }

        /// <summary>
        /// Gets current cpe actual MobilityLevel.
        /// </summary>
        BLConsts.MobilityLevels _mobilityLevelInCpe;
        public BLConsts.MobilityLevels MobilityLevelInCpe
        {
            get
            {
                return _mobilityLevelInCpe;
            }
            internal set
            {
                _mobilityLevelInCpe = value;
                OnPropertyChanged(() => MobilityLevelInCpe);
            }
        }

        public int AirRate
        {
            get;
            internal set;
        }

        AlignmentFinalData _alignmentFinalData;
        AlignmentPollingData _alignmentLastReportData;

		#region IRemoteResource

		HsuResource _hsuResources;

        private BLConsts.HsuResourceTypes _hsuResourceType;

	    /// <summary>
	    /// A residential in-CPE mobility type always reads as ResidentialHsu, whatever was stored.
	    /// ServiceOffStateRemoteAction setting None therefore has no visible effect for such units.
	    /// </summary>
	    public BLConsts.HsuResourceTypes HsuResourceType
        {
            get
            {
                return GlobalMethods.IsResidentialHsu(_mobilityTypeInCpe) ? BLConsts.HsuResourceTypes.ResidentialHsu : _hsuResourceType;
            }
            internal set
            {
                _hsuResourceType = value;
                OnPropertyChanged(() => HsuResourceType);
            }
        }

        BLConsts.HsuDelaySensitivities _delaySensitivity;

        public BLConsts.HsuDelaySensitivities DelaySensitivity
        {
            get
            {
                return _delaySensitivity;
            }
            internal set
            {
                _delaySensitivity = value;
                OnPropertyChanged(() => DelaySensitivity);
            }
        }

		#region Capabilities

        string _allowableChannelsStr;
        /// <summary>
        /// Marks every channel as allowed by setting the allowability string to all ones, then sets
        /// it on the device. It requires the string to have been read first, which only happens on
        /// units that are not high resolution.
        /// </summary>
        public void ResetAllowableChannels()
        {
            BuildAllAllowableChannelsString();
            SetAttributeData(MibAttributes.ChannelAllowabilityStr, _allowableChannelsStr);
            SetDataRequest();
        }

        /// <summary>
        /// Keeps the length and replaces every character, so "0101" becomes "1111".
        /// </summary>
        void BuildAllAllowableChannelsString()
        {
            char[] allowableChars = _allowableChannelsStr.ToCharArray();
            _allowableChannelsStr.For((a, i) => allowableChars[i] = '1');
            _allowableChannelsStr = new string(allowableChars);
        }

        #endregion
		#endregion IRemoteResource

        /// <summary>
        /// Only MGM and PIAA count as mobility devices, judged by the effective MobilityType.
        /// </summary>
        public bool IsMobilityDevice
        {
            get
            {
                return MobilityType == BLConsts.MobilityTypes.MGM || MobilityType == BLConsts.MobilityTypes.PIAA;
            }
        }

        #endregion

        #region Link Actions

        /// <summary>
        /// Handles link-on. It registers DeviceDataUpdated for this session at the proxy address
        /// when a proxy is used, or at the device address otherwise, and then queues CPE_EMS to
        /// start initialization. Without a service it does nothing.
        /// </summary>
        public void LinkOnStateRemoteAction(object[] args)
        {
            if (m_service == null)
            {
                return;
            }

            string tempIp = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;
            
            m_service.ResultsRegistration(Results, tempIp, SessionId, DeviceDataUpdated);
            InsertQueryToQueue(GlobalConsts.eQueryStages.CPE_EMS, SessionId, GlobalConsts.eBusinessLogicTypes.SERVICE_BL);
            
            // This only raises a notification, since accessibility follows LinkState.
            IsAccessible = true;
        }

        /// <summary>
        /// Handles link-off. It deregisters at the same address chosen at registration, resets link
        /// state and measurements, and clears every query stage except a fresh CPE_EMS. It also
        /// drops queued requests and the busy flag, so the next link-on starts initialization from
        /// a clean state.
        /// </summary>
        public void LinkOffStateRemoteAction(object[] args)
        {
            if (m_service == null)
            {
                return;
            }
            m_service.ResultsDeRegistration(m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress, SessionId);
            LinkState = BLConsts.eCpeStates.Init;
            m_tput.Clear();
            m_rss.Clear();
            m_txRxRate.Clear();
            ((EthernetCpe)m_ethernet).Clear();
            m_antenna.AntennaAlignmentState = DeviceAlignmentStatuses.NA;
            // Fixed and residential HSUs keep their MAC address across link loss; other types have
            // it reset to "0".
            if(!GlobalMethods.IsFixedHsu(MobilityType) && !GlobalMethods.IsResidentialHsu(MobilityType))
            {
                m_productObj.MacAddress = "0";
            }
            _queries.Clear();

            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.CPE_EMS, _mibDeviceType, 0);

            IsAccessible = false;
            _isSnmpBusy = false;
            m_requestQueue.Clear();
            SynchlostOccuredInvocator();
            
            _atpc.Supported = false;
            CleanUpAfterFinish();
        }

        public void ServiceOnStateRemoteAction(object[] args)
        {
            // no use
        }

        /// <summary>
        /// Clears the allocated resources and sets the resource type to None when service ends.
        /// </summary>
        public void ServiceOffStateRemoteAction(object[] args)
        {
            _numberOfResources.Clear();
            HsuResourceType = BLConsts.HsuResourceTypes.None;
        }
        #endregion Link Actions

        internal void SendEvent(CpeRemoteEventID p_event)
        {
            SendEvent(p_event, null);
        }

        /// <summary>
        /// Sends the event and runs the state machine at once, so its actions complete before this
        /// returns. Exceptions from the actions are logged, not rethrown.
        /// </summary>
        internal void SendEvent(CpeRemoteEventID p_event, params object[] args)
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

        #region DataSet Queries

        /// <summary>
        /// Of the sector query stages, only the QoS-support stage is handled here; all others are
        /// ignored.
        /// </summary>
        internal void UpdateDataFromSector(
            GlobalConsts.eQueryStages queryStages,
            object results)
        {
            switch (queryStages)
            {
                case GlobalConsts.eQueryStages.Cpe_EMS_QosSupport:
                    UpdateCpeQosData(results);
                    break;
            }
        }

        /// <summary>
        /// Copies only the current link quality detection values from a config record; null input
        /// changes nothing.
        /// </summary>
        private void UpdateCurrentRegisterConfigData(object results)
        {
            if (results != null)
            {
                ((EthernetCpe)m_ethernet).LinkQualityDetection.CurrentDownlink = ((CpeConfigData)results).LqdCurrentDl;
                ((EthernetCpe)m_ethernet).LinkQualityDetection.CurrentUplink = ((CpeConfigData)results).LqdCurrentUl;
            }
        }

        /// <summary>
        /// A null result keeps the previous QoS data.
        /// </summary>
        private void UpdateCpeQosData(object results)
        {
            if (results != null)
            {
                Qos = (IQosCpeData)results;
            }
        }

        /// <summary>
        /// The desired rate index is read with this CPE's id as index, not the "0" suffix used for
        /// single-instance attributes.
        /// </summary>
        void UpdateMobilityService(IDictionary<string, SNMPVariable> dictionary)
        {
            int tempVal = 0;
            if (TryExtractIntVal(dictionary, MibAttributes.CpeDesiredRateIndex + CpeId, out tempVal))
            {
                AirRate = tempVal;
            }
        }

        public void SetRemoteCommunity()
        {
        }

        public void UpdateRemoteStateOnConnectionOff()
        {
        }

        /// <summary>
        /// The ULC device used to look up a manager IP. It is disposed inside its own completion
        /// callback.
        /// </summary>
        ISwuDeviceUlc _ulcDevice;

        /// <summary>
        /// Continues software upgrade after the FTP server start. On success it resolves the
        /// manager IP and then starts the process, or reports a communication problem. On failure
        /// it logs and reports the FTP or firewall message through the callback when one is set.
        /// </summary>
        protected override void StartFtpsCallback(bool succeed, string errMsg)
        {
            if (succeed)
            {
                GetManagerIp("public", (succees, ip) =>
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
                GlobalMethods.Log("StartFtpsCallback: can not start ftp server");
                if (_callbackAction != null)
                {
                    _callbackAction(false, GlobalResource.FtpFailedPortOrFirewall);
                }
            }
        }

        /// <summary>
        /// Uses the BTS route when the CPE and BTS both support upgrade without IP and the BTS
        /// stack is not IPv6. Then it opens BTS security and FTP and answers with the BTS manager
        /// IP synchronously. Otherwise it asks a temporary ULC device built from runtime SNMP
        /// settings, which answers asynchronously.
        /// </summary>
        void GetManagerIp(string community, Action<bool, string> callback)
        {
            IBtsSector bts = IoC.Get<IDataAccess>().Sector.Bts;
            GlobalMethods.Log("Get manager ip of device: " + IpParams.IPAddress);
            if (Support.SwuWithoutIpSupported 
                    && GlobalConsts.IpStack.v6 != bts.IpParams.IPStack
                    && bts.Support.SwuWithoutIpSupported)
            {
                OpenSecurityAndFtpForBts(bts);
                GlobalMethods.Log(IpParams.IPAddress + "start backup without IP");
                callback(true, bts.IpParams.ManagerIP);
            }
            else
            {
                _ulcDevice = new SwuDeviceHsuUlc(m_service, IpParams.IPAddress,
                                                 IoC.Get<IRuntimeSettings>().ReadWriteCommunity,
                                                 IoC.Get<IRuntimeSettings>().SnmpUserName,
                                                 IoC.Get<IRuntimeSettings>().SnmpPassword, "0",
                                                 GlobalConsts.eCommunityType.LOCAL)
                {
                    SnmpMode = IoC.Get<IRuntimeSettings>().SnmpWorkingMode
                };
                _ulcDevice.GetManagerIp(succeed =>
                {
                    GlobalMethods.Log(IpParams.IPAddress + (succeed ? "" : "not ") + "start backup with IP");
                    callback(succeed, _ulcDevice.ManagerIp);
                    _ulcDevice.Dispose();
                });
            }
        }
        #endregion

        #region IDeviceBase

        /// <summary>
        /// These explicit IDeviceBase members forward to the inherited implementations, so calls
        /// made through the interface behave like direct calls.
        /// </summary>
        string IDeviceBase.SessionId
        {
            get { return SessionId; }
        }

        string IDeviceBase.Location
        {
            get { return Location; }
        }

        bool IDeviceBase.HasDataToSet
        {
            get { return HasDataToSet; }
        }

        void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int mibIndex)
        {
            GetDataRequest(interrupt, callback, mibIndex);
        }

        void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString,
                                       ResultCallback<IUIResponse> callback)
        {
            SetHexDataRequest(type, variable, index, bytesString, callback);
        }

        void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
        {
            InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
        }
        #endregion IDeviceBase
    }
}
