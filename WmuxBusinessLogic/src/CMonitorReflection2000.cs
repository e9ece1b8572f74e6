/*
 * Supplies the RENRELOR2000 behaviour of the monitor reflection. It formats TDM quality as an
 * error-ratio string such as "2.0 X 10E-6" in three variants: regular, evaluation and current
 * since a baseline. It picks throughput bounds from either a per-side remaining-rate list or the
 * master list, depending on whether the ATDD feature is supported. Manager events reach the
 * overrides here through CMonitorReflectionObj. The throughput override stores the per-side rates
 * before handing over to the base, because the base then validates the sample against these
 * bounds. The integer quality returned to the base is the ratio cast to int, so the display
 * strings carry the readable result.
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections.Generic;
    using WmuxCommonCS;

    /// <summary>
    /// CMonitorReflection2000 class
    /// </summary>
    public class CMonitorReflection2000 : CMonitorReflectionObj
    {
        private bool m_disposed;
        /// <summary>
        /// Display string for the regular reading. It is refreshed by calculateTDMQuality with
        /// p_isEval false and is kept when the counters cannot be parsed.
        /// </summary>
        private String m_TDMQualityDisplayValue;
        /// <summary>
        /// Display string for the evaluation reading. It is cleared on every regular recalculation,
        /// so it shows only while an evaluation result is newer.
        /// </summary>
        private String m_TDMQualityDisplayValueEval;
        /// <summary>
        /// Display string for the counts since the baseline given to CalculateTDMQualityForCurrent.
        /// </summary>
        private String m_TDMQualityDisplayValueCurrent;

        /// <summary>
        /// Per-side remaining rates, refreshed on each throughput update for this community. They
        /// are used for the bounds only when ATDD is supported.
        /// </summary>
        private List<Double> m_remainingRates;

        ////////////////////////////////////////////////////////////////
        // Constructor
        ////////////////////////////////////////////////////////////////
        /// <summary>
        /// CMonitorReflection2000 constructor
        /// </summary>
        /// <param name="p_ODUReflectionManager">ODUReflectionManager object</param>
        /// <param name="p_isLocal">Local/Remote</param>
        public CMonitorReflection2000(CODUReflectionManager p_ODUReflectionManager, bool p_isLocal)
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
        /// GetTDMQualityValue
        /// </summary>
        /// <param name="p_value"></param>
        /// <param name="p_isBetter"></param>
        /// <returns></returns>
        private String GetTDMQualityDisplayValue(Double p_value, Boolean p_isBetter)
        {
            try
            {
                String tmpTemp = String.Empty;

                // Values below 1e-9 (including 0 and negative values) show as "< 1.0 X 10E-9".
                // Values above 0.1, including an infinite ratio from dividing by zero blocks, show
                // as "1.0 X 10E-1".
                if (p_value < Math.Pow(10, -9))
                {
                    tmpTemp = "< 1.0 X 10E-9";
                }
                else if (p_value > Math.Pow(10, -1))
                {
                    tmpTemp = "1.0 X 10E-1";
                }
                else
                {
                    // "E01" gives one decimal place and a three-digit exponent, for example
                    // 3.456e-5 becomes "3.5E-005". Substring(0, 3) takes "3.5" and Substring(7, 1)
                    // takes the last exponent digit "5", giving "3.5 X 10E-5". This works because
                    // the range checks above keep the exponent between -9 and -1.
                    tmpTemp = p_value.ToString("E01");

                    if (p_isBetter)
                    {
                        // The "<" prefix marks the value as an upper bound. It is used when no
                        // drops were counted and the ratio was taken as one drop per block count.
                        tmpTemp = "< " + tmpTemp.Substring(0, 3) + " X 10E-" + tmpTemp.Substring(7, 1);
                    }
                    else
                    {
                        tmpTemp = tmpTemp.Substring(0, 3) + " X 10E-" + tmpTemp.Substring(7, 1);
                    }
                }

                return tmpTemp;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return String.Empty;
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
                Double tmpCurrentDrops = 0;
                Double tmpCurrentBlocks = -1;

                // With no monitor data object, nothing is computed and the method returns 0.
                if (m_ODUManager.get_MonitorDataObj(m_isLocal) != null)
                {
                    if (!p_isEval)
                    {
                        // A regular recalculation clears the evaluation string. It then ignores
                        // p_rawTDMQualityValue and uses the drop and block counters from the
                        // monitor data instead.
                        m_TDMQualityDisplayValueEval = String.Empty;

                        // Both counters are strings. If either fails to parse, the display string
                        // keeps its previous value and the method returns 0.
                        if (Double.TryParse(m_ODUManager.get_MonitorDataObj(m_isLocal).TDMCurrentDrops, out tmpCurrentDrops) &&
                            Double.TryParse(m_ODUManager.get_MonitorDataObj(m_isLocal).TDMCurrentBlocks, out tmpCurrentBlocks))
                        {
                            if (tmpCurrentDrops != 0)
                            {
                                // Example: 2 drops over 1,000,000 blocks gives 2e-6, shown as "2.0
                                // X 10E-6". The cast at the return then yields 0.
                                tmpTDMQuality = tmpCurrentDrops / tmpCurrentBlocks;

                                // Set TDMQualityDisplayValue
                                m_TDMQualityDisplayValue = GetTDMQualityDisplayValue(tmpTDMQuality, false);
                            }
                            else
                            {
                                // With no drops, the ratio uses one drop as a ceiling: 1,000,000
                                // blocks gives "< 1.0 X 10E-6".
                                tmpTDMQuality = 1 / tmpCurrentBlocks;

                                // Set TDMQualityDisplayValue
                                m_TDMQualityDisplayValue = GetTDMQualityDisplayValue(tmpTDMQuality, true);
                            }
                        }

                    }
                    else
                    {
                        if (p_rawTDMQualityValue != 0)
                        {
                            // In evaluation, the raw value is read as blocks per error: raw 1000
                            // gives 0.001, shown as "1.0 X 10E-3". A raw value of 0 gives 1, shown
                            // as "1.0 X 10E-1".
                            tmpTDMQuality = 1.0 / p_rawTDMQualityValue;
                        }
                        else
                        {
                            tmpTDMQuality = 1;
                        }

                        // Set TDMQualityDisplayValueEval
                        m_TDMQualityDisplayValueEval = GetTDMQualityDisplayValue(tmpTDMQuality, false);
                    }
                }

                // The cast truncates toward zero, so any ratio below 1 returns 0. Only the
                // evaluation case with raw 0 or 1 returns 1.
                return (int)tmpTDMQuality;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return 0;
        }

        /// <summary>
        /// ODUManager_TDMQualityUpdated
        /// </summary>
        /// <param name="p_communityType">Local/Remote</param>
        protected override void ODUManager_TDMQualityUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            Int32 tmpQualityValue = 0;

            // Acts only on events for the opposite community, and reads the other side's value
            // through !m_isLocal.
            if ((m_oppositeCommunityType == p_communityType) && (m_ODUManager != null))
            {
                tmpQualityValue = ((CODUReflectionManager)m_ODUManager).get_RemoteTDMQuality(!m_isLocal);

                if (tmpQualityValue != -1)
                {
                    m_TDMQualityValue = calculateTDMQuality(tmpQualityValue, false);
                    m_isTDMEvaluated = false;
                }
                else
                {
                    m_TDMQualityValue = -1;
                    m_isTDMEvaluated = true;
                    // While the far side is still evaluating, the regular display string is still
                    // refreshed from the local counters. The return value is dropped, so
                    // TDMQuality keeps reading -1.
                    calculateTDMQuality(tmpQualityValue, false);
                }

                // The base raises TDMQualityUpdated after the fields and strings above are
                // updated.
                base.ODUManager_TDMQualityUpdated(p_communityType);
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

                // There is no guard for an empty list here. Without rates, both bounds are 0, so
                // any positive sample counts as above the maximum and survives unless it exceeds
                // 450.
                tmpMin = getMinRemainingRateValue();
                tmpMax = getMaxRemainingRateValue();

                // Example with bounds 50..300: 500 becomes 0, 350 is kept, and 20 becomes 0.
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
                else if ((p_currentEthernetThroughput > 100) && 
                    (((CODULinkManager2000)m_ODUManager).GetProductId(m_isLocal).GbeSupported ==  true) && 
                    (((CODULinkManager2000)m_ODUManager).GetProductId(m_isLocal).OduGbeSupported == false))
                {
                    // A sample above 100 but within the bounds is capped at 100 when the product
                    // ID reports GbE support but the ODU does not. For example, 250 becomes 100.
                    // If m_ODUManager is not a CODULinkManager2000, the cast fails, the error is
                    // logged and 0 is returned.
                    tmpEthThroughput = 100;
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
        public override String TDMQualityDisplay
        {
            get { return m_TDMQualityDisplayValue; }
        }

        /// <summary>
        /// Gets TDM quality value for evaluation
        /// </summary>
        public override String TDMQualityDisplayEval
        {
            get { return m_TDMQualityDisplayValueEval; }
        }

        /// <summary>
        /// Gets TDM quality value for current
        /// </summary>
        public override String TDMQualityDisplayCurrent
        {
            get { return m_TDMQualityDisplayValueCurrent; }
        }

        /// <summary>
        /// ODUManager_MonitorStopped
        /// </summary>
        protected override void ODUManager_MonitorStopped()
        {
            base.ODUManager_MonitorStopped();
        }


        #region * CMonitorReflectionObj Virtual Methods *

        #region TDM Backup

        /// <summary>
        /// Gets TDM Backup State
        /// </summary>
        /// <param name="p_index">Index</param>
        /// <returns></returns>
        public override CTDMBackupState TDMBackupState(int p_index)
        {
            throw new Exception("The method or operation is not implemented in RENRELOR2000.");
        }

        /// <summary>
        /// Sets TDM Backup Mode
        /// </summary>
        /// <param name="p_index">Index</param>
        /// <param name="Value">Requested mode</param>
        public override void set_TDMBackupMode(int p_index, CTDMBackupState.eTDMBackupModes Value)
        {
            throw new Exception("The method or operation is not implemented in RENRELOR2000.");
        }

        /// <summary>
        /// Sets TDM Backup Link
        /// </summary>
        public override CTDMBackupState.eTDMBackupLinks SetTDMBackupLinkMode
        {
            set 
            {
                throw new Exception("The method or operation is not implemented in RENRELOR2000.");
            }
        }

        #endregion

        #region * CMonitorReflectionObj Members *

        /// <summary>
        /// ODUManager_EthTroughputUpdated
        /// </summary>
        /// <param name="p_communityType">Local/Remote</param>
        protected override void ODUManager_EthTroughputUpdated(GlobalConsts.eCommunityType p_communityType)
        {
            // Only events for this object's own community are handled, matching the base handler.
            if ((m_communityType == p_communityType) && (m_ODUManager != null))
            {
                // The per-side rates must be stored before the base call, because the base
                // computes the throughput sample, and the bounds it uses may read this list.
                m_remainingRates = ((CODUReflectionManager)m_ODUManager).RemaingRates(m_isLocal);

                base.ODUManager_EthTroughputUpdated(p_communityType);
            }
        }

        /// <summary>
        /// RemaingRates 
        /// </summary>
        public override List<Double> RemaingRates
        {
            get { return m_remainingRates; }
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

                // When ATDD is supported, the bound comes from the per-side list only. If that
                // list is empty, the result is 0, with no fallback to the master list.
                if ((m_ODUManager.get_SupportedFeaturesObj(m_isLocal) != null) &&
                    ((CSupportedFeatures2000)(m_ODUManager.get_SupportedFeaturesObj(m_isLocal))).IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eAtddSupported))
                {
                    if ((m_remainingRates != null) && (m_remainingRates.Count > 0))
                    {
                        tmp = m_remainingRates[m_remainingRates.Count - 1];
                    }
                }
                else if ((m_remainingRatesMaster != null) && (m_remainingRatesMaster.Count > 0))
                {
                    // The last entry is taken as the maximum, so the list is read in ascending
                    // order. getMinRemainingRateValue takes the first entry as the minimum, from
                    // the same list that this feature check selects.
                    tmp = m_remainingRatesMaster[m_remainingRatesMaster.Count - 1];

                }
                return tmp;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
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
                if ((m_ODUManager.get_SupportedFeaturesObj(m_isLocal) != null) &&
                    ((CSupportedFeatures2000)(m_ODUManager.get_SupportedFeaturesObj(m_isLocal))).IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eAtddSupported))
                {
                    if ((m_remainingRates != null) && (m_remainingRates.Count > 0))
                    {
                        tmp = m_remainingRates[0];
                    }
                }
                else if ((m_remainingRatesMaster != null) && (m_remainingRatesMaster.Count > 0))
                {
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

        /// <summary>
        /// freeResources
        /// </summary>
        protected override void freeResources()
        {
            // The per-side list is dropped before the base clears the shared state and the master
            // list.
            m_remainingRates = null;
            base.freeResources();
        }
        #endregion
        /// <summary>
        /// Calculates TDM Quality for current
        /// </summary>
        /// <param name="p_currentBlocks">Blocks</param>
        /// <param name="p_currentDrops">Drops</param>
        public override void CalculateTDMQualityForCurrent(double p_currentBlocks, UInt32 p_currentDrops)
        {
            try
            {
                Double tmpTDMQuality = 0;
                UInt32 tmpCurrentDrops = 0;
                Double tmpCurrentBlocks = -1;

                // The current counters are reduced by the baseline passed in, so the ratio covers
                // only what was counted since then. If the monitor data object is null, an
                // exception is logged and the string keeps its old value.
                if (UInt32.TryParse(m_ODUManager.get_MonitorDataObj(m_isLocal).TDMCurrentDrops, out tmpCurrentDrops))
                {
                    tmpCurrentDrops -= p_currentDrops;
                }

                if (Double.TryParse(m_ODUManager.get_MonitorDataObj(m_isLocal).TDMCurrentBlocks, out tmpCurrentBlocks))
                {
                    tmpCurrentBlocks -= p_currentBlocks;
                }

                // Example: counters of 5 drops and 2,000,000 blocks against a baseline of 3 drops
                // and 1,000,000 blocks give 2 / 1,000,000 = 2e-6, shown as "2.0 X 10E-6".
                if (tmpCurrentDrops != 0)
                {
                    tmpTDMQuality = tmpCurrentDrops / tmpCurrentBlocks;

                    // Set TDMQualityDisplayValueCurrent
                    m_TDMQualityDisplayValueCurrent = GetTDMQualityDisplayValue(tmpTDMQuality, false);
                }
                else
                {
                    // With no drops since the baseline, the result is the "<" upper bound over the
                    // block delta.
                    tmpTDMQuality = 1 / tmpCurrentBlocks;

                    // Set TDMQualityDisplayValueCurrent
                    m_TDMQualityDisplayValueCurrent = GetTDMQualityDisplayValue(tmpTDMQuality, true);
                }

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        #endregion
    }
}
