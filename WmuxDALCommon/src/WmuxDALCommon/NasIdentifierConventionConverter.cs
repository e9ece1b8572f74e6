using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Converts a NAS identifier convention to a localized display string and converts those
    /// strings back.
    /// </summary>
    public class NasIdentifierConventionConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Casting a value that is not a NasIdentifierConvention throws InvalidCastException.
            switch ((BLConsts.NasIdentifierConvention)value)
            {
                case BLConsts.NasIdentifierConvention.DeviceName:
                    return GlobalResource.NasIdentifierDeviceName;
                case BLConsts.NasIdentifierConvention.DeviceLocation:
                    return GlobalResource.NasIdentifierDeviceLocation;
            }

            // Enum values other than the two handled cases fall through to this resource string.
            return GlobalResource.SecureModeStandard;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // A value that is not a string becomes null and fails both equality checks.
            var text = value as string;
            if (text != null && text.Equals(GlobalResource.NasIdentifierDeviceName))
            {
                return BLConsts.NasIdentifierConvention.DeviceName;
            }

            if (text != null && text.Equals(GlobalResource.NasIdentifierDeviceLocation))
            {
                return BLConsts.NasIdentifierConvention.DeviceLocation;
            }

            // Unmatched or null text reaches this return.
            return GlobalResource.NasIdentifierDeviceName;
        }
    }
}
