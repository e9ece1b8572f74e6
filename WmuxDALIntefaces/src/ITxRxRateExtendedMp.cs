using LogoFX.Data;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Subscriber-side counterparts of the extended rate fields.
    /// </summary>
    public interface ITxRxRateExtendedMp : ITxRxRateExtended
    {
        //new fields to be used for CPE - ulc support.
        int RateIndexCpe { get; }

        int CurrentCbwIndCpe { get; }

        bool IsSgiCpe { get; }
    }
}
