/*
 * Decides whether one configuration section of the view is shown for the current
 * RealimentPresentationModes value. The binding's converter parameter names the section, and each
 * mode lists the section names it makes Visible. Every other combination gives Collapsed.
 */
using System;
using System.Windows.Data;
using System.Windows;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels.AutomaticRealignment.Converters
{
    public class RealignmentPresentationConverter : IValueConverter
    {
        public object Convert(object value, Type targetType,
            object parameter, System.Globalization.CultureInfo culture)
        {
            // The parameter must be a string. A null parameter throws only when a handled mode
            // reaches its Equals call.
            string par = (string)parameter;
            RealimentPresentationModes mode;
            // Null or any value that is not a RealimentPresentationModes collapses the section
            // before the parameter is used.
            if (value is RealimentPresentationModes)
                mode = (RealimentPresentationModes)value;
            else
                return Visibility.Collapsed;
            switch (mode)
            {
                case RealimentPresentationModes.HbsSite:
                    return par.Equals("HbsConfig") ? Visibility.Visible : Visibility.Collapsed;
                case RealimentPresentationModes.HsuRemoteSite:
                    return par.Equals("HsuRemoteConfig") ? Visibility.Visible : Visibility.Collapsed;
                case RealimentPresentationModes.HsuDirectSite:
                    return par.Equals("HsuDirectConfig") ? Visibility.Visible : Visibility.Collapsed;
                case RealimentPresentationModes.LinkSite:
                    // LinkSite is the only mode that shows two sections. For example,
                    // "HsuRemoteConfig" gives Visible while "HsuDirectConfig" gives Collapsed.
                    return (par.Equals("HbsConfig") || par.Equals("HsuRemoteConfig")) ? Visibility.Visible : Visibility.Collapsed;
                default:
                    return Visibility.Collapsed;
            }
        }

        public object ConvertBack(object value, Type targetType,
             object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

}
