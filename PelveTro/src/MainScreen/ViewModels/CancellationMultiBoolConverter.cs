/*
 * Combines two bound booleans into one value that is true only when the first (sector active) is
 * true and the second (in process) is false; converting back is not supported.
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace PelveTro.MainScreen.ViewModels
{
    public class CancellationMultiBoolConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Values must hold two bools in this order; an unset or non-bool binding value makes
            // the cast throw.
            var sectorIsActive = (bool)values[0];
            var isInProcess = (bool)values[1];
            if (sectorIsActive && !isInProcess)
            {
                return true;
            }
            return false;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
