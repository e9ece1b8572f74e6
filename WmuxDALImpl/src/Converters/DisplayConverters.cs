using System;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Windows.Data;
using WmuxDALCommon;

// The display converters that 009, 010, 016 and 019 call as text formatters (Convert(value, null,
// parameter, null)). They sit in namespace WmuxCommonCS, which every one of those callers imports.
namespace WmuxCommonCS
{
    /// <summary>Link distance in meters; with parameter "Km" it is shown in kilometers with one decimal.</summary>
    public class RangeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            int meters;
            if (value == null || !int.TryParse(value.ToString(), NumberStyles.Integer, CultureInfo.InvariantCulture, out meters) || meters < 0)
                return "N/A";
            if ("Km".Equals(parameter as string, StringComparison.OrdinalIgnoreCase))
                return (meters / 1000.0).ToString("0.0", CultureInfo.InvariantCulture);
            return meters.ToString(CultureInfo.InvariantCulture);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>The BSA azimuth as the unit gives it, in tenths of a degree (angles are kept so here, e.g. 900 = 90.0°);
    /// 3600 and above (0xFFFF when unset) is not available.</summary>
    public class BsaAzimuthConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            int tenths;
            if (value == null || !int.TryParse(value.ToString(), NumberStyles.Integer, CultureInfo.InvariantCulture, out tenths) || tenths < 0 || tenths >= 3600)
                return "N/A";
            return (tenths / 10.0).ToString("0.0", CultureInfo.InvariantCulture);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>The QoS mode (GlobalConsts.eQoSMode) as text.</summary>
    public class QosModeToStringConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (!(value is GlobalConsts.eQoSMode))
                return value == null ? string.Empty : value.ToString();
            switch ((GlobalConsts.eQoSMode)value)
            {
                case GlobalConsts.eQoSMode.None:
                case GlobalConsts.eQoSMode.Disabled:
                    return "Disabled";
                case GlobalConsts.eQoSMode.VLAN:
                    return "VLAN";
                case GlobalConsts.eQoSMode.DiffServ:
                    return "DiffServ";
                default:
                    return value.ToString();
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>The mobility type of a unit (BLConsts.MobilityTypes) as text.</summary>
    public class MobilityTypeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value == null)
                return string.Empty;
            if (value is BLConsts.MobilityTypes && (BLConsts.MobilityTypes)value == BLConsts.MobilityTypes.Unknown)
                return "N/A";
            // A type with alias names (eMobile for Mobile) is shown by its first declared name.
            if (value is BLConsts.MobilityTypes)
                return typeof(BLConsts.MobilityTypes).GetFields(BindingFlags.Public | BindingFlags.Static).First(field => field.GetValue(null).Equals(value)).Name;
            return value.ToString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>The sysUpTime of a unit (timeticks, hundredths of a second) as the time it powered up (a DateTime).</summary>
    public class UpTimeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            double ticks;
            if (value == null || !double.TryParse(value.ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out ticks))
                ticks = 0;
            return GlobalMethods.CalcSysUpTime(ticks);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>RADIUS settings as text; parameter "nasIdentifier" names the NAS identifier convention.</summary>
    public class RadiusModeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if ("nasIdentifier".Equals(parameter as string, StringComparison.OrdinalIgnoreCase) && value is BLConsts.NasIdentifierConvention)
                return new NasIdentifierConventionConverter().Convert(value, targetType, parameter, culture);
            return value == null ? string.Empty : value.ToString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
