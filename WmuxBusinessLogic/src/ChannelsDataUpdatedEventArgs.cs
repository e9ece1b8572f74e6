/*
 * Event data naming a community and carrying the channel records to be applied for it.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class ChannelsDataUpdatedEventArgs : System.EventArgs
    {
        GlobalConsts.eCommunityType m_communityType;
        SortedList<int, CChannelData> m_channelsDataList;

        /// <summary>
        /// Keeps the list reference itself, so receivers see the same instance the sender passed.
        /// </summary>
        public ChannelsDataUpdatedEventArgs(SortedList<int, CChannelData> p_channelsDataList, GlobalConsts.eCommunityType p_communityType)
        {
            m_communityType = p_communityType;
            m_channelsDataList = p_channelsDataList;
        }

        public GlobalConsts.eCommunityType CommunityType
        {
            get { return m_communityType; }
        }

        internal SortedList<int, CChannelData> ChannelsDataList
        {
            get { return m_channelsDataList; }
        }

    }
}
