/*
 * Adds base-station capability flags to the ISupportMp set. All of them are read-only bools,
 * covering HSS, radio frame sync, VLAN TPID, RADIUS, DHCP options, ULC, spectrum accuracy, bridge
 * tables and SLA categories.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISupportBts : ISupportMp
    {
        //new members (BTS)
        bool HssSupported { get; }
        bool RadioFrameSynchSupported { get; }
        bool VlanTpidSupported { get; }
        bool DelaySensitivitySupported { get; }
        bool UCBPFeatureSupported { get; }
        bool EthHssSupported { get; }
        bool SingleHsuModeSupported { get; }
        bool WiMaxSupported { get; }
        bool AtpcSupported { get; }
        bool RadiusSupported { get; }
        bool RemoteTrapMode { get; }
        bool SurveyViaEval { get; }
        bool DhcpRelaySupported { get; }
        /// <summary>
        /// ULCSupported is also declared in ISupportCpe. Both interfaces derive from ISupportMp
        /// rather than from each other, so the two members are independent, and a class
        /// implementing both can satisfy them with one public property.
        /// </summary>
        bool ULCSupported { get; }
        bool LinkQualityDetectionSupported { get; }
        bool StormProtectionSupported { get; }
        bool AccurateSpectrumAnalyzer { get; }
        bool CommunityFileSupported { get; }
        bool VoiceOverIp { get; }
        bool DhcpOption82Supported { get; }
        bool DhcpConcatenatedSourcesSupported { get; }
        bool RadiusAccountingSupported { get; }
        bool NasIdetifierSupported { get; }
        bool Mir250Supported { get; }
        bool LimitedEhssSupported { get; }
        bool MirTclSupported { get; }
        bool BridgeTableSupported { get; }
        bool NewSlaCategoriesSupported { get; }



    }
}
