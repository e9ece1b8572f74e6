/*
 * Turns a CpeUtilizationViews value into its display text from GlobalResource, for one-way XAML
 * bindings.
 */
using System;
using System.Windows.Data;
using System.Windows.Media;
using System.Globalization;
using LogoFX.Infra;
using WmuxCommonCS;
using System.Windows;
using System.Windows.Interactivity;
using System.Collections.Concurrent;
using System.Windows.Controls;
using System.Windows.Shapes;
using Caliburn.Micro;
using WmuxDALIntefaces;
using Telerik.Windows.Controls;
using Visifire.Charts;
using Axis = Visifire.Charts.Axis;
using Chart = Visifire.Charts.Chart;
using Legend = Visifire.Charts.Legend;
using Title = Visifire.Charts.Title;
using System.Windows.Media.Animation;
using System.Timers;
using Color = System.Windows.Media.Color;
using ColorConverter = System.Windows.Media.ColorConverter;
using Colors = System.Windows.Media.Colors;
using System.Windows.Threading;
using Rectangle = System.Windows.Shapes.Rectangle;
using PelveTro.MainScreen.ViewModels;

namespace PelveTro.Utilization
{
    internal class CpeUtilizationViewsEnumToStringConverter : IValueConverter
    {
        public object Convert(object value, Type targetType = null, object parameter = null, CultureInfo culture = null)
        {
            // A null value makes this unboxing cast throw; None yields an empty string.
            switch ((CpeUtilizationViews) value)
            {
                case CpeUtilizationViews.None:
                    return String.Empty;
                case CpeUtilizationViews.SectorRelated:
                    return GlobalResource.CpeUtilSectorRelative;
                case CpeUtilizationViews.HsuBasedRelated:
                    return GlobalResource.CpeUtilHsuBasedRelative;
                // A value with no listed case, such as an integer cast to the enum, is logged and
                // shown as an empty string instead of failing the binding.
                default:
                    ErrorLogger.addToLog("Incorrect Enum provided", "CpeUtilizationViewsEnumToStringConverter");
                    return String.Empty;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Only source-to-target conversion is supported; binding back throws.
            throw new NotImplementedException();
        }
    }
}
