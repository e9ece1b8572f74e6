/*
 * Multi-value converter that scans the bound values from the end and returns the text of the last
 * one with non-empty ToString output; it works one way only.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using System.Windows.Data;

namespace PelveTro.Dialogs.Views.BulkConfig
{
    public class LastValuePresentationConverter : IMultiValueConverter
    {
        #region Implementation of IMultiValueConverter

        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "0")]
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            if (values == null || !values.Any())
            {
                return null;
            }

            // For example, values {"A", null, ""} skip index 2 (empty text) and index 1 (null) and
            // return "A"; when every entry is null or empty, the result is null.
            for (var i = values.Count() - 1; i >= 0; i--)
            {
                if (values[i] != null && !string.IsNullOrEmpty(values[i].ToString()))
                {
                    return values[i].ToString();
                }
            }

            return null;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        #endregion
    }
}
