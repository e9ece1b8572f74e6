/*
 * Decides whether an aiming element is visible from three bound values: a bool needle-display
 * flag, an aim state and an alignment state. Most alignment states hide the element.
 * GoingToMove2Best follows the flag alone. The sweep and best-look states also show it when the
 * aim state is anything other than Self.
 */
using System;
using System.Windows;
using System.Windows.Data;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Converters
{
    public class AimingElementBoolToHideConverter:IMultiValueConverter
    {
        #region IMultiValueConverter Members

        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Only values[1] and values[2] are type-checked before casting, and values[0] must
            // already be a bool or the cast below throws. The array must hold at least three
            // entries.
            if (!(values[1] is AimStates) || !(values[2] is AlignmentStates))
                return null;

            var displayNeedle = (bool)values[0];
            var aimState = (AimStates)values[1];
            switch ((AlignmentStates)values[2])
            {
                case AlignmentStates.Default:
                case AlignmentStates.NoMeasurements:
                case AlignmentStates.FTACalibration:
                case AlignmentStates.MoveToLocked:
                case AlignmentStates.AlignmentDone:
                case AlignmentStates.SectorFoundRecordData:
                case AlignmentStates.LookingForSector:
                    return Visibility.Hidden;


                case AlignmentStates.GoingToMove2Best:
                    // This state is shown only on request: true gives Visible, false gives Hidden.
                    return displayNeedle?Visibility.Visible:Visibility.Hidden;
                    

                case AlignmentStates.Sweep:
                case AlignmentStates.GoingToBest:
                case AlignmentStates.ModelBestLook:
                    // For example, aimState Self with displayNeedle false gives Hidden, while Self
                    // with true gives Visible. Any other aim state gives Visible whatever the flag
                    // is.
                    return (aimState != AimStates.Self)|| displayNeedle  ? Visibility.Visible : Visibility.Hidden;


                default:

                    return Visibility.Hidden;
            }
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
