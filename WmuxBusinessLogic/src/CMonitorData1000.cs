/*
 * Holds monitoring readings for one site of the WL1000 variant. UpdateData copies link counters,
 * the line-status string and two per-line TDM arrays from an SMonitorDetails snapshot, and
 * ResetData clears the base values and drops both arrays. Per-line getters answer by index and
 * return -1 or "-1" when no value exists. The aggregate drop, block and RSS balance properties
 * always throw for this variant.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// This class is meant to hold speceific 1000 pad monitoring data
    /// </summary>
    public class CMonitorData1000 : CMonitorDataObj
    {
        /// <summary>
        /// Per-line status codes, read only when the line-status string is empty.
        /// </summary>
        private Int32[] m_TDMLineStatusesArr;
        private string[] m_TDMCurrentDropsArr;

        public CMonitorData1000(bool p_isLocal)
            : base(p_isLocal)
        {
            m_TDMLineStatusesArr = null;
            m_TDMCurrentDropsArr = null;
        }

        /// <summary>
        /// Overwrites every stored reading on each call. The string statuses are stored too, and
        /// get_TDMLineStatus prefers them over the array.
        /// </summary>
        internal override void UpdateData(SMonitorDetails p_details)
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
                this.m_TDMLineStatusesArr = p_details.TDMLineStatusesArr;
                this.m_TDMCurrentDropsArr = p_details.TDMCurrentDropsArr;
                this.m_tdmCurLineStatuses = p_details.TDMLineStatuses;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        internal override void ResetData()
        {
            try
            {
                base.ResetData();
                m_TDMLineStatusesArr = null;
                m_TDMCurrentDropsArr = null;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        #region CMonitorDataObj implementation

        /// <summary>
        /// Prefers the status string: when it is non-empty it is converted on every call with the
        /// base class's ConvertTrunksStatusesToArray and indexed, and the array is not consulted
        /// even if the index is out of range. When the string is empty the integer array is used;
        /// for example, an array of 4 entries with p_index 4 returns -1.
        /// </summary>
        public override Int32 get_TDMLineStatus(Int32 p_index)
        {
            if (!m_tdmCurLineStatuses.Equals(string.Empty))
            {
                GlobalConsts.eTrunkStatus[] tdmCurLineStatuses = ConvertTrunksStatusesToArray(m_tdmCurLineStatuses);
                if ((tdmCurLineStatuses != null) && (tdmCurLineStatuses.Length > p_index))
                {
                    return (Int32)tdmCurLineStatuses[p_index];
                }
                else
                {
                    return -1;
                }
            }
            else if ((m_TDMLineStatusesArr != null) && (m_TDMLineStatusesArr.Length > p_index))
            {
                return m_TDMLineStatusesArr[p_index];
            }

            return -1;
        }

        /// <summary>
        /// Returns the stored drop text for one line, or "-1" as text when the array is missing or
        /// too short.
        /// </summary>
        public override String get_TDMCurrentDrops(Int32 p_index)
        {
            if ((m_TDMCurrentDropsArr != null) && (m_TDMCurrentDropsArr.Length > p_index))
            {
                return m_TDMCurrentDropsArr[p_index];
            }

            return (-1).ToString();
        }

        /// <summary>
        /// These aggregate values are not supported for this variant, so reading them throws
        /// instead of returning a placeholder.
        /// </summary>
        public override String TDMCurrentDrops
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        public override String TDMCurrentBlocks
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        public override int RSSBalance
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        #endregion
    }
}
