/*
 * Holds one license key string together with its key type.
 */
namespace WmuxDALIntefaces
{
    public class LicenseKeyRow
    {
        public string KeyType { get; set; }
        public string Key { get; set; }
    }
}
