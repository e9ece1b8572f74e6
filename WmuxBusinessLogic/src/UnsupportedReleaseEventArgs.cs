/*
 * Event data carrying just the community type it was raised for, fixed at construction and read
 * through CommunityType.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class UnsupportedReleaseEventArgs : System.EventArgs
    {
        GlobalConsts.eCommunityType m_communityType;

        public UnsupportedReleaseEventArgs(GlobalConsts.eCommunityType p_communityType)
        {
            m_communityType = p_communityType;
        }

        public GlobalConsts.eCommunityType CommunityType
        {
            get { return m_communityType; }
        }
    }
}
