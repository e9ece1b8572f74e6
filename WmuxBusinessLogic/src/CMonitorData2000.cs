/*
 * Holds monitoring readings for one site of the WL2000 variant. UpdateData copies link counters,
 * the TDM line-status string, drop and block counts and the RSS balance from an
 * SMonitor2000Details snapshot, and ResetData restores the empty or -1 defaults. Line status is
 * read by index from the status string, and the block count is assembled from a low and a high
 * part. The per-line drop getter throws because this variant reports only an aggregate.
 */
using System;
using System.Timers;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// This class is meant to hold specific 2000 pad source monitoring data
    /// </summary>
    public class CMonitorData2000 : CMonitorDataObj
    {
        private string m_tdmCurrentDrops;
        private string m_tdmCurrentBlocks;
        /// <summary>
        /// Upper 32 bits of the block count as text; empty until UpdateData supplies a value and
        /// again after ResetData.
        /// </summary>
        private string m_tdmCurrentBlocksHigh;
        /// <summary>
        /// Zero after construction but -1 after ResetData.
        /// </summary>
        private int m_RSSBalance;

        #region CMonitorDataObj implementation

        /// <summary>
        /// Converts the status string on every call and returns -1 when the conversion gives null
        /// or p_index is past its end.
        /// </summary>
        public override Int32 get_TDMLineStatus(Int32 p_index)
        {
            GlobalConsts.eTrunkStatus[] tdmCurLineStatuses = ConvertTrunksStatusesToArray(m_tdmCurLineStatuses);
            if ((tdmCurLineStatuses != null) && (tdmCurLineStatuses.Length > p_index))
            {
                return (Int32)tdmCurLineStatuses[p_index];
            }

            return -1;
        }

        public override String get_TDMCurrentDrops(Int32 p_index)
        {
            throw new Exception("The method or operation is not implemented in WL2000.");
        }

        public override String TDMCurrentDrops
        {
            get { return m_tdmCurrentDrops; }
        }

        /// <summary>
        /// Combines two text counters into one 64-bit count, low + (high &lt;&lt; 32). Example: low
        /// "5" and high "1" give 5 + 4294967296 = "4294967301". If either part is empty the low
        /// part is returned as it is, which is the empty string before any update.
        /// </summary>
        public override String TDMCurrentBlocks
        {
            get 
            {
                string strRetVal;

                if (!m_tdmCurrentBlocksHigh.Equals(string.Empty) && !m_tdmCurrentBlocks.Equals(string.Empty))
                {
                    strRetVal = Convert.ToString(Convert.ToInt64(m_tdmCurrentBlocks) + (Convert.ToInt64(m_tdmCurrentBlocksHigh) << 32));
                }
                else
                {
                    strRetVal = m_tdmCurrentBlocks;                   
                }
                return strRetVal;
            }
        }

        public override Int32 RSSBalance
        {
            get 
            {
                return m_RSSBalance;
            }
        }

        #endregion

        /// <summary>
        /// The strings start empty so TDMCurrentBlocks can test them before any update.
        /// </summary>
        public CMonitorData2000(bool p_isLocal) : base(p_isLocal)
        {
            m_tdmCurrentDrops = string.Empty;
            m_tdmCurrentBlocks = string.Empty;
            m_tdmCurrentBlocksHigh = string.Empty;
        }

        internal override void UpdateData(SMonitor2000Details p_details)
        {
            try
            {
                this.m_RXPower = p_details.RXPower;
                this.m_TotalFrames = p_details.TotalFrames;
                this.m_BadFrames = p_details.BadFrames;
                this.m_PortInBytes = p_details.PortInBytes;
                this.m_PortOutBytes = p_details.PortOutBytes;
                this.m_PortInFrames = p_details.PortInFrames;
                this.m_PortOutFrames = p_details.PortOutFrames;
                this.m_tdmCurLineStatuses = p_details.TDMLineStatuses;
                this.m_tdmCurrentDrops = p_details.TDMCurrentDrops;
                this.m_tdmCurrentBlocks = p_details.TDMCurrentBlocks;
                this.m_tdmCurrentBlocksHigh = p_details.TDMCurrentBlocksHigh;
                this.m_RSSBalance = p_details.RSSBalance;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        /// <summary>
        /// Calls the base reset first, then restores this class's own defaults.
        /// </summary>
        internal override void ResetData()
        {
            try
            {
                base.ResetData();
                m_tdmCurrentDrops = string.Empty;
                m_tdmCurrentBlocks = string.Empty;
                m_tdmCurrentBlocksHigh = string.Empty;
                m_RSSBalance = -1;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

    }
}
