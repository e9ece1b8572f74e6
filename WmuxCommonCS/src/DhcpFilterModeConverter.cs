/*
 * Translates BLConsts.DhcpPpoeFiltering values to resource strings for display and maps those
 * strings back. Convert's optional parameters also let code call it with only the value.
 */
using System;
using System.Windows.Data;
using System.Globalization;

namespace WmuxCommonCS
{
    /// <summary>
    /// Converts DhcpFiltering Enumerator to Corresponding Strings
    /// </summary>
    [ValueConversion(typeof(BLConsts.DhcpPpoeFiltering), typeof(string))]
    public class DhcpFilterModeConverter : System.Windows.Data.IValueConverter
    {
        #region Value Converter Methods
        public object Convert(object value, System.Type targetType=null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            // The unboxing cast throws for null or a different type, and enum values without a
            // case produce String.Empty.
            switch ((BLConsts.DhcpPpoeFiltering)value)
            {
                case BLConsts.DhcpPpoeFiltering.Select:
                    return GlobalResource.Select;
                case BLConsts.DhcpPpoeFiltering.NoFiltering:
                    return GlobalResource.NoFiltering;
                case BLConsts.DhcpPpoeFiltering.PPPoE:
                    return GlobalResource.PPPoE;
                case BLConsts.DhcpPpoeFiltering.Client:
                    return GlobalResource.DhcpClient;
                case BLConsts.DhcpPpoeFiltering.Server:
                    return GlobalResource.DhcpServer;
                case BLConsts.DhcpPpoeFiltering.ServerAndClient:
                    return GlobalResource.DhcpClientServer;
            }

            return String.Empty;
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A non-string value makes this cast throw, and a null string throws at the first
            // Equals call.
            string strValue = (string)value;
            // Comparisons are exact, case-sensitive matches against the current resource texts,
            // tried in order so the first match wins.
            if (strValue.Equals(GlobalResource.Select))
            {
                return BLConsts.DhcpPpoeFiltering.Select;
            }

            if (strValue.Equals(GlobalResource.PPPoE))
            {
                return BLConsts.DhcpPpoeFiltering.PPPoE;
            }

            if (strValue.Equals(GlobalResource.DhcpServer))
            {
                return BLConsts.DhcpPpoeFiltering.Server;
            }

            if (strValue.Equals(GlobalResource.DhcpClient))
            {
                return BLConsts.DhcpPpoeFiltering.Client;
            }

            if (strValue.Equals(GlobalResource.DhcpClientServer))
            {
                return BLConsts.DhcpPpoeFiltering.ServerAndClient;
            }

            // NoFiltering has no explicit comparison, so its own text, String.Empty from Convert
            // and any unknown string all map to it.
            return BLConsts.DhcpPpoeFiltering.NoFiltering;
        }
        #endregion
    }
}
