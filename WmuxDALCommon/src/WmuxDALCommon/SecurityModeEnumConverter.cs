using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Converts a security mode enum value to one of three localized display strings and converts
    /// those strings back to the enum.
    /// </summary>
    public class SecurityModeEnumConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The value is cast directly, so a value of any other type throws
            // InvalidCastException.
            switch ((BLConsts.SecurityMode)value)
            {
                case BLConsts.SecurityMode.Standard:
                    return GlobalResource.SecureModeStandard;
                case BLConsts.SecurityMode.High:
                    return GlobalResource.SecureModeHigh;
                case BLConsts.SecurityMode.VeryHigh:
                    return GlobalResource.SecureModeVeryHigh;
                // Enum values other than the three listed show the Standard text.
                default:
                    return GlobalResource.SecureModeStandard;
            }
        }

        /// <summary>
        /// Matching uses exact, culture-insensitive string equality against the current resource
        /// texts.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var text = value as string;
            if (text != null && text.Equals(GlobalResource.SecureModeStandard))
            {
                return BLConsts.SecurityMode.Standard;
            }

            if (text != null && text.Equals(GlobalResource.SecureModeHigh))
            {
                return BLConsts.SecurityMode.High;
            }

            if (text != null && text.Equals(GlobalResource.SecureModeVeryHigh))
            {
                return BLConsts.SecurityMode.VeryHigh;
            }

            // Null, non-string or unmatched text maps to Standard, so ConvertBack always returns a
            // SecurityMode value.
            return BLConsts.SecurityMode.Standard;
        }
    }
}
