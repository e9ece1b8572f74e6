/*
 * Turns an antenna alignment status into fixed English display text. Each of the ten named
 * statuses has its own label, and any other value, or one that cannot be cast, shows as an empty
 * string.
 */
namespace PelveTro.MainScreen.ViewModels.CpeCardViewModels.Converters
{
    using System;

    using System.Windows.Data;
    using System.Globalization;

    using WmuxCommonCS;
    using WmuxDALIntefaces.AntennaAlignment;

    public class AntennaAlignmentToTextConvrter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            DeviceAlignmentStatuses status;
            try
            {
                // Null or a value that is not this enum throws on the unboxing cast, which the
                // catch logs before returning empty text.
                status = (DeviceAlignmentStatuses)value;
            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog("ERRORO::AntennaAlignmentToTextConvrter - Invalid parameter is passed ({0})", ex.Message);
                return string.Empty;
            }

            switch (status)
            {
                case DeviceAlignmentStatuses.NotSupported:
                    return "Not Supported";
                case DeviceAlignmentStatuses.Unknown:
                    return "Unknown";
                case DeviceAlignmentStatuses.Scanning:
                    return "Scanning";
                case DeviceAlignmentStatuses.Waiting:
                    return "Waiting";
                case DeviceAlignmentStatuses.BiDirectional:
                    return "Bi Directional";
                case DeviceAlignmentStatuses.Evaluate2X2:
                    return "Evaluate 2X2";
                case DeviceAlignmentStatuses.Evaluate3X3:
                    return "Evaluate 3X3";
                case DeviceAlignmentStatuses.Finished:
                    return "Finished";
                case DeviceAlignmentStatuses.Start:
                    // The Start status is shown with this label rather than its member name.
                    return "Start of Continues";
                case DeviceAlignmentStatuses.Continues:
                    return "Continues";
                // Covers numeric values cast to the enum that match none of the named members.
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// One-way only; any attempt to write back throws.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        #endregion
    }
}
