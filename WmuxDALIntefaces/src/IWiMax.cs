/*
 * Holds a WiMAX radio setting as standard, bandwidth index, ratio and radio bandwidth, and can
 * write it to a cookie string or read it back from one. UpdateConfigurationValues,
 * CalculateTxRatio and BuildValueForCookie all take the same four arguments. ReadValueFromCookie
 * takes the string back.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IWiMax : IModel, IHaveId<int>, IClonable<IWiMax>
    {
        int CalculateTxRatio(WiMaxStandards wmStandard, WiMaxCbws wmCbwIndex, int wmRatio, int cbw);
        string BuildValueForCookie(WiMaxStandards wmStandard, WiMaxCbws wmCbwIndex, int wmRatio, int cbw);
        void ReadValueFromCookie(string data);
        void UpdateConfigurationValues(WiMaxStandards wmStandard, WiMaxCbws wmCbwIndex, int wmRatio, int cbw);

        WiMaxStandards Standard { get; }
        WiMaxCbws CbwIndex { get; }
        int Ratio { get; }
        int RadioCbw { get; }

        bool IsDefault { get; }
    }

    public enum WiMaxCbws
    {
        /// <summary>
        /// The numbering starts at 1, so default(WiMaxCbws), which is 0, matches no member. The
        /// implicit names after CbwInd14 take 6 to 11.
        /// </summary>
        CbwInd3_5 = 1,
        CbwInd5   = 2,
        CbwInd7   = 3,
        CbwInd10  = 4,
        CbwInd14  = 5,
        Mhz_10_Index,
        Mhz_15_Index,
        Mhz_3_Index,
        Mhz_5_Index,
        Mhz_7_Index,
        NA,
        // Members 016 names (their own values, after the device values).
        CBW_10 = 1000,
        CBW_5 = 1001,
    }

    public enum WiMaxStandards
    {
        /// <summary>
        /// D is 0, so an unset WiMaxStandards value reads as D.
        /// </summary>
        D,
        E,
        FIXED,
        // Members 016 names (their own values, after the device values).
        StandardD = 1000,
    }

    public enum WiMaxERatios
    {
        Ratioe38_9 = 3909,
        Ratioe35_12 = 3600,
        Ratioe32_15 = 3292,
        Ratioe29_18 = 2983,
        Ratioe26_21 = 2675,
        Ratioe23_24 = 2366,

        Ratioe24_9 = 3456,
        Ratioe21_12 = 3024,
        Ratioe18_15 = 2592,
        Ratioe15_18 = 2160,
        // Members 016 names (their own values, after the device values).
        ENone = 1000,
        ENone2 = 1001,
    }
}
