/*
 * Pass-through converter that pops up a message box for each value flowing through a binding, then
 * returns the value unchanged. Conversion runs one way only.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using Xceed.Wpf.Toolkit;

namespace BraveRo.Converters
{
    public class TestCatchValueConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The box shows the value's text, or a null notice when the value is null.
            Xceed.Wpf.Toolkit.MessageBox.Show(value == null ? "Value is Null" : string.Format("TestCatchValueConverter: Value is ({0})", value));
            return value;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
