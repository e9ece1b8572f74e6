/*
 * Formats traffic utilization values for a Visifire chart: a converter maps a maximum traffic
 * value to an axis interval, and a behavior relabels the chart's first two columns. When the chart
 * loads, the behavior registers YValue change callbacks on data points 0 and 1 of the first
 * series, and each callback rewrites that column's LabelText as "x " plus a rounded multiple. On
 * unload the registrations are removed. The first series must hold at least two data points when
 * the chart loads.
 */
using Caliburn.Micro;
using WmuxDALIntefaces;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Interactivity;
using System.Windows.Media;
using System.Collections.Concurrent;
using LogoFX.Infra;
using Visifire.Charts;
using DataPoint = System.Windows.Controls.DataVisualization.Charting.DataPoint;
using System.Globalization;
using PelveTro.MainScreen.ViewModels;
using WmuxCommonCS;

using Axis = Visifire.Charts.Axis;
using Chart = Visifire.Charts.Chart;
using Colors = System.Windows.Media.Colors;
using WmuxBusinessLogic;
using Grid = System.Windows.Controls.Grid;
using Label = System.Windows.Controls.Label;
using Point = System.Windows.Point;
using ToolTip = System.Windows.Controls.ToolTip;

namespace PelveTro.Utilization
{
    class MaxTrafficToIntervalConverter : IValueConverter
    {
        public object Convert(object value, Type targetType = null, object parameter = null, CultureInfo culture = null)
        {
            // The value must be a boxed int, or the cast throws.
            var intValue = (int)value;

            //possible scenarios - labeled on 30.3.2015 - maxValue = 150M - interval 30M; else maxValue = 50M - interval 50M
            if (intValue == 150)
            {
                return 30;
            }
            else
            {
                return 50;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Only one-way binding is supported.
            throw new NotImplementedException();
        }
    }

    #region UI Interactions

    /// <summary>
    /// Behavior that manages MaxTraffic label at the center of the graph.
    /// </summary>
    public class LabelUpdateBehavior : Behavior<Chart>
    {
        protected override void OnAttached()
        {
            base.OnAttached();
            // Callbacks are registered on Loaded and removed on Unloaded, so they follow the
            // chart's presence in the tree rather than the behavior's attachment.
            AssociatedObject.Loaded += AssociatedObjectOnLoaded;
            AssociatedObject.Unloaded += AssociatedObjectOnUnloaded;
        }

        //Initializing the graph
        protected virtual void AssociatedObjectOnLoaded(object sender, RoutedEventArgs routedEventArgs)
        {
            // The loop runs once (x is 0), binding column 0 to the first callback and column 1 to
            // the second.
            for (int x = 0; x < 1; x++)
            {
                BindNotifier.NotifyOn(AssociatedObject.Series[0].DataPoints[x], "YValue", FirstColumnUpdateCallback);
                BindNotifier.NotifyOn(AssociatedObject.Series[0].DataPoints[x + 1], "YValue", SecondColumnUpdateCallback);
            }
        }

        #region Properties
        /// <summary>
        /// Each counter swallows one notification: the first YValue change of a column only drops
        /// its counter from 1 to 0, and every later change rewrites the label. The counters are
        /// never reset on unload.
        /// </summary>
        private int _firstCount = 1;
        private int _secondCount = 1;
        #endregion

        private void FirstColumnUpdateCallback(object o,object o1)
        {

            if(_firstCount == 0)
            {
                ((Visifire.Charts.DataPoint)AssociatedObject.Series[0].DataPoints[0]).LabelText = Convert(AssociatedObject.Series[0].DataPoints[0].YValue.ToString(CultureInfo.InvariantCulture));
            }

            else _firstCount--;
        }

        private void SecondColumnUpdateCallback(object o,object o1)
        {
            if (_secondCount == 0)
            {
                ((Visifire.Charts.DataPoint)AssociatedObject.Series[0].DataPoints[1]).LabelText = Convert(AssociatedObject.Series[0].DataPoints[1].YValue.ToString(CultureInfo.InvariantCulture));
            }

            else _secondCount--;
        }

        private string Convert(string value)
        {
            int intValue = 0;
            const string multipleStr = "x ";

            // Scaling by 10 and truncating turns 25.47 into 254.
            intValue = (int)(Double.Parse(value, CultureInfo.InvariantCulture) * 10);
            //possible scenarios - labeled on 30.3.2015
            if (intValue < 1 || (intValue >= 1 && intValue < 130)) { return multipleStr + 0.1; }
            // Values below 130 already returned "x 0.1". Here 254 gives GetRounded 25, so the
            // label is "x 0.25".
            if (intValue >= 130 && intValue <= 1000) { return multipleStr + GetRounded(intValue,false) /100.0; }
            // Above 1000, e.g. 1237, GetRounded with isX2 gives 120 and the label is "x 12".
            return multipleStr + GetRounded(intValue,true) / 10.0;
        }

        /// <summary>
        /// Result is the hundreds digit times 10, plus an amount chosen from the tens digit after
        /// rounding away the ones digit.
        /// </summary>
        public static int GetRounded(int value,bool isX2)
        {
            int toReturn = 0;
            try
            {
                var firstDigit = (value / 100) * 10; //this will create a value modulus 10
                // Math.Round uses banker's rounding here, so 125 gives tens digit 2 while 135
                // gives 4.
                var lastDigit = (int)(Math.Round(value / 10.0) % 10);
                toReturn = firstDigit;
                if (isX2)
                {
                    // Tens digit 0 to 5 keeps the base; 6 to 9 adds 10, so 1260 gives 130.
                    if (lastDigit == 0 || lastDigit < 6)
                    {
                        toReturn = firstDigit;
                    }
                    else if (lastDigit >= 6)
                    {
                        toReturn = firstDigit + 10;
                    }
                }
                else
                {
                    // Tens digit 0 to 2 keeps the base, 3 to 7 adds 5, 8 or 9 adds 10: 254 gives
                    // 25 and 284 gives 30.
                    if (lastDigit == 0 || lastDigit < 3)
                    {
                        toReturn = firstDigit;
                    }
                    else if (lastDigit >= 3 && lastDigit <= 7)
                    {
                        toReturn = firstDigit + 5;
                    }
                    else if (lastDigit > 7)
                    {
                        toReturn = firstDigit + 10;
                    }
                }
                return toReturn;
            }
            catch (Exception e)
            {
                // Any exception is logged and the value computed so far is returned.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return toReturn;
        }

        protected override void OnDetaching()
        {
            base.OnDetaching();
            AssociatedObject.Loaded -= AssociatedObjectOnLoaded;
            AssociatedObject.Unloaded -= AssociatedObjectOnUnloaded;
        }

        protected virtual void AssociatedObjectOnUnloaded(object sender, RoutedEventArgs routedEventArgs)
        {
            BindNotifier.UnNotifyOn(AssociatedObject.Series[0].DataPoints[0], "YValue");
            BindNotifier.UnNotifyOn(AssociatedObject.Series[0].DataPoints[1], "YValue");
        }
    }
    #endregion
}
