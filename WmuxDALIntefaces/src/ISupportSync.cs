/*
 * Adds sync-device flags (HSS, Ethernet HSS, phase shift, TC) to ISupportMp. The HSS names repeat
 * those in ISupportBts independently.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISupportSync : ISupportMp
    {
        //data (SYNC)
        bool HssSupported { get; }
        bool EthHssSupported { get; }
        bool PhaseShiftSupported { get; }
        bool TcSupported { get; }
    }
}
