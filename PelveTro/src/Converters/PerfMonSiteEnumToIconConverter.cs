/*
 * Turns a PerfMonSite value into either an icon object or a display label, chosen by the binding's
 * converter parameter. With "Icon", the four HostBTS sites give a new UpLinkIcon and the four
 * RemoteDevice sites give a new DownLinkIcon. With "Text", each site gives its own label; for
 * example, HostBTSLAN2 gives "Up Link LAN2". An empty parameter, any other parameter or an
 * unlisted site yields null. ConvertBack throws, so bindings must be one-way.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using WmuxDALIntefaces;

namespace PelveTro.Converters
{
    class PerfMonSiteEnumToIconConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture = null)
        {
            // Unboxing runs before the parameter check, so a null or non-PerfMonSite value throws
            // even when the parameter is empty.
            PerfMonSite site = (PerfMonSite)value;
            string target = (string)parameter;

            if (string.IsNullOrEmpty(target))
            {
                return null;
            }

            // Matching is ordinal and case-sensitive, so "icon" falls through to null. An unlisted
            // site breaks out here and then fails the "Text" test below.
            if (target.Equals("Icon"))
            {
                switch (site)
                {
                    case PerfMonSite.HostBTS:
                        return new UpLinkIcon();
                    case PerfMonSite.HostBTSAir:
                        return new UpLinkIcon();
                    case PerfMonSite.HostBTSLAN:
                        return new UpLinkIcon();
                    case PerfMonSite.HostBTSLAN2:
                        return new UpLinkIcon();
                    case PerfMonSite.RemoteDevice:
                        return new DownLinkIcon();
                    case PerfMonSite.RemoteDeviceAir:
                        return new DownLinkIcon();
                    case PerfMonSite.RemoteDeviceLAN:
                        return new DownLinkIcon();
                    case PerfMonSite.RemoteDeviceLAN2:
                        return new DownLinkIcon();
                    default:
                        break;
                }
            }

            if (target.Equals("Text"))
            {
                switch (site)
                {
                    case PerfMonSite.HostBTS:
                        return "Up Link";
                    case PerfMonSite.HostBTSAir:
                        return "Up Link Air";
                    case PerfMonSite.HostBTSLAN:
                        return "Up Link LAN1";
                    case PerfMonSite.HostBTSLAN2:
                        return "Up Link LAN2";
                    case PerfMonSite.RemoteDevice:
                        return "Down Link";
                    case PerfMonSite.RemoteDeviceAir:
                        return "Down Link Air";
                    case PerfMonSite.RemoteDeviceLAN:
                        return "Down Link LAN1";
                    case PerfMonSite.RemoteDeviceLAN2:
                        return "Down Link LAN2";
                    default:
                        break;
                }
            }

            // Reached for unrecognised parameters and for sites not listed in either switch.
            return null;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
