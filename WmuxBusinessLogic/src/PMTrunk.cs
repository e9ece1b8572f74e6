/*
 * Maps an interface index onto trunk identifiers for the two performance-monitor models and a
 * display suffix. The values are set once in the constructor and exposed read-only; the
 * parameterless constructor leaves the index at 0 and the name null.
 */
using System;

namespace WmuxBusinessLogic
{
    public class PMTrunk
    {
        CPerformanceMonitorModel2000.ePMTrunkIndices m_index2000;
        CPerformanceMonitorModel1000.eTrunks m_index1000;
        int m_interfaceIndex;
        String m_name;

        public PMTrunk()
        {
        }

        public PMTrunk(int p_interfaceIndex)
        {
            // The trunk number is the interface index minus 200. For example, 203 gives trunk 3:
            // the 2000 index is 3, the 1000 value is the flag 2^(3-1) = 4, and the name is " #3".
            // An index of 200 or below gives a power under 1, which the cast truncates to 0.
            int remoteIndex = 0;
            m_interfaceIndex = p_interfaceIndex;
            remoteIndex = p_interfaceIndex - 200;
            m_index2000 = (CPerformanceMonitorModel2000.ePMTrunkIndices)remoteIndex;
            m_index1000 = (CPerformanceMonitorModel1000.eTrunks)Math.Pow(2, remoteIndex - 1);
            m_name = " #" + remoteIndex;
        }

        public int IntefaceIndex
        {
            get { return m_interfaceIndex; }
        }

        public String DisplayValue
        {
            get { return m_name; }
        }

        public CPerformanceMonitorModel2000.ePMTrunkIndices TrunkIndex2000
        {
            get
            {
                return m_index2000;
            }
        }

        public CPerformanceMonitorModel1000.eTrunks TrunkIndex1000
        {
            get
            {
                return m_index1000;
            }
        }
    }
}
