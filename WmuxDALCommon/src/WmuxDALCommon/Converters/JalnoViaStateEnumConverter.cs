/*
 * Renders a link status in one of two forms chosen by the converter parameter. "Color" gives a
 * brush: green only for an active link or a completed installation, red otherwise. "Status" gives
 * the status text. Any other parameter returns null, and writing back is not supported.
 */
using System;
using System.Windows;
using System.Windows.Data;
using System.Windows.Media;

using WmuxCommonCS;

namespace WmuxDALCommon.Converters
{
    public class JalnoViaStateEnumConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture = null)
        {
            // The parameter must be a string: a non-string parameter throws on this cast, and a
            // null parameter throws at the Equals call below.
            var convMode = (string)parameter;
            var state = (GlobalConsts.eLinkStatus)value;
            if (convMode.Equals("Color"))
            {
                // Every listed non-active state is red, and so is the default, so any status added
                // to the enum shows red until it gets its own case.
                switch (state)
                {
                    case GlobalConsts.eLinkStatus.NOT_RESPONDING:
                    case GlobalConsts.eLinkStatus.POST_ERR:
                    case GlobalConsts.eLinkStatus.POST_OK:
                    case GlobalConsts.eLinkStatus.LINK_SDOWN:
                    case GlobalConsts.eLinkStatus.USAGE_BUSY_OFF:
                    case GlobalConsts.eLinkStatus.USAGE_BUSY_ON:
                    case GlobalConsts.eLinkStatus.DDX_SCANNING:
                    case GlobalConsts.eLinkStatus.DDX_PROBING:
                    case GlobalConsts.eLinkStatus.DDX_TRANSMITTING:
                    case GlobalConsts.eLinkStatus.BIT_FAILED:
                    case GlobalConsts.eLinkStatus.ACTIVE_VERSION_MISMATCH:
                    case GlobalConsts.eLinkStatus.INSTALLATION_VERSION_MISMATCH:
                    case GlobalConsts.eLinkStatus.INACTIVE:
                    case GlobalConsts.eLinkStatus.INCOMPATIBLE_IDU:
                    case GlobalConsts.eLinkStatus.SPECTRUM_ANALYSIS:
                        return new SolidColorBrush(Colors.Red);
                    case GlobalConsts.eLinkStatus.LINK_ACTIVE:
                    case GlobalConsts.eLinkStatus.INSTALL_FULL_COMP:
                        return new SolidColorBrush(Colors.Green);
                    default:
                        return new SolidColorBrush(Colors.Red);
                }
            }

            if (convMode.Equals("Status"))
            {
                // Several states share a text: POST_OK reads as link down like LINK_SDOWN, and
                // both usage-busy states read as WmuxLSActiveWKey. POST_ERR has no case here and,
                // like any unlisted value, shows "Unknown".
                switch (state)
                {
                    case GlobalConsts.eLinkStatus.NOT_RESPONDING:
                        return GlobalConsts.WmuxNotResponding;
                    case GlobalConsts.eLinkStatus.POST_OK:
                    case GlobalConsts.eLinkStatus.LINK_SDOWN:
                        return GlobalConsts.WmuxLSDown;
                    case GlobalConsts.eLinkStatus.LINK_ACTIVE:
                        return GlobalConsts.WmuxLSActive;
                    case GlobalConsts.eLinkStatus.INSTALL_FULL_COMP:
                        return GlobalConsts.WmuxLSInstallFullComp;
                    case GlobalConsts.eLinkStatus.DDX_SCANNING:
                        return GlobalConsts.WmuxLSScanning;
                    case GlobalConsts.eLinkStatus.DDX_PROBING:
                        return GlobalConsts.WmuxLSProbing;
                    case GlobalConsts.eLinkStatus.DDX_TRANSMITTING:
                        return GlobalConsts.WmuxLSTransmitting;
                    case GlobalConsts.eLinkStatus.USAGE_BUSY_OFF:
                    case GlobalConsts.eLinkStatus.USAGE_BUSY_ON:
                        return GlobalConsts.WmuxLSActiveWKey;
                    case GlobalConsts.eLinkStatus.BIT_FAILED:
                        return GlobalConsts.WmuxLSBITFailed;
                    case GlobalConsts.eLinkStatus.ACTIVE_VERSION_MISMATCH:
                        // The two version-mismatch texts are literals here, while the other texts
                        // come from GlobalConsts.
                        return "Active - Versions mismatch";
                    case GlobalConsts.eLinkStatus.INSTALLATION_VERSION_MISMATCH:
                        return "Installation - Versions mismatch";
                    case GlobalConsts.eLinkStatus.SPECTRUM_ANALYSIS:
                        return GlobalConsts.WmuxLSSpectrumAnalysis;
                    case GlobalConsts.eLinkStatus.INACTIVE:
                         return GlobalConsts.WmuxLSInactive;
                    case GlobalConsts.eLinkStatus.INCOMPATIBLE_IDU:
                        return GlobalConsts.WmuxLSIncompatibleIDU;
                    default:
                        return "Unknown";
                }
            }

            // Reached only when the parameter is neither "Color" nor "Status". Equals is
            // case-sensitive, so "color" ends up here too.
            return null;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
