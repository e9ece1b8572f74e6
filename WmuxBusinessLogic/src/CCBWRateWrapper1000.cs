/*
 * Supplies one set of rate tables per CBW and a static reverse lookup from a rate value to its
 * index. The InitRateMappingTable override fills the inherited 5, 10 and 20 tables with indexes 1
 * to 8. GetRateIndexByValue searches whichever table the shared static m_CBWMappingTable holds
 * under the requested CBW key, so it depends on that lookup having been built from these tables.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{

    public class CCBWRateWrapper1000 : CCBWRateWrapper
    {
        public CCBWRateWrapper1000(int p_currentCBWValue, int p_rateIndex, bool p_isAvailable, int p_mibIndex)
            : base(p_currentCBWValue, p_rateIndex, p_isAvailable, p_mibIndex)
        {
        }

        /// <summary>
        /// Returns the first index, in ascending key order, whose rate equals p_rateValue in the
        /// table stored for p_CBWValue. It returns -2 when the lookup, the key or a match is
        /// missing, when p_rateValue is zero or negative, or when an exception is logged. Example:
        /// if the 5 table below is stored for the requested key, 4.5 gives index 4.
        /// </summary>
        public static int GetRateIndexByValue(int p_CBWValue, double p_rateValue)
        {
            try
            {
                int rate = -2;

                if (m_CBWMappingTable != null && p_rateValue > 0 && m_CBWMappingTable.ContainsKey(p_CBWValue))
                {
                    foreach (int key in m_CBWMappingTable[p_CBWValue].Keys)
                    {
                        // This is exact double equality, so the caller must pass the value as
                        // written in the table, e.g. 13.5 and not a rounded 13.
                        if (m_CBWMappingTable[p_CBWValue][key] == p_rateValue)
                        {
                            rate = key;
                            break;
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
            // Each 10 entry is twice the 5 entry at the same index, and each 20 entry is twice the
            // 10 entry, e.g. index 4 maps to 4.5, 9 and 18. New lists are created on every call,
            // so repeated calls replace the tables rather than add to them. An exception is logged
            // and leaves the remaining tables as they were.
            try
            {

                #region CBW = 5

                m_rateMappingTable5M = new System.Collections.Generic.SortedList<int, double>();
                m_rateMappingTable5M.Add(1, 1.5);
                m_rateMappingTable5M.Add(2, 2.25);
                m_rateMappingTable5M.Add(3, 3);
                m_rateMappingTable5M.Add(4, 4.5);
                m_rateMappingTable5M.Add(5, 6);
                m_rateMappingTable5M.Add(6, 9);
                m_rateMappingTable5M.Add(7, 12);
                m_rateMappingTable5M.Add(8, 13.5);

                #endregion

                #region CBW = 10

                m_rateMappingTable10M = new System.Collections.Generic.SortedList<int, double>();
                m_rateMappingTable10M.Add(1, 3);
                m_rateMappingTable10M.Add(2, 4.5);
                m_rateMappingTable10M.Add(3, 6);
                m_rateMappingTable10M.Add(4, 9);
                m_rateMappingTable10M.Add(5, 12);
                m_rateMappingTable10M.Add(6, 18);
                m_rateMappingTable10M.Add(7, 24);
                m_rateMappingTable10M.Add(8, 27);

                #endregion

                #region CBW = 20

                m_rateMappingTable20M = new System.Collections.Generic.SortedList<int, double>();
                m_rateMappingTable20M.Add(1, 6);
                m_rateMappingTable20M.Add(2, 9);
                m_rateMappingTable20M.Add(3, 12);
                m_rateMappingTable20M.Add(4, 18);
                m_rateMappingTable20M.Add(5, 24);
                m_rateMappingTable20M.Add(6, 36);
                m_rateMappingTable20M.Add(7, 48);
                m_rateMappingTable20M.Add(8, 54);

                #endregion
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
