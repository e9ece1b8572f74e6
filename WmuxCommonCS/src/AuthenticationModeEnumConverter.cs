/*
 * Maps GlobalConsts.AuthenticationMode values to their resource display strings and back, falling
 * back to Md5 in both directions for anything it does not recognize.
 */
using System;
using System.Windows.Data;
using System.Windows;

namespace WmuxCommonCS
{
    /// <summary>
    /// Converts authentication mode to its display string and back
    /// </summary>
    public class AuthenticationModeEnumConverter : System.Windows.Data.IValueConverter
    {
        #region Value Converter Methods

        #region IValueConverter Members

        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The unboxing cast means a null or non-enum value throws here, while undefined enum
            // values reach the default branch and display as Md5.
            switch ((GlobalConsts.AuthenticationMode)value)
            {
                case GlobalConsts.AuthenticationMode.Md5:
                    return GlobalResource.AuthenticationModeMd5;
                case GlobalConsts.AuthenticationMode.Sha1:
                    return GlobalResource.AuthenticationModeSha1;
                default:
                    return GlobalResource.AuthenticationModeMd5;
            }
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The as-cast gives null for any non-string, and the comparisons are exact and
            // case-sensitive, so such input and any other text come back as Md5.
            String str = value as string;

            if (str != null && str.Equals(GlobalResource.AuthenticationModeMd5))
            {
                return GlobalConsts.AuthenticationMode.Md5;
            }
            if (str != null && str.Equals(GlobalResource.AuthenticationModeSha1))
            {
                return GlobalConsts.AuthenticationMode.Sha1;
            }
            return GlobalConsts.AuthenticationMode.Md5;
        }

        #endregion

        #endregion
    }
}
