/*
 * Converts a bound bool into a number for the view: true gives 0 and false gives 50. Converting
 * back always yields null.
 */
using System;
using System.Windows.Data;

namespace PelveTro.Converters
{
    class BeOnlyTo100Converter : IValueConverter
    {
        #region Implementation of IValueConverter

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A null or non-bool value makes the unboxing cast throw, so the binding must supply a
            // bool.
            return (bool)value ? 0 : 50;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return null;
        }

        #endregion
    }
}
