/*
 * Picks the brush for the SiteSurvey or InstallAndCommission navigation item from the item name
 * and the current FTA mode, both supplied as multi-binding values. The item whose mode is active
 * gets the application resource FtaSiteBarGrayBrush, and the other item gets FtaSiteBarBlackBrush.
 * Any other name gets a new WhiteSmoke brush.
 */
using System;
using System.Windows;
using System.Windows.Data;
using System.Windows.Media;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Converters
{
    public class NavigationItemsColorConverter : IMultiValueConverter
    {
        #region Methods

        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The item name arrives as values[0] rather than as the converter parameter. values[2]
            // must hold an FtaModes value, or the cast below throws.
            string ParameterValue = (string)values[0];
            NavigationItems SelectedItem = (NavigationItems)values[1];
            if (ParameterValue.Equals("SiteSurvey"))
            {
                // FindResource throws if the key is missing from the application resources.
                if ((FtaModes)values[2] == FtaModes.Ppsitesurvey)
                    return Application.Current.FindResource ("FtaSiteBarGrayBrush");
                else
                    return Application.Current.FindResource ("FtaSiteBarBlackBrush");
            }
            else if (ParameterValue.Equals("InstallAndCommission"))
            {
                if ((FtaModes)values[2] == FtaModes.Installation)
                    return Application.Current.FindResource ("FtaSiteBarGrayBrush");
                else
                    return Application.Current.FindResource ("FtaSiteBarBlackBrush");
            }
           // A new brush is created on every call for names other than the two known items.
           return new SolidColorBrush(Colors.WhiteSmoke);
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, 
            System.Globalization.CultureInfo culture)
        {
            // Throwing here limits this converter to one-way bindings.
            throw new NotImplementedException();
        }

        #endregion
    }
}
