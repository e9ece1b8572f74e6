/*
 * Parses one pipe-separated chat record into timestamp, id, user name and content, and orders
 * messages by a time derived from a given uptime base.
 */
using System;

namespace WmuxBusinessLogic
{
    public class CChatMessage : IComparable<CChatMessage>
    {
        string m_userName;
        string m_content;
        string m_id;
        double m_timeStamp;
        DateTime m_sysUpTime;

        /// <summary>
        /// Fields are timestamp|id|user|content; fewer than four fields leave every string null.
        /// Extra fields are appended to the content without the separator, so "5|7|ann|a|b" gives
        /// the content "ab". A timestamp that does not parse becomes -1.
        /// </summary>
        public CChatMessage(string p_msgData, DateTime p_sysUpTime)
        {
            m_sysUpTime = p_sysUpTime;
            string[] msgDatas = p_msgData.Split('|');

            if (msgDatas.Length >= 4)
            {
                if (!double.TryParse(msgDatas[0], out m_timeStamp))
                {
                    m_timeStamp = -1;
                }
                m_id = msgDatas[1];
                m_userName = msgDatas[2];
                m_content = msgDatas[3];
                if (msgDatas.Length > 4)
                {
                    for (int i = 4; i < msgDatas.Length; i++)
                    {
                        m_content += msgDatas[i];
                    }
                }
            }
        }
        private string BuildMessage()
        {
            string message = string.Empty;
            message = ' ' + m_userName + " (" + TimeStamp.ToLongDateString() + "): \n\t" + m_content + "\n";
            return message;
        }
        public override string ToString()
        {
            return BuildMessage();
        }

        private DateTime TimeStamp
        {
            // m_timeStamp counts hundredths of a second after m_sysUpTime, e.g. 12345 adds 123.45
            // seconds. Zero or negative values fall back to the current time.
            get { if (m_timeStamp > 0) return m_sysUpTime.AddSeconds(m_timeStamp / 100); else return DateTime.Now; }
        }
        internal string UserName
        {
            get { return m_userName; }
        }

        internal string Id
        {
            get { return m_id; }
        }
        #region IComparable<CChatMessage> Members

        public int CompareTo(CChatMessage other)
        {
            return TimeStamp.CompareTo(other.TimeStamp);
        }

        #endregion
    }
}
