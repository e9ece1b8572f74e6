/*
 * Holds one ATDD ratio as rounded values plus the raw values they came from, together with Tx
 * ratio ranges per channel bandwidth. UpdateData, or the SetCurrent and SetDesired setters, fill
 * the main values. SetMinMaxTxRatioForCbw collects the ranges, CalculateSubLimits intersects them
 * into SubMin and SubMax, and DrawSubLimits reports whether that intersection is narrower than Min
 * to Max. A current value of -1 marks the ratio as unsupported.
 */
using System;
using System.Collections.Generic;

using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// this class is used to store the current, desired, min and max values of the ATDD ratio
    /// and the Tx ratio sub limits per channel bandwidth
    /// </summary>
    public class CAtddMasterObj : LogoFX.Data.Model
    {
        #region Data Members
        /// <summary>
        /// All four rounded values start at -1, and while Current stays -1, Supported is false.
        /// </summary>
        protected int m_current;
        protected int m_desired;
        protected int m_min;
        protected int m_max;

        /// <summary>
        /// Intersection of all per-bandwidth ranges, written only by CalculateSubLimits. Both stay
        /// 0 until then, which DrawSubLimits treats as having no sub limits.
        /// </summary>
        protected int m_subMin;
        protected int m_subMax;

        private double m_desiredReal; // value without rounding - to be used when we return to SNMP
        private int m_currentReal; // value without rounding - to be used when we have to invert values (for CBWs devices)

        /// <summary>
        /// Keyed by the bandwidth value passed to SetMinMaxTxRatioForCbw.
        /// </summary>
        private Dictionary<int, SCbwMinMaxTxRatio> m_cbwTxRatioList;
        #endregion

        public const int ATDD_DEFAULT_RATIO = 500;

        #region c'tor
        public CAtddMasterObj()
        {
            m_current = -1;
            m_desired = -1;
            m_min = -1;
            m_max = -1;

            m_desiredReal = -1;
            m_currentReal = -1;
            m_cbwTxRatioList = new Dictionary<int, SCbwMinMaxTxRatio>();
        }
        #endregion

        #region public methods
        /// <summary>
        /// update the data
        /// </summary>
        public void UpdateData(int p_current, int p_desired, int p_min, int p_max)
        {
            // Current and desired are rounded by half, min with eRoundUpToFloor and max with
            // eRoundDownToCeiling. The raw current and desired inputs are kept below.
            m_current = GlobalMethods.GetRounded(p_current, GlobalMethods.eRoundTypes.eRoundByHalf);
            m_desired = GlobalMethods.GetRounded(p_desired, GlobalMethods.eRoundTypes.eRoundByHalf);
            m_min = GlobalMethods.GetRounded(p_min, GlobalMethods.eRoundTypes.eRoundUpToFloor);
            m_max = GlobalMethods.GetRounded(p_max, GlobalMethods.eRoundTypes.eRoundDownToCeiling);

            m_desiredReal = p_desired;
            m_currentReal = p_current;
        }

        public void SetMinMaxTxRatioForCbw(int p_value, int p_min, int p_max)
        {
            SCbwMinMaxTxRatio newMinMax = new SCbwMinMaxTxRatio(p_min, p_max);
            // A second call for the same bandwidth is ignored, so the first range reported wins.
            if (!m_cbwTxRatioList.ContainsKey(p_value))
            {
                m_cbwTxRatioList.Add(p_value, newMinMax);
            }
        }

        /// <summary>
        /// Sets SubMin to the largest MinTxRatio and SubMax to the smallest MaxTxRatio, giving the
        /// range allowed for every bandwidth. For example, 100-800 and 200-700 give 200-700. When
        /// no ranges are stored it returns false and leaves the sub limits unchanged.
        /// </summary>
        public bool CalculateSubLimits()
        {
            if (m_cbwTxRatioList == null || m_cbwTxRatioList.Count == 0)
            {
                return false;
            }

            int max = 0;
            int min = Int32.MaxValue;

            foreach (SCbwMinMaxTxRatio minMax in m_cbwTxRatioList.Values)
            {
                if (minMax.MinTxRatio > max)
                {
                    max = minMax.MinTxRatio;
                }

                if (minMax.MaxTxRatio < min)
                {
                    min = minMax.MaxTxRatio;
                }
            }

            m_subMin = max;
            m_subMax = min;

            return true;
        }

        /// <summary>
        /// Calls InvertMinMaxDisplayValues on every stored range. It does not recompute SubMin or
        /// SubMax.
        /// </summary>
        public void UpdateSubLimitsDisplayValues()
        {
            foreach (int key in m_cbwTxRatioList.Keys)
            {
                m_cbwTxRatioList[key].InvertMinMaxDisplayValues();
            }
        }
        #endregion

        #region properties
        public int Current
        {
            get
            {
                return m_current;
            }
        }

        public int CurrentReal
        {
            get { return m_currentReal; }
        }

        public int Desired
        {
            get { return m_desired; }
        }

        public int Min
        {
            get { return m_min; }
        }

        public int Max
        {
            get { return m_max; }
        }

        /// <summary>
        /// Write-only setters that keep the raw value and its half-rounded form in step.
        /// </summary>
        public int SetCurrent
        {
            set 
            {
                m_currentReal = value;
                m_current = GlobalMethods.GetRounded(value, GlobalMethods.eRoundTypes.eRoundByHalf);
            }
        }

        public int SetDesired
        {
            set { 
                m_desiredReal = value;
                m_desired = GlobalMethods.GetRounded(value, GlobalMethods.eRoundTypes.eRoundByHalf); 
            }
        }

        public bool Supported
        {
            get
            {
                return m_current != -1;
            }
        }

        public string DesiredRealDisplayValue
        {
            // The raw desired value is a double, so the division keeps the fraction: 505 shows as
            // "50.5".
            get { return (m_desiredReal/10).ToString(); }
        }

        public bool DrawSubLimits
        {
            get
            {
                // Both sub limits must be positive, and the intersection must cut into the Min to
                // Max range at either end. For example, Min 100 and Max 900 with sub limits
                // 200-700 draws them.
                return m_subMin > 0 && m_subMax > 0 && (m_min < m_subMin || m_max > m_subMax);
            }
        }

        public int SubMin
        {
            get { return m_subMin; }
        }

        public int SubMax
        {
            get { return m_subMax; }
        }

        public Dictionary<int, SCbwMinMaxTxRatio> CbwTxRatioList
        {
            get { return m_cbwTxRatioList; }
        }
        #endregion
    }
}
