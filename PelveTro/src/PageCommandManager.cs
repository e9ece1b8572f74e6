/*
 * Queues attribute writes for one device, each tagged with the SetAction it causes, and sends them
 * on PerformSet in a fixed order: NoAction, ReSync, Reset, LogOff. The IsResetReqiered,
 * IsReSyncReqiered and IsLogOffReqiered flags and WarningMessage reflect only pending orders. They
 * must be read before PerformSet, which removes each order once it is sent.
 */
using System.Linq;
using WmuxDALIntefaces;

namespace PelveTro
{
    internal class PageCommandManager
    {
        private readonly IDevice m_device;
        /// <summary>
        /// The list is keyed by action, so at most one order per SetAction can be pending.
        /// </summary>
        private readonly System.Collections.Generic.SortedList<SetAction, SetOrder> m_orderList;

        public bool IsResetReqiered { get { return m_orderList.Keys.Contains(SetAction.Reset); } }

        public bool IsReSyncReqiered { get { return m_orderList.Keys.Contains(SetAction.ReSync); } }

        public bool IsLogOffReqiered { get { return m_orderList.Keys.Contains(SetAction.LogOff); } }

        public string WarningMessage
        {
            get
            {
                // LogOff with Reset wins over LogOff with ReSync, so when Reset, ReSync and LogOff
                // are all pending, the first message is returned.
                if (IsResetReqiered && IsLogOffReqiered)
                {
                    return "ResetReqiered & LogOffReqiered";
                }
				if (IsReSyncReqiered && IsLogOffReqiered)
                {
                    return "ReSyncReqiered & LogOffReqiered";
                }
                if (IsLogOffReqiered)
                {
                    return "LogOffReqiered";
                }
                if (IsResetReqiered)
                {
                    return "ResetReqiered";
                }
                if (IsReSyncReqiered)
                {
                    return "ReSyncReqiered";
                }

                // The result is an empty string when no order is pending or when only NoAction is
                // pending.
                return "";
            }
        }

        public PageCommandManager(IDevice device)
        {
            this.m_device = device;
            m_orderList = new System.Collections.Generic.SortedList<SetAction, SetOrder>();
        }

        public void AddOrder(SetOrder order)
        {
            // SortedList.Add throws ArgumentException when an order for the same action is already
            // queued.
            m_orderList.Add(order.SetCausedAction, order);
        }

        public void PerformSet()
        {
            AddSetOrder(SetAction.NoAction);
            AddSetOrder(SetAction.ReSync);
            AddSetOrder(SetAction.Reset);
            AddSetOrder(SetAction.LogOff);
        }

        private System.Collections.Generic.IEnumerable<SetAction> GetKeys(SetAction key)
        {
            return m_orderList.Keys.Where(item => item==key);
        }

        private void AddSetOrder(SetAction key)
        {
            if (m_orderList.Keys.Contains(key))
            {
                // ToList copies the matching key before Remove changes the list, which would
                // otherwise break enumeration of the live Keys view.
                foreach (var item in GetKeys(key).ToList())
                {
                    this.m_device.SetAttributeData(m_orderList[item].MibString, m_orderList[item].Value, m_orderList[item].Index);
                    m_orderList.Remove(key);
                }
            }
        }
    }

    public struct SetOrder
    {
        public string MibString { get; set; }

        public SetAction SetCausedAction { get; set; }

        public object Value { get; set; }

        public int Index { get; set; }
    }
        

}
