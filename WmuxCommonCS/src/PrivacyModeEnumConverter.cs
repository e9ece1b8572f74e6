/*
 * Maps the SNMPv3 privacy-mode enum to localized resource strings and back, for use in WPF
 * bindings. DES is the fallback in both directions. Unlisted enum values display as the DES
 * string. Null, non-string or unmatched input parses as Des.
 */
using System;
using System.Dynamic;
using System.Globalization;
using System.Windows.Data;


namespace WmuxCommonCS
{
    public class PrivacyModeEnumConverter : IValueConverter
    {
        /// <summary>
        /// Converts data between PrivacyMode enums and resource strings.
        /// </summary>
        public Object Convert(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            // Unboxing throws when value is null or not this enum.
            switch ((GlobalConsts.SnmpV3PrivacyMode)value)
            {
                case GlobalConsts.SnmpV3PrivacyMode.Des:
                    return GlobalResource.PrivacyModeDES;
                case GlobalConsts.SnmpV3PrivacyMode.Aes128:
                    return GlobalResource.PrivacyModeAES128;
                default:
                    return GlobalResource.PrivacyModeDES;
            }
        }

        /// <summary>
        /// Converts data between resource strings and PrivacyMode enums.
        /// </summary>
        public Object ConvertBack(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            // The as operator gives null for non-string input, so the checks below need their null
            // guards.
            string val = value as string;
            // Equals is an ordinal, case-sensitive match against the resource string for the
            // current UI culture.
            if (val != null && val.Equals(GlobalResource.PrivacyModeDES))
            {
                return GlobalConsts.SnmpV3PrivacyMode.Des;
            }
            else if (val != null && val.Equals(GlobalResource.PrivacyModeAES128))
            {
                return GlobalConsts.SnmpV3PrivacyMode.Aes128;
            }
            else
            {
                return GlobalConsts.SnmpV3PrivacyMode.Des;
            }
        }
    }
}
