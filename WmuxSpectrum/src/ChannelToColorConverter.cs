/*
 * Picks the brush for one spectrum channel bar from the brushes in ChartStyle.xaml. The binding
 * passes the channel as the value and a bool selection flag as the parameter. A value over its
 * maximum always gets the max brush. An unscanned channel gets the not-scanned brush whether or
 * not it is selected. A selected, scanned channel is coloured for radar detection first, then for
 * CAC. Any other channel gets the scanned brush.
 */
using System.Windows;
using System.Windows.Data;
using System.Windows.Media;
using WmuxDALIntefaces;

namespace WmuxSpectrum
{
    [ValueConversion(typeof(ISpectrumChannel), typeof(Brush))]
    public class ChannelToColorConverter : IValueConverter
    {
        /// <summary>
        /// Each converter instance loads its own dictionary from the component resource URI in the
        /// constructor.
        /// </summary>
        private readonly ResourceDictionary _resourceBrushes;

        public ChannelToColorConverter()
        {
            _resourceBrushes = new ResourceDictionary { Source = new System.Uri("/WmuxSpectrum;component\\Themes/ChartStyle.xaml", System.UriKind.RelativeOrAbsolute) };
        }

        #region Implementation of IValueConverter

        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A parameter that is not a boxed bool gives null, not a default brush.
            if (!(value is ISpectrumChannel) || !(parameter is bool))
                return null;

            var channel = value as ISpectrumChannel;
            var isSelected = (bool)parameter;

            // Example: MaxValue 10 and CurrentValue 12 gives the max brush regardless of scan or
            // selection state.
            if ((channel.MaxValue < channel.CurrentValue))
            {
                return _resourceBrushes["ChartMaxBrush"] as SolidColorBrush;
            }

            var brush = _resourceBrushes["ChartScannedChannelBrush"] as SolidColorBrush;

            if (!channel.IsScanned)
            {
                brush = _resourceBrushes["ChartNotScannedChannelBrush"] as SolidColorBrush;
                // Clearing the flag keeps the radar and CAC brushes off channels that were never
                // scanned.
                isSelected = false;
            }

            if (isSelected)
            {
                if (channel.IsRadarDetected)
                {
                    brush = _resourceBrushes["ChartRadarDetectedBrush"] as SolidColorBrush;
                }
                else
                {
                    if (channel.CacPerformed)
                    {
                        brush = _resourceBrushes["ChartCacPreformedBrush"] as SolidColorBrush;
                    }
                }
            }

            return brush;
        }


        /// <summary>
        /// One-way only.
        /// </summary>
        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new System.NotSupportedException();
        }

        #endregion // Implementation of IValueConverter
    }
}
