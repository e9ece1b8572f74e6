using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

namespace BraveRo.Controls
{
    /// <summary>
    /// This converter calculates the width of the progress part of a progress bar from the maximum/minimum 
    /// and current value, using the actual width of the progress bar.
    /// Parameter signal that the progress bar will fill from right to left or
    /// left to right
    /// </summary>
    public sealed class ProgressBarProgressWidthConverter : IMultiValueConverter
    {
        public object Convert(object[] value, Type targetType, object parameter, CultureInfo culture)
        {
            // A null parameter converts to false, which means left-to-right filling.
            bool fromRight = System.Convert.ToBoolean(parameter);
            // "value" contains [minvalue], [maxvalue], [currentvalue], [actualwidth]
            double minValue = (double)value[0];
            double maxValue = (double)value[1];
            double currentValue = (double)value[2];
            double actualWidth = (double)value[3];

            // Equal bounds would divide by zero, so the width is 0.
            if (minValue == maxValue)
                return 0.0d;

            double perc;
            double width;
            if (fromRight)
            {
                //ProgressBar minimum value < 0
                perc = (System.Math.Abs(currentValue) - System.Math.Abs(maxValue)) / ((double)(maxValue - minValue));
                // Example: min -100, max 0, current -26, width 200: perc = (26 - 0) / 100 = 0.26,
                // so the width is 148.
                width = actualWidth * (1d - perc);
            }
            else

            {
                // calculates the percentage on how much progress the progress bar needs
                perc = (currentValue - minValue) / ((double)(maxValue - minValue));
                // The minimum is subtracted first. Example: min 0, max 50, current 10, width
                // 200 gives 40.
                width = actualWidth * perc;
            }
            return width;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

}
