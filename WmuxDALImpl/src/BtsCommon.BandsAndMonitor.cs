/*
 * Turns raw SNMP results held in Results into band, monitor and state data for a BTS, and hands
 * stored data to callers by interrupt type. Band bytes are first decoded into _commonBands;
 * UpdateBandDetails and ExtendBandData then look bands up by index in that list, so they depend on
 * DecompressBandDataValues having run first. UpdateMonitorValues reads one fixed-layout byte block
 * into status, frequency, link count, counters and rates. When that block or the CPE counters show
 * a change, it queues a ReadLinksData or ReadCpesChanges action on m_service with
 * ServiceScheduleTimerFired as the callback. Most methods catch and log every exception, so a
 * failure part-way leaves earlier assignments in place.
 */
namespace WmuxDALImpl
{
    using System;
    using System.ComponentModel;
    using System.Linq;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using Caliburn.Micro;
    using LogoFX.Data;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALImpl.Holders;
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.DebugTools;
    using WmuxDALImpl.Helpers;
    using ZalmeRio;
    using WmuxDALIntefaces.Interfaces;

    /// <summary>
    /// Base class for BTS CS and MP models.
    /// </summary>
    public abstract partial class BtsCommon: CMpDeviceBase, IBts
    {
        #region Overriden methods
        /// <summary>
        /// Parse the Band data from the pre-loaded bytes we received from SNMP
        /// </summary>
        /// <remarks><see cref="Results"/> contains the mappings of variables to SNMP data</remarks>
        protected virtual void DecompressBandDataValues()
        {
            // Any exception, including a missing key or bad bytes inside ParseBandData, is logged
            // and swallowed; _commonBands may then hold a partly parsed list.
            try
            {
               // Band data is read only from the key with suffix "1"; if that key is absent the
               // existing list is left as it was.
               if (Results.ContainsKey(MibAttributes.CompressedBandData + "1"))
               {
                   byte[] bandData = Results[MibAttributes.CompressedBandData + "1"].ValueBytes;
                   // The list is reused and cleared rather than replaced, because the BandDetails
                   // interrupt hands out this same list reference, and holders of it see the
                   // refreshed content.
                   if (_commonBands == null)
                   {
                       _commonBands = new List<IBand>();
                   }
                   else
                   {
                       _commonBands.Clear();
                   }
                   // Update bands information
                   BtsSnmpParseHelper.ParseBandData(bandData, _commonBands);
               }
            }
            catch (Exception ex)
            {
                // Errors are logged with the stack trace as the first argument and the message as
                // the second.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Update data (the host) about bands.
        /// </summary>
        protected virtual void UpdateBandDetails()
        {
            try
            {
               // Without decoded band data there is nothing to update, so the method returns
               // before reading any combo page result.
               if (_commonBands == null)
                   return;
               // The key uses suffix "0", and the indexer throws if it is absent; the catch below
               // then logs the error and no band is updated.
               string sCurrentBand = Results[MibAttributes.ComboSwitchBand + "0"].Value;
               CurrentBand = new CBand { BandId = sCurrentBand };

               // Only the indices that the combo page query for band id actually returned are
               // visited, so bands without an entry there keep their parsed values.
               var indices = _queries[GlobalConsts.eQueryStages.ComboPage][MibAttributes.ComboBandId].Indices;
               foreach (string index in indices)
               {
                   int indexNum = Convert.ToInt32(index);
                   // First throws when no band has this index; the catch then stops the loop, so
                   // later indices are skipped while bands already visited stay updated.
                   IBand band = _commonBands.First(b => b.Index == indexNum);
                   string sID = Results[MibAttributes.ComboBandId + indexNum].Value;

                   string sDescript = Results[MibAttributes.ComboBandDescription + indexNum].Value;
                   // A band counts as active when its id string equals the current switch band
                   // exactly, e.g. "3" and "3"; the comparison is ordinal and case-sensitive.
                   bool IsActive = sID.Equals(sCurrentBand);

                   band.UpdateProperties(sID, sDescript, IsActive, false);

                   int bw;
                   // The bandwidth is applied only when the value parses; integer division by 1000
                   // drops the remainder, e.g. 20000 becomes 20 and 1500 becomes 1.
                   if(TryExtractIntVal(Results, MibAttributes.ComboBandDefaultCbw + indexNum, out bw))
                   {
                       band.ChannelManager.ChannelBW = bw / 1000;
                   }
               }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        
        /// <summary>
        /// Extends band information.
        /// </summary>
        /// <param name="bandIndex">Index of band.</param>
        private void ExtendBandData(int bandIndex)
        {
            try
            {
                // Throws if no band matches or _commonBands is null; the outer catch logs it and
                // the band is left unchanged.
                IBand band = _commonBands.First(b => b.Index == bandIndex);
                int bw;
                if(TryExtractIntVal(Results, MibAttributes.ComboBandDefaultCbw + bandIndex, out bw))
                {
                    band.ChannelManager.ChannelBW = bw / 1000;
                }

                // A fixed-channel band keeps its operation. Any other band becomes DFS only when
                // the DFS flag reads exactly 1; a value of 0, 2 or a missing key all select ACS.
                if (band.SwitchOperation != BLConsts.eComboSwitchOperations.FixedChannel)
                {
                    int dfsOn;
                    if (TryExtractIntVal(Results, MibAttributes.ComboBandDfsOn + bandIndex, out dfsOn) && (dfsOn == 1))
                    {
                        band.UpdateSwitchOperation(BLConsts.eComboSwitchOperations.Dfs);
                    }
                    else
                    {
                        band.UpdateSwitchOperation(BLConsts.eComboSwitchOperations.Acs);
                    }
                }
                // Both strings start empty, so if the channel manager check or the string lookup
                // fails, BuildChannelsList receives empty default and simulated state strings.
                string defaultChannels = string.Empty;
                string channelStateSimulated = string.Empty;
                
                // The && short-circuits, so the default channels lookup happens only for managers
                // that implement IChannelManagerCommon.
                if ((band.ChannelManager is IChannelManagerCommon) 
                    && TryExtractStringVal(Results, MibAttributes.ComboBandDefaultChannels + bandIndex, out defaultChannels))
                {
                    // The simulated state marks every default channel with '1', one character per
                    // character of defaultChannels, e.g. a 5-character string gives "11111".
                    channelStateSimulated = new string('1', defaultChannels.Length);
                    (band.ChannelManager as IChannelManagerCommon).IsAcsEnabled = true;
                }

                // Each bandwidth entry gets its own channel list, built from the admin state
                // stored for that entry's CbwIndex together with the band's minimum frequency and
                // resolution.
                for (int i = 0; i < band.ChannelManager.CbwList.Count; i++)
                {
                    // The admin state is looked up by CbwIndex, not by loop position, so the
                    // dictionary must hold an entry for every CbwIndex in CbwList or the indexer
                    // throws.
                    string adminState = (band.ChannelManager as ChannelManagerCommon).CbwAdminStates[band.ChannelManager.CbwList[i].CbwIndex];
                    if (band.ChannelManager is IChannelManagerCommon)
                    {
                        // DFS or Fixed Channel
                        (band.ChannelManager as ChannelManagerCommon).CbwList[i].ChannelsList =
                            ChannelManagerCommon.BuildChannelsList(adminState, defaultChannels, channelStateSimulated,
                                band.ChannelManager.MinFrequency, band.ChannelManager.Resolution);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Updates BTS monitor data
        /// </summary>
        /// <remarks>
        /// It is expected that the decoding of the data for the correct byte alignment for the given protocol and/or version has already been determined and the data given
        /// to us is aligned and matches the expected structure as defined by the version (<see cref="m_globalData"/> contains the version. e.g. <seealso cref="GlobalDataBL.Version"/>) and protocol (e.g. <see cref="CBtsBl"/>)
        /// </remarks>
        protected virtual void UpdateMonitorValues()
        {
            try
            {
                // The link count is captured before the monitor block overwrites it, so the event
                // raised below reports the previous count.
                int previousNumberOfLinks = NumberOfLinks;

                // Update ASPE status
                int aspeStatus;
                // The AES status is cast straight to the enum; a number with no named member is
                // still stored.
                if (TryExtractIntVal(Results, MibAttributes.Aes256Status + "0", out aspeStatus))
                {
                    ((SecurityBts)_security).Aes256Status = (BLConsts.Aes256Statuses)aspeStatus;
                }

                // GPS values are parsed into _geoInformation whether or not the monitor block is
                // present.
                GpsDataParseHelper.ParceGpsData(Results, _geoInformation);

                // Update Monitor Comp
                if (Results.ContainsKey(MibAttributes.BtsMonitorComp + "0"))
                {
                    byte[] resultValues = Results[MibAttributes.BtsMonitorComp + "0"].ValueBytes;
                    // Fields up to byte 32 are read unconditionally below, so at least 33 bytes
                    // are required; shorter data is only logged and nothing from the block is
                    // applied.
                    if ((resultValues != null) && (resultValues.Length >= 33))
                    {
                        byte[] resVal = Results[MibAttributes.BtsMonitorComp + "0"].ValueBytes;

                        // Each byte is written as two hex digits and four are joined, which reads
                        // them as one big-endian 32-bit number, e.g. bytes 0x00 0x01 0x02 0x03
                        // give "00010203", which is 66051.
                        string val1 = String.Format("{0:x2}", Convert.ToUInt32(resVal[29].ToString()));
                        string val2 = String.Format("{0:x2}", Convert.ToUInt32(resVal[30].ToString()));
                        string val3 = String.Format("{0:x2}", Convert.ToUInt32(resVal[31].ToString()));
                        string val4 = String.Format("{0:x2}", Convert.ToUInt32(resVal[32].ToString()));
                        uint totalFrames = Convert.ToUInt32(val1 + val2 + val3 + val4, 16);
                        // The total frame count from bytes 29 to 32 is passed to the rate object
                        // with the monitor interval, which computes the change since the previous
                        // reading.
                        m_txRxRate.CalculateTotalFramesDelta(totalFrames, m_settings.MonitorInterval);

                        // Without asymmetric support, byte and frame rates come from the first 16
                        // bytes; with it, they come from the port blocks parsed further down.
                        if (!Support.AsymmetricSupported)
                        {
                            CalculateTrafficCounters(resVal);
                        }
                        // Byte 16 is the BTS state and is cast straight to the enum.
                        Status = (BLConsts.eBtsStates) resVal[16];
                        val1 = String.Format("{0:x2}", Convert.ToUInt32(resVal[17].ToString()));
                        val2 = String.Format("{0:x2}", Convert.ToUInt32(resVal[18].ToString()));
                        val3 = String.Format("{0:x2}", Convert.ToUInt32(resVal[19].ToString()));
                        val4 = String.Format("{0:x2}", Convert.ToUInt32(resVal[20].ToString()));
                        // Convert.ToInt32 with base 16 reads eight hex digits as a signed value,
                        // so "ffffffff" yields -1 rather than a large positive number.
                        m_channelMngr.Frequency = Convert.ToInt32(val1 + val2 + val3 + val4, 16);

                        val1 = String.Format("{0:x2}", Convert.ToUInt32(resVal[21].ToString()));
                        val2 = String.Format("{0:x2}", Convert.ToUInt32(resVal[22].ToString()));
                        // Link count is a 16-bit big-endian value from bytes 21 and 22, e.g. 0x01
                        // 0x02 gives 258.
                        NumberOfLinks = Convert.ToInt32(val1 + val2, 16);

                        // When the debug HSU multiplier simulator is active, the link count is
                        // replaced by its desired count and the device value is discarded.
                        if (IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive)
                        {
                            NumberOfLinks = IoC.Get<IDebugHsuMultiplier>().DesiredNumOfHsus;
                        }

                        val1 = String.Format("{0:x2}", Convert.ToUInt32(resVal[23].ToString()));
                        val2 = String.Format("{0:x2}", Convert.ToUInt32(resVal[24].ToString()));
                        val3 = String.Format("{0:x2}", Convert.ToUInt32(resVal[25].ToString()));
                        val4 = String.Format("{0:x2}", Convert.ToUInt32(resVal[26].ToString()));
                        // Bytes 23 to 26 form the changes counter written into the shared global
                        // data.
                        m_globalData.ChangesCounter = Convert.ToInt32(val1 + val2 + val3 + val4, 16);
                        
                        // The flag is reset before scheduling so one detected change queues one
                        // ReadLinksData action.
                        if (m_globalData.IsChangesCounterChanged)
                        {
                            m_globalData.IsChangesCounterChanged = false;
                            // The id combines the action name with the current millisecond (0 to
                            // 999) to tell scheduled entries apart; two ids made in the same
                            // millisecond are equal.
                            string id = string.Format("{0}_{1}", BLConsts.eMpScheduleActions.ReadLinksData, DateTime.Now.Millisecond);
                           
                            SchedulerData nextData = new SchedulerData(BLConsts.eMpScheduleActions.ReadLinksData) { Id = id };

                            // The callback is wrapped by WeakDelegate.From before it is given to
                            // the scheduler.
                            Action<object> action = WeakDelegate.From(new Action<object>(ServiceScheduleTimerFired));

                            m_service.AddActionToScheduler(nextData, 1000, action);
                        }

                        val1 = String.Format("{0:x2}", Convert.ToUInt32(resVal[27].ToString()));
                        val2 = String.Format("{0:x2}", Convert.ToUInt32(resVal[28].ToString()));
                        // Bytes 27 and 28 give the current asymmetric ratio as a 16-bit big-endian
                        // value.
                        m_asymmetricConfig.CurrentRatio = Convert.ToInt32(val1 + val2, 16);

                        // Port rates are parsed only with asymmetric support; that branch reads
                        // port blocks starting at byte 33, so it needs data longer than the
                        // 33-byte minimum.
                        if (Support.AsymmetricSupported)
                        {
                            // SAR Levels for LAN1, LAN2 and Air separately.
                            CTxRxRate rates;
                            // Data longer than 81 bytes carries separate blocks at offsets 33, 50
                            // and 66 for both ports, LAN1 and LAN2.
                            if (resVal.Length > 81)                                  
                            {
                                rates = BtsSnmpParseHelper.ParseRxTxValues(new List<EthPortRates>
                                                                           {
                                                                               new EthPortRates {ParseIndex = 33, Port = EthPorts.Both},
                                                                               new EthPortRates {ParseIndex = 50, Port = EthPorts.Lan1},
                                                                               new EthPortRates {ParseIndex = 66, Port = EthPorts.Lan2}
                                                                           }, resVal);
                            }
                            else
                            {
                                // Shorter data has only the block at 33, so it is used for both
                                // the combined entry and LAN1, and no LAN2 entry is added.
                                rates = BtsSnmpParseHelper.ParseRxTxValues(new List<EthPortRates>
                                                                           {
                                                                               new EthPortRates {ParseIndex = 33, Port = EthPorts.Both},
                                                                               new EthPortRates {ParseIndex = 33, Port = EthPorts.Lan1}
                                                                           }, resVal);
                            }       

                            m_txRxRate.UpdateData(rates);

                            // The ODU set mode at byte 49 is stored only when it differs, and only
                            // then is a change raised for ReadOnlyModeState, so listeners are not
                            // notified on every poll.
                            if (Support.SpectrumSupported)
                            {
                                var odu = (GlobalConsts.eOduSetModes)resVal[49];
                                if (m_globalData.OduSetMode != odu)
                                {
                                    m_globalData.OduSetMode = odu;
                                    OnPropertyChanged(() => ReadOnlyModeState);
                                }
                            }
                        }

                        // SyncE performance. Format: 1 - ok, 2 - bad
                        if (resVal.Length > 82)
                        {
                            ((EthernetBts)m_ethernet).SyncEPerformance = (BLConsts.SyncSrvSyncEPerfStates)resVal[82];
                        }

                        // The scan normally covers NumberOfLinks; with the simulator active and no
                        // full monitor required, it covers the real HSU count instead, so
                        // simulated extra links are not scanned.
                        int scanIndicator = NumberOfLinks;
                        
                        if (IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive && !IoC.Get<IDebugHsuMultiplier>().IsFullMonitorRequired)
                        {
                            scanIndicator = IoC.Get<IDebugHsuMultiplier>().RealNumOfHsus;
                        }

                        // Scan all indices and mark active ones.
                        UpdateLinksMonitorIndicies(scanIndicator);

                        // The event is raised only when subscribers exist, and it carries the link
                        // count from before this update.
                        if (BtsDataUpdated != null)
                        {
                            var args = new BtsDataUpdatedEventArgs(GlobalConsts.eQueryStages.LinksMonitor) { NumberOfLinks = previousNumberOfLinks };
                            BtsDataUpdated(this, args);
                        }

                        // The state change is applied last, after all monitor fields and the links
                        // scan have been updated.
                        ChangeState(Status);
                        GlobalMethods.Log("BTS monitor data updated.");
                    }
                    else
                    {
                        ErrorLogger.addToLog("Wrong data", "UpdateMonitorValues", LogLevel.Error);
                    }
                }

                // CPE counters are handled separately and are read even when the monitor block is
                // absent or too short.
                if (Results.ContainsKey(MibAttributes.CpesChangesCounter + "0"))
                {
                    byte[] resultValues = Results[MibAttributes.CpesChangesCounter + "0"].ValueBytes;
                    if (resultValues != null)
                    {
                        // One counter byte is required per possible link; fewer than
                        // _maxNumOfLinks bytes is logged as invalid and nothing is compared.
                        if (resultValues.Length >= _maxNumOfLinks)
                        {
                            var changedIndicies = new List<string>();
                            // Link indices run from 1 while bytes run from 0, so link i is
                            // compared with byte i-1, e.g. a change in byte 4 adds index "5".
                            for (int i = 1; i <= _maxNumOfLinks; i++)
                            {
                                // Find indicies whose counter has changed
                                if (BasicValueWrapper.IsValueChanged(m_cpesChangesCounter[i], resultValues[i - 1]))
                                {
                                    changedIndicies.Add(i.ToString());
                                }
                            }
                            // A ReadCpesChanges action is queued only when at least one index
                            // changed, and it carries those indices as strings in Data.
                            if (changedIndicies.Count > 0)
                            {
                                // Add current query to read the changed indicies.
                                Action<object> action = WeakDelegate.From(new Action<object>(ServiceScheduleTimerFired));
                                m_service.AddActionToScheduler
                                    (
                                    new SchedulerData(BLConsts.eMpScheduleActions.ReadCpesChanges)
                                        {
                                            Id = BLConsts.eMpScheduleActions.ReadCpesChanges + "_" + DateTime.Now.Millisecond,
                                            Data = changedIndicies
                                        },
                                    1000, action
                                    );
                            }
                        }
                        else
                        {
                            ErrorLogger.addToLog("CPE changes counter too small.", "Invalid data received",
                                                 LogLevel.Error);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets only the BTS state, read as decimal text from the BtsState key with suffix "0";
        /// nothing is changed when the key is absent or the text is not an integer.
        /// </summary>
        private void UpdateRestrictedMonitorValues()
        {
            string btsStateKey = MibAttributes.BtsState + "0";
            int btsState;
            // Unlike the other readers there is no try/catch here; TryParse and the key check keep
            // this path from throwing on bad text.
            if (Results.ContainsKey(btsStateKey) && int.TryParse(Results[btsStateKey].Value, out btsState))
            {
                Status = (BLConsts.eBtsStates)btsState;
                ChangeState(Status);
            }
        }

        /// <summary>
        /// Reads four big-endian 32-bit counters from the first 16 bytes of the monitor block:
        /// received bytes, transmitted bytes, received frames and transmitted frames, in that
        /// order. Each raw counter goes through the matching Get method on m_txRxRate before the
        /// rate property is set. The caller checks that the array has at least 33 bytes before
        /// calling this.
        /// </summary>
        private void CalculateTrafficCounters(byte[] resValues)
        {
            //Received Bytes:
            string val1 = String.Format("{0:x2}", Convert.ToUInt32(resValues[0]));
            string val2 = String.Format("{0:x2}", Convert.ToUInt32(resValues[1]));
            string val3 = String.Format("{0:x2}", Convert.ToUInt32(resValues[2]));
            string val4 = String.Format("{0:x2}", Convert.ToUInt32(resValues[3]));
            // Bytes 0 to 3 joined as hex, e.g. 0x00 0x00 0x10 0x00 give "00001000", which is 4096.
            m_txRxRate.RxRateBytes = m_txRxRate.GetRxBytes(Convert.ToUInt32((val1 + val2 + val3 + val4), 16));

            //Transmit Byte:
            val1 = String.Format("{0:x2}", Convert.ToUInt32(resValues[4]));
            val2 = String.Format("{0:x2}", Convert.ToUInt32(resValues[5]));
            val3 = String.Format("{0:x2}", Convert.ToUInt32(resValues[6]));
            val4 = String.Format("{0:x2}", Convert.ToUInt32(resValues[7]));
            m_txRxRate.TxRateBytes = m_txRxRate.GetTxBytes(Convert.ToUInt32((val1 + val2 + val3 + val4), 16));

            //Received Frames:
            val1 = String.Format("{0:x2}", Convert.ToUInt32(resValues[8]));
            val2 = String.Format("{0:x2}", Convert.ToUInt32(resValues[9]));
            val3 = String.Format("{0:x2}", Convert.ToUInt32(resValues[10]));
            val4 = String.Format("{0:x2}", Convert.ToUInt32(resValues[11]));
            m_txRxRate.RxRateFrames = m_txRxRate.GetRxFrames(Convert.ToUInt32(val1 + val2 + val3 + val4, 16));

            //Transmitt Frames:
            val1 = String.Format("{0:x2}", Convert.ToUInt32(resValues[12]));
            val2 = String.Format("{0:x2}", Convert.ToUInt32(resValues[13]));
            val3 = String.Format("{0:x2}", Convert.ToUInt32(resValues[14]));
            val4 = String.Format("{0:x2}", Convert.ToUInt32(resValues[15]));
            m_txRxRate.TxRateFrames = m_txRxRate.GetTxFrames(Convert.ToUInt32(val1 + val2 + val3 + val4, 16));
        }

        /// <summary>
        /// Activates/deactivates links monitor queries.
        /// </summary>
        /// <param name="activate">Indicates whether to activate (true) or deactivate (false).</param>
        private void ActivateLinksMonitor(bool activate)
        {
            // These three monitor items belong to the LinksMonitor stage and are switched on or
            // off together.
            List<string> queryItems = new List<string> 
                                       {
                                           MibAttributes.LinksMonitorComp,
                                           MibAttributes.LinksUtilMonitorComp,
                                           MibAttributes.BtsUtilMonitorComp
                                       };
            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.LinksMonitor, queryItems, activate);

            // The links configuration item is in a separate query stage, so it needs its own
            // activation call with the same flag.
            queryItems = new List<string> { MibAttributes.LinksConfigComp };
            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.LinksConfig, queryItems, activate);
        }
        #endregion Overriden methods
        #region IBtsController Members
        
        /// <summary>
        /// Gets the instance of response object.
        /// </summary>
        /// <param name="dataType">Type of interrupt.</param>
        /// <returns>Instance of objects.</returns>
        protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType)
        {
            object retObj;
            // The default label sits in the middle, but C# matches every case label wherever it
            // appears, so the cases below default are still selected and only unmatched types fall
            // through to the base class.
            switch (dataType)
            {
                case BLConsts.eMPBLInterrupts.ConnectionConf:
                    // Connection configuration gives clones of four models, matching the initial
                    // capacity of 4, so callers cannot change this object's state through them.
                    var simpleQueueData = new Dictionary<BLConsts.eConfigPages, IModel>(4);
                    simpleQueueData.Add(BLConsts.eConfigPages.License, (IModel)m_antenna.Clone());
                    // The channel manager is cast to the high-resolution or the standard type
                    // according to the product, and the cast throws if the stored manager is the
                    // other type.
                    if (m_productObj.IsHighResolution)
                    {
                        simpleQueueData.Add(BLConsts.eConfigPages.System, (IModel)((ChannelManagerBtsHR)m_channelMngr).Clone());
                    }
                    else
                    {
                        simpleQueueData.Add(BLConsts.eConfigPages.System, (IModel)((ChannelManagerBts)m_channelMngr).Clone());
                    }
                    simpleQueueData.Add(BLConsts.eConfigPages.IpParams, (IModel)m_ipParams.Clone());
                    simpleQueueData.Add(BLConsts.eConfigPages.ConnectionConfig, (IModel)m_system.Clone());
                    retObj = simpleQueueData;
                    break;

                // The working queue always holds system info, channel manager, license, IP,
                // product, date/time, Ethernet, radar events and RADIUS pages; the other pages are
                // added only when their feature is supported.
                case BLConsts.eMPBLInterrupts.InitWorkingQueue:
                    var wrkQueueData = new Dictionary<BLConsts.eConfigPages, IModel>();
                    wrkQueueData.Add(BLConsts.eConfigPages.SystemInfo, (IModel)m_system.Clone());

                    if (m_productObj.IsHighResolution)
                    {
                        wrkQueueData.Add(BLConsts.eConfigPages.System, (IModel)((ChannelManagerBtsHR)m_channelMngr).Clone());
                    }
                    else
                    {
                        wrkQueueData.Add(BLConsts.eConfigPages.System, (IModel)((ChannelManagerBts)m_channelMngr).Clone());
                    }
                    wrkQueueData.Add(BLConsts.eConfigPages.License, (IModel)m_antenna.Clone());
                    wrkQueueData.Add(BLConsts.eConfigPages.IpParams, (IModel)m_ipParams.Clone());
                    wrkQueueData.Add(BLConsts.eConfigPages.Product, (IModel) ((ProductDataMp)m_productObj).Clone());
                    wrkQueueData.Add(BLConsts.eConfigPages.DateTime, (IModel)m_dateTime.Clone());
                    wrkQueueData.Add(BLConsts.eConfigPages.EthData, (IModel)((EthernetBts)m_ethernet).Clone());
                    // Each page key can be added only once; Dictionary.Add throws on a duplicate
                    // key.
                    if (SupportInternal.HssSupported)
                    {
                        wrkQueueData.Add(BLConsts.eConfigPages.Hss, (IModel)m_hssData.Clone());
                    }

                    wrkQueueData.Add(BLConsts.eConfigPages.RadarDetectionEvents, (IModel)_falseRadarData.Clone());

                    if (SupportInternal.VlanSuppoted)
                    {
                        wrkQueueData.Add(BLConsts.eConfigPages.Vlan, (IModel)m_vlanManagement.Clone());
                        wrkQueueData.Add(BLConsts.eConfigPages.BtsGlobalData, (IModel)_globalDataBts.Clone());
                    }

                    if (SupportInternal.AsymmetricSupported)
                    {
                        wrkQueueData.Add(BLConsts.eConfigPages.Asymmetric, (IModel)m_asymmetricConfig.Clone());
                    }

                    if (SupportInternal.Aes256FeatureSupported
                        || SupportInternal.SecurityModeSupported
                        || SupportInternal.Athenticator8021XSupported)
                    {
                        wrkQueueData.Add(BLConsts.eConfigPages.Security, (IModel)_security.Clone());
                    }

                    wrkQueueData.Add(BLConsts.eConfigPages.RadiusDotx, (IModel)((IClonable<IRadiusBase>)RadiusAuthenticationDotx).Clone());
                            
                    if (SupportInternal.MultiUserSnmpSupported)
                    {
                        wrkQueueData.Add(BLConsts.eConfigPages.AccountManagement, (IModel)_managementData.Clone());
                    }

                    // WiFi details are added only when WiFi is supported and its power mode is not
                    // Off.
                    if (SupportInternal.WifiSupported)
                    {
                        if(Ethernet.WiFiPowerMode != WiFiPowerModes.Off)
                            wrkQueueData.Add(BLConsts.eConfigPages.WiFiDetails, (IModel) _wiFiConfig.Clone());
                    }

                    retObj = wrkQueueData;

                    break;

                // Unlike the cloned pages above, this case and several below return the stored
                // objects themselves, so callers share them with this instance.
                case BLConsts.eMPBLInterrupts.GetNumberOfResources:
                    retObj = _numberOfResources;
                    break;

                case BLConsts.eMPBLInterrupts.VLANConf:
                    retObj = ((IClonable<IVlanConfig>)m_vlanConfig).Clone();
                    break;

                case BLConsts.eMPBLInterrupts.AssociatedCPES:
                    retObj = _registeredIndicies;
                    break;

                case BLConsts.eMPBLInterrupts.LevelStructure:
                    retObj = _mobilityLevelsStructure;
                    break;

                case BLConsts.eMPBLInterrupts.AssociatedHscs:
                    retObj = m_hssData.NumberOfAssociatedHscs;
                    break;

                case BLConsts.eMPBLInterrupts.EthernetHsc:
                    retObj = m_hssData.EthernetHSCes;
                    break;

                case BLConsts.eMPBLInterrupts.NumberOfDiscoveredOdus:
                    retObj = m_hssData.NumberOfDiscoveredOdus;
                    break;

                case BLConsts.eMPBLInterrupts.HsuDiscoveryStatus:
                    retObj = m_hssData.HssDiscoveryData;
                    break;

                // Interrupt types not handled here go to the base class.
                default:
                    retObj = base.GetResponseDataObject(dataType);
                    break;
                case BLConsts.eMPBLInterrupts.AutomaticRealignment:
                    retObj = _automaticRealignmentConf.Clone();
                    break;
                // The band list is returned by reference, so it is cleared and refilled in place
                // when band data is decoded again.
                case BLConsts.eMPBLInterrupts.BandDetails:
                    retObj = _commonBands;
                    break;
                case BLConsts.eMPBLInterrupts.VlanBridgeTableFullSize:
                    retObj = m_bridgeTableCounter;
                    break;
                case BLConsts.eMPBLInterrupts.VlanBridgeTableItems:
                    retObj = m_bridgeTableItems;
                    break;
            }

            return retObj;
        }
        #endregion IBtsController Members

    }
}
