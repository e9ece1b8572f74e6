/*
 * Two-way converter for a pair of unit choices, picked by the parameter "Meters" or "Miles".
 * Convert ignores the bound value and reads the unit from the runtime settings.
 */
using System;
using System.Windows.Data;
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace VelmeVan.Converters
{
    public class MeasuringPointsToCheckedConverter:IValueConverter
    {
        readonly IRuntimeSettings _settings;

        public MeasuringPointsToCheckedConverter()
        {
            // The settings are resolved from the IoC container when the converter is built, so the
            // container must be set up before any XAML creates this converter.
            _settings = IoC.Get<IRuntimeSettings>();
        }

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var index = (string) parameter;

            if (index.Equals("Meters"))
                return _settings.FtaMeasuringPoints  == MeasuringPoints.Meters;
            if (index.Equals("Miles"))
                return _settings.FtaMeasuringPoints  == MeasuringPoints.Miles;
            return false;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var index = (string) parameter;

            // Clearing one choice selects the other unit. For example, "Meters" with false returns
            // Miles.
            var val = (bool)value;
            if (index.Equals("Meters"))
                return val ? MeasuringPoints.Meters : MeasuringPoints.Miles;
            if (index.Equals("Miles"))
                return val ? MeasuringPoints.Miles : MeasuringPoints.Meters;
            // An unknown parameter falls back to Miles.
            return MeasuringPoints.Miles;

        }

    }
}
