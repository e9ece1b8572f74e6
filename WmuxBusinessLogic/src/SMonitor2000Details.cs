using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Monitor counters for the 2000 device. Frame and port counters are kept as fixed-width
    /// strings in the device's own layout, not as numbers.
    /// </summary>
    public struct SMonitor2000Details
    {
        /// <summary>
        /// Represents RX Power (Antena RSS) in the ODU
        /// </summary>
        public int RXPower;
        /// <summary>
        /// Represents Total Frames received on the wireless as 9 chars string seperated from G space and 6-6 values
        /// </summary>
        public string TotalFrames;
        /// <summary>
        /// Represents Bad Frames on the wireless as 9 chars string seperated from G space and 6-6 values 
        /// </summary>
        public string BadFrames;
        /// <summary>
        /// Represent In bytes On ETH (Optical, Lan1 Lan2) as 18 chars (special formmating),
        /// represented from the RHS to the LHS 
        /// </summary>
        public string PortInBytes;
        /// <summary>
        /// Represent out bytes On ETH (Optical, Lan1 Lan2) as 18 chars (special formmating),
        /// represented from the RHS to the LHS 
        /// </summary>
        public string PortOutBytes;
        /// <summary>
        /// Represent In frames On ETH (Optical, Lan1 Lan2) as 18 chars (special formmating),
        /// represented from the RHS to the LHS
        /// </summary>
        public string PortInFrames;
        /// <summary>
        /// Represent out frames On ETH (Optical, Lan1 Lan2) as 18 chars (special formmating),
        /// represented from the RHS to the LHS 
        /// </summary>
        public string PortOutFrames;
        /// <summary>
        /// Represents 14 chars that represent TDM Status Details
        /// Each char reflects one TDM link status:
        /// R - In reference
        /// r - NO Subscription (May be not loaded)
        /// u - Loss of Synch
        /// s - Sync
        /// a - Fatal Alarm
        /// This string is update at the reference of the TDM (R|r|u|s) & any other alarm state == a
        /// </summary>
        public string TDMLineStatuses;

        /// <summary>
        /// Represent 14 chars that represent TDM Current Drops, 24 bit number represented as String 
        /// (special formmating)
        /// Noticeably, is also accessible via GlobalConsts 
        /// </summary>
        public string TDMCurrentDrops;
        /// <summary>
        /// same method of presentation as TDM Current Drops
        /// </summary>
        public string TDMCurrentBlocks;
        /// <summary>
        /// same method of presentation as TDM Current Drops
        /// </summary>
        public string TDMCurrentBlocksHigh;
        /// <summary>
        /// Represents the value of the curremnt balance for the device RSS port to port
        /// Applicable for diversity mode only
        /// That updated at TRX/RX/HRX 
        /// </summary>
        public int RSSBalance;
    }
}
