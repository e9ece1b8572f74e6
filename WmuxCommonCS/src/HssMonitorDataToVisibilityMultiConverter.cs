/*
 * Decides whether an HSS monitor element is shown from three bound inputs: the operating state,
 * the sync protocol and whether the unit is an RF registration slave. The converter parameter
 * names which element is being asked about. Missing or unreadable inputs collapse the element, and
 * an RF slave on the Serial, Ghss or None protocol is collapsed before the parameter is looked at.
 */
using System;
using System.Windows;
using System.Globalization;
using System.Windows.Data;

namespace WmuxCommonCS
{
    public class HssMonitorDataToVisibilityMultiConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            // Fewer than three bound values collapse the element, and values beyond the third are
            // ignored.
            if (values.Length < 3)
            {
                return Visibility.Collapsed;
            }

            # region cast values
            GlobalConsts.eHSSOperatingStates eOpState;
            GlobalConsts.HssSyncProtocols eSyncProtocol;
            Boolean bIsRfRegSlave;
            // Enum.TryParse accepts a name or a number, so boxed enums and integers both parse. A
            // null state is read as "0", the enum's zero value, instead of collapsing.
            if (!Enum.TryParse(values[0] != null ? values[0].ToString() : "0", out eOpState))
            {
                return Visibility.Collapsed;
            }
            // Unlike the state, a null protocol collapses the element.
            if (values[1] == null)
            {
                return Visibility.Collapsed;
            }

            if (Enum.TryParse(values[1].ToString(), out eSyncProtocol))
            {
            }
            else
            {
                return Visibility.Collapsed;
            }

            // Only a boxed Boolean counts, and anything else, such as an unset binding value,
            // collapses the element.
            if (values[2] is Boolean)
            {
                bIsRfRegSlave = (Boolean)values[2];
            }
            else
            {
                return Visibility.Collapsed;
            }
            #endregion
            
            if (bIsRfRegSlave == true && (eSyncProtocol == GlobalConsts.HssSyncProtocols.Serial ||
                  eSyncProtocol == GlobalConsts.HssSyncProtocols.Ghss || eSyncProtocol == GlobalConsts.HssSyncProtocols.None))
            {
                return Visibility.Collapsed;
            }

            // A null parameter throws here.
            switch (parameter.ToString())
            {
                // The CT element shows only in the HSCCT or HSCDT states.
                case "state_ct_visibility":
                    {
                        if (eOpState == GlobalConsts.eHSSOperatingStates.Stopped)
                        {
                            return Visibility.Collapsed;
                        }

                        if (eOpState == GlobalConsts.eHSSOperatingStates.HSCCT ||
                            eOpState == GlobalConsts.eHSSOperatingStates.HSCDT)
                        {
                            return Visibility.Visible;
                        }

                        return Visibility.Collapsed;
                    }
                case "state_hsm_visibility":
                    {
                        if (eOpState == GlobalConsts.eHSSOperatingStates.Stopped)
                        {
                            return Visibility.Collapsed;
                        }

                        // The HSM element shows only in the HSM state, and every other state
                        // collapses it.
                        switch (eOpState)
                        {
                            case GlobalConsts.eHSSOperatingStates.HSM:
                                return Visibility.Visible;
                            case GlobalConsts.eHSSOperatingStates.HSCCT:
                            case GlobalConsts.eHSSOperatingStates.HSCDT:
                                {
                                    return Visibility.Collapsed;
                                }
                            default:
                                {
                                    return Visibility.Collapsed;
                                }
                        }
                    } 
                default:
                    {
                        // An unrecognized parameter returns the input array itself rather than a
                        // Visibility.
                        return values;
                    }
            }
           
        }

        /// <summary>
        /// Back-conversion ignores its input and returns a one-element array holding an empty
        /// string.
        /// </summary>
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            return new object[] { string.Empty };
        }
    }
}
