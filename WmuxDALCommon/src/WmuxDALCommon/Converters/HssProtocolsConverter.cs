/*
 * Converts HSS sync protocol values for WPF bindings in two roles, chosen by the converter
 * parameter: as a visibility switch for panels, or as display text. ConvertBack parses the text or
 * a numeric code back into the protocol, so a selector that shows these texts can write the enum
 * value back.
 */
using System;
using System.Windows.Data;
using System.Windows; // required !
using System.Globalization;
using WmuxCommonCS;

namespace WmuxDALCommon.Converters
{
    [ValueConversion(typeof(GlobalConsts.HssSyncProtocols), typeof(String))]
    public class HssProtocolsConverter : IValueConverter
    {
        #region IValueConverter Members

      
       
            /// <summary>
            /// Converts an HSS sync protocol to its display text, or to a visibility when a parameter is given.
            /// </summary>
            /// <param name="value">Input binding value i.e. the HSS sync protocol</param>
            /// <param name="targetType">type of output binding property</param>
            /// <param name="parameter">Extra Binding Parameter (optional)</param>
            /// <param name="cultureInfo">Culture Information</param>
            /// <returns></returns>
            public object Convert(object value, Type targetType = null, object parameter = null, CultureInfo cultureInfo = null)
            {
                // The cast runs first, so a value that is not a protocol throws even when only a
                // visibility is wanted.
                var val = (GlobalConsts.HssSyncProtocols) value;
                // The "ehssParameters" mode shows its target whenever Ethernet is part of the
                // protocol, that is for HssEthernet and HssSerialAndEthernet. Serial-only, GPS and
                // disabled collapse it.
                if (parameter != null && parameter.Equals("ehssParameters"))
                {
                    if (val == GlobalConsts.HssSyncProtocols.HssEthernet || val == GlobalConsts.HssSyncProtocols.HssSerialAndEthernet)
                        return Visibility.Visible;
                    return Visibility.Collapsed;
                }
                // Tx Phase calibration is only visible in case of Gps supported
                if (parameter != null && parameter.Equals("txPhase"))
                {
                    if (val == GlobalConsts.HssSyncProtocols.HssGps)
                        return Visibility.Visible;
                    return Visibility.Collapsed;
                }
                // Without a recognized parameter the protocol becomes text, and any other
                // parameter value also falls through to here. Disabled shows the shared N/A
                // constant rather than a resource text.
                switch (val)
                {
                    case GlobalConsts.HssSyncProtocols.HssDisabled:
                        return GlobalConsts.WmuxNA;
                    case GlobalConsts.HssSyncProtocols.HssSerial:
                        return GlobalResource.HssSerial;
                    case GlobalConsts.HssSyncProtocols.HssEthernet:
                        return GlobalResource.HssEthernet;
                    case GlobalConsts.HssSyncProtocols.HssSerialAndEthernet:
                        return GlobalResource.HssSerialAndEthernet;
                    case GlobalConsts.HssSyncProtocols.HssGps:
                        return GlobalResource.GpsText;
                    default:
                        return string.Empty;
                }
            }

       

        public object ConvertBack(object value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            // A null value maps to HssDisabled instead of throwing.
            if (value == null) return GlobalConsts.HssSyncProtocols.HssDisabled;

            // Numeric codes "1" to "4" and the display texts are both accepted. The N/A text
            // produced for HssDisabled matches no check and reaches the HssDisabled fallback.
            var iprStr = value.ToString();
            if (iprStr.Equals("1") || iprStr.Equals(GlobalResource.HssSerial))
                return GlobalConsts.HssSyncProtocols.HssSerial;
            if (iprStr.Equals("2") || iprStr.Equals(GlobalResource.HssEthernet))
                return GlobalConsts.HssSyncProtocols.HssEthernet;
            if (iprStr.Equals("3") || iprStr.Equals(GlobalResource.HssSerialAndEthernet))
                return GlobalConsts.HssSyncProtocols.HssSerialAndEthernet;
            if (iprStr.Equals("4") || iprStr.Equals(GlobalResource.GpsText))
                return GlobalConsts.HssSyncProtocols.HssGps;
            return GlobalConsts.HssSyncProtocols.HssDisabled;
        }
        
        #endregion

    }
}
