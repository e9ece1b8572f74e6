/*
 * Adds CPE-side read-only capability flags on top of ISupportMp: antenna beam alignment, dynamic
 * CBW, ULC, frequency short list and a scanning threshold flag.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISupportCpe : ISupportMp
    {
        //data (CPE)
        bool AlignAntennaBeamsSupported { get; }
        bool DynamicCBWSupported { get; }
       bool ULCSupported { get; }
        bool FrequencyShortListSupported { get; }
        bool ThresholdForScanningSupportedByVer { get; }
    }
}
