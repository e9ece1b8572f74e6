/*
 * Supplies rate tables in which each CBW table holds two ranges of indexes, 128 to 135 under the
 * SISO region and 136 to 143 under the MIMO region, and adds a 40 table. InitRateMappingTable
 * fills all four tables. InitCBWMappingTable lets the base build the shared static lookup and then
 * registers the 40 table under key 40000. GetRateIndexByValue searches that lookup, optionally
 * limited to the range that starts at FIRST_DUAL_RATE_INDEX.
 */
using System;
using WmuxCommonCS;
using System.Collections.Generic;

namespace WmuxBusinessLogic
{

    public class CCBWRateWrapper2000 : CCBWRateWrapper
    {
        /// <summary>
        /// Table for CBW 40, declared here because the 5, 10 and 20 tables are inherited.
        /// </summary>
        protected SortedList<int, double> m_rateMappingTable40M;
        /// <summary>
        /// Lowest key of the MIMO range. GetRateIndexByValue in dual mode passes over every key
        /// below it, and each table's MIMO section starts at it.
        /// </summary>
        private const int FIRST_DUAL_RATE_INDEX = 136;

        public CCBWRateWrapper2000(int p_currentCBWValue, int p_rateIndex, bool p_isAvailable, int p_mibIndex)
            : base(p_currentCBWValue, p_rateIndex, p_isAvailable, p_mibIndex)
        {
        }

        #region Public methods and properties

        #endregion

        #region Protected methods and properties

        /// <summary>
        /// Works like the reverse lookup in the other wrapper, with a mode flag. Values repeat
        /// across the two ranges, so the flag decides which index wins. In the 5 table, 3.25 sits
        /// at 129 and at 136, so p_isSingleRates true returns 129 (the lowest matching key) and
        /// false returns 136. Single mode does not exclude the MIMO range, so 32.5, present only at
        /// 143, is found in either mode. Returns -2 for no match, a non-positive rate, a missing
        /// lookup or key, or a logged exception.
        /// </summary>
        public static int GetRateIndexByValue(int p_CBWValue, double p_rateValue, bool p_isSingleRates)
        {
            try
            {
                int rate = -2;

                if (m_CBWMappingTable != null && p_rateValue > 0 && m_CBWMappingTable.ContainsKey(p_CBWValue))
                {
                    foreach (int key in m_CBWMappingTable[p_CBWValue].Keys)
                    {
                        if (p_isSingleRates)
                        {
                            if (m_CBWMappingTable[p_CBWValue][key] == p_rateValue)
                            {
                                rate = key;
                                break;
                            }

                        }
                        else
                        {
                            // Keys are visited in ascending order, so every key below 136 is
                            // skipped before the first candidate is reached.
                            if (key >= FIRST_DUAL_RATE_INDEX)
                            {
                                if (m_CBWMappingTable[p_CBWValue][key] == p_rateValue)
                                {
                                    rate = key;
                                    break;
                                }
                            }
                        }

                    }
                }

                return rate;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return -2;
            }

        }


