/*
 * Turns delay-sensitivity enum values into display text for WPF data binding, and turns that text
 * back into enum values. Convert gives an empty string for none and for any value it does not
 * list. ConvertBack gives none for any string it does not know.
 */
using System;
using System.Windows.Data;
using System.Globalization;

namespace WmuxCommonCS
{
    [ValueConversion(typeof(BLConsts.HsuDelaySensitivities), typeof(String))]
    public class HsuDelaySensitivityConverter : IValueConverter
    {
        public Object Convert(Object value, Type targetType = null, Object parameter = null, CultureInfo culture = null)
        {
            // Unboxing to the enum throws if value is null or is boxed as another type.
            switch ((BLConsts.HsuDelaySensitivities)value)
            {
                case BLConsts.HsuDelaySensitivities.none:
                    return String.Empty;
                case BLConsts.HsuDelaySensitivities.Unknown:
                    return "Unknown";
                case BLConsts.HsuDelaySensitivities.Sensitive:
                    return "Sensitive";
                case BLConsts.HsuDelaySensitivities.Insensitive:
                    return "Not Sensitive";
                default:
                    return String.Empty;
            }
        }

        public Object ConvertBack(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            // A null string falls to the default case and yields none; a value that is not a
            // string throws on this cast.
            switch ((string)value)
            {
                case "Unknown":
                    return BLConsts.HsuDelaySensitivities.Unknown;
                case "Not Sensitive":
                    return BLConsts.HsuDelaySensitivities.Insensitive;
                case "Sensitive":
                // Convert never produces "Auto Selection", but ConvertBack still reads it as
                // Sensitive.
                case "Auto Selection":
                    return BLConsts.HsuDelaySensitivities.Sensitive;
                default:
                    return BLConsts.HsuDelaySensitivities.none;
            }
        }
    }
}
