/*
 * Maps an alignment state to true or false for one group of states, named by the binding's
 * converter parameter. An unknown group name, or a state outside the named group, yields false.
 */
using System;
using System.Windows;
using System.Windows.Data;
using WmuxDALIntefaces.AntennaAlignment;
namespace VelmeVan.Converters
{
     
    public class AlignmentStatusBooleanConverer : IValueConverter
    {

        public AlignmentStatusBooleanConverer()
        {
        }
        #region IValueConverter Members

        /// <summary>
        /// Converts ViewModel.State to Boolean 
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The parameter must be a string; a null parameter makes the Equals calls below throw.
            var group = (string)parameter;
            var state = (AlignmentStates)value;
            // When a group matches but its state does not, control falls through the later group
            // checks, which cannot match, and ends at false. For example, "LookForSector" with
            // Sweep returns false.
            if (group.Equals("LookForSector"))
            {
                if(state == AlignmentStates.Default || state == AlignmentStates.LookingForSector )
                    return true;
            }
            if (group.Equals("Evaluate"))
            {
                // For example, "Evaluate" with GoingToBest returns true, and with LookingForSector
                // returns false.
                if (state == AlignmentStates.Sweep || state == AlignmentStates.GoingToBest || state == AlignmentStates.ModelBestLook)
                    return true;
            }
            
            if (group.Equals("MoveToBest"))
                return state == AlignmentStates.GoingToMove2Best;

            

            if (group.Equals("LockAntenna"))
                return state == AlignmentStates.MoveToLocked;

            
            return false;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
     
}
