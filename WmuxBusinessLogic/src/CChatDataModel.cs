/*
 * Keeps a chat history shared between the local and remote sites, reading and writing through the
 * static Link reflectors. Outgoing messages and the typing state are written to the local
 * reflector and, when the link is available, to the remote one as well. Incoming data arrives in
 * two ways: the reflectors' DataUpdated events, subscribed in the constructor, and
 * UpdateCurrentIndex calls that record the newest message index per side. GetHistory turns those
 * indexes into index strings passed to RaiseBLInterrupt. Messages are stored once per key of Id
 * plus UserName, and ChatDataUpdated, NewMessageArrived and TypingUpdated report changes to
 * listeners.
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections.Generic;
    using WmuxCommonCS;
    using WmuxMVCInterfaces;

    public class CChatDataModel : IChatDataModel
    {
        /// <summary>
        /// These numeric values are written to the reflectors' TypingInProcess and compared in
        /// UpdateTypingFlag, so they must match on both sites.
        /// </summary>
        public enum eTypingModes : int 
        {
            eIdle = 1,
            eTypingInProcess = 2
        }

        /// <summary>
        /// Message indexes are requested in the inclusive range 1 to 64.
        /// </summary>
        public const int MIN_MESSAGES_INDEX = 1;
        public const int MAX_MESSAGES_INDEX = 64;

        /// <summary>
        /// Keyed by Id concatenated with UserName, for example Id 3 and user "bob" give "3bob";
        /// AddMessage keeps only the first message stored under a key.
        /// </summary>
        private Dictionary<string, CChatMessage> m_messages;
        /// <summary>
        /// Prefix of the next outgoing message; it starts at a random value from 1 to 5 and rises
        /// by one per send.
        /// </summary>
        private int m_currentId;
        /// <summary>
        /// Set by GetHistory(true); while set and the remote site is reachable, a local update
        /// triggers a fetch of the remote messages instead of storing local ones. Cleared by the
        /// remote update handler and by ResetFlags.
        /// </summary>
        private bool m_requestBoth;
        /// <summary>
        /// -1 until the first local UpdateCurrentIndex call; it bounds the upper end of
        /// GetHistory's range.
        /// </summary>
        private int m_localCurrentIndex;
        private int m_remoteCurrentIndex;
        /// <summary>
        /// Previous local index, the start of an incremental GetHistory fetch; -1 until a second
        /// local index update.
        /// </summary>
        private int m_localFormerCurrentIndex;
        private bool m_requestTypingStatus;

        public CChatDataModel()
        {
            Random rnd = new Random();
            // Random.Next excludes its upper bound, so the value is 1 to 5.
            m_currentId = rnd.Next(MIN_MESSAGES_INDEX, 6);
            m_messages = new Dictionary<string, CChatMessage>();
            m_localCurrentIndex = -1;
            m_remoteCurrentIndex = -1;
            m_localFormerCurrentIndex = -1;
            m_requestTypingStatus = false;

            // Handlers are attached only if Link.LinkManager already exists when this model is
            // constructed.
            AddEvents();
        }

        #region Events And Delegates

        public event ChatDataUpdatedEventHandler ChatDataUpdated;
        public event TypingUpdatedEventHandler TypingUpdated;
        public event NewMessageEventHandler NewMessageArrived;

        #endregion

        /// <summary>
        /// Get chat messages history
        /// </summary>
        /// <param name="p_isOpening">flag for reseting history from message number 1</param>
        public void GetHistory(bool p_isOpening)
        {
            // Opening requests begin at index 1 and also raise the typing-status request flag.
            m_requestBoth = p_isOpening;
            List<string> messagesToGet = new List<string>();

            int startIndex;
            if (p_isOpening)
            {
                startIndex = MIN_MESSAGES_INDEX;
                m_requestTypingStatus = true;
            }
            else
            {
                startIndex = m_localFormerCurrentIndex;
                if (m_localFormerCurrentIndex > MAX_MESSAGES_INDEX)
                {
                    // Once the former index passes 64, the start is shifted back by the number of
                    // new messages, for example former 70 and current 72 give start 62, and the
                    // loop below requests 62 to 64.
                    startIndex = MAX_MESSAGES_INDEX - (m_localCurrentIndex - m_localFormerCurrentIndex);
                }
            }

            // The start is -1 before the second local index update, and then nothing is requested.
            if (startIndex <= 0)
            {
                // The chat is not working yet!!!! wait a few seconds
                return;
            }

            // If this is the first time of the request() get the 64 last messages
            // else, gets the NEW messages that stored locally
            for (int i = startIndex; i <= Math.Min(MAX_MESSAGES_INDEX, m_localCurrentIndex); i++)
            {
                messagesToGet.Add(i.ToString());
            }

            // The loop can be empty even with a valid start, for example an opening request while
            // the local index is still -1, so no interrupt is raised.
            if (messagesToGet.Count > 0)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eSendChat, messagesToGet, GlobalConsts.eCommunityType.eSNMPLocal);
            }
        }

        /// <summary>
        /// Add a new message to local chat, and to the other device if available
        /// </summary>
        /// <param name="p_userName">User name</param>
        /// <param name="p_content">Message body</param>
        public void SendNewMessage(string p_userName, string p_content)
        {
            // Wire format is id|user|text, for example id 4, user "ann" and "hi" give "4|ann|hi";
            // a "|" inside the name or text is passed on unchanged.
            string content = m_currentId + "|" + p_userName + "|" + p_content;
            Link.LocalSiteReflector.ChatMessage = content;
            Link.LocalSiteReflector.setObjData();

            // add to remote if remote available
            if (Link.LinkManager.LinkAvailable)
            {
                Link.RemoteSiteReflector.ChatMessage = content;
                Link.RemoteSiteReflector.setObjData();
            }

            // Incremented after both writes, so the local and remote sites receive the same id for
            // one message.
            m_currentId++;
        }

        /// <summary>
        /// Set the typing flag on local an remote if possible
        /// </summary>
        /// <param name="p_isTyping">Typing flag</param>
        public void SetTyping(bool p_isTyping)
        {
            // A false flag leaves the mode at eIdle, so both sites are told explicitly when typing
            // stops.
            eTypingModes typingMode = eTypingModes.eIdle;

            if (p_isTyping)
            {
                typingMode = eTypingModes.eTypingInProcess;
            }

            Link.LocalSiteReflector.TypingInProcess = (int)typingMode;
            Link.LocalSiteReflector.setObjData();

            if (Link.LinkManager.LinkAvailable)
            {
                Link.RemoteSiteReflector.TypingInProcess = (int)typingMode;
                Link.RemoteSiteReflector.setObjData();
            }
        }

        /// <summary>
        /// Get all the message in the dictionary
        /// </summary>
        public List<string> ChatMessages
        {
            get
            {
                ICollection<CChatMessage> listOfValues = m_messages.Values;
                // A new list is built on each read, in the dictionary's enumeration order, with
                // each message rendered through its ToString.
                return new List<CChatMessage>(listOfValues).ConvertAll(l_msg => l_msg.ToString());
            }
        }

        internal bool IsRequestTyping
        {
            get
            {
                return m_requestTypingStatus;
            }
        }

        /// <summary>
        /// Add the message to the local dictionary
        /// </summary>
        /// <param name="p_msg">Message body</param>
        private void AddMessage(CChatMessage p_msg)
        {
            // A message whose key is already present is ignored, so the copy stored first is kept.
            if (!m_messages.ContainsKey(p_msg.Id + p_msg.UserName))
            {
                m_messages.Add(p_msg.Id + p_msg.UserName, p_msg);
            }
        }

        private void AddEvents()
        {
            if (Link.LinkManager != null)
            {
                // RemoveEvents can detach these handlers with new delegate instances because
                // delegates compare equal by target and method.
                Link.LocalSiteReflector.DataUpdated +=
                    new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                Link.RemoteSiteReflector.DataUpdated +=
                    new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);
            }
        }

        private void RemoveEvents()
        {
            if (Link.LinkManager != null)
            {
                Link.LocalSiteReflector.DataUpdated -=
                    new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                Link.RemoteSiteReflector.DataUpdated -=
                    new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);
            }
        }

        /// <summary>
        /// Merges the message dictionaries from both local and remote
        /// </summary>
        /// <param name="p_localMessages">Local messages</param>
        /// <param name="p_remoteMessages">Remote messages</param>
        /// <returns>List of the new messages arrived</returns>
        private System.Collections.Generic.List<CChatMessage> MergeMessages(Dictionary<string, CChatMessage> p_localMessages, Dictionary<string, CChatMessage> p_remoteMessages)
        {
            // Returns only the remote messages whose keys are absent locally; messages that exist
            // only locally are ignored and neither dictionary is changed.
            System.Collections.Generic.List<CChatMessage> merge = new System.Collections.Generic.List<CChatMessage>();

            foreach (string key in p_remoteMessages.Keys)
            {
                if (!p_localMessages.ContainsKey(key))
                {
                    merge.Add(p_remoteMessages[key]);
                }
            }

            return merge;
        }

        public void UpdateTypingFlag(int p_typing)
        {
            bool isTyping = false;
            // Only eTypingInProcess (2) counts as typing; 1, 0 or any other value reports not
            // typing.
            if (p_typing == (int)eTypingModes.eTypingInProcess)
            {
                isTyping = true;
            }

            if (TypingUpdated != null)
            {
                TypingUpdated(this, new TypingUpdatedEventArgs(isTyping));
            }
        }

        /// <summary>
        /// Update the local and remote index of the current chat message
        /// </summary>
        /// <param name="p_index"></param>
        /// <param name="p_communityType"></param>
        public void UpdateCurrentIndex(int p_index, GlobalConsts.eCommunityType p_communityType)
        {
            // The first local call only records the index; each later call moves the current index
            // into the former one and raises NewMessageArrived, for example 5 then 8 leave former
            // 5 and current 8 with one event.
            if (p_communityType == GlobalConsts.eCommunityType.eSNMPLocal)
            {
                if (m_localCurrentIndex == -1)
                {
                    m_localCurrentIndex = p_index;
                    return;
                }

                m_localFormerCurrentIndex = m_localCurrentIndex;
                m_localCurrentIndex = p_index;

                if (NewMessageArrived != null)
                {
                    NewMessageArrived(this, new EventArgs());
                }
            }
            else
            {
                // The remote index is simply overwritten and raises no event.
                m_remoteCurrentIndex = p_index;
            }
        }

        public void RequestDataFaulire()
        {
        }

        #region hadle Events

        /// <summary>
        /// Local device data updated handler
        /// </summary>
        /// <param name="p_queryStage">The current query stage</param>
        private void LocalSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            // On an opening request with the remote site reachable and chat-capable, this branch
            // requests remote indexes 1 to min(64, remote index) and stores no local messages yet;
            // the remote handler later stores both sides.
            if ((p_queryStage == GlobalConsts.eQueryStages.eChatMessageUpdate))
            {
                // if this is the first messages load, and the remoteDevice is available, get the current indexes
                if (Link.LinkManager.LinkAvailable && m_requestBoth && Link.RemoteProductId.ChatSupported)
                {
                    List<string> messagesToGet = new List<string>();
                    for (int i = MIN_MESSAGES_INDEX; i <= Math.Min(MAX_MESSAGES_INDEX, m_remoteCurrentIndex); i++)
                    {
                        messagesToGet.Add(i.ToString());
                    }

                    Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eSendChat, messagesToGet, GlobalConsts.eCommunityType.eSNMPRemote);
                }
                else
                {
                    if (Link.LocalSiteReflector.ChatMessages.Count > 0)
                    {
                        // Sorting the reflector's list in place first means messages are inserted
                        // in the order defined by CChatMessage's comparison.
                        Link.LocalSiteReflector.ChatMessages.Sort();
                        foreach (CChatMessage chatMsg in Link.LocalSiteReflector.ChatMessages)
                        {
                            AddMessage(chatMsg);
                        }

                        if (ChatDataUpdated != null)
                        {
                            // The count passed is the size of this batch from the local reflector,
                            // not the total held in m_messages.
                            ChatDataUpdated(this, new ChatDataUpdatedEventArgs(Link.LocalSiteReflector.ChatMessages.Count));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Remote device data updated handler
        /// </summary>
        /// <param name="p_queryStage">The current query stage</param>
        private void RemoteSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            if ((p_queryStage == GlobalConsts.eQueryStages.eChatMessageUpdate))
            {
                // Clearing this makes later local updates take the direct-store branch.
                m_requestBoth = false;
                if (Link.LocalSiteReflector.ChatMessages.Count > 0 || Link.RemoteSiteReflector.ChatMessages.Count > 0)
                {
                    // Despite its name, this dictionary holds the remote site's messages.
                    Dictionary<string, CChatMessage> localMessages = new Dictionary<string, CChatMessage>();

                    foreach (CChatMessage chatMsg in Link.LocalSiteReflector.ChatMessages)
                    {
                        AddMessage(chatMsg);
                    }

                    foreach (CChatMessage chatMsg in Link.RemoteSiteReflector.ChatMessages)
                    {
                        localMessages.Add(chatMsg.Id + chatMsg.UserName, chatMsg);
                    }

                    // We get the difference between the local and the remote message dictionaries
                    List<CChatMessage> merge = MergeMessages(m_messages, localMessages);
                    // Sorted before insertion so new remote messages are added in message order.
                    merge.Sort();

                    foreach (CChatMessage chatMsg in merge)
                    {
                        AddMessage(chatMsg);
                    }

                    localMessages.Clear();

                    if (ChatDataUpdated != null)
                    {
                        // Unlike the local handler, this reports the total number of stored
                        // messages.
                        ChatDataUpdated(this, new ChatDataUpdatedEventArgs(m_messages.Count));
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// Reset flags
        /// </summary>
        public void ResetFlags()
        {
            // The current indexes and the outgoing id are kept; after this the next
            // GetHistory(false) does nothing until a further local index update sets the former
            // index again.
            m_requestBoth = false;
            m_requestTypingStatus = false;
            m_localFormerCurrentIndex = -1;
            m_messages.Clear();
        }
    }
}
