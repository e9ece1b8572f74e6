/*
 * Holds one rate entry for a channel width: its index, availability, MIB index, the rate value
 * looked up for the current width, and a display text. Subclasses fill the three per-width rate
 * tables in InitRateMappingTable. The constructor then rebuilds a static lookup keyed by width and
 * resolves the rate through GetRateValueByIndex. Because that lookup is static, each construction
 * replaces it with the newest instance's tables, and every later static lookup uses those.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public abstract class CCBWRateWrapper
    {
        protected static Dictionary<Int32, SortedList<int, double>> m_CBWMappingTable = null;
        protected SortedList<Int32, double> m_rateMappingTable5M ;
        protected SortedList<Int32, double> m_rateMappingTable10M ;
        protected SortedList<Int32, double> m_rateMappingTable20M ;

        /// <summary>
        /// -2 marks a failed lookup and is kept apart from -1, which means index 0 (adaptive rate).
        /// </summary>
        protected const double GENERAL_RATE_ERROR = -2.0;

        private int m_rateIndex = -1;
        /// <summary>
        /// Rate index 
        /// </summary>
        public int RateIndex
        {
            get { return m_rateIndex; }
            set { m_rateIndex = value; }
        }

        private double m_rateValue = -1;
        /// <summary>
        /// Value that responses to given rate index, accordingly to the given local CBW value
        /// </summary>
        public double RateValue
        {
            get { return m_rateValue; }
            set { m_rateValue = value; }
        }

        private bool m_isAvailable;
        public bool IsAvailable
        {
            get { return m_isAvailable; }
        }

        private int m_mibIndex;
        public int MIBINDEX
        {
            get { return m_mibIndex; }
        }

        private String m_alternativeRateValue = "";
        public string AlternativeRateValue
        {
            get { return m_alternativeRateValue; }
        }

        private Int32 m_currentCBWValue = -1;

        public CCBWRateWrapper(Int32 p_currentCBWValue, int p_rateIndex, bool p_isAvailable, int p_mibIndex)
        {
            try
            {
                // The rate tables must exist before InitCBWMappingTable stores them, and the
                // lookup must exist before GetRateValueByIndex reads it, so this order matters.
                InitRateMappingTable();

                InitCBWMappingTable();

                m_currentCBWValue = p_currentCBWValue;
                m_rateIndex = p_rateIndex;
                m_isAvailable = p_isAvailable;
                m_mibIndex = p_mibIndex;

                m_rateValue = GetRateValueByIndex(p_currentCBWValue, p_rateIndex);
                setAlternativeRateValue(m_rateValue);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Initialise table of given interval
        /// </summary>
        protected abstract void InitRateMappingTable();

        /// <summary>
        /// Initialise lookup table
        /// </summary>
        protected virtual void InitCBWMappingTable()
        {
            try
            {
                m_CBWMappingTable = new Dictionary<int, SortedList<int, double>>();
                // Keys are 5000, 10000 and 20000, so widths must be passed on that scale; a width
                // of 10 finds no table.
                m_CBWMappingTable.Add(5000, m_rateMappingTable5M);
                m_CBWMappingTable.Add(10000, m_rateMappingTable10M);
                m_CBWMappingTable.Add(20000, m_rateMappingTable20M);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace,exc.Message);
            }
        }

        private void setAlternativeRateValue(double p_rateValue)
        {
            try
            {
                // Positive rates show as numbers and -1 as the adaptive-rate text; anything else,
                // -2 and 0 included, shows as an empty string.
                if (p_rateValue > 0)
                    m_alternativeRateValue = p_rateValue.ToString();
                else if (p_rateValue == -1)
                    m_alternativeRateValue = GlobalConsts.ARA_ADAPTIVE_RATE_STR;
                else
                    m_alternativeRateValue = "";
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Returns rate value by dedicated CBW and rate indexes
        /// </summary>
        /// <param name="p_CBWValue">CBW value</param>
        /// <param name="p_rateIndex">Rate index</param>
        /// <returns></returns>
        public static double GetRateValueByIndex(Int32 p_CBWValue, Int32 p_rateIndex)
        {
            try
            {
                double rateValue = GENERAL_RATE_ERROR;
                // Index 0 yields -1 whether or not the table exists, while a negative index, a
                // missing width or index, or a missing table yields -2; e.g. (10000, 3) returns
                // the 10000 table's entry for 3 if it is present.
                if (m_CBWMappingTable != null && p_rateIndex > 0)
                {
                    if (m_CBWMappingTable.ContainsKey(p_CBWValue) && m_CBWMappingTable[p_CBWValue].ContainsKey(p_rateIndex))
                    {
                        rateValue = m_CBWMappingTable[p_CBWValue][p_rateIndex];
                    }
                }
                else if(p_rateIndex == 0)
                {
                    rateValue = -1;
                }

                return rateValue;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return GENERAL_RATE_ERROR;
            }
        }
    }
}
