/*
 * Maps the ISU state to fixed English labels for display, and maps numeric codes back: "1" is
 * ISUActive, "2" is ISUStandby and anything else is NotIsu. HssOpStateWithIsuStateMultiConverter
 * calls Convert directly with null arguments, which works because only the value is read.
 */
using System;
using System.Windows.Data;
using System.Globalization;
using WmuxCommonCS;

namespace WmuxDALCommon.Converters
{
    public class IsuStateConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            switch ((GlobalConsts.IsuState)value)
            {
                case GlobalConsts.IsuState.NotIsu:
                    return "Not ISU";
                case GlobalConsts.IsuState.ISUActive:
                    return "Active";
                case GlobalConsts.IsuState.ISUStandby:
                    return "Standby";
                default:
                    return string.Empty;
            }
        }
        
        public object ConvertBack(object value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            // The labels from Convert are not parsed, so "Active" comes back as NotIsu.
            var isuState = value.ToString();
            if (isuState.Equals("1"))
                return GlobalConsts.IsuState.ISUActive;
            if (isuState.Equals("2"))
                return GlobalConsts.IsuState.ISUStandby;
            return GlobalConsts.IsuState.NotIsu;
        }
    }
}
