/*
 * Mutable record for one channel. ChannelsDataUpdatedEventArgs carries lists of it, and CChannel
 * reads those lists, copying the index, checked state and value into new instances for its list
 * items.
 */
namespace WmuxBusinessLogic
{
    public class CChannelData
    {
        private int m_channelIndex;
        private bool m_checked;
        private int m_channelValue;
        private bool m_available;
        private bool m_isDefault;

        public int ChannelIndex
        {
            get { return m_channelIndex; }
            set { m_channelIndex = value; }
        }

        public bool IsChannelChecked
        {
            get { return m_checked; }
            set { m_checked = value; }
        }

        /// <summary>
        /// In the copies that CChannel makes, this value is already scaled by 1000.
        /// </summary>
        public int ChannelValue
        {
            get { return m_channelValue; }
            set { m_channelValue = value; }
        }

        public bool Available
        {
            get { return m_available; }
            set { m_available = value; }
        }

        public bool IsDefault
        {
            get { return m_isDefault; }
            set { m_isDefault = value; }
        }

        public CChannelData()
        {
            m_channelIndex = 0;
            m_checked = false;
            m_available = false;
        }
    }
}
