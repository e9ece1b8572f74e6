/*
 * Turns a bound value into a bool that is true only when the value's string form equals
 * GlobalResource.Gen4AssuredAllocation. A null value gives false, and the reverse direction leaves
 * the source unchanged.
 */
using System;
using System.Windows;
using System.Windows.Data;
using WmuxCommonCS;

namespace PelveTro.Converters
{
    class IsCategoryConfigEnabledConverter : IValueConverter
    {
        #region Implementation of IValueConverter

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value == null)
            {
                return false;
            }

            // string.Equals here is ordinal and case-sensitive, so a value differing only in case
            // or whitespace gives false.
            if (value.ToString().Equals(GlobalResource.Gen4AssuredAllocation))
            {
                return true;
            }

            return false;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Binding.DoNothing tells WPF to skip the update, so the view never writes back to the
            // source.
            return Binding.DoNothing;
        }

        #endregion
    }
}
