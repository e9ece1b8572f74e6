/*
 * Chat contracts split into model, view and controller: the view receives its controller through
 * SetController and forwards user actions to it, and the model raises ChatDataUpdated,
 * TypingUpdated and NewMessageArrived and keeps the message list in ChatMessages.
 */
using System;
using System.Collections.Generic;

namespace WmuxMVCInterfaces
{
    public interface IChatDataController
    {
        bool ChangeUserName(string p_name);
        bool SendNewMessage(String p_message);
        void SetTyping(bool p_isTyping);
        void SaveHistory(String p_fileName);
        void Close();
    }

    public interface IChatDataModel
    {
        event ChatDataUpdatedEventHandler ChatDataUpdated;
        event TypingUpdatedEventHandler TypingUpdated;
        event NewMessageEventHandler NewMessageArrived;

        void GetHistory(bool p_isOpening);
        /// <summary>
        /// Unlike the controller's variant, the model's SendNewMessage takes the user name as well
        /// as the message.
        /// </summary>
        void SendNewMessage(String p_userName, String p_content);
        void SetTyping(bool p_isTyping);

        List<String> ChatMessages { get; }
    }

    public interface IChatDataView
    {
        void Show(String userName);
        void UpdateView(String p_messageData);
        void UpdateTyping(bool p_isTyping);
        void SetController(IChatDataController p_chatController);
    }
}
