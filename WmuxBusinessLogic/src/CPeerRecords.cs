// Missing pieces of the project, written from their caller (CODULinkManager2000.MonitorAttributes.cs, the monitor
// table): the groups of monitor attributes that the unit has only with a feature, as release-mask
// values. Each value is the feature bit of CSupportedFeatures2000 (agent release masks), so an
// attribute is polled only from units whose release has the feature.
namespace WmuxBusinessLogic
{
    /// <summary>Feature of the partner (ring, chat channel) that a monitor attribute belongs to.</summary>
    public enum eRelevantPartner : long
    {
        ePartnerETSI = CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported,
        ePartnerRing = CSupportedFeatures2000.eSupportedFeatures.eRingProtectionSupported
    }

    public static class PeerRecordHolder
    {
        /// <summary>Attribute groups of the indoor unit's peer table.</summary>
        public enum peerTableFormat : long
        {
            OPO_PEER = CSupportedFeatures2000.eSupportedFeatures.eOPOSupported
        }
    }

    public static class CPeerRecord2000
    {
        /// <summary>Optical (SFP) port attributes.</summary>
        public enum eOPOIndices : long
        {
            primaryLow = CSupportedFeatures2000.eSupportedFeatures.eSfpSupported
        }
    }

    public static class CPeerRecordHSS2000
    {
        /// <summary>Hub-site synchronization modules.</summary>
        public enum eHSSIndices : long
        {
            downCnvSyncClockModule = CSupportedFeatures2000.eSupportedFeatures.eHSSSupported,
            cdmaSyncPulsesGenerator = CSupportedFeatures2000.eSupportedFeatures.eHSSSupported
        }
    }
}
