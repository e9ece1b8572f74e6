/*
 * Event argument types and handler signatures for model notifications: a chat update carries the
 * count of entries just added, a typing update carries one flag, and a QoS update carries no data,
 * so subscribers read the changed values from the model itself.
 */
namespace WmuxMVCInterfaces
{
    using System;

    public class ChatDataUpdatedEventArgs : EventArgs
    {
        private int m_lastAddedCount;

        public int LastAddedCount
        {
            get { return m_lastAddedCount; }
        }
        
        public ChatDataUpdatedEventArgs(int p_lastAddedCount)
        {
            // The value is fixed at construction, and the read-only property gives no way to
            // change it afterwards.
            m_lastAddedCount = p_lastAddedCount;
        }
    }

    public class TypingUpdatedEventArgs : EventArgs
    {
        private bool m_isTyping;
        
        public bool IsTyping
        {
            get { return m_isTyping; }
        }
        
        public TypingUpdatedEventArgs(bool p_isTyping)
        {
            m_isTyping = p_isTyping;
        }
    }

    public class QoSDataUpdatedEventArgs : EventArgs
    {
    }

    public delegate void ChatDataUpdatedEventHandler(object sender, ChatDataUpdatedEventArgs e);
    public delegate void TypingUpdatedEventHandler(object sender, TypingUpdatedEventArgs e);
    /// <summary>
    /// New-message notifications use plain EventArgs, so they carry no payload.
    /// </summary>
    public delegate void NewMessageEventHandler(object sender, EventArgs e);
    public delegate void QoSDataUpdatedEventHandler(object sender, QoSDataUpdatedEventArgs e);
}
