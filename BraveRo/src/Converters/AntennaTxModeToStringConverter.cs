/*
 * Maps the antenna transmit mode enum to a display label and back. The two switches must stay in
 * step: a label changed in Convert but not in ConvertBack would map back to None.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace BraveRo.Converters
{
    public class AntennaTxModeToStringConverter : IValueConverter
    {
        /// <summary>
        /// The optional parameters let code call Convert(mode) directly outside a binding. The cast
        /// throws if value is null or of another type.
        /// </summary>
        public object Convert(object value, Type targetType = null, object parameter = null, CultureInfo culture = null)
        {
            var mode = (GlobalConsts.eAntennaTxMode)value;
            switch (mode)
            {
                case GlobalConsts.eAntennaTxMode.SpatialMultiplexing:
                    return "Spatial Multiplexing";
                case GlobalConsts.eAntennaTxMode.Diversity:
                    return "Diversity";
                case GlobalConsts.eAntennaTxMode.AutoSelection:
                    return "Auto Selection";
                case GlobalConsts.eAntennaTxMode.None:
                    return "None";
            }
            // Values outside the four named modes show as an empty string.
            return string.Empty;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var str = (string) value;
            switch (str)
            {
                case "Spatial Multiplexing":
                    return GlobalConsts.eAntennaTxMode.SpatialMultiplexing;
                case "Diversity":
                    return GlobalConsts.eAntennaTxMode.Diversity;
                case "Auto Selection":
                    return GlobalConsts.eAntennaTxMode.AutoSelection;
                // Any unmatched string, including "None" and null, maps back to None.
                default:
                    return GlobalConsts.eAntennaTxMode.None;
            }
        }
    }
}
