/*
 * Formats site-survey GPS readings for display, selected by the converter parameter. Latitude and
 * longitude are shown as degrees, minutes and seconds, altitude is rounded to one decimal in
 * metres, and the GPS status becomes a label. Unknown parameters, zero coordinates and a null
 * altitude give empty text; ConvertBack throws.
 */
using System;
using System.Windows.Data;
using System.Windows;
using System.Globalization;




namespace WmuxDALCommon.Converters
{
    public class SiteSurveyGpsDataToTextConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture = null)
        {
            string convMode = (string)parameter;

            if (convMode.Equals("Latitude"))
            {
                var latitude = (double)value;
                
                // An exact 0 is shown blank, even when it is a real position on the equator.
                if (latitude != 0)
                    return DecimalToDms(latitude);
                    
                return string.Empty;
            }

            if (convMode.Equals("Longitude"))
            {
                var longitude = (double)value;

                if (longitude != 0)
                    return DecimalToDms(longitude);

                return string.Empty;
            }

            if (convMode.Equals("Altitude"))
            {
                // Altitude is read as nullable, so a missing value shows blank instead of
                // throwing.
                double? altitude = (double?)value;
                if (altitude != null)
                    return Math.Round((double)altitude, 1) + " [m]";
                return string.Empty;
            }

            if (convMode.Equals("Status"))
            {
                // Statuses not listed fall through to the empty result after this block.
                switch ((WmuxDALIntefaces.SiteSurveyor.Win8GpsStatuses)value)
                {
                    case WmuxDALIntefaces.SiteSurveyor.Win8GpsStatuses.Ready:
                        return "Ready";
                    case WmuxDALIntefaces.SiteSurveyor.Win8GpsStatuses.Initializing:
                        return "Initializing";
                    case WmuxDALIntefaces.SiteSurveyor.Win8GpsStatuses.NoData:
                        return "No Data";
                    case WmuxDALIntefaces.SiteSurveyor.Win8GpsStatuses.Disabled:
                        return "Disabled";
                    case WmuxDALIntefaces.SiteSurveyor.Win8GpsStatuses.Unknown:
                        return "Not Initialized";
                    case WmuxDALIntefaces.SiteSurveyor.Win8GpsStatuses.NotAvailable:
                        return "Not Available";
                } 
            }
            return string.Empty;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Splits a decimal coordinate using % 1 and truncating casts, keeping the sign only on the
        /// degrees. For -33.5, degrees become "-33", the fraction -0.5 gives 30 minutes once the
        /// sign is dropped, and seconds are 0. Values between 0 and -1 truncate to 0 degrees, so
        /// "-0" is written to keep the sign. Seconds are truncated to whole numbers.
        /// </summary>
        private string DecimalToDms(double coord)
        {
            double nTmp = coord % 1;
            string degree;
            string minutes;
            string seconds;

            int tmp = (int)coord;
            degree = (tmp == 0 && coord < 0) ? "-0" : tmp.ToString();

            coord = nTmp * 60;
            nTmp = coord % 1;
            tmp = (int)coord;

            if (tmp < 0)
                tmp = tmp * (-1);
            minutes = tmp.ToString();

 
            coord = nTmp * 60;
            tmp = (int)coord;
            if (tmp < 0)
                tmp = tmp * (-1);
            seconds = tmp.ToString();
            return String.Format("{0}° {1}' {2:00.0}″", degree, minutes, seconds);
        }
        
    }
}
