/*
 * Supplies the WL1000 behaviour of the monitor reflection. It turns the far side's raw TDM quality
 * reading into a score from 0 to 100, filters Ethernet throughput samples against the master list
 * of remaining rates, and reads or records TDM backup settings. Events from the ODU reflection
 * manager arrive in CMonitorReflectionObj, which calls the overrides here (calculateTDMQuality,
 * validateMinMaxEthThroughput and the remaining-rate bounds) before raising its own
 * TDMQualityUpdated. Rate bounds here come only from m_remainingRatesMaster, which the base class
 * refreshes on each throughput update for this community.
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections.Generic;
    using WmuxCommonCS;

    /// <summary>
    /// CMonitorReflection1000 class
    /// </summary>
    public class CMonitorReflection1000 : CMonitorReflectionObj
    {
        /// <summary>
        /// Set after the base disposal has run, so a second Dispose call skips it.
        /// </summary>
        private bool m_disposed;

        ////////////////////////////////////////////////////////////////
        // Constructor
        ////////////////////////////////////////////////////////////////
        /// <summary>
        /// CMonitorReflection1000 constructor
        /// </summary>
        /// <param name="p_ODUReflectionManager">ODUReflectionManager object</param>
        /// <param name="p_isLocal">Local/Remote</param>
        public CMonitorReflection1000(CODUReflectionManager p_ODUReflectionManager, bool p_isLocal)
            : base(p_ODUReflectionManager, p_isLocal)
        {
        }

        /// <summary>
        /// Dispose this object
        /// </summary>
        /// <param name="disposing">True if disposing was already called, otherwise false</param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!m_disposed)
                {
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
        /// Calculates TDM Quality 
        /// </summary>
        /// <param name="p_rawTDMQualityValue"></param>
        /// <param name="p_isEval"></param>
        /// <returns></returns>
        protected override int calculateTDMQuality(int p_rawTDMQualityValue, bool p_isEval)
        {
            try
            {
                Double tmpTDMQuality = 0;

                // Maps the raw value on a log10 scale and clamps it to 0..100: raw 1000 gives (3/9
                // + 0.1) * 100 = 43.3, raw 1 gives 10, raw 1e9 gives 110 and is clamped to 100,
                // and raw 0 gives Log = -Infinity, which is clamped to 0. p_isEval is not used, so
                // evaluation and regular readings share this formula.
                tmpTDMQuality = Math.Max(Math.Min(Convert.ToDouble(((Math.Log(p_rawTDMQualityValue, 10)/9)+0.1))*100, 100), 0);

                // Convert.ToInt32 rounds to the nearest integer rather than truncating, so 43.3
                // becomes 43 and 43.6 becomes 44.
                return Convert.ToInt32(tmpTDMQuality);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            // Reached only after an exception was logged, so a failed calculation reads as quality
            // 0.
            return 0;
        }

        /// <summary>
        /// ODUManager_TDMQualityUpdated
        /// </summary>
        /// <param name="p_communityType">Local/Remote</param>
        protected override void ODUManager_TDMQualityUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Int32 tmpQualityValue = 0;

                // Acts only when the event is for the opposite community, and reads the quality
                // with !m_isLocal, which is the other side's reading.
                if ((m_oppositeCommunityType == p_communityType) && (m_ODUManager != null))
                {
                    tmpQualityValue = ((CODUReflectionManager)m_ODUManager).get_RemoteTDMQuality(!m_isLocal);

                    // -1 is TDM_EVALUATING_VALUE. In that case the quality stays -1 and
                    // m_isTDMEvaluated becomes true, so TDMQuality returns the separate evaluation
                    // value until a real reading arrives.
                    if (tmpQualityValue != -1)
                    {
                        m_TDMQualityValue = calculateTDMQuality(tmpQualityValue, false);
                        m_isTDMEvaluated = false;
                    }
                    else
                    {
                        m_TDMQualityValue = -1;
                        m_isTDMEvaluated = true;
                    }

                    // The base handler raises TDMQualityUpdated. It runs after both fields are
                    // set, so listeners read the new values.
                    base.ODUManager_TDMQualityUpdated(p_communityType);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// validateMinMaxEthThroughput
        /// </summary>
        /// <param name="p_currentEthernetThroughput">Ehernet Throughput</param>
        /// <returns></returns>
        protected override Double validateMinMaxEthThroughput(Double p_currentEthernetThroughput)
        {
            try
            {
                Double tmpMin = 0;
                Double tmpMax = 0;
                Double tmpEthThroughput = 0;

                tmpEthThroughput = p_currentEthernetThroughput;

                // With no master rate list, or an empty one, the sample passes through unchanged.
                if ((m_remainingRatesMaster != null) && (m_remainingRatesMaster.Count > 0))
                {
                    tmpMin = getMinRemainingRateValue();
                    tmpMax = getMaxRemainingRateValue();

                    // With master rates running from 10 to 200, a sample of 300 is kept (above the
                    // top rate but not above 450), a sample of 500 becomes 0, and a sample of 5
                    // becomes 0 because it is below the lowest rate.
                    if (p_currentEthernetThroughput > tmpMax)
                    {
                        if (p_currentEthernetThroughput > 450)
                        {
                            tmpEthThroughput = 0;
                        }
                    }
                    else if (p_currentEthernetThroughput < tmpMin)
                    {
                        tmpEthThroughput = 0;
                    }
                }

                return tmpEthThroughput;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return 0;
            }
        }

        /// <summary>
        /// Gets TDM quality value
        /// </summary>
        public override string TDMQualityDisplay
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        /// <summary>
        /// Gets TDM quality value for evaluation
        /// </summary>
        public override string TDMQualityDisplayEval
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        /// <summary>
        /// Gets TDM quality value for current
        /// </summary>
        public override string TDMQualityDisplayCurrent
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        /// <summary>
        /// Calculates TDM Quality for current
        /// </summary>
        /// <param name="p_currentBlocks">Blocks</param>
        /// <param name="p_currentDrops">Drops</param>
        public override void CalculateTDMQualityForCurrent(double p_currentBlocks, UInt32 p_currentDrops)
        {
            throw new Exception("The method or operation is not implemented in WL1000.");
        }

        /// <summary>
        /// ODUManager_MonitorStopped
        /// </summary>
        protected override void ODUManager_MonitorStopped()
        {
            base.ODUManager_MonitorStopped();
        }


        #region * CMonitorReflectionObj Members *

        /// <summary>
        /// RemaingRates 
        /// </summary>
        public override List<Double> RemaingRates
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        /// <summary>
        /// getMaxRemainingRateValue
        /// </summary>
        /// <returns></returns>
        protected override Double getMaxRemainingRateValue()
        {
            try
            {
                Double tmp = 0;

                if ((m_remainingRatesMaster != null) && (m_remainingRatesMaster.Count > 0))
                {
                    // Takes the last entry as the maximum and the first entry as the minimum (see
                    // getMinRemainingRateValue), so the master list is read as being in ascending
                    // order.
                    tmp = m_remainingRatesMaster[m_remainingRatesMaster.Count - 1];

                }

                return tmp;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                // Both rate bounds fall back to 0 when there is no list or an error occurs.
                // validateMinMaxEthThroughput treats that case as having no bounds.
                return 0;
            }
        }

        /// <summary>
        /// getMinRemainingRateValue
        /// </summary>
        /// <returns></returns>
        protected override Double getMinRemainingRateValue()
        {
            try
            {
                Double tmp = 0;

                if ((m_remainingRatesMaster != null) && (m_remainingRatesMaster.Count > 0))
                {
                    // The first entry of the master list is the lowest rate. A null or empty list
                    // yields 0.
                    tmp = m_remainingRatesMaster[0];
                }

                return tmp;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return 0;
            }
        }

        #endregion

        #region * CMonitorReflectionObj Virtual Methods *

        #region TDM Backup

        /// <summary>
        /// Gets TDM Backup State
        /// </summary>
        /// <param name="p_index">Index</param>
        /// <returns></returns>
        public override CTDMBackupState TDMBackupState(int p_index)
        {
            // The manager holds the backup states in a dictionary keyed by index.
            Dictionary<int, CTDMBackupState> tmpStates = ((CODUReflectionManager)m_ODUManager).TDMBackupStates;

            if ((tmpStates != null) && (tmpStates.Count > 0) && (tmpStates.ContainsKey(p_index)))
            {
                return tmpStates[p_index];
            }

            // Returns null for a null or empty dictionary or an unknown index, so callers must
            // check the result before use.
            return null;
        }

        /// <summary>
        /// Sets TDM Backup Mode
        /// </summary>
        /// <param name="p_index">Index</param>
        /// <param name="Value">Requested mode</param>
        public override void set_TDMBackupMode(int p_index, CTDMBackupState.eTDMBackupModes Value)
        {
            // Passes the requested mode as an int to addDirtyAttribute, together with the index of
            // the backup entry it belongs to.
            addDirtyAttribute(BLConsts.eObjFields.TDMBackupMode, (int)Value, p_index);

        }
        /// <summary>
        /// Sets TDM Backup Link
        /// </summary>
        public override CTDMBackupState.eTDMBackupLinks SetTDMBackupLinkMode
        {
            set
            {
                    // Unlike the mode, the backup link takes no index: it is a single value for
                    // the unit.
                    addDirtyAttribute(BLConsts.eObjFields.TDMBackupLink, (int)value);
            }
        }

        #endregion

        #endregion
    }
}
