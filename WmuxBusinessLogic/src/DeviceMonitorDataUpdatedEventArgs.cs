/*
 * Event data holding only a community type, set at construction and exposed read-only through
 * CommunityType.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class DeviceMonitorDataUpdatedEventArgs : System.EventArgs
    {
        GlobalConsts.eCommunityType m_communityType;

        public DeviceMonitorDataUpdatedEventArgs(GlobalConsts.eCommunityType p_communityType)
        {
            m_communityType = p_communityType;
        }

        public GlobalConsts.eCommunityType CommunityType
        {
            get { return m_communityType; }
        }
    }
}
