/*
 * Chooses a Visibility for each part of a link-status display from a CPE state and an alignment
 * state, with the string converter parameter naming the part. "Connecting" is visible only while
 * the CPE is NotResponding. "Connected" is visible once the CPE responds and alignment has moved
 * past the start-command states. "RssPresenter" is visible once the CPE responds while alignment
 * is still in those states. Every other case yields Hidden, which keeps the element's layout
 * space.
 */
using System;
using System.Windows;
using System.Windows.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.AntennaAlignment;
using BLConsts = WmuxCommonCS.BLConsts;

namespace VelmeVan.Converters
{
    class LinkStatusVisibilityConverter : IMultiValueConverter
    {
        #region Methods

        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string ïsInverserValue = (string)parameter;
            // Type checks are used instead of casts, so unset or wrongly typed binding values give
            // Hidden rather than an exception.
            if ((values[0] is BLConsts.eCpeStates) == false)
                return Visibility.Hidden;
            if ((values[1] is AlignmentStates) == false)
                return Visibility.Hidden;
            BLConsts.eCpeStates CurrentCpeState = (BLConsts.eCpeStates)values[0];
            AlignmentStates CurrentAlignmentState = (AlignmentStates)values[1];
            if (ïsInverserValue.Equals("Connecting"))
            {
                if (CurrentCpeState != BLConsts.eCpeStates.NotResponding)
                    return Visibility.Hidden;
                else
                    return Visibility.Visible;
            }
            if (ïsInverserValue.Equals("Connected"))
            {
                if (CurrentCpeState != BLConsts.eCpeStates.NotResponding)
                {
                    // For example, a responding CPE in GettingStartCommand hides "Connected" and
                    // shows "RssPresenter", so the two are never visible for the same pair of
                    // states.
                    if (CurrentAlignmentState == AlignmentStates.GettingStartCommand ||
                        CurrentAlignmentState == AlignmentStates.WaitingForStartAlignmentCommand)
                        return Visibility.Hidden;
                    else
                        return Visibility.Visible;
                }
                else
                    return Visibility.Hidden;
            }
            else if (ïsInverserValue.Equals("RssPresenter"))
            {
                if (CurrentCpeState != BLConsts.eCpeStates.NotResponding)
                {
                    if (CurrentAlignmentState == AlignmentStates.GettingStartCommand ||
                        CurrentAlignmentState == AlignmentStates.WaitingForStartAlignmentCommand)
                        return Visibility.Visible;
                }
                    // This line is reached both for a NotResponding CPE and for a responding CPE
                    // in any other alignment state.
                    return Visibility.Hidden;
            }
            // Parameter strings other than the three known names end here.
            return Visibility.Hidden;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
