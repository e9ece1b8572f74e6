/*
 * Maps a bool to one of two fixed sentences describing whether Automatic Realignment on Startup is
 * enabled. The reverse direction throws NotSupportedException.
 */
using System;
using System.Windows.Data;
using System.Windows;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels.AutomaticRealignment.Converters
{
    public class AlignmentStateToTextConverter : IValueConverter
    {
        private const string FEATURE_ENABLED = "Automatic Realignment on Startup is enabled";
        private const string FEATURE_DISABLED = "Automatic Realignment on Startup is currently disabled";

        public object Convert(object value, Type targetType,
            object parameter, System.Globalization.CultureInfo culture)
        {
            // True gives the enabled sentence and false the disabled one; a null or non-bool value
            // makes the unboxing cast throw.
            return !(bool)value ? FEATURE_DISABLED : FEATURE_ENABLED;
        }

        public object ConvertBack(object value, Type targetType,
             object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
