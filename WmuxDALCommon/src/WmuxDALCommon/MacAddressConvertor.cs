using System;
using System.Globalization;
using System.Windows.Data;

namespace WmuxDALCommon
{
    /// <summary>
    /// Formats a MAC address value as colon-separated pairs of characters for display.
    /// </summary>
    public class MacAddressConvertor : IValueConverter
    {
        private const string DEFUALT_MAC_ADDRESS_STR = "00:15:67:00:00:00";

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value != null)
            {
                // The value's text is split into two-character groups. For example, "001567AABBCC"
                // (length 12) loops i = 1 to 5 and gives "00:15:67:AA:BB:CC". An odd trailing
                // character is dropped, and text shorter than two characters makes Substring
                // throw.
                string decimalBasedString = value.ToString();
                string strOut = decimalBasedString.Substring(0, 2);
                for (int i = 1; i < (decimalBasedString.Length / 2); i++)
                {
                    strOut = strOut + ":" + decimalBasedString.Substring(2 * i, 2);
                }
                return strOut;
            }
            // A null value displays this fixed address instead.
            return DEFUALT_MAC_ADDRESS_STR;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The displayed text is returned unchanged; the colons are not removed.
            return value;
        }
    }
}
