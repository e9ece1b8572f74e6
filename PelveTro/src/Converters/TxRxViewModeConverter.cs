/*
 * Binds a control to the runtime IsTxRxExtendedModeEnabled setting. Convert reads the setting and
 * ignores the bound value, and ConvertBack writes the bound bool into it, both only when the
 * parameter is "Extended".
 */
using System;
using System.Globalization;
using System.Windows.Data;
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace PelveTro.Converters
{
    class TxRxViewModeConverter : IValueConverter
    {
        #region Service

        private readonly IRuntimeSettings _settings;

        #endregion

        #region Ctor

        public TxRxViewModeConverter()
        {
            // Resolved from the Caliburn.Micro container at construction, so the container must be
            // configured before this converter is created.
            _settings = IoC.Get<IRuntimeSettings>();
        }

        #endregion

        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (((string)parameter).Equals("Extended"))
            {
                return _settings.IsTxRxExtendedModeEnabled;
            }

            return false;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string target = (string)parameter;
            bool val = (bool)value;

            if (target.Equals("Extended"))
            {
                _settings.IsTxRxExtendedModeEnabled = val;
            }

            // The bool is returned even when the parameter did not match and nothing was stored.
            return val;
        }

        #endregion
    }
}
