/*
 * Maps a CPE link state, and in the multi-binding form also an antenna alignment state, to the
 * Visibility of a start-alignment element. The string converter parameter picks one of two rules.
 * "True" shows the element only when the link is Connected and, for the multi-binding, alignment
 * is waiting for the start command. Any other string shows it only when the link is neither
 * NotResponding nor Connected and, for the multi-binding, alignment is not in progress. Values
 * that fail their casts are logged and collapse the element.
 */
using System;
using System.Windows;
using System.Windows.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.AntennaAlignment;
using BLConsts = WmuxCommonCS.BLConsts;

namespace VelmeVan.Converters
{
    public class LinkStateToStartAlignmentVisibilityConverter : IMultiValueConverter
    {
        #region Methods

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // This initial value only satisfies definite assignment, because the try block either
            // overwrites it or returns.
            BLConsts.eCpeStates currentCpeState = BLConsts.eCpeStates.NotResponding;
            string isReversedValue;

            try
            {
                currentCpeState = (BLConsts.eCpeStates)value;
                isReversedValue = (string)parameter;
            }
            catch (Exception e)
            {
                // Logging and returning Collapsed hides the element when a binding value is bad,
                // instead of letting the exception reach the binding engine.
                ErrorLogger.AddToLog(e.Message, e.StackTrace);
                return Visibility.Collapsed;
            }

            // true.ToString() yields "True", and Equals compares ordinally and case-sensitively,
            // so a parameter of "true" falls through to the other rule.
            if (isReversedValue.Equals(true.ToString()))
            {
                if (BLConsts.eCpeStates.Connected == currentCpeState)
                    return Visibility.Visible;
                else
                    return Visibility.Collapsed;
            }

            // For example, any state other than NotResponding or Connected makes the element
            // Visible.
            if (BLConsts.eCpeStates.NotResponding == currentCpeState
                || BLConsts.eCpeStates.Connected == currentCpeState)
                return Visibility.Collapsed;
            else
                return Visibility.Visible;
        }

        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            BLConsts.eCpeStates currentCpeState = BLConsts.eCpeStates.NotResponding;
            AlignmentStates currentAlignmentState = AlignmentStates.Unknown;
            string isReversedValue;

            try
            {
                // The CPE state must come first and the alignment state second. A value of any
                // other type fails its unboxing cast and is handled by the catch below.
                currentCpeState = (BLConsts.eCpeStates)values[0];
                currentAlignmentState = (AlignmentStates)values[1];
                isReversedValue = (string)parameter;
            }
            catch (Exception e)
            {
                ErrorLogger.AddToLog(e.Message, e.StackTrace);
                return Visibility.Collapsed;
            }

            if (isReversedValue.Equals("True"))
            {
                if (BLConsts.eCpeStates.Connected == currentCpeState)
                {
                    // For example, Connected with WaitingForStartAlignmentCommand gives Visible,
                    // while Connected with Aligning gives Collapsed.
                    if (currentAlignmentState == AlignmentStates.WaitingForStartAlignmentCommand)
                        return Visibility.Visible;
                    else
                        return Visibility.Collapsed;
                }
                else
                    return Visibility.Collapsed;
            }

            if (BLConsts.eCpeStates.NotResponding == currentCpeState
                || BLConsts.eCpeStates.Connected == currentCpeState)
                return Visibility.Collapsed;
            else
            {
                // For example, a state other than NotResponding or Connected gives Collapsed while
                // alignment is Aligning, and Visible in every other alignment state.
                if (currentAlignmentState != AlignmentStates.Aligning)
                    return Visibility.Visible;
                else
                    return Visibility.Collapsed;
            }
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            // Throwing here limits this converter to one-way bindings.
            throw new NotImplementedException();
        }

        #endregion
    }
}
