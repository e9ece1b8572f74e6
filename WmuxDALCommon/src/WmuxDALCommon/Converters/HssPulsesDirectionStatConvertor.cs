/*
 * One-way converter from the HSS external-pulse detection status to a fixed display string taken
 * from GlobalConsts. Unavailable and any unlisted status both give an empty string, so the bound
 * text goes blank. ConvertBack is not supported and throws if a binding tries to write back.
 */
using System;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALCommon.Converters
{
    [ValueConversion(typeof(GlobalConsts.eHSSExtPulsesDetectionStatus), typeof(String))]
    public class HssPulsesDirectionStatConvertor : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The value must be a boxed eHSSExtPulsesDetectionStatus; a null or other type throws
            // on the cast. Combined states such as GeneratingAndDetected have their own texts, so
            // a status is never assembled from parts.
            switch ((GlobalConsts.eHSSExtPulsesDetectionStatus)value)
            {
                case GlobalConsts.eHSSExtPulsesDetectionStatus.Unavailable:
                    return "";
                case GlobalConsts.eHSSExtPulsesDetectionStatus.NotDetected:
                    return GlobalConsts.HSS_EXT_PULSES_DISPLAY_NOT_DETECTED;
                case GlobalConsts.eHSSExtPulsesDetectionStatus.Generating:
                    return GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING;
                case GlobalConsts.eHSSExtPulsesDetectionStatus.GeneratingAndDetected:
                    return GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING_AND_DETECTED;
                case GlobalConsts.eHSSExtPulsesDetectionStatus.GeneratingAndImproperDetected:
                    return GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING_AND_IMPROPER_DETECTED;
                case GlobalConsts.eHSSExtPulsesDetectionStatus.Detected:
                    return GlobalConsts.HSS_EXT_PULSES_DISPLAY_DETECTED;
                case GlobalConsts.eHSSExtPulsesDetectionStatus.ImproperDetected:
                    return GlobalConsts.HSS_EXT_PULSES_DISPLAY_IMPROPER_DETECTED;
                case GlobalConsts.eHSSExtPulsesDetectionStatus.MultipleSourcesDetected:
                    return GlobalConsts.HSS_EXT_PULSES_DISPLAY_MULTIPLE_SOURCES_DETECTED;
                default:
                    return String.Empty;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Any binding that uses this converter must therefore be one-way.
            throw new NotImplementedException();
        }
        #endregion
    }
}
