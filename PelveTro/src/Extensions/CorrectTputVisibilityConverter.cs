/*
 * WPF value converter that shows the bound element only when the value implements IBts and
 * collapses it for anything else, null included. Converting back always throws, so it only works
 * in one-way bindings.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using WmuxDALIntefaces;

namespace PelveTro.Extensions
{
    internal class CorrectTputVisibilityConverter : IValueConverter
    {
        public System.Object Convert(System.Object value, System.Type targetType, System.Object parameter, System.Globalization.CultureInfo culture)
        {
            return (value is IBts) ? Visibility.Visible : Visibility.Collapsed;
        }

        public System.Object ConvertBack(System.Object value, System.Type targetType, System.Object parameter, System.Globalization.CultureInfo culture)
        {
            throw new System.InvalidOperationException("CorrectTputVisibilityConverter - does not support ConvertBack");
        }
    }
}
