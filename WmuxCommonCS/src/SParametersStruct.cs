/*
 * Declares a checked-changed delegate and two value types. The first is an IPv4 address and subnet
 * mask pair kept as strings behind properties. The second holds HSS monitor readings: state codes,
 * HSM addresses and timing figures. No string is parsed or validated here.
 */
namespace WmuxCommonCS
{
    public delegate void CheckedChangedHandler(object sender, System.EventArgs e);

    #region SNetworkAddresses
    /// <summary>
    /// Represents ODU IP address structure
    /// </summary>
    public struct SNetworkAddresses
    {
        string _ipv4Address;
        string _subnetMask;

        public string IPv4Address
        {
            get { return _ipv4Address; }
            set { _ipv4Address = value; }
        }

        public string SubnetMask
        {
            get { return _subnetMask; }
            set { _subnetMask = value; }
        }
    } 
    #endregion

    /// <summary>
    /// HSS Monitor State
    /// </summary>
    public struct SHssMonitorData
    {
        public int CurrentState;
        public int SyncStatus;
        public int PulsesStatus;
        public int SyncStatusEth;

        public string HsmIpAddress;
        public string HsmIpv6Address;
        public int DelayToHsm;
        public int AcquisitionSeconds;
    }
}
