/*
 * Holds what detection learns about a device: its MAC and encrypted MAC, connection type, ODU set
 * mode, local ODU IP and sub-project type.
 */
namespace WmuxBusinessLogic
{
    using WmuxCommonCS;

    internal class DetectionDataHolder
    {
        public string EncryptedMACAddress { get; set; }

        public string MACAddress { get; set; }

        public GlobalConsts.SubProjectTypes SubProjectType { get; set; }

        public GlobalConsts.eConnectionTypes ConnectionType { get; set; }

        public GlobalConsts.eOduSetModes OduSetMode { get; set; }

        public string LocalOduIpAddress { get; set; }
    }
}
