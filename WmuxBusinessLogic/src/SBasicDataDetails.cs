using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Basic link details read from the device. It is a struct, so copies do not share later
    /// updates.
    /// </summary>
    public struct SBasicDataDetails
    {
        /// <summary>
        /// Device Name
        /// </summary>
        public string LinkName;
        /// <summary>
        /// Device SSID
        /// </summary>
        public string SSID;
        /// <summary>
        /// Device Current Rate (Kb\sec)
        /// </summary>
        public int CurrentRate;
        /// <summary>
        /// Device current Frequency
        /// </summary>
        public int CurrentFrequency;
        /// <summary>
        /// Device Receive Field Down 
        /// </summary>
        public int RFD;
        /// <summary>
        /// Device Site Name (50 chars)
        /// </summary>
        public string SiteName;
        /// <summary>
        /// Device Current Rate Enumaration
        /// </summary>
        public int CurrentRateIndex;
        /// <summary>
        /// Number of Trunks available
        /// </summary>
        public int AvailableTrunks;
        /// <summary>
        /// Numnber of active trunks
        /// </summary>
        public int ActiveTrunks;
        /// <summary>
        /// Device Link Lock FTA value (50 chars)
        /// </summary>
        public int LinkLock;
        
        //Non FTA Spec
        /// <summary>
        /// Wire Line Trunks that are not supported by the matching ODU version are locked at RFD.
        /// </summary>
        public GlobalConsts.eTrunksType TrunksType;
        /// <summary>
        /// Is Ethernet Enabled on Device
        /// </summary>
        public bool EthernetActive;
        /// <summary>
        /// Number of T1 Trunks that are accesible at the device 
        /// at the Runtime until Reboot (Non FTA)
        /// </summary>
        public int AvailableTrunksT1;
        /// <summary>
        /// Is the device 2 channels (H-H) or 1 channel only (H)
        /// </summary>
        public int CBW;
        /// <summary>
        /// Reflects the redundancy active mode on the 2000
        /// </summary>
        public int OperationMode;
        /// <summary>
        /// Used on preferences page
        /// </summary>
        public int EthernetAvailable;
    }
}
