/*
 * Holds QoS state: a mode, a MaxRtWeight value and four integer arrays keyed by array kind. It
 * raises QoSDataUpdated each time UpdateData replaces them. Readers get the state through
 * read-only properties, and QoSData hands out the live dictionary, so its arrays always reflect
 * the latest update.
 */
using System.Collections.Generic;
using WmuxCommonCS;


namespace WmuxBusinessLogic
{
    public class CQoSDataModel : WmuxMVCInterfaces.IQoSDataModel
    {
        private GlobalConsts.eQoSMode m_mode;
        private int m_maxRtWeight;
        private Dictionary<GlobalConsts.eQoSDataArrays, int[]> m_data;

        public CQoSDataModel()
            :base()
        {
            // All four keys are added with null arrays up front, so a lookup by key before the
            // first UpdateData returns null instead of throwing.
            m_data = new Dictionary<GlobalConsts.eQoSDataArrays, int[]>(4);
            m_data.Add(GlobalConsts.eQoSDataArrays.itVLAN, null);
            m_data.Add(GlobalConsts.eQoSDataArrays.itDiffServ, null);
            m_data.Add(GlobalConsts.eQoSDataArrays.itMIR, null);
            m_data.Add(GlobalConsts.eQoSDataArrays.itWei, null);
        }

        /// <summary>
        /// Stores the array references as given without copying, so later changes by the caller
        /// show through QoSData. Every field is set before the event fires, so handlers see one
        /// complete update.
        /// </summary>
        internal void UpdateData(GlobalConsts.eQoSMode p_mode, int[] l_vlanPriorities, 
            int[] l_diffServPriorities, int[] l_mirs, int[] l_weights, int p_maxRtWeight)
        {
            m_mode = p_mode;
            m_maxRtWeight = p_maxRtWeight;
            m_data[GlobalConsts.eQoSDataArrays.itVLAN] = l_vlanPriorities;
            m_data[GlobalConsts.eQoSDataArrays.itDiffServ] = l_diffServPriorities;
            m_data[GlobalConsts.eQoSDataArrays.itMIR] = l_mirs;
            m_data[GlobalConsts.eQoSDataArrays.itWei] = l_weights;

            // The null check skips raising the event when no handler is subscribed.
            if (QoSDataUpdated != null)
            {
                QoSDataUpdated(this, new WmuxMVCInterfaces.QoSDataUpdatedEventArgs());
            }
        }

        public event WmuxMVCInterfaces.QoSDataUpdatedEventHandler QoSDataUpdated;

        public Dictionary<GlobalConsts.eQoSDataArrays, int[]> QoSData
        {
            get
            {
                return m_data;
            }
        }

        public GlobalConsts.eQoSMode Mode
        {
            get
            {
                return m_mode;
            }
        }

        public int MaxRtWeight
        {
            get
            {
                return m_maxRtWeight;
            }
        }
    }
}
