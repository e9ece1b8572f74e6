using LogoFX.Data;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Rate, bandwidth and guard interval indexes.
    /// </summary>
    public interface ITxRxRateExtended : ITxRxRate
    {
        int RateIndex { get; } //also used for CPE - ulc support.

        int CurrentCbwInd { get; } //also used for CPE

        bool IsSgi { get; } //also used for CPE
    }
}
