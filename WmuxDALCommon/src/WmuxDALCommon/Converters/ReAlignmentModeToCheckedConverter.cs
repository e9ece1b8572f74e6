/*
 * Works two-way: Convert is true only for MANUAL, and ConvertBack turns any unchecked value into
 * WIZARD, so no other mode can be set through this binding.
 */
using System;
using System.Windows;
using System.Windows.Data;
using System.Globalization;
using WmuxDALIntefaces;

namespace WmuxDALCommon.Converters
{
    // Converter for Re-Alignment mode to control the checked state of UI radio box
    public class ReAlignmentModeToCheckedConverter : IValueConverter
    {
        public object Convert(object value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            return ((ReAlignmentModes)value == ReAlignmentModes.MANUAL);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A null value throws on the bool cast.
            return ((bool)value)? ReAlignmentModes.MANUAL: ReAlignmentModes.WIZARD;
        }
    }
}
