using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Converts a remote ID source enum value to one of three localized HSU display strings and
    /// converts those strings back to the enum.
    /// </summary>
    public class RemoteIdSourceEnumConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The value is cast directly, so a value of any other type throws
            // InvalidCastException.
            switch ((BLConsts.RemoteIdSource)value)
            {
                case BLConsts.RemoteIdSource.MacAddress:
                    return GlobalResource.HsuMacAddress;
                case BLConsts.RemoteIdSource.Name:
                    return GlobalResource.HsuName;
                case BLConsts.RemoteIdSource.SerialNumber:
                    return GlobalResource.HsuSerialNumber;
                // Enum values other than the three listed show the HSU MAC address text.
                default:
                    return GlobalResource.HsuMacAddress;
            }
        }

        /// <summary>
        /// Matching uses exact string equality against the current resource texts, so the strings
        /// must be the ones Convert produced.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var text = value as string;
            if (text != null && text.Equals(GlobalResource.HsuMacAddress))
            {
                return BLConsts.RemoteIdSource.MacAddress;
            }

            if (text != null && text.Equals(GlobalResource.HsuName))
            {
                return BLConsts.RemoteIdSource.Name;
            }

            if (text != null && text.Equals(GlobalResource.HsuSerialNumber))
            {
                return BLConsts.RemoteIdSource.SerialNumber;
            }

            // Null, non-string and unmatched input all reach this final return.
            return GlobalResource.HsuMacAddress;
        }
    }
}
