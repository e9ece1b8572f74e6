/*
 * Formats a numeric frequency value for display, dividing it by 1000.
 */
using System;
using System.Windows.Data;
using System.Globalization;
using WmuxCommonCS;
using WmuxDALIntefaces;
using Caliburn.Micro;

namespace WmuxBusinessLogic.Modules.Classes.BLObejcts.Converters
{
    public class FrequencytoStringConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Null or blank input shows as an empty string.
            if (value == null)
                return string.Empty;

            string frequency = value.ToString();
            if (string.IsNullOrWhiteSpace(frequency))
                return string.Empty;

            double freqInMhz = 0;
            // Parsing and formatting use the current culture, not the culture argument. Values
            // above 1,000,000 get two decimals and at least four integer digits (5800000 gives
            // 5800.00), others three decimals (900000 gives 900.000). Unparseable text is shown
            // unchanged.
            if (double.TryParse(frequency, out freqInMhz))
            {
                if (freqInMhz > 1000000)
                    return string.Format("{0:0000.00}", freqInMhz / 1000);
                else
                    return string.Format("{0:0.000}", freqInMhz / 1000);
            }
            else
                return frequency;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Returns the edited value as is, with no parsing.
            return value;
        }

        #endregion
    }
}
