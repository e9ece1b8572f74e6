/*
 * Maps an IGMP snooping mode to a bool for binding, with two meanings chosen by the converter
 * parameter.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    public class IGMPModeEnumConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var mode = (BLConsts.IGMPSnoopingMode)value;

            // With the parameter "enabled", the result means "snooping is on": Basic and Enhanced
            // both give true.
            if (parameter != null && parameter.ToString().Equals("enabled"))
            {
                return mode != BLConsts.IGMPSnoopingMode.Off;
            }

            // Without that parameter, the result means "enhanced mode": only Enhanced gives true.
            switch (mode)
            {
                case BLConsts.IGMPSnoopingMode.Off:
                    return false;
                case BLConsts.IGMPSnoopingMode.Basic:
                    return false;
                case BLConsts.IGMPSnoopingMode.Enhanced:
                    return true;
                default:
                    return false;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Unchecking gives Basic, not Off, so this converter never produces Off; a non-bool
            // value is treated as false.
            return  ((value is bool && (bool)value) ? BLConsts.IGMPSnoopingMode.Enhanced : BLConsts.IGMPSnoopingMode.Basic) ;
        }
    }
}
