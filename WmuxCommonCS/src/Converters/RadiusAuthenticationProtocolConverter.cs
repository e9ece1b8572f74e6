/*
 * Maps the RADIUS authentication protocol enum to and from its localized display strings for WPF
 * bindings. Convert turns Snmp or Telnet into a resource string, and ConvertBack matches a string
 * back to the enum. Both directions fall back to Snmp for anything else.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using System.Windows.Markup;
using System.Windows;

namespace WmuxCommonCS.Converters
{
    public class RadiusAuthenticationProtocolConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Any enum value other than Telnet, including undefined integers, shows as the SNMP
            // text.
            switch ((GlobalConsts.RadiusAuthenticationProtocols)value)
            {
                case GlobalConsts.RadiusAuthenticationProtocols.Snmp:
                    return GlobalResource.RadiusAuthenticationSnmp;
                case GlobalConsts.RadiusAuthenticationProtocols.Telnet:
                    return GlobalResource.RadiusAuthenticationTelnet;
                default:
                    return GlobalResource.RadiusAuthenticationSnmp;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var val = value as string;
            // The string comparison is ordinal and case-sensitive; a null or non-string value
            // yields Snmp.
            if (val != null && val.Equals(GlobalResource.RadiusAuthenticationSnmp))
                return GlobalConsts.RadiusAuthenticationProtocols.Snmp;
            if (val != null && val.Equals(GlobalResource.RadiusAuthenticationTelnet))
                return GlobalConsts.RadiusAuthenticationProtocols.Telnet;
            return GlobalConsts.RadiusAuthenticationProtocols.Snmp;
        }
    }
}
