/*
 * Formats a modulation index as a rate string, using the rate and MCS tables from GlobalMethods.
 * value[0] is the index, value[1] a channel bandwidth code and value[2] a flag for the 10/9
 * adjustment. When value[1] is negative, a fourth value is required instead and is used directly
 * as the bandwidth key.
 */
using System;
using System.Windows.Data;
using System.Globalization;
using WmuxCommonCS;


namespace WmuxDALCommon.Converters
{
    public class MscIndexConverter : IMultiValueConverter
    {


        public object Convert(object[] value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            if (value == null || value.Length < 3)
            {
                return string.Empty;
            }

            var routeDatarate = false;
            var mcsIndex = 0;
            var cbwValue = 0;
            var isTmode10To9 = false;

            int.TryParse(value[0].ToString(), out mcsIndex);
            // Indexes outside 100 to 309 give empty text. This includes unparseable input, which
            // TryParse leaves at 0.
            if (mcsIndex < 100 || mcsIndex > 309)
            {
                return string.Empty;
            }

            int.TryParse(value[1].ToString(), out cbwValue);
            if (cbwValue >= 0)
            {
                routeDatarate = true;
                bool.TryParse(value[2].ToString(), out isTmode10To9);
            }
            else if (value.Length > 3)
            {
                if (!int.TryParse(value[3].ToString(), out cbwValue) || cbwValue == 0)
                {
                    return string.Empty;
                }
            }
            else
            {
                return string.Empty;
            }

            var rateDic = GlobalMethods.GetRateMappingTable(true);
            var mcsIndexTable = GlobalMethods.GetMcsIndexTable();

            if (routeDatarate)
            {
                // A non-negative code is translated through CbwIndexMapping with a one-step
                // offset, so code 0 reads entry 1. The fourth value is not translated.
                cbwValue = GlobalConsts.CbwIndexMapping[(cbwValue + 1)];
            }

            if (!rateDic[cbwValue].ContainsKey(mcsIndex))
            {
                return string.Empty;
            }
            var rate = rateDic[cbwValue][mcsIndex];

            if (!routeDatarate)
            {
                return rate + "Mbps (" + mcsIndexTable[mcsIndex] + ")";
            }

            if (isTmode10To9)
            {
                // With the flag set, a table rate of 100 becomes 111.1 after rounding to one
                // decimal.
                rate = Math.Round(rate * 10d / 9d, 1);
            }

            return rate + "Mbps (" + mcsIndexTable[mcsIndex] + ") " + cbwValue + "MHz";
        }

        public object[] ConvertBack(object value, Type[] targetType, object parameter, CultureInfo culture)
        {
            return null;
        }

    }
}
