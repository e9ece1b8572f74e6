/*
 * Decides whether a navigation item is shown for the current mode, using a rule named by the
 * converter parameter. Hidden items are Collapsed, so they take no layout space.
 */
using System;
using System.Windows;
using System.Windows.Data;
using WmuxDALIntefaces.Fta;
namespace VelmeVan.Converters
{
    /// <summary>
    /// The attribute declares the source and target types for tools; the casts in Convert still
    /// throw on a value of another type.
    /// </summary>
    [ValueConversion(typeof(FtaModes), typeof(Visibility))]
    internal class FtaNavigationItemsVisibilityConverter : IValueConverter
    {
        #region IValueConverter Members

        /// <summary>
        /// Converters root rmode to navigation items
        /// </summary>
        /// <param name="value">Root mode type</param>
        /// <param name="targetType">Desired UI Element Visibility</param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var mode = (FtaModes)value;
            // A null or non-string parameter fails here or at the first Equals call.
            var group = (string)parameter;
            // The two "AndViewer" rules test inequality, so every mode except the excluded one is
            // shown, including modes other than the three named. For example, Viewer with
            // "ShowOnInstallAndViewer" gives Visible.
            if (group.Equals("ShowOnInstallAndViewer"))
                return mode != FtaModes.Surveyor ? Visibility.Visible : Visibility.Collapsed;
            if (group.Equals("ShowOnSurveyAndViewer"))
                return mode != FtaModes.Installation ? Visibility.Visible : Visibility.Collapsed;
            if (group.Equals("ShowOnSurvey"))
                return mode == FtaModes.Surveyor ? Visibility.Visible : Visibility.Collapsed;
            if (group.Equals("ShowOnInstall"))
                return mode == FtaModes.Installation ? Visibility.Visible : Visibility.Collapsed;

            // An unrecognised rule name hides the item.
            return Visibility.Collapsed;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
