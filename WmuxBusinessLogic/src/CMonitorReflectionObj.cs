/*
 * Holds the monitoring state that every product variant of the monitor reflection shares: the TDM
 * quality shown for the far side, and a sliding window of Ethernet throughput samples with their
 * minimum and maximum. The constructor subscribes to four events of the ODU reflection manager.
 * Quality events call the virtual calculateTDMQuality and then raise this object's
 * TDMQualityUpdated. Throughput events refresh the master remaining rates, scale the raw value,
 * pass it through validateMinMaxEthThroughput and add it to the window. Subclasses supply the
 * calculations and the rate bounds. Disposing with disposing true unsubscribes and frees the
 * shared state, and a MonitorStopped event resets the readings to "evaluating".
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections.Generic;
    using WmuxCommonCS;
    using System.Collections;

    /// <summary>
    /// Monitor Reflection object class
    /// </summary>
    public abstract class CMonitorReflectionObj : CReflectionObj
    {
        /// <summary>
        /// Guards against running kill and the base disposal twice.
        /// </summary>
        private bool m_disposed;

        ////////////////////////////////////////////////////////////////
        // Attributes
        ////////////////////////////////////////////////////////////////
        /// <summary>
        /// TDM Quality Updated event handler
        /// </summary>
        /// <param name="p_communityType">Local/Remote</param>
        public delegate void TDMQualityUpdatedEventHandler(GlobalConsts.eCommunityType p_communityType);
        /// <summary>
        /// TDM Quality Updated event
        /// </summary>
        public event TDMQualityUpdatedEventHandler TDMQualityUpdated;

        #region Monitoring
        /// <summary>
        /// the value returned in case that remote reading is unavailable and the local device is still evaluating the RemoteTDMQuality
        /// </summary>
        protected Int32 m_TDMQualityValue;
        /// <summary>
        /// Evaluation quality for the far side. TDMQuality returns it while m_isTDMEvaluated is
        /// true.
        /// </summary>
        private Int32 m_TDMQualityEvalValue;
        /// <summary>
        /// Chooses which value TDMQuality returns: true selects the evaluation value, false selects
        /// m_TDMQualityValue.
        /// </summary>
        protected Boolean m_isTDMEvaluated;
        private Double m_minEthernetThroughput;
        private Double m_maxEthernetThroughput;
        private Double m_currentEthTroughput;
        /// <summary>
        /// A window of at most NUM_OF_MIN_MAX_ETH_THROUGHPUT_VALUES throughput samples, stored as
        /// boxed doubles. The oldest sample is removed from the front when the window is full.
        /// </summary>
        private ArrayList m_minMaxEthThroughputValues;
        /// <summary>
        /// The master list of remaining rates, replaced from the manager on each throughput update
        /// for this community. The subclasses read their bounds from it.
        /// </summary>
        protected List<Double> m_remainingRatesMaster;

        /// <summary>
        /// TDM Evaluating Value
        /// ODU return -1 for this value
        /// </summary>
        protected const int TDM_EVALUATING_VALUE = -1;

        /// <summary>
        /// NUM OF MIN MAX ETH THROUGHPUT VALUES
        /// </summary>
        protected const int NUM_OF_MIN_MAX_ETH_THROUGHPUT_VALUES = 60;

        /// <summary>
        /// MIN MAX ETH THROUGHPUT VALUES BASE INDEX
        /// </summary>
        protected const int MIN_MAX_ETH_THROUGHPUT_VALUES_BASE_INDEX = 0;

        #endregion Monitoring

        /// <summary>
        /// Num of trunks in local aggregation
        /// </summary>
        internal const int NUM_OF_TRUNKS_3xTDM = 3;

        /// <summary>
        /// Num of trunks in local aggregation
        /// </summary>
        internal const int NUM_OF_TRUNKS_4xTDM = 4;




        /// <summary>
        /// Gets and Sets TDM Backup State param
        /// </summary>
        /// <param name="p_index">Index</param>
        /// <returns></returns>
        public abstract CTDMBackupState TDMBackupState(Int32 p_index);

        /// <summary>
        /// Sets TDM Backup Mode param
        /// </summary>
        /// <param name="p_index">Index</param>
        /// <param name="Value">Requested mode</param>
        public abstract void set_TDMBackupMode(Int32 p_index, CTDMBackupState.eTDMBackupModes Value);

        /// <summary>
        /// Sets TDM Backup Link param
        /// </summary>
        public abstract CTDMBackupState.eTDMBackupLinks SetTDMBackupLinkMode { set;}

        /// <summary>
        /// Gets TDM quality value.
        /// <para>If the TDM Quality is -1, show "?".</para>
        /// <para>Otherwise, the TDM Quality will presented by the protocol</para>
        /// </summary>
        public abstract String TDMQualityDisplay { get;}
        /// <summary>
        /// Gets TDM quality value for evaluation
        /// </summary>
        public abstract String TDMQualityDisplayEval { get; }
        /// <summary>
        /// Gets TDM quality value for current
        /// </summary>
        public abstract String TDMQualityDisplayCurrent { get;}
        /// <summary>
        /// CalculateTDMQualityForCurrent
        /// </summary>
        /// <param name="p_currentBlocks">Blocks</param>
        /// <param name="p_currentDrops">Drops</param>
        public abstract void CalculateTDMQualityForCurrent(Double p_currentBlocks, UInt32 p_currentDrops);
        /// <summary>
        /// RemaingRates 
        /// </summary>
        public abstract List<Double> RemaingRates { get;}
        /// <summary>
        /// getMaxRemainingRateValue
        /// </summary>
        /// <returns></returns>
        protected abstract Double getMaxRemainingRateValue();
        /// <summary>
        /// getMinRemainingRateValue
        /// </summary>
        /// <returns></returns>
        protected abstract Double getMinRemainingRateValue();
        
        ////////////////////////////////////////////////////////////////
        // Constructor
        ////////////////////////////////////////////////////////////////
        /// <summary>
        /// CMonitorReflectionObj constructor
        /// </summary>
        /// <param name="p_ODUReflectionManager">ODUReflectionManager object</param>
        /// <param name="p_isLocal">Local/Remote</param>
        public CMonitorReflectionObj(CODUReflectionManager p_ODUReflectionManager, Boolean p_isLocal)
            : base(p_ODUReflectionManager, p_isLocal)
        {
            try
            {
                // The sample list must exist before the handlers are attached, because a
                // throughput event adds to it.
                InitMinMaxEthThroughputValues();
                // addHandlers is virtual and is called from this constructor, so a subclass
                // override runs before the subclass constructor body.
                addHandlers();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Dispose this object
        /// </summary>
        /// <param name="disposing">True if disposing was already called, otherwise false</param>
        protected override void Dispose(Boolean disposing)
        {
            try
            {
                if (!m_disposed)
                {
                    // Unsubscribing and freeing happen only on an explicit dispose. The base
                    // disposal runs in both cases.
                    if (disposing)
                    {
                        kill();
                    }
                    base.Dispose(disposing);
                    m_disposed = true;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// addHandlers
        /// </summary>
        protected virtual void addHandlers()
        {
            try
            {
                // With no manager there is nothing to subscribe to, so no monitoring events will
                // arrive.
                if (m_ODUManager != null)
                {
                    ((CODUReflectionManager)m_ODUManager).TDMQualityUpdated += new CODUReflectionManager.TDMQualityUpdatedEventHandler(ODUManager_TDMQualityUpdated);
                    ((CODUReflectionManager)m_ODUManager).TDMEvalQualityUpdated += new CODUReflectionManager.TDMEvalQualityUpdatedEventHandler(ODUManager_TDMEvalQualityUpdated);

                    ((CODUReflectionManager)m_ODUManager).EthThroughputUpdated += new CODUReflectionManager.EthThroughputUpdatedEventHandler(ODUManager_EthTroughputUpdated);

                    ((CODUReflectionManager)m_ODUManager).MonitorStopped += new CODUReflectionManager.MonitorStoppedEventHandler(ODUManager_MonitorStopped);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// removeHandlers
        /// </summary>
        private void removeHandlers()
        {
            try
            {
                // Removing with a new delegate of the same target and method cancels the
                // subscription made in addHandlers.
                if (m_ODUManager != null)
                {
                    ((CODUReflectionManager)m_ODUManager).TDMQualityUpdated -= new CODUReflectionManager.TDMQualityUpdatedEventHandler(ODUManager_TDMQualityUpdated);
                    ((CODUReflectionManager)m_ODUManager).TDMEvalQualityUpdated -= new CODUReflectionManager.TDMEvalQualityUpdatedEventHandler(ODUManager_TDMEvalQualityUpdated);

                    ((CODUReflectionManager)m_ODUManager).EthThroughputUpdated -= new CODUReflectionManager.EthThroughputUpdatedEventHandler(ODUManager_EthTroughputUpdated);

                    ((CODUReflectionManager)m_ODUManager).MonitorStopped -= new CODUReflectionManager.MonitorStoppedEventHandler(ODUManager_MonitorStopped);

                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// resetParameters
        /// </summary>
        private void resetParameters()
        {
            try
            {
                // Reset
                m_TDMQualityValue = TDM_EVALUATING_VALUE;
                // Both quality values go back to -1 (evaluating), and m_isTDMEvaluated is set so
                // that TDMQuality returns the evaluation value, -1, until new readings arrive.
                m_TDMQualityEvalValue = TDM_EVALUATING_VALUE;
                m_isTDMEvaluated = true;
                m_minEthernetThroughput = 0;
                m_maxEthernetThroughput = 0;
                m_currentEthTroughput = 0;

                // The window is emptied but kept, so sampling can resume after a stop.
                if (m_minMaxEthThroughputValues != null)
                {
                    m_minMaxEthThroughputValues.Clear();
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// freeResources
        /// </summary>
        protected virtual void freeResources()
        {
            try
            {
                resetParameters();

                // Unlike a stop, freeing also drops the master rates and the window itself. A
                // later throughput sample then finds no window and updates no minimum or maximum.
                m_remainingRatesMaster = null;

                if (m_minMaxEthThroughputValues != null)
                {
                    m_minMaxEthThroughputValues.Clear();
                    m_minMaxEthThroughputValues = null;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// kill
        /// </summary>
        private void kill()
        {
            try
            {
                // Handlers are removed first, so no event can refill the state while it is being
                // freed.
                removeHandlers();
                freeResources();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// This method should allways be ovveriden because we do not know what objects we need
        /// to update per the specific class that was derived
        /// </summary>
        /// <param name="p_queryStage">QueryStage</param>
        /// <returns>True if successful, otherwise false</returns>
        protected override Boolean UpdateObjData(GlobalConsts.eQueryStages p_queryStage)
        {
            throw new Exception("The method or operation is not implemented here.");
        }


        /// <summary>
        /// gets if TDM is inevaluated
        /// </summary>
        public Boolean IsTDMEvaluated
        {
            get { return m_isTDMEvaluated; }
        }

        /// <summary>
        /// gets TDM Quality
        /// </summary>
        /// <returns></returns>
        public Int32 TDMQuality
        {
            get
            {
                // While evaluating, this returns m_TDMQualityEvalValue, which may itself be -1.
                if (m_isTDMEvaluated)
                {
                    return m_TDMQualityEvalValue;
                }
                else
                {
                    return m_TDMQualityValue;
                }
            }
        }

        /// <summary>
        /// Calculates TDM Quality 
        /// </summary>
        /// <param name="p_rawTDMQualityValue"></param>
        /// <param name="p_isEval"></param>
        /// <returns></returns>
        protected virtual int calculateTDMQuality(int p_rawTDMQualityValue, bool p_isEval)
        {
            // The default treats every reading as 0. Subclasses replace this.
            return 0;
        }

        /// <summary>
        /// MinPeriodicEthThroughput
        /// </summary>
        public Double MinPeriodicEthThroughput
        {
            get { return m_minEthernetThroughput; }
        }

        /// <summary>
        /// MaxPeriodicEthThroughput 
        /// </summary>
        public Double MaxPeriodicEthThroughput
        {
            get { return m_maxEthernetThroughput; }
        }

        /// <summary>
        /// CurrentEthThroughput
        /// </summary>
        public Double CurrentEthThroughput
        {
            get { return m_currentEthTroughput; }
        }

        /// <summary>
        /// RemaingRatesMaster
        /// </summary>
        public List<Double> RemaingRatesMaster
        {
            get { return m_remainingRatesMaster; }
        }

        /// <summary>
        /// calculateCurrentEthThroughput
        /// </summary>
        /// <param name="p_rawEthThroughput"></param>
        private void calculateCurrentEthThroughput(int p_rawEthThroughput)
        {
            try
            {
                Double tmp = 0;
                // A raw value of 0 or below is ignored, leaving the current value and the window
                // unchanged.
                if (p_rawEthThroughput > 0)
                {
                    // Scales by 1,000,000: a raw value of 150,000,000 becomes 150.0.
                    tmp = (p_rawEthThroughput / 1000000.0);

                    m_currentEthTroughput = tmp;
                    // The subclass check may replace the sample with 0 or cap it. The validated
                    // value is both exposed as current and added to the window.
                    m_currentEthTroughput = validateMinMaxEthThroughput(m_currentEthTroughput);

                    updateMinMaxEthThroughputValues(m_currentEthTroughput);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// updateMinMaxEthThroughputValues
        /// </summary>
        /// <param name="p_currentEthThroughput"></param>
        private void updateMinMaxEthThroughputValues(Double p_currentEthThroughput)
        {
            try
            {
                // tmpMax starts at the top remaining rate and is lowered to any smaller sample, so
                // it ends as the window's minimum, never above that rate. tmpMin works the other
                // way and ends as the maximum.
                Double tmpMax = getMaxRemainingRateValue();
                Double tmpMin = getMinRemainingRateValue();
                
                if (m_minMaxEthThroughputValues != null)
                {
                    // Once 60 samples are held, the oldest at index 0 is dropped before the new
                    // one is added, keeping the count at 60.
                    if (m_minMaxEthThroughputValues.Count >= NUM_OF_MIN_MAX_ETH_THROUGHPUT_VALUES)
                    {
                        m_minMaxEthThroughputValues.RemoveAt(MIN_MAX_ETH_THROUGHPUT_VALUES_BASE_INDEX);
                    }

                    m_minMaxEthThroughputValues.Add(p_currentEthThroughput);

                    if (m_minMaxEthThroughputValues.Count > 0)
                    {
                        for (int i = 0; i <= (m_minMaxEthThroughputValues.Count - 1); i++)
                        {
                            if (tmpMax > Convert.ToDouble(m_minMaxEthThroughputValues[i]))
                            {
                                tmpMax = Convert.ToDouble(m_minMaxEthThroughputValues[i]);
                            }

                            if (tmpMin < Convert.ToDouble(m_minMaxEthThroughputValues[i]))
                            {
                                tmpMin = Convert.ToDouble(m_minMaxEthThroughputValues[i]);
                            }
                        }
                        // Example with rates 10..200 and samples 50, 120 and 80: tmpMax ends at 50
                        // and becomes the minimum, and tmpMin ends at 120 and becomes the maximum.
                        // A sample rejected as 0 enters the window and drives the minimum to 0.
                        m_minEthernetThroughput = tmpMax;
                        m_maxEthernetThroughput = tmpMin;
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// InitMinMaxEthThroughputValues
        /// </summary>
        private void InitMinMaxEthThroughputValues()
        {
            try
            {
                m_minMaxEthThroughputValues = new ArrayList();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// valdateMinMaxEthThroughput
        /// </summary>
        /// <param name="p_currentEthernetThroughput"></param>
        /// <returns></returns>
        protected virtual Double validateMinMaxEthThroughput(Double p_currentEthernetThroughput)
        {
            // The default rejects every sample as 0. Subclasses replace this.
            return 0;
        }

        /// <summary>
        /// Gets MonitorDataObj param
        /// </summary>
        public CMonitorDataObj MonitorDataObj
        {
            get { return m_ODUManager.get_MonitorDataObj(m_isLocal); }
        }

        /// <summary>
        /// ODUManager_TDMQualityUpdated
        /// </summary>
        /// <param name="p_communityType">Local/Remote</param>
        protected virtual void ODUManager_TDMQualityUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (TDMQualityUpdated != null)
                {
                    // Raised with this object's own community type, not the one received.
                    TDMQualityUpdated(m_communityType);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// ODUManager_TDMEvalQualityUpdated
        /// </summary>
        /// <param name="p_communityType">Local/Remote</param>
        private void ODUManager_TDMEvalQualityUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Int32 tmpQualityValue = 0;

                // Only evaluation updates for the opposite community are handled, read from the
                // other side through !m_isLocal.
                if ((m_oppositeCommunityType == p_communityType) && (m_ODUManager != null))
                {
                    tmpQualityValue = ((CODUReflectionManager)m_ODUManager).get_RemoteTDMEvalQuality(!m_isLocal);

                    // A -1 reading is stored without calculation. m_isTDMEvaluated is not changed
                    // here, so this value is shown only while the regular handler reports
                    // evaluating.
                    if (tmpQualityValue != -1)
                    {
                        m_TDMQualityEvalValue = calculateTDMQuality(tmpQualityValue, true);
                    }
                    else
                    {
                        m_TDMQualityEvalValue = -1;
                    }

                    // This shares the TDMQualityUpdated event with regular readings, so listeners
                    // re-read TDMQuality either way.
                    if (TDMQualityUpdated != null)
                    {
                        TDMQualityUpdated(m_communityType);
                    }

                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// ODUManager_EthTroughputUpdated
        /// </summary>
        /// <param name="p_communityType">Local/Remote</param>
        protected virtual void ODUManager_EthTroughputUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            Int32 tmpRawEthernetThroughput = 0;

            try
            {
                // Throughput events are handled for this object's own community, unlike the
                // quality events.
                if ((m_communityType == p_communityType) && (m_ODUManager != null))
                {
                    // The master rates are replaced first, so the bounds used while validating
                    // this sample are current.
                    m_remainingRatesMaster = ((CODUReflectionManager)m_ODUManager).RemaingRatesMaster;

                    // A null master list skips the sample entirely, leaving the current value and
                    // the window unchanged.
                    if (m_remainingRatesMaster != null)
                    {
                        tmpRawEthernetThroughput = (((CODUReflectionManager)m_ODUManager).get_EthThroughput(m_isLocal));
                        calculateCurrentEthThroughput(tmpRawEthernetThroughput);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// ODUManager_MonitorStopped
        /// </summary>
        protected virtual void ODUManager_MonitorStopped()
        {
            // After a stop, the readings return to "evaluating" and the window empties. The master
            // rates stay until the next update or disposal.
            resetParameters();
        }
    }
}
