/*
 * Turns a false radar type number into its display title for WPF binding; converting back yields
 * no real value.
 */
using System;
using System.Windows.Data;
using System.Globalization;
using WmuxCommonCS;
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace WmuxBusinessLogic.Modules.Classes.BLObejcts.Converters
{
    [ValueConversion(typeof(int), typeof(string))]
    public class FalseRadarTypeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string returnedString = string.Empty;
            // Non-int values, null included, skip the switch and yield an empty string.
            if (value is int)
            {
                // Only 0 to 3 have titles; for example 2 gives the staggered title, while 4 or -1
                // fall through and return empty.
                switch ((int)value)
                {
                    case 0:
                        returnedString = GlobalResource.FalseRadarFixedTitleAlone;
                        break;
                    case 1:
                        returnedString = GlobalResource.FalseRadarVariableTitleAlone;
                        break;
                    case 2:
                        returnedString = GlobalResource.FalseRadarStaggeredTitle;
                        break;
                    case 3:
                        returnedString =GlobalResource.FalseRadarLongTitleAlone;
                        break;
                }
            }
            return returnedString;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Converting back ignores the input and always yields 0.
            return 0;
        }
    }
}
