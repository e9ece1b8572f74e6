/*
 * Converts integer amounts counted in tenths of a percent into percentages or display strings for
 * WPF bindings, with the string converter parameter choosing the form, and turns an edited
 * percentage back into tenths through GlobalMethods.GetRounded.
 */
using System;
using System.Windows.Data;
using System.Windows;

namespace WmuxCommonCS
{
    /// <summary>
    /// Converts Value between Percentage and Tenth of Percent
    /// </summary>
    public class AllocatedResourcesValueConverter : System.Windows.Data.IValueConverter
    {
        #region Value Converter Methods

        //Convert Tenth of a percent to percentage
        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Without a string parameter, including a null one, no conversion takes place and the
            // bound value passes through untouched.
            if (!(parameter is string))
            {
                return value;
            }

            if (value == null)
            {
                return value;
            }

            Double number = System.Convert.ToDouble(value);

            switch ((string)parameter)
            {
                case "SelectedValue":
                    {
                        return number / 10.0;
                    }
                // Formats the value as a percentage and keeps a trailing space.
                case "Presentation":
                    {
                        return String.Format("{0:0.0}% ", number / 10.0);
                    }
                case "PresentationInMobility":
                    {
                        return String.Format("{0:0.0}", number / 10.0);
                    }
                case "NoUnits":
                    {
                        // The second figure is the remainder out of 1000 tenths, so 455 gives
                        // "45.5 / 54.5".
                        return String.Format("{0:0.0} / {1:0.0}", number / 10.0, (1000.0 - number) / 10.0);
                    }
                case "ByWords":
                    {
                        return String.Format("Downlink Ratio {0:0.0}% " + System.Environment.NewLine + "Uplink Ratio {1:0.0}%", number / 10.0, (1000.0 - number) / 10.0);
                    }
                case "AllocatedValue":
                    {
                        // Reports the complement of the stored share, so 455 gives "54.5".
                        return String.Format("{0:0.0}", 100.0 - number / 10.0);
                    }
                case "AllocatedValuePresentation":
                    {
                        return String.Format("{0:0.0}%", 100.0 - number / 10.0);
                    }
            }

            // An unrecognized parameter string yields the raw tenths as a double, not divided by
            // ten.
            return number;
        }

        //Convert percentage to tenth of a percent
        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The value must be a boxed double. The int cast then truncates toward zero, so 45.57
            // becomes 455.7 and then 455 before GetRounded is applied with Near rounding.
            Double number = (Double)value;
            number *= 10;
            int intNumber = (int)number;

            return GlobalMethods.GetRounded(intNumber, GlobalMethods.eRoundTypes.Near);
        }
        #endregion
    }
}
