using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Adds ODU-specific settings to the device reflection: starting and stopping configuration
    /// monitoring per community, rate limits and link availability.
    /// </summary>
    public interface IODUReflectionManager : IDeviceReflectionManager
    {
        /// <summary>
        /// Start and stop each take the community type, so monitoring is controlled per community.
        /// </summary>
        void StartConfigMonitor(WmuxCommonCS.GlobalConsts.eCommunityType p_communityType);
        void StopConfigMonitor(WmuxCommonCS.GlobalConsts.eCommunityType p_communityType);
        /// <summary>
        /// The lowest and highest allowed rate indexes for the device.
        /// </summary>
        int MinRateIndex { get; }
        int MaxRateIndex { get; }
        /// <summary>
        /// New eventhandler (will be migrated later) which infroms subscruibers (eg. main Channels page) on 
        /// on channel update
        /// </summary>
        event ChannelsDataUpdatedEventHandler ChannelsDataUpdated;
        /// <summary>
        /// Returns TRUE if Link Available (RFD conditions are achived)
        /// On Alignment tool it will be false.
        /// </summary>
        bool LinkAvailable { get; }
        /// <summary>
        /// Returns the device role current Community Type (RADIO or WIRELINE)
        /// </summary>
        GlobalConsts.eCommunityType MasterCommunityType { get; }
        /// <summary>
        /// Maximal Service 
        /// Serivce the JTT (radio) can hold 
        /// Normaly it has a -Value max value is >= 1.544 (mounted on T1)
        /// </summary>
        int MaximalService { get; }
        /// <summary>
        /// Maximal number of mounted trunks
        /// </summary>
        int MaximalMountedTrunks { get; }
        /// <summary>
        /// True is the link fits the E1 device communication through eth ports on the RNMS
        /// </summary>
        bool EthernetAvailable { get; }
    }

}
