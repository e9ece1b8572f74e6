/*
 * Holds a WiMAX radio configuration and converts it to and from a hex cookie value that packs
 * radio channel bandwidth, ratio, bandwidth index and standard into one integer.
 * BuildValueForCookie does the packing, and ReadValueFromCookie unpacks it, falling back to
 * defaults on empty, unparsable or zero fields. CalculateTxRatio derives a transmit ratio from the
 * same inputs.
 */
using System;
using LogoFX.Data;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    public class WiMax : Model, IWiMax
    {
        public WiMaxStandards Standard { get; private set; }
        public WiMaxCbws CbwIndex { get; private set; }
        public int Ratio { get; private set; }
        public int RadioCbw { get; private set; }

        public bool IsDefault { get; private set; }

        #region IClonable implementation
        /// <summary>
        /// IsDefault is not set in the copy, so it reads false whatever the source holds.
        /// </summary>
        public IWiMax Clone()
        {
            return new WiMax()
            {
                Standard = this.Standard,
                Ratio = Ratio,
                CbwIndex = CbwIndex,
                RadioCbw = RadioCbw
            };
        }
        #endregion

        public int CalculateTxRatio(WiMaxStandards wmStandard, WiMaxCbws wmCbwIndex, int wmRatio, int cbw)
        {
            double txOverhead = wmRatio;
            int symbolsInFrame = 8;
            int dlMapOverhead = 80;
            int percentIn5MSframe = 592;

            if (wmStandard == WiMaxStandards.FIXED)
            {
                int overheadWeight = 0;
                int symbolsForOverhead = 0;

                switch (wmCbwIndex)
                {
                    case WiMaxCbws.Mhz_15_Index:
                        overheadWeight = 68;
                        symbolsForOverhead = 73;
                        break;
                    case WiMaxCbws.Mhz_10_Index:
                        overheadWeight = 50;
                        symbolsForOverhead = 100;
                        break;
                    case WiMaxCbws.Mhz_7_Index:
                        overheadWeight = 34;
                        symbolsForOverhead = 147;
                        break;
                    case WiMaxCbws.Mhz_5_Index:
                        overheadWeight = 25;
                        symbolsForOverhead = 200;
                        break;
                    case WiMaxCbws.Mhz_3_Index:
                        overheadWeight = 17;
                        symbolsForOverhead = 294;
                        break;
                }

                // Example: FIXED at the 10 MHz index with ratio 50 gives ceil(100*50/100)*50 =
                // 2500. Any other standard keeps the raw ratio as the overhead.
                txOverhead = Math.Ceiling((symbolsForOverhead * wmRatio) / 100.0) * overheadWeight;
                
            }

            // cbw adjustments
            if (cbw == 5)
            {
                symbolsInFrame = 16;
                dlMapOverhead = 160;
                percentIn5MSframe = 282;
            }

            // Continuing the example with cbw 10: ceil((2500-80)/8) = 303, and 1000*303/592 rounds
            // to 512. With cbw 5 the frame uses 16 symbols, 160 and 282 instead.
            return (int) Math.Round(1000 * Math.Ceiling((txOverhead - dlMapOverhead) / symbolsInFrame)/percentIn5MSframe);
        }

        public string BuildValueForCookie(WiMaxStandards wmStandard, WiMaxCbws wmCbwIndex, int wmRatio, int radioCbw)
        {
            // Bits run radio cbw (4), ratio (12), cbw index (3), then standard. PadLeft never
            // truncates, so wider values widen their field. Example: cbw 10, ratio 50, index value
            // 2 and standard 0 give 1010 000000110010 010 0, returned as "a0324".
            String standard = Convert.ToString((int) wmStandard, 2);
            String cbwIndex = Convert.ToString((int)wmCbwIndex, 2).PadLeft(3, '0');
            String ratio = Convert.ToString(wmRatio, 2).PadLeft(12, '0');
            String bts_cbw = Convert.ToString(radioCbw, 2).PadLeft(4, '0');

            return Convert.ToString(Convert.ToInt32(bts_cbw + ratio + cbwIndex + standard, 2), 16);
        }

        public void ReadValueFromCookie(string data)
        {
            IsDefault = true;
            if (string.IsNullOrEmpty(data))
            {
                SetDefaults();
                return;
            }
            try
            {
                // Assumes the 20-bit layout of BuildValueForCookie with a one-bit standard.
                // "a0324" pads to 10100000001100100100 and reads back cbw 10, ratio 50, index 2
                // and standard 0. Non-hex input throws and falls to the defaults.
                String binaryData = Convert.ToString(Convert.ToInt32(data, 16), 2).PadLeft(20, '0');
                
                RadioCbw = Convert.ToInt32(binaryData.Substring(0, 4), 2);
                Ratio = Convert.ToInt32(binaryData.Substring(4, 12), 2);
                CbwIndex = (WiMaxCbws)Convert.ToInt32(binaryData.Substring(16, 3), 2);
                Standard = (WiMaxStandards)Convert.ToInt32(binaryData.Substring(19, 1), 2);

                IsDefault = false;
                // A zero cbw or ratio, or an NA index, replaces ratio, index and standard with
                // defaults and sets IsDefault back to true.
                if (0 == RadioCbw || 0 == Ratio || WiMaxCbws.NA == CbwIndex)
                {
                    SetDefaults();
                }

            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
                SetDefaults();
            }
        }

        /// <summary>
        /// RadioCbw is left unchanged, so it keeps whatever was read or held before.
        /// </summary>
        private void SetDefaults()
        {
            Ratio = 50;
            CbwIndex = WiMaxCbws.Mhz_10_Index;
            Standard = WiMaxStandards.FIXED;
            IsDefault = true;
        }

        public void UpdateConfigurationValues(WiMaxStandards wmStandard, WiMaxCbws wmCbwIndex, int wmRatio, int cbw)
        {
            RadioCbw = cbw;
            Ratio = wmRatio;
            CbwIndex = wmCbwIndex;
            Standard = wmStandard;
        }
    
    }
}