        /// <summary>
        /// Creates rate mapping table
        /// </summary>
        protected override void InitRateMappingTable()
        {
            // Each MIMO entry is twice the SISO entry eight keys lower, e.g. 1.625 at 128 and 3.25
            // at 136 in the 5 table. The 10 and 20 tables each double the table before them, and
            // the 40 table starts at 13.5. A repeated key would make Add throw, which the catch
            // logs, leaving the remaining tables as they were.
            try
            {

                #region CBW = 5

                #region SISO

                m_rateMappingTable5M = new SortedList<int, double>();
                m_rateMappingTable5M.Add(128, 1.625);
                m_rateMappingTable5M.Add(129, 3.25);
                m_rateMappingTable5M.Add(130, 4.875);
                m_rateMappingTable5M.Add(131, 6.5);
                m_rateMappingTable5M.Add(132, 9.75);
                m_rateMappingTable5M.Add(133, 13);
                m_rateMappingTable5M.Add(134, 14.625);
                m_rateMappingTable5M.Add(135, 16.25);

                #endregion

                #region MIMO

                // Using the constant here ties this key to the dual-mode filter in
                // GetRateIndexByValue; the keys after it are literals.
                m_rateMappingTable5M.Add(FIRST_DUAL_RATE_INDEX, 3.25);
                m_rateMappingTable5M.Add(137, 6.5);
                m_rateMappingTable5M.Add(138, 9.75);
                m_rateMappingTable5M.Add(139, 13);
                m_rateMappingTable5M.Add(140, 19.5);
                m_rateMappingTable5M.Add(141, 26);
                m_rateMappingTable5M.Add(142, 29.25);
                m_rateMappingTable5M.Add(143, 32.5);

                #endregion

                #endregion

                #region CBW = 10

                #region SISO

                m_rateMappingTable10M = new SortedList<int, double>();
                m_rateMappingTable10M.Add(128, 3.25);
                m_rateMappingTable10M.Add(129, 6.5);
                m_rateMappingTable10M.Add(130, 9.75);
                m_rateMappingTable10M.Add(131, 13);
                m_rateMappingTable10M.Add(132, 19.5);
                m_rateMappingTable10M.Add(133, 26);
                m_rateMappingTable10M.Add(134, 29.25);
                m_rateMappingTable10M.Add(135, 32.5);

                #endregion

                #region MIMO

                m_rateMappingTable10M.Add(FIRST_DUAL_RATE_INDEX, 6.5);
                m_rateMappingTable10M.Add(137, 13);
                m_rateMappingTable10M.Add(138, 19.5);
                m_rateMappingTable10M.Add(139, 26);
                m_rateMappingTable10M.Add(140, 39);
                m_rateMappingTable10M.Add(141, 52);
                m_rateMappingTable10M.Add(142, 58.5);
                m_rateMappingTable10M.Add(143, 65);

                #endregion

                #endregion

                #region CBW = 20

                #region SISO

                m_rateMappingTable20M = new SortedList<int, double>();
                m_rateMappingTable20M.Add(128, 6.5);
                m_rateMappingTable20M.Add(129, 13);
                m_rateMappingTable20M.Add(130, 19.5);
                m_rateMappingTable20M.Add(131, 26);
                m_rateMappingTable20M.Add(132, 39);
                m_rateMappingTable20M.Add(133, 52);
                m_rateMappingTable20M.Add(134, 58.5);
                m_rateMappingTable20M.Add(135, 65);

                #endregion

                #region MIMO

                m_rateMappingTable20M.Add(FIRST_DUAL_RATE_INDEX, 13);
                m_rateMappingTable20M.Add(137, 26);
                m_rateMappingTable20M.Add(138, 39);
                m_rateMappingTable20M.Add(139, 52);
                m_rateMappingTable20M.Add(140, 78);
                m_rateMappingTable20M.Add(141, 104);
                m_rateMappingTable20M.Add(142, 117);
                m_rateMappingTable20M.Add(143, 130);

                #endregion

                #endregion

                #region CBW = 40

                #region SISO

                m_rateMappingTable40M = new SortedList<int, double>();
                m_rateMappingTable40M.Add(128, 13.5);
                m_rateMappingTable40M.Add(129, 27);
                m_rateMappingTable40M.Add(130, 40.5);
                m_rateMappingTable40M.Add(131, 54);
                m_rateMappingTable40M.Add(132, 81);
                m_rateMappingTable40M.Add(133, 108);
                m_rateMappingTable40M.Add(134, 121.5);
                m_rateMappingTable40M.Add(135, 135);

                #endregion

                #region MIMO

                m_rateMappingTable40M.Add(FIRST_DUAL_RATE_INDEX, 27);
                m_rateMappingTable40M.Add(137, 54);
                m_rateMappingTable40M.Add(138, 81);
                m_rateMappingTable40M.Add(139, 108);
                m_rateMappingTable40M.Add(140, 162);
                m_rateMappingTable40M.Add(141, 216);
                m_rateMappingTable40M.Add(142, 243);
                m_rateMappingTable40M.Add(143, 270);

                #endregion

                #endregion

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// The base runs first. The 40 table is then stored under key 40000, taking whatever
        /// m_rateMappingTable40M holds at that moment, so InitRateMappingTable must already have
        /// run for the entry to refer to a filled table.
        /// </summary>
        protected override void InitCBWMappingTable()
        {
            base.InitCBWMappingTable();

            m_CBWMappingTable.Add(40000, m_rateMappingTable40M);
        }

        #endregion
    }
}
