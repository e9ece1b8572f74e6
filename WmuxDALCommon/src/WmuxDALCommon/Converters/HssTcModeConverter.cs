/*
 * WPF value converters that turn HSS numeric or enum values into display text or a Visibility for
 * bindings. Each class stands alone. Convert maps the bound value to what the view shows.
 * ConvertBack either parses the shown text back into the enum or throws NotSupportedException for
 * one-way use. The text comes from GlobalResource and GlobalConsts, so a ConvertBack that matches
 * labels round-trips only while those resource strings match exactly.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon.Converters
{
    /// <summary>
    /// Shows a TC mode code as On or Off. The bound value is read through its string form, so a
    /// boxed int 1 and the string "1" both give On.
    /// </summary>
    public class HssTcModeConverter : IValueConverter
    {
        public object Convert(
            object value,
            Type targetType,
            object parameter,
            CultureInfo culture)
        {
            var tcMode = 0;
            // value.ToString() throws NullReferenceException on a null binding value. Text that
            // doesn't parse as an integer, such as "1.5" or an empty string, gives n/a.
            if (!int.TryParse(value.ToString(), out tcMode))
            {
                return "n/a";
            }

            // Only 1 and 2 have text; 0, 3 or a negative code all fall to n/a.
            switch (tcMode)
            {
                case 1:
                    return "On";
                case 2:
                    return "Off";
                default:
                    return "n/a";
            }
        }

        public object ConvertBack(
            object value,
            Type targetType,
            object parameter,
            CultureInfo culture)
        {
            // One-way only: a TwoWay binding through this converter throws as soon as the target
            // pushes a value back.
            throw new NotSupportedException();
        }
    }

    [ValueConversion(typeof(GlobalConsts.HssSyncProtocols), typeof(String))]
    public class HssProtocolsSupportConverter : IValueConverter
    {
        /// <summary>
        /// The unboxing cast requires value to be a boxed HssSyncProtocols. An int or a string
        /// throws InvalidCastException, and null throws NullReferenceException. A numeric value
        /// outside the named members returns an empty string rather than the NA text.
        /// </summary>
        public object Convert(object value, Type targetType = null, object parameter = null, CultureInfo culture = null)
        {
            switch ((GlobalConsts.HssSyncProtocols)value)
            {
                case GlobalConsts.HssSyncProtocols.NA:
                    return GlobalConsts.WmuxNA;
                case GlobalConsts.HssSyncProtocols.Serial:
                    return GlobalResource.HssSerial;
                case GlobalConsts.HssSyncProtocols.Ethernet:
                    return GlobalResource.HssEthernet;
                case GlobalConsts.HssSyncProtocols.SerialAndEthernet:
                    return GlobalResource.HssSerialAndEthernet;
                case GlobalConsts.HssSyncProtocols.GratsGpsAndEthernet:
                    return GlobalResource.GpsAndEthText;
                default:
                    return string.Empty;
            }
        }

        // Convert back from Text To ENUM
        public object ConvertBack(object value, Type targetType = null, object parameter = null, CultureInfo culture = null)
        {
            // A null input returns an empty string, not an enum member, so the binding source
            // receives a string in that case.
            if (value == null)
            {
                return string.Empty;
            }

            string inValue = value.ToString();
            // Accepts either the numeric code as text or the exact label that Convert produces.
            // For example, "3" or the HssSerialAndEthernet text both give SerialAndEthernet.
            // string.Equals compares ordinally and is case-sensitive.
            if (inValue.Equals("1") || inValue.Equals(GlobalResource.HssSerial))
            {
                return GlobalConsts.HssSyncProtocols.Serial;
            }
            else if (inValue.Equals("2") || inValue.Equals(GlobalResource.HssEthernet))
            {
                return GlobalConsts.HssSyncProtocols.Ethernet;
            }
            else if (inValue.Equals("3") || inValue.Equals(GlobalResource.HssSerialAndEthernet))
            {
                return GlobalConsts.HssSyncProtocols.SerialAndEthernet;
            }
            else if (inValue.Equals("4") || inValue.Equals(GlobalResource.GpsAndEthText))
            {
                return GlobalConsts.HssSyncProtocols.GratsGpsAndEthernet;
            }

            // Any other text, including the NA label that Convert emits, maps to NA.
            return GlobalConsts.HssSyncProtocols.NA;
        }
    }

    // Converter: HSS Ethernet Synchronization Statuses
    [ValueConversion(typeof(GlobalConsts.HssEthernetSyncStatuses), typeof(String))]
    public class HssEthernetSyncStatesConvertor : IValueConverter
    {
        public object Convert(object value, Type targetType = null, object parameter = null, CultureInfo culture = null)
        {
            // Same unboxing rule as the protocol converter: value must be a boxed
            // HssEthernetSyncStatuses. Unnamed values give an empty string.
            switch ((GlobalConsts.HssEthernetSyncStatuses)value)
            {
                case GlobalConsts.HssEthernetSyncStatuses.NA:
                    return GlobalConsts.WmuxNA;
                case GlobalConsts.HssEthernetSyncStatuses.NoSynchronization:
                    return GlobalResource.hssTxtNotSychronized;
                case GlobalConsts.HssEthernetSyncStatuses.Synchronized:
                    return GlobalResource.HssEthSyncStatSynchronized;
                case GlobalConsts.HssEthernetSyncStatuses.StartSynch:
                    return GlobalResource.HssEthSyncStatStartSynch;
                default:
                    return string.Empty;
            }
        }

        // Convert back from Text To ENUM
        public object ConvertBack(object value, Type targetType = null, object parameter = null, CultureInfo culture = null)
        {
            // There is no null check here, so a null value throws from ToString.
            string inValue = value.ToString();
            // The accepted numeric codes are 1, 2, 3 and 6, each tested alongside its label text;
            // "6" selects StartSynch.
            if (inValue.Equals(GlobalConsts.WmuxNA) || inValue.Equals("1"))
            {
                return GlobalConsts.HssEthernetSyncStatuses.NA;
            }
            else if (inValue.Equals(GlobalResource.hssTxtNotSychronized) || inValue.Equals("2"))
            {
                return GlobalConsts.HssEthernetSyncStatuses.NoSynchronization;
            }
            else if (inValue.Equals(GlobalResource.HssEthSyncStatSynchronized) || inValue.Equals("3"))
            {
                return GlobalConsts.HssEthernetSyncStatuses.Synchronized;
            }
            else if (inValue.Equals(GlobalResource.HssEthSyncStatStartSynch) || inValue.Equals("6"))
            {
                return GlobalConsts.HssEthernetSyncStatuses.StartSynch;
            }

            // Unmatched text gives the enum's zero value, whichever member is defined as 0.
            return default(GlobalConsts.HssEthernetSyncStatuses);
        }
    }

    /// <summary>
    /// Drives two complementary elements from one protocol value; the ConverterParameter names
    /// which element is being bound.
    /// </summary>
    public class HssHscGridVisibilityConverter : IValueConverter
    {
        public object Convert(
            object value,
            Type targetType,
            object parameter,
            CultureInfo culture)
        {
            var protocolsSupport = (GlobalConsts.HssSyncProtocols)value;
            // parameter must be non-null, and its string form picks the rule. For Serial, hsc_grid
            // is Collapsed and not_available_text is Visible; for every other protocol it is the
            // reverse. An unknown parameter leaves the element Visible.
            switch (parameter.ToString())
            {
                case "hsc_grid":
                    return protocolsSupport == GlobalConsts.HssSyncProtocols.Serial
                               ? Visibility.Collapsed
                               : Visibility.Visible;
                case "not_available_text":
                    return protocolsSupport == GlobalConsts.HssSyncProtocols.Serial
                              ? Visibility.Visible
                              : Visibility.Collapsed;
                default:
                    return Visibility.Visible;
            }
        }

        public object ConvertBack(
            object value,
            Type targetType,
            object parameter,
            CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
