/*
 * Implements the BTS-specific steps that turn query replies in `Results` into device state, and
 * that set which table indexes later queries request. Each value is read by looking up an
 * attribute name plus an index string, such as `"0"`, `"1"` or `"101"`. After the agent-version
 * step, `UpdateAgentVersionValues` either raises a license-violation event or continues the query
 * chain. `UpdatePostAgentVersionValues` then reads link limits and product data, builds the
 * channel manager and per-link counters, rebuilds index lists, registers two recurring scheduler
 * actions and queues the first monitor queries. The shared state is `Results`, `_queries`,
 * `_maxNumOfLinks` and `m_productObj`, so the order of these calls decides which limits the index
 * lists are built from.
 */
using System;
using System.Collections.Generic;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.DebugTools;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl
{
    public abstract partial class BtsCommon : CMpDeviceBase, IBts
    {
        /// <summary>
        /// Builds a new `Thresholds` from the remote threshold attributes and then replaces
        /// `m_tresholds`. A positive index is shifted by 100 before it is used as the attribute
        /// suffix, so index 1 reads `PerfMonTxThreshRemote101`. An index of 0 or below is used
        /// unchanged. Because `td` is new on every call, a threshold missing from `Results` keeps
        /// the `Thresholds` default and does not inherit the previous value.
        /// </summary>
        private void UpdatePerfMonThreshRemote(int index)
        {
            int val2 = index;
            if (index > 0)
            {
                val2 = 100 + index;
            }
            int val;
            Thresholds td = new Thresholds();
            // Each of the six fields is set only when its attribute exists and parses as an int.
            // The parsed number is stored as a string.
            if (TryExtractIntVal(Results, (MibAttributes.PerfMonTxThreshRemote + val2), out val))
            {
                td.TslThresh = val.ToString();
            }
            if (TryExtractIntVal(Results, (MibAttributes.PerfMonRxThresh1Remote + val2), out val))
            {
                td.RslThresh_1 = val.ToString();
            }
            if (TryExtractIntVal(Results, (MibAttributes.PerfMonRxThresh2Remote + val2), out val))
            {
                td.RslThresh_2 = val.ToString();
            }
            if (TryExtractIntVal(Results, (MibAttributes.PerfMonBBERThreshRemote + val2), out val))
            {
                td.BberThresh = val.ToString();
            }

            if (TryExtractIntVal(Results, (MibAttributes.PerfMonEthCapacityThreshKbpsRemote + val2), out val))
            {
                td.CapacityThresh = val.ToString();
            }

            if (TryExtractIntVal(Results, (MibAttributes.PerfMonHighTrafficThreshKbpsRemote + val2), out val))
            {
                td.TrafficThresh = val.ToString();
            }

            // Assigned only after all six reads, so `m_tresholds` moves straight from the old
            // object to the fully built one.
            m_tresholds = td;
        }

        /// <summary>
        /// Rebuilds `m_perfMonData` from the performance rows in `Results`. A positive `ifIndex` is
        /// handled entirely by the base class. Otherwise the index comes from the interrupt: remote
        /// interrupts give 101, local ones give 1 and local RF ones give 2. Any other interrupt
        /// leaves `ifIndex` at its original 0 or negative value.
        /// </summary>
        protected override void UpdatePerfMonData(GlobalConsts.eQueryStages stage, BLConsts.eMPBLInterrupts interrupt, int ifIndex)
        {
			if (ifIndex > 0)
            {
                base.UpdatePerfMonData(stage, interrupt, ifIndex);
                return;
            }

            switch (interrupt)
            {
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceReadyRemote:
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceCurrentReadyRemote:
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceDayReadyRemote:   
                    ifIndex = 101;
                    break;
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceReadyLocal:
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceCurrentReadyLocal:
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceDayReadyLocal:
                    ifIndex = 1;
                    break;
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceReadyLocalRf:
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceCurrentReadyLocalRf:
                case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceDayReadyLocalRf:
                    ifIndex = 2;
                    break;
            }
            // Cleared before the stage check, so an unrecognised stage returns with an empty list,
            // not with the previous data.
            this.m_perfMonData.Clear();
            List<string> indexesList;
            string attributeType;
            switch (stage)
            {
                // The current stage reads the single row `ifIndex`; the day stage asks
                // `CreateIndexesList` for 30 entries and the interval stage for 96, each with its
                // own attribute prefix.
                case GlobalConsts.eQueryStages.wm_BpmpMpBasicPerformanceCurrent:
                    indexesList = new List<string> { ifIndex.ToString() };
                    attributeType = MibAttributes.PerfMonCurrent;
                    break;
                case GlobalConsts.eQueryStages.wm_BpmpMpBasicPerformanceDay:
                    indexesList = CreateIndexesList(ifIndex, 30);
                    attributeType = MibAttributes.PerfMonDay;
                    break;
                case GlobalConsts.eQueryStages.wm_BpmpMpBasicPerformanceInterval:
                    indexesList = CreateIndexesList(ifIndex, 96);
                    attributeType = MibAttributes.PerfMonInterval;
                    break;
                default:
                    return;
            }
            // `i` advances only for rows that were accepted. A missing or malformed row therefore
            // shifts the timestamp slot given to `GetPerfMonTimeStamp` for every later row; for
            // example, if the second index is missing, the third row gets slot 1.
            var i = 0;
            foreach (var index in indexesList)
            {
                // Indexes with no entry in `Results` are skipped without logging. Entries whose
                // byte payload is null or not exactly 37 bytes long are logged as a warning and
                // skipped.
                if (Results.ContainsKey(attributeType + index))
                {
                    if ((Results[attributeType + index].ValueBytes != null
                        && Results[attributeType + index].ValueBytes.Length == 37))
                    {
                        // The raw 37-byte buffer is parsed into one record, which then gets its
                        // timestamp from the stage and the running slot number.
                        var val = CompressedDataHelper.ParsePerfBasicTable(Results[attributeType + index].ValueBytes);
                        val.DateAndTime = GetPerfMonTimeStamp(stage, i++);
                        m_perfMonData.Add(val);
                    }
                    else
                    {
                        ErrorLogger.addToLog("Wrong data", "Performance Monitor Day " + index, LogLevel.Warning);
                    }
                }
            }
        }

        /// <summary>
        /// Runs the base handling first, then adds the CPU type and the BTS state, both read from
        /// instance `"0"`.
        /// </summary>
        protected override void UpdateAgentVersionValues()
        {
            base.UpdateAgentVersionValues();

            int cpuType;
            // The CPU type is cast to `eCPUId` only when the attribute parses as an int; otherwise
            // `CpuId` keeps its value.
            if (TryExtractIntVal(Results, MibAttributes.OduCpuType + "0", out cpuType))
            {
                ((ProductDataMp)m_productObj).CpuId = (GlobalConsts.eCPUId)cpuType;
            }

            var stateString = MibAttributes.BtsState + "0";
            int val;
            // `Status` changes only when the state attribute is present and parses. Otherwise the
            // previous status remains and is what the license check below tests.
            if (Results.ContainsKey(stateString) && int.TryParse(Results[stateString].Value, out val))
            {
                Status = (BLConsts.eBtsStates)val;
            }

            // A license violation ends this step with an event, and `RunNextQueryAfterAgent` is
            // not called. The query chain continues from here only when the status is anything
            // else.
            if (this.Status == BLConsts.eBtsStates.LICENSE_VIOLATION_BTS_ON_AIR)
            {
                this.SendEvent(BtsEventID.LicenseViolation);
            }
            else
            {
                this.RunNextQueryAfterAgent();
            }
        }

        /// <summary>
        /// Besides answering the check, this sets the `Ulc` flag in `_mibDeviceType` when
        /// `LinuxSwuSupported` is true. The flag is OR-ed in, so this method never clears it.
        /// </summary>
        protected override bool IsDeviceTypeULC()
        {
            if (Support.LinuxSwuSupported)
            {
                _mibDeviceType |= MibDeviceTypes.Ulc;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Everything runs inside one try block. An exception at any step logs the message and
        /// stack trace and skips all later steps, including the scheduler registrations and the
        /// queued queries near the end.
        /// </summary>
        protected override void UpdatePostAgentVersionValues()
        {
            try
            {
                int val;
                if (TryExtractIntVal(Results, MibAttributes.FrequencyResolution + "0", out val))
                {
                    // Only values above 100 count as high resolution: 100 gives false and 101
                    // gives true. If the attribute is missing, `IsHighResolution` keeps its
                    // earlier value, and that value chooses the channel manager below.
                    this.m_productObj.IsHighResolution = val > 100;
                }
                if (TryExtractIntVal(Results, MibAttributes.NumberOfLinks + "0", out val))
                {
                    // While the debug simulator is active, the device's real link count is stored
                    // in the multiplier and `NumberOfLinks` is replaced by the desired simulated
                    // count.
                    NumberOfLinks = val;
                    //debug,  DeviceSimulator might change NumberOfLins to any range of NumberOfLinks 
                    if (IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive)
                    {
                        IoC.Get<IDebugHsuMultiplier>().RealNumOfHsus = NumberOfLinks;
                        NumberOfLinks = IoC.Get<IDebugHsuMultiplier>().DesiredNumOfHsus;
                    }
                }

                string val2;
                if (TryExtractStringVal(Results, MibAttributes.SerialNumber + "0", out val2))
                {
                    this.m_productObj.SerialNumber = val2;
                }

                // With `MaxNumOfHSUs` present, the link limit comes from the device and the
                // time-slot limit is 63 or 64, depending on `DynamicBandwidthAllocation`. Without
                // it, both limits fall back to 16.
                if (TryExtractIntVal(Results, MibAttributes.MaxNumOfHSUs + "0", out val))
                {
                    MaxNumOfLinks = val;
                    MaxNumOfTimeSlots = this.Support.DynamicBandwidthAllocation ? 63 : 64;
                }
                else
                {
                    MaxNumOfLinks = 16;
                    MaxNumOfTimeSlots = 16;
                }
                // Placed after the link limit is set, because the CPE index lists it builds are
                // sized from `_maxNumOfLinks`.
                UpdateCpeRelatedIndexes();

                if (TryExtractIntVal(Results, MibAttributes.OduSupportExtendedImage + "0", out val))
                {
                    ExtendedImageMode = (GlobalConsts.ExtendedImageSupportModes)val;
                }

                if (TryExtractStringVal(Results, MibAttributes.OduAdmBootVersion + "0", out val2))
                {
                    this.BootRevision = val2;
                }

                // A new channel manager is created on every call, and the property-change
                // notification lets bindings pick up the new instance.
                if (this.m_productObj.IsHighResolution)
                {
                    this.m_channelMngr = new ChannelManagerBtsHR();
                }
                else
                {
                    this.m_channelMngr = new ChannelManagerBts();
                }
                OnPropertyChanged(() => ChannelManager);

                // The resource counter type follows `Gen4Supported`: a percentage form when it is
                // supported, a time-slot count otherwise.
                if (Support.Gen4Supported)
                    this._numberOfResources = new ResourcePercentage();
                else
                    this._numberOfResources = new NumOfTs();

                // One counter per link number, from 1 to `_maxNumOfLinks`, each starting at -1. A
                // limit of 0 leaves the dictionary empty. A negative limit makes the capacity
                // argument throw, and the catch below logs it.
                this.m_cpesChangesCounter = new Dictionary<int, ValueWrapperInt>(this._maxNumOfLinks);
                for (int i = 1; i <= this._maxNumOfLinks; i++)
                {
                    this.m_cpesChangesCounter.Add(i, new ValueWrapperInt(-1, true));
                }

                // `PrepareSwCapabilityAndQueries` runs only when the device does not report
                // software capability support.
                if (!Support.SwCapabilitySupported)
                    this.PrepareSwCapabilityAndQueries();

                // While the simulator is active without full monitoring, only the real links are
                // monitored. Otherwise the count is `NumberOfLinks`, which may already be the
                // simulated count.
                int numOfLinks = NumberOfLinks;
                if (IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive && !IoC.Get<IDebugHsuMultiplier>().IsFullMonitorRequired)
                {
                    numOfLinks = IoC.Get<IDebugHsuMultiplier>().RealNumOfHsus;
                }

                UpdateLinksMonitorIndicies(numOfLinks);

                // The common channel query is activated only for devices that are not high
                // resolution.
                if (!this.m_productObj.IsHighResolution)
                {
                    //Activate common query for mirroring and traffic and monitor...
                    this.ActivateCommonChannelsAttributes();
                }

                // Two recurring actions are registered, both handled by
                // `ServiceScheduleTimerFired`. CPE refresh uses the configured monitor interval
                // and the static monitor uses `STATIC_MONITOR_INTERVAL`.
                this.m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RefreshBtsCpes), m_settings.MonitorInterval, WeakDelegate.From<object>(new Action<object>(this.ServiceScheduleTimerFired)));
                this.m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RefreshBtsStaticMonitor), STATIC_MONITOR_INTERVAL, WeakDelegate.From<object>(new Action<object>(this.ServiceScheduleTimerFired)));

                // Starts the monitor query, unless one is already updating, before the
                // link-config, hub-info and link-statistic queries are queued in that order.
                this.RunMonitor();
                this.GetUpdatedLinkConfigIfPossible();
                this.InsertQueryToQueue(GlobalConsts.eQueryStages.wm_BpmpMpP2pGetHubInfo, base.SessionId);
                this.InsertQueryToQueue(GlobalConsts.eQueryStages.wm_BpmpMpBasicLinkStatisticGet, base.SessionId);

                this.RefreshLocalInfoFile();

                // The Wi-Fi warning action is added to the scheduler last, after the info-file
                // refresh.
                IoC.Get<IDataAccess>().DataLayer.AddWifiWarningToScheduler();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Refreshes the info file for this product ID. Settings are updated from it only when the
        /// refresh reports no error. The updates action is scheduled only when `CheckUpdates` is
        /// true, with null counting as false, and `CheckUpdatesSupported` is also true.
        /// </summary>
        private void RefreshLocalInfoFile()
        {
            bool isError = false;
            var err = GlobalConsts.eErrorsNumbers.nNoErr;

            GlobalConsts.m_Info.Refresh(GlobalConsts.WmuxCompanyInfoName, m_productObj.ProductId, string.Empty, ref isError, ref err);
            if (!isError)
            {
                m_settings.UpdateFromInfoFile(m_productObj.ProductId);
                if (m_settings != null && (m_settings.CheckUpdates ?? false) && m_settings.CheckUpdatesSupported)
                {
                    IoC.Get<IDataAccess>().DataLayer.AddUpdatesToScheduler();
                }
            }
        }

        /// <summary>
        /// Requests the four combo-band attributes for every entry in `_commonBands`, using each
        /// entry's `Index` as the row. An empty `_commonBands` gives an empty index list.
        /// </summary>
        protected void UpdateChangeBandIndexesLists()
        {
            List<string> indexesList = new List<string>();
            foreach (var item in _commonBands)
            {
                indexesList.Add(item.Index.ToString());
            }

            var attributes = new List<string>
                    {
                        MibAttributes.ComboFreqBandId,
                        MibAttributes.ComboBandId,
                        MibAttributes.ComboBandDescription,
                        MibAttributes.ComboBandDefaultCbw
                    };

            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpOduSetFreqGet, attributes, indexesList);
        }

        /// <summary>
        /// Sets the per-CPE index lists for four queries, sized from `_maxNumOfLinks`. Each query
        /// is updated only if it already exists in `_queries`; a query the device does not define
        /// is left alone.
        /// </summary>
        protected void UpdateCpeRelatedIndexes()
        {
            if (this._queries.ContainsKey(GlobalConsts.eQueryStages.wm_BpmpMpBasicCpesSnmpGet))
            {
                // The same 23 per-CPE attributes are used for both the basic CPE get and the WAN
                // CPE-count get.
                List<string> attributes = new List<string>
                    {
                        MibAttributes.CpeNameInBts,
                        MibAttributes.CpeLocationInBts,
                        MibAttributes.CpeNumberOfTs,
                        MibAttributes.MirUpLink,
                        MibAttributes.MirDownLink,
                        MibAttributes.AntennaAirTxMode,
                        MibAttributes.MobilTypeInBts,
                        MibAttributes.MobilLevelInBts,
                        MibAttributes.CpeDesiredRateIndex,
                        MibAttributes.MacAddrInBts,
                        MibAttributes.CpeNumberOfTsUp,
                        MibAttributes.LanPortsConnection,
                        MibAttributes.CpeServiceCategory,
                        MibAttributes.HbsRssHoMobilityThreshold,
                        MibAttributes.HsuNumOfResourcesDl,
                        MibAttributes.HsuNumOfResourcesUl,
                        MibAttributes.HsuResourceType,
                        MibAttributes.HsuDelaySensitivity,
                        MibAttributes.LinkQualityHsuActive,
                        MibAttributes.LinkQualityHsuBaselineDownlink,
                        MibAttributes.LinkQualityHsuBaselineUplink,
                        MibAttributes.LinkQualityHsuCurrentDownlink,
                        MibAttributes.LinkQualityHsuCurrentUplink
                    };

                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicCpesSnmpGet, attributes, CreateIndexesList(this._maxNumOfLinks));
            }

            if (this._queries.ContainsKey(GlobalConsts.eQueryStages.wm_BpmpMpBasicCpeDlAllocationIndicationGet))
            {
                // The downlink allocation indication query needs only the up and down time-slot
                // counts and the resource type for each CPE.
                List<string> attributesD = new List<string> { MibAttributes.CpeNumberOfTs, MibAttributes.CpeNumberOfTsUp, MibAttributes.HsuResourceType };

                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicCpeDlAllocationIndicationGet, attributesD, CreateIndexesList(this._maxNumOfLinks));
            }

            if (this._queries.ContainsKey(GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBcuFramingErrorGet))
            {
                List<string> attributes = new List<string> { MibAttributes.MobilTypeInBts, MibAttributes.MobilLevelInBts };

                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBcuFramingErrorGet, attributes, CreateIndexesList(this._maxNumOfLinks));
            }

            if (this._queries.ContainsKey(GlobalConsts.eQueryStages.wm_BpmpMpBasicWanNumberOfCpesGet))
            {
                List<string> attributes = new List<string>
                    {
                        MibAttributes.CpeNameInBts,
                        MibAttributes.CpeLocationInBts,
                        MibAttributes.CpeNumberOfTs,
                        MibAttributes.MirUpLink,
                        MibAttributes.MirDownLink,
                        MibAttributes.AntennaAirTxMode,
                        MibAttributes.MobilTypeInBts,
                        MibAttributes.MobilLevelInBts,
                        MibAttributes.CpeDesiredRateIndex,
                        MibAttributes.MacAddrInBts,
                        MibAttributes.CpeNumberOfTsUp,
                        MibAttributes.LanPortsConnection,
                        MibAttributes.CpeServiceCategory,
                        MibAttributes.HbsRssHoMobilityThreshold,
                        MibAttributes.HsuNumOfResourcesDl,
                        MibAttributes.HsuNumOfResourcesUl,
                        MibAttributes.HsuResourceType,
                        MibAttributes.HsuDelaySensitivity,
                        MibAttributes.LinkQualityHsuActive,
                        MibAttributes.LinkQualityHsuBaselineDownlink,
                        MibAttributes.LinkQualityHsuBaselineUplink,
                        MibAttributes.LinkQualityHsuCurrentDownlink,
                        MibAttributes.LinkQualityHsuCurrentUplink
                    };

                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicWanNumberOfCpesGet, attributes, CreateIndexesList(this._maxNumOfLinks));
            }
        }

        /// <summary>
        /// Extends the base index lists with BTS tables. Unlike `UpdateCpeRelatedIndexes`, these
        /// calls do not first check whether each query exists in `_queries`.
        /// </summary>
        protected override void UpdateIndexesLists()
        {
            base.UpdateIndexesLists();

            var attributes = new List<string> { MibAttributes.ChannelBwAvailable };
            // One row per supported channel bandwidth, from `NumberOfSupportedCbw`.
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicNetworkStatusGet, attributes, CreateIndexesList(NumberOfSupportedCbw));

            attributes = new List<string> { MibAttributes.MaxTxPower };
            // `m_minDualRateIndex` is stored in the field, not only used here. `MaxTxPower` is
            // requested at that one index only: "200" when `AcSupported` is true, "136" otherwise.
            m_minDualRateIndex = Support.AcSupported ? "200" : "136";
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicNetworkStatusGet, attributes, new List<string>(1) { m_minDualRateIndex });

            attributes = new List<string>
                    {
                        MibAttributes.CpeNameInBts,
                        MibAttributes.CpeLocationInBts,
                        MibAttributes.CpeNumberOfTs,
                        MibAttributes.MirUpLink,
                        MibAttributes.MirDownLink,
                        MibAttributes.AntennaAirTxMode,
                        MibAttributes.MobilTypeInBts,
                        MibAttributes.MobilLevelInBts,
                        MibAttributes.CpeDesiredRateIndex,
                        MibAttributes.MacAddrInBts,
                        MibAttributes.CpeNumberOfTsUp,
                        MibAttributes.LanPortsConnection,
                        MibAttributes.CpeServiceCategory,
                        MibAttributes.HbsRssHoMobilityThreshold,
                        MibAttributes.HsuNumOfResourcesDl,
                        MibAttributes.HsuNumOfResourcesUl,
                        MibAttributes.HsuResourceType,
                        MibAttributes.HsuDelaySensitivity,
                        MibAttributes.LinkQualityHsuActive,
                        MibAttributes.LinkQualityHsuBaselineDownlink,
                        MibAttributes.LinkQualityHsuBaselineUplink,
                        MibAttributes.LinkQualityHsuCurrentDownlink,
                        MibAttributes.LinkQualityHsuCurrentUplink
                    };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicCpesSnmpGet, attributes, CreateIndexesList(this._maxNumOfLinks));

            attributes = new List<string> { MibAttributes.CpeNumberOfTs, MibAttributes.CpeNumberOfTsUp, MibAttributes.HsuResourceType };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicCpeDlAllocationIndicationGet, attributes, CreateIndexesList(this._maxNumOfLinks));

            attributes = new List<string> { MibAttributes.MobilTypeInBts, MibAttributes.MobilLevelInBts };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBcuFramingErrorGet, attributes, CreateIndexesList(this._maxNumOfLinks));

            attributes = new List<string> { MibAttributes.HSSATDDConflictPerCBW };
            // The two low-level hierarchy calls add different attributes to the same query, each
            // indexed by supported channel bandwidth.
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicLowLevelHierarchyGet, attributes, CreateIndexesList(NumberOfSupportedCbw));

            attributes = new List<string> { MibAttributes.AsymmetricCbwMinRatio, MibAttributes.AsymmetricCbwMaxRatio };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicLowLevelHierarchyGet, attributes, CreateIndexesList(NumberOfSupportedCbw));

            attributes = new List<string> { MibAttributes.PerfMonCurrent };
            // The default performance lists use index 1, the same index `UpdatePerfMonData` picks
            // for local interrupts. Current reads row "1", while interval and day ask
            // `CreateIndexesList` for 96 and 30 entries from 1.
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicPerformanceCurrent, attributes, new List<string> { "1" });

            attributes = new List<string> { MibAttributes.PerfMonInterval };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicPerformanceInterval, attributes, CreateIndexesList(1, 96));

            attributes = new List<string> { MibAttributes.PerfMonDay };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicPerformanceDay, attributes, CreateIndexesList(1, 30));

            attributes = new List<string> 
            { 
                MibAttributes.CpeNameInBts,
                MibAttributes.CpeLocationInBts,
                MibAttributes.CpeNumberOfTs,
                MibAttributes.MirUpLink,
                MibAttributes.MirDownLink,
                MibAttributes.AntennaAirTxMode,
                MibAttributes.MobilTypeInBts,
                MibAttributes.MobilLevelInBts,
                MibAttributes.CpeDesiredRateIndex,
                MibAttributes.MacAddrInBts,
                MibAttributes.CpeNumberOfTsUp,
                MibAttributes.LanPortsConnection,
                MibAttributes.CpeServiceCategory,
                MibAttributes.HbsRssHoMobilityThreshold,
                MibAttributes.HsuNumOfResourcesDl,
                MibAttributes.HsuNumOfResourcesUl,
                MibAttributes.HsuResourceType,
                MibAttributes.HsuDelaySensitivity,
                MibAttributes.LinkQualityHsuActive,
                MibAttributes.LinkQualityHsuBaselineDownlink,
                MibAttributes.LinkQualityHsuBaselineUplink,
                MibAttributes.LinkQualityHsuCurrentDownlink,
                MibAttributes.LinkQualityHsuCurrentUplink
            };
            _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicWanNumberOfCpesGet, attributes, CreateIndexesList(_maxNumOfLinks));

            // The service-category tables are indexed only when the support object is a
            // `SupportBts` with the new SLA categories. Both queries use 32 indexes.
            var btsSpecificSupport = this.m_support as SupportBts;
            if (btsSpecificSupport != null && btsSpecificSupport.NewSlaCategoriesSupported)
            {
                attributes = new List<string> 
                { 
                    MibAttributes.ServiceCategoryName,
                    MibAttributes.ServiceCategoryPppoeFilter,
                    MibAttributes.ServiceCategoryDhcpFilter
                };
                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicServiceCategoryIndexPppoeGet, attributes, CreateIndexesList(32));

                attributes = new List<string> 
                { 
                    MibAttributes.ServiceCategoryName,
                    MibAttributes.ServiceCategoryULResources,
                    MibAttributes.ServiceCategoryDLResources,
                    MibAttributes.ServiceCategoryULMir,
                    MibAttributes.ServiceCategoryDLMir,
                    MibAttributes.ServiceCategoryQoSUpQueWeight,
                    MibAttributes.ServiceCategoryQoSDownQueWeight,
                    MibAttributes.ServiceCategoryQoSUpQueMir,
                    MibAttributes.ServiceCategoryQoSDownQueMir,
                    MibAttributes.ServiceCategoryQoSUpTtlMs,
                    MibAttributes.ServiceCategoryQoSDownTtlMs,
                    MibAttributes.ServiceCategoryQoSUpStrict,
                    MibAttributes.ServiceCategoryQoSDownStrict,
                    MibAttributes.ServiceCategoryDelaySensitivity,
                    MibAttributes.ServiceCategoryResourceType,
                    MibAttributes.ServiceCategoryQoSVoIPState,
                    MibAttributes.ServiceCategoryPppoeFilter,
                    MibAttributes.ServiceCategoryDhcpFilter
                };
                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicServiceCategoryPppoeGet, attributes, CreateIndexesList(32));
            }
        }

		/// <summary>
        /// fill failed queries which are device specific BIT queries (e.g. Hbs BIT)
        /// </summary>
        protected override void FillBitFailedQueriesWithAttributes()
        {
            // Fills the HBS CPE BIT query for this device type before the base class fills the
            // common BIT queries.
            _queriesHelper.FillQuery(this._queries, GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBitHbsCpesGet, this._mibDeviceType, 0);

            base.FillBitFailedQueriesWithAttributes();

            // The event is null when nothing has subscribed, so it is raised only after all
            // queries are filled and there is a handler.
            if (HbsBitFailedDetected != null)
            {
                HbsBitFailedDetected();
            }
        }

        /// <summary>
        /// Points the link-monitor attributes at rows 1 to `numOfLinks`. Nothing happens unless
        /// both the hierarchy query and the link-status query exist. The limit is `_maxNumOfLinks`,
        /// or the simulator's desired count when the simulator is active.
        /// </summary>
        protected virtual void UpdateLinksMonitorIndicies(int numOfLinks)
        {
            if (this._queries != null
                && this._queries.ContainsKey(GlobalConsts.eQueryStages.wm_BpmpMpBasicHierarchyGet)
                && this._queries.ContainsKey(GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBcuGetLinkStatus))
            {
                int maxNumOfLinks = this._maxNumOfLinks;
                if (IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive)
                {
                    maxNumOfLinks = IoC.Get<IDebugHsuMultiplier>().DesiredNumOfHsus;
                }
                // A count above the limit logs a warning and leaves every index list as it was.
                // For example, a limit of 16 and a count of 20 logs and returns.
                if (numOfLinks > maxNumOfLinks)
                {
                    ErrorLogger.addToLog(string.Format("Number Of Links is {0} and out of Maximum", numOfLinks), "UpdateLinksMonitorIndicies", LogLevel.Warning);
                    return;
                }

                var indexesList = CreateIndexesList(numOfLinks);
                // In the hierarchy query, only the links-monitor and link-utilisation attributes
                // get the new list, and they get it through the helper.
                foreach (var attribute in this._queries[GlobalConsts.eQueryStages.wm_BpmpMpBasicHierarchyGet].Keys)
                {
                    if (attribute == MibAttributes.LinksMonitorComp || attribute == MibAttributes.LinksUtilMonitorComp)
                    {
                        _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.wm_BpmpMpBasicHierarchyGet, new List<string> { attribute }, indexesList);
                    }
                }

                foreach (var attribute in this._queries[GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBcuGetLinkStatus].Keys)
                {
                    if (attribute == MibAttributes.LinksConfigComp)
                    {
                        // The link-status entry's `Indices` is assigned directly, sharing the same
                        // list object. This changes a value object, not the dictionary, so it is
                        // allowed while enumerating `Keys`.
                        this._queries[GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBcuGetLinkStatus][attribute].Indices = indexesList;
                    }
                }
            }
        }

        /// <summary>
        /// Does the same direct `Indices` assignment as the second loop above, but without the
        /// presence checks or the upper-limit check, so the link-status query must already be in
        /// `_queries`.
        /// </summary>
        protected void UpdateLinkConfigIndices(int numOfLinks)
        {
            var indexesList = CreateIndexesList(numOfLinks);
            foreach (var attribute in this._queries[GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBcuGetLinkStatus].Keys)
            {
                if (attribute == MibAttributes.LinksConfigComp)
                {
                    this._queries[GlobalConsts.eQueryStages.wm_BpmpMpDiagnosticBcuGetLinkStatus][attribute].Indices = indexesList;
                }
            }
        }
		
        /// <summary>
        /// Queues the hierarchy query that drives monitoring. While `_monitorDataUpdating` is set,
        /// it only logs that the monitor is busy and queues nothing.
        /// </summary>
        private void RunMonitor()
        {
            if (_monitorDataUpdating)
            {
                GlobalMethods.Log("monitor is busy!!", false); return;
            }

            this.InsertQueryToQueue(GlobalConsts.eQueryStages.wm_BpmpMpBasicHierarchyGet, this.SessionId);
        }
    }
}
