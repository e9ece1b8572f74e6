/*
 * Turns a license key type number into a display name taken from the comma-separated
 * "LicensesNames" info key. The number is a zero-based index into that list. When the key is empty
 * or missing, the number's own text is shown.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace BraveRo.Converters
{
    public class LicenseKeyTypeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string keyInfoString = GlobalConsts.m_Info.GetKey("LicensesNames");
            if (!String.IsNullOrEmpty(keyInfoString))
            {
                var partnerZonePartialKeyText = keyInfoString.Split(',');
                // For example, the list "A,B,C" with value 1 yields "B".
                int keyInfoIndex = System.Convert.ToInt32(value);
                return partnerZonePartialKeyText[keyInfoIndex].ToString(CultureInfo.InvariantCulture);
            }
            return value.ToString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
