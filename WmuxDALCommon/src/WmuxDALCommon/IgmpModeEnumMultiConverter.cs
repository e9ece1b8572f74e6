using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Combines the IGMP snooping mode (values[0]) with a bool (values[1]) into either a bool or,
    /// with parameter "visibility", a Visibility.
    /// </summary>
    public class IGMPModeEnumMultiConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            const bool REVERT = true;
            var bRes = false;

            // A parameter that is not a string throws InvalidCastException here; null is allowed.
            string param = (string)parameter;
            var snoopingMode = (BLConsts.IGMPSnoopingMode)values[0];
            var agentGreaterOrEqSecVersion = (bool)values[1];

            // Off always gives false; any other mode passes the bool through. For example, Basic
            // with true gives true.
            bRes = BLConsts.IGMPSnoopingMode.Off == snoopingMode ? false : agentGreaterOrEqSecVersion;

            // In visibility mode the result is inverted: true becomes Collapsed and false becomes
            // Visible.
            if (param != null && param.Equals("visibility"))
            {
                if (bRes == true)
                {
                    if (bRes == REVERT)
                    {
                        return Visibility.Collapsed;
                    }
                }
                else
                {
                    return Visibility.Visible;
                }
            }

            return bRes;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
