using System;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Windows.Data;
using WmuxDALIntefaces;
using static WmuxCommonCS.BLConsts;

namespace PelveTro.Converters
{
    /// <summary>Turns an enum name into words: "registeredPassive" / "LINK_UP" → "Registered Passive" / "LINK UP".</summary>
    internal static class EnumText
    {
        public static string Words(object value)
        {
            if (value == null) return string.Empty;
            var text = Regex.Replace(value.ToString().Replace('_', ' '), "([a-z])([A-Z])", "$1 $2");
            return text.Length > 0 ? char.ToUpperInvariant(text[0]) + text.Substring(1) : text;
        }
    }

    /// <summary>State of a BTS (eBtsStates) as text.</summary>
    public class BtsStateEnumConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return EnumText.Words(value);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>
    /// State of an HSU as text from [link state (eCpeStates), working mode (CpeWorkingModes)]: the
    /// link state, and the working mode in brackets when it is neither Normal nor Unknown.
    /// </summary>
    public class CpeStateEnumConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            var state = EnumText.Words(values.Length > 0 ? values[0] : null);
            if (values.Length > 1 && values[1] is CpeWorkingModes mode && mode != CpeWorkingModes.Normal && mode != CpeWorkingModes.Unknown)
            {
                state += " (" + EnumText.Words(mode) + ")";
            }
            return state;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>
    /// Throughput of an HSU [Mbps] from [throughput, link state, working mode(, resource type)]:
    /// empty while the HSU is not registered; the parameter text (e.g. "Evaluating") while the value
    /// is not yet measured (not above 0); else the value with two decimals.
    /// </summary>
    public class ThroughputValueConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            if (values.Length > 1 && values[1] is eCpeStates state && state != eCpeStates.registered && state != eCpeStates.registeredAlp)
            {
                return string.Empty;
            }
            double tput;
            if (values.Length == 0 || values[0] == null || !double.TryParse(values[0].ToString(), out tput) || tput <= 0)
            {
                return parameter != null ? parameter.ToString() : string.Empty;
            }
            return tput.ToString("0.00", CultureInfo.InvariantCulture);
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>VLAN ingress/egress mode (eVlanIngressMode, eVlanEgressMode) as words and back.</summary>
    public class VlanWorkModeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value == null ? string.Empty : value.ToString().Replace('_', ' ');
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return Enum.Parse(targetType, value.ToString().Replace(' ', '_'));
        }
    }
}
