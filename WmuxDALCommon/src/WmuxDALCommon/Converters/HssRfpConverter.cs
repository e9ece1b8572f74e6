/*
 * Converts HSS external pulse types to the letter shown to the user and back. Convert returns the
 * letters A to E for those types, the shared N/A constant for NA and empty text for NONE.
 * ConvertBack accepts either the letter or a numeric code.
 */
using System;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALCommon.Converters
{
    [ValueConversion(typeof(GlobalConsts.eHSSExtPulseTypes), typeof(String))]
    public class HssRfpConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            // A null or non-enum value throws on this cast.
            var regfPulse = (GlobalConsts.eHSSExtPulseTypes)value;

            switch (regfPulse)
            {
                case GlobalConsts.eHSSExtPulseTypes.NONE:
                    return string.Empty;
                case GlobalConsts.eHSSExtPulseTypes.NA:
                    return GlobalConsts.WmuxNA;
                case GlobalConsts.eHSSExtPulseTypes.A:
                    return "A";
                case GlobalConsts.eHSSExtPulseTypes.B:
                    return "B";
                case GlobalConsts.eHSSExtPulseTypes.C:
                    return "C";
                case GlobalConsts.eHSSExtPulseTypes.D:
                    return "D";
                case GlobalConsts.eHSSExtPulseTypes.E:
                    return "E";
                default:
                    return string.Empty;
            }
        }

        public object ConvertBack(object value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            // Codes run from "1" for NA to "2" through "6" for A to E. There is no check for the
            // N/A text, so NA is reached only through "1". Unmatched or empty text, including
            // Convert's output for NONE, gives NONE.
            var regfPulse = value.ToString();
            if (regfPulse.Equals("1"))
                return GlobalConsts.eHSSExtPulseTypes.NA;
            if (regfPulse.Equals("2")|| regfPulse.Equals("A"))
                return GlobalConsts.eHSSExtPulseTypes.A;
            if (regfPulse.Equals("3") || regfPulse.Equals("B"))
                return GlobalConsts.eHSSExtPulseTypes.B;
            if (regfPulse.Equals("4") || regfPulse.Equals("C"))
                return GlobalConsts.eHSSExtPulseTypes.C;
            if (regfPulse.Equals("5") || regfPulse.Equals("D"))
                return GlobalConsts.eHSSExtPulseTypes.D;
            if (regfPulse.Equals("6") || regfPulse.Equals("E"))
                return GlobalConsts.eHSSExtPulseTypes.E;
            return GlobalConsts.eHSSExtPulseTypes.NONE;
        }
        #endregion

    }
}
