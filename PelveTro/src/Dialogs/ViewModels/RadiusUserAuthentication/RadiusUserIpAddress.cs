/*
 * A bindable model for one address and subnet mask pair plus its index, where every property
 * change raises a notification. The index-only constructor fills both strings with the default
 * address.
 */
using LogoFX.Data;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels.RadiusUserAuthentication
{
    public class RadiusUserIpAddress : Model
    {

        #region constants
        /// <summary>
        /// Both defaults are the unspecified address, used when an entry is created from an index
        /// alone.
        /// </summary>
        private const string DEFAULT_IP = "0.0.0.0";
        private const string DEFAULT_SUBNET_MASK = "0.0.0.0";
        #endregion constants

        #region variabless
        private string _subnetMask;
        private string _ipAddress;
        /// <summary>
        /// Supplied by the creator; this model only stores it and raises notifications when it
        /// changes.
        /// </summary>
        private int _index;
        #endregion variables

        #region properties
        public string IpAddress
        {
            get
            {
                return _ipAddress;
            }
            set
            {
                _ipAddress = value;
                NotifyOfPropertyChange(() => IpAddress);
            }
        }
        public string SubnetMask
        {
            get
            {
                return _subnetMask;
            }
            set
            {
                _subnetMask = value;
                NotifyOfPropertyChange(() => SubnetMask);
            }
        }
        public int Index
        {
            get
            {
                return _index;
            }
            set
            {
                _index = value;
                NotifyOfPropertyChange(() => Index);
            }
        }
        #endregion properties

        #region c'tor
        public RadiusUserIpAddress(int index)
        {
            IpAddress = DEFAULT_IP;
            SubnetMask = DEFAULT_SUBNET_MASK;
            Index = index;
        }

        /// <summary>
        /// The values are stored as given with no format check. Notifications fire during
        /// construction because the properties, not the fields, are assigned.
        /// </summary>
        public RadiusUserIpAddress(string ip, string subnet, int index)
        {
            IpAddress = ip;
            SubnetMask = subnet;
            Index = index;
        }
        #endregion c'tor
    }
}
