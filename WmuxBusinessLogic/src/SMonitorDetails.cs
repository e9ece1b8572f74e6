using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Monitor counters for other devices. Arrays start as null until filled, because struct fields
    /// are not initialised.
    /// </summary>
    public struct SMonitorDetails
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
        /// Represent 14 Integers that represent TDM Status Details
        /// Each integer reflects one TDM link status
        /// </summary>
        public int[] TDMLineStatusesArr;

        /// <summary>
        /// Represent 14 chars that represent TDM Current Drops, 24 bit number represented as String 
        /// (special formmating)
        /// In efect command presents 15 numbers, its noted that the first is an indication from how many the current
        /// reffernce is, and is not presented (only for presentation)
        /// </summary>
        public string[] TDMCurrentDropsArr;

        #region Non-FT

        /// <summary>
        /// Represents 14 chars that represent TDM Status Details
        /// Each char reflects one TDM link status: 
        /// </summary>
        public string TDMLineStatuses;
        #endregion
       
        #region New 2.0.17 TDM & ETH counters

        /// <summary>
        /// Rate counters are kept as strings, like the other counters in this struct.
        /// </summary>
        public string m_rxRateFrames;
        public string m_txRateFrames;
        public string m_rxRateKBps;
        public string m_txRateKBps;

        #endregion
    }
}
