using System;
using System.Windows.Data;
using WmuxCommonCS;

namespace BraveRo.Converters
{
    /// <summary>
    /// values order is current percentage, current throughput, ARQ registration, then new
    /// percentage. The parameter picks text with units, a bare number, or the upper bound.
    /// </summary>
    public class ResourcesToTputConverter : IMultiValueConverter
    {                
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Too few values gives the integer 0 rather than text.
            if (values.Length < 4) return 0;
                
            var currentPercentage = System.Convert.ToDouble(values[0]);
            var currentTput = System.Convert.ToDouble(values[1]);
            var isDevRegForArq = System.Convert.ToBoolean(values[2]);
            var newPercentage = System.Convert.ToDouble(values[3]);            

            if (parameter.ToString().Equals("EvaluatingOrPresentation"))
            {                
                // A throughput of -1 means it is still being evaluated.
                if ((int)currentTput == -1 /* Invalid value - 'Evaluating' */)
                {
                    return GlobalResource.LinkQualityCtrlMsg_Evaluating;
                }                
                return CalculateTput(isDevRegForArq, currentPercentage, currentTput, newPercentage) + " [Mbps]";
            }
            if (parameter.ToString().Equals("Calculated"))
            {
                return CalculateTput(isDevRegForArq, currentPercentage, currentTput, newPercentage);
            }
            if (parameter.ToString().Equals("MaxRelevantCalculated"))
            {
                // the max value to bind to
                return CalculateTput(isDevRegForArq, 1000.0, currentTput, newPercentage);
            }
            return null;
        }
        
        /// <summary>
        /// percentage is the amount being evaluated, and currentPercentage is the fourth bound
        /// value. Unregistered: 50 and 2 give 5 × 2 = 10. Registered: throughput 20, current 100,
        /// percentage 50 give 20 / 10 × 5 = 10.
        /// </summary>
        private static double CalculateTput(bool isRegistered, double percentage, double tput, double currentPercentage)
        {
            double tputLocal;

            // NOTE: just before the device is registered to BS, its tput values are 0
            // and only after it is registered (tput changes to real value - could be updated)
            if (!isRegistered /* Not registered - use 'simple' calc */ || currentPercentage == 0.0)
            {
                tputLocal = (percentage / 10) * tput;
            }
            else
            {
                tputLocal = tput / (currentPercentage / 10) * (percentage / 10);
            }            
           
            // Maximum display one digit after decimal point
            return Math.Round(tputLocal, (tputLocal >= 1.0) ? 1 : 2);
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {            
            throw new NotImplementedException();
        }
    }
}
