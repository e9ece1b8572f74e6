using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Converts a circuit ID source enum value to one of three localized display strings and
    /// converts those strings back to the enum.
    /// </summary>
    public class CircuitIdSourceEnumConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The value is cast directly, so a value of any other type throws
            // InvalidCastException.
            switch ((BLConsts.CircuitIdSource)value)
            {
                case BLConsts.CircuitIdSource.MacAddress:
                    return GlobalResource.HbsMacAddress;
                case BLConsts.CircuitIdSource.Name:
                    return GlobalResource.HbsName;
                case BLConsts.CircuitIdSource.SerialNumber:
                    return GlobalResource.HbsSerialNumber;
                // Enum values other than the three listed show the MAC address text.
                default:
                    return GlobalResource.HbsMacAddress;
            }
        }

        /// <summary>
        /// Matching uses exact, culture-insensitive string equality against the current resource
        /// texts, so the strings shown must be the ones Convert produced.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var text = value as string;
            if (text != null && text.Equals(GlobalResource.HbsMacAddress))
            {
                return BLConsts.CircuitIdSource.MacAddress;
            }

            if (text != null && text.Equals(GlobalResource.HbsName))
            {
                return BLConsts.CircuitIdSource.Name;
            }

            if (text != null && text.Equals(GlobalResource.HbsSerialNumber))
            {
                return BLConsts.CircuitIdSource.SerialNumber;
            }

            // Null, non-string and unmatched input all reach this final return.
            return GlobalResource.HbsMacAddress;
        }
    }
}
