/*
 * Carries the IPv4 address, IPv6 address and license key for activating a device, set through one
 * of two constructors.
 */
namespace WmuxDALIntefaces
{
    /// <summary>
    /// Activation data
    /// </summary>
    public class ActivationData
    {
        public string Ip { get; set; }
        public string IpV6 { get; set; }
        public string LicenseKey { get; set; }

        public ActivationData(string ip, string licenseKey)
        {
            Ip = ip;
            LicenseKey = licenseKey;
            // The IPv4-only constructor gives IpV6 an empty string, so code reading it after this
            // constructor does not meet null.
            IpV6 = "";
        }

        public ActivationData(string ip, string ipV6, string licenseKey)
        {
            IpV6 = ipV6;
            Ip = ip;
            LicenseKey = licenseKey;
        }
    }
}
