/*
 * Maps an antenna alignment status to visibility: Visible for Scanning, BiDirectional,
 * Evaluate2X2, Evaluate3X3 and Start, and Collapsed for every other status.
 */
namespace PelveTro.MainScreen.ViewModels.CpeCardViewModels
{
    using System;
    using System.Windows.Data;
    using System.Windows;
    using System.Globalization;

    using WmuxDALIntefaces;
    using WmuxCommonCS;
    using WmuxDALIntefaces.AntennaAlignment;

    public class CardAntennaAlignmentToVisibilityConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            DeviceAlignmentStatuses status;
            try
            {
                // The unboxing cast throws for null or a value of another type; the catch logs the
                // message and hides the element.
                status = (DeviceAlignmentStatuses)value;

            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog("ERROR::CardAntennaAlignmentToVisibilityConverter - Invalid type was passed ({0})", ex.Message);
                return Visibility.Collapsed;
            }
            switch (status)
            {
                case DeviceAlignmentStatuses.Scanning:
                case DeviceAlignmentStatuses.BiDirectional:
                case DeviceAlignmentStatuses.Evaluate2X2:
                case DeviceAlignmentStatuses.Evaluate3X3:
                case DeviceAlignmentStatuses.Start:
                    return Visibility.Visible;
                default:
                    return Visibility.Collapsed;
            }
            
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // One-way only; any attempt to write back throws.
            throw new NotSupportedException();
        }

        #endregion
    }
}
