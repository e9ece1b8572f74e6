/*
 * Turns a performance-monitoring site into a fixed English label naming the direction and, except
 * for the RF sites, the measuring point. The RF sites read simply as "Up Link" or "Down Link". The
 * conversion is one-way: ConvertBack throws.
 */
using System;
using System.Windows.Data;
using System.Windows;
using System.Globalization;
using WmuxDALIntefaces;

namespace WmuxDALCommon.Converters
{
    public class PerfMonSiteEnumToStringConverter : IValueConverter
    {
        public object Convert(object value, Type targetType = null, object parameterv = null, System.Globalization.CultureInfo culture = null)
        {
            // The value must be a boxed PerfMonSite; a null value throws on unboxing, and unlisted
            // values give empty text. The converter parameter is ignored.
            switch ((PerfMonSite)value)
            {
                case PerfMonSite.UplinkRF:
                    return "Up Link";
                case PerfMonSite.UplinkAir:
                    return "Up Link Air";
                case PerfMonSite.UplinkLAN1:
                    return "Up Link LAN1";
                case PerfMonSite.UplinkLAN2:
                    return "Up Link LAN2";
                case PerfMonSite.DownlinkRF:
                    return "Down Link";
                case PerfMonSite.DownlinkAir:
                    return "Down Link Air";
                case PerfMonSite.DownlinkLAN1:
                    return "Down Link LAN1";
                case PerfMonSite.DownlinkLAN2:
                    return "Down Link LAN2";

                default:
                    return string.Empty;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new System.NotImplementedException();
        }
    }
}
