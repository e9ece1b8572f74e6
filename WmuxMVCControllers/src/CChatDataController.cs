/*
 * Connects a chat model to a chat view. The constructor subscribes to three model events, requests
 * the history and shows the view. After that, model events drive view updates, and the public
 * methods pass user actions to the model. The subscriptions last until Close removes them. A
 * static flag, shared by every instance, records whether a chat controller is open.
 */
using System;
using System.Collections.Generic;
using System.Text;
using WmuxMVCInterfaces;
using WmuxCommonCS;
using System.IO;

namespace WmuxMVCControllers
{
    public class CChatDataController : IChatDataController
    {
        IChatDataView m_viewer;
        IChatDataModel m_model;
        string m_userName;

        /// <summary>
        /// Static, so one value serves all instances; whichever instance last ran its constructor
        /// or Close decides it.
        /// </summary>
        static bool m_isOpened;

        #region Constuctors
        public CChatDataController(IChatDataModel p_model, IChatDataView p_viewer)
        {
            m_viewer = p_viewer;
            m_model = p_model;
            // Handlers are attached before the history request, so an update event raised by that
            // request already reaches the view.
            AddHandlers();
            m_userName = GetUserName();
            m_model.GetHistory(true);
            m_viewer.Show(m_userName);
            m_isOpened = true;
        }
        #endregion

        #region Utilities

        void AddHandlers()
        {
            m_model.ChatDataUpdated += new ChatDataUpdatedEventHandler(m_model_ChatDataUpdated);
            m_model.TypingUpdated += new TypingUpdatedEventHandler(m_model_TypingUpdated);
            m_model.NewMessageArrived += new NewMessageEventHandler(m_model_NewMessageArrived);
        }

        void RemoveHandlers()
        {
            // A new delegate built from the same instance and method compares equal to the one
            // added, so -= removes the earlier subscription.
            m_model.ChatDataUpdated -= new ChatDataUpdatedEventHandler(m_model_ChatDataUpdated);
            m_model.TypingUpdated -= new TypingUpdatedEventHandler(m_model_TypingUpdated);
            m_model.NewMessageArrived -= new NewMessageEventHandler(m_model_NewMessageArrived);
        }

        string GetUserName()
        {
            return string.Empty;
        }
        #endregion

        #region Public categories
        public static bool IsOpened
        {
            get { return m_isOpened; }
        }
        #endregion

        #region Event Handlers

        void m_model_NewMessageArrived(object sender, EventArgs e)
        {
            m_model.GetHistory(false);
        }

        void m_model_TypingUpdated(object sender, TypingUpdatedEventArgs e)
        {
            m_viewer.UpdateTyping(e.IsTyping);
        }

        /// <summary>
        /// Shows only the messages the event reports as newly added, taken from the end of the list
        /// and joined with no separator; an empty list leaves the view unchanged.
        /// </summary>
        void m_model_ChatDataUpdated(object sender, ChatDataUpdatedEventArgs e)
        {
            string l_message = String.Empty;
            int l_chatMessageCount = e.LastAddedCount;
            List<string> l_selectedMessages = null;
            if (m_model.ChatMessages.Count > 0)
            {
                // Clamps the count to the list size: with 5 messages and LastAddedCount 7 the call
                // is GetRange(0, 5), and with LastAddedCount 2 it is GetRange(3, 2).
                if (l_chatMessageCount > m_model.ChatMessages.Count)
                    l_chatMessageCount = m_model.ChatMessages.Count;
                l_selectedMessages = m_model.ChatMessages.
                    GetRange(m_model.ChatMessages.Count - l_chatMessageCount, l_chatMessageCount);
                foreach (string l_eachMessage in l_selectedMessages)
                {
                    l_message += l_eachMessage;
                }
                m_viewer.UpdateView(l_message);
            }
        }
        #endregion

        #region IControllerAdapter

        public bool ChangeUserName(string p_name)
        {
            m_userName = p_name;
            return true;
        }

        /// <summary>
        /// Always reports success; the message goes out under the current m_userName.
        /// </summary>
        public bool SendNewMessage(string p_message)
        {
            m_model.SendNewMessage(m_userName,p_message);
            return true;
        }

        public void SetTyping(bool p_isTyping)
        {
            m_model.SetTyping(p_isTyping);
        }

        /// <summary>
        /// Writes each message on its own line, overwriting p_fileName, and leaves the file empty
        /// when there are no messages; exceptions are logged, not rethrown.
        /// </summary>
        public void SaveHistory(string p_fileName)
        {
            StringBuilder l_sb = new StringBuilder();
            try
            {
                using (StreamWriter l_sw = new StreamWriter(p_fileName))
                {
                    foreach (string l_message in m_model.ChatMessages)
                    {
                        l_sb.AppendLine(l_message);
                    }
                    if (l_sb.Length > 0)
                    {
                        l_sw.Write(l_sb.ToString());
                        l_sb.Length = 0;
                        l_sb.Capacity = 0;
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Unsubscribes so the model stops calling into this controller, then clears the shared
        /// open flag.
        /// </summary>
        public void Close()
        {
            RemoveHandlers();
            m_isOpened = false;
        }
        #endregion
    }
}
