/*
 * Turns the application state and an online flag into a bool for an upload target named by the
 * converter parameter. The online flag is checked first and forces false. Otherwise each target
 * lists the states that yield false, and all other states yield true.
 */
using System;
using System.Windows;
using System.Windows.Data;
using WmuxDALIntefaces.Fta;


namespace VelmeVan.Converters
{
    public class AppStateToAllowConfigConverter : IMultiValueConverter
    {
        #region IMultiValueConverter Members

        /// <summary>
        /// Converts application state and online flag to whether uploading data is allowed
        /// </summary>
        /// <param name="values">Application state and online flag</param>
        /// <param name="targetType"></param>
        /// <param name="parameter">Upload target: "device" or "cloud"</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // ToString is called on the parameter, so a null parameter throws here.
            var type = parameter.ToString();
            var state = (FtaApplicationStates)values[0];

            var isOnline = (bool) values[1];
            // Being online overrides both the state and the target, so true here always yields
            // false.
            if ( isOnline)
                return false;
            if (type.Equals("device"))
            {
                // For "device", only Default and LogedInAsLocalUser give false; for example,
                // LogedInAsCloudUser gives true.
                if (state == FtaApplicationStates.Default || state == FtaApplicationStates.LogedInAsLocalUser)
                    return false;
                return true;
            }
            if (type.Equals("cloud"))
            {
                // "cloud" adds LogedInAsCloudUser to the states that give false, so a cloud user
                // state is allowed for device but not for cloud.
                switch (state)
                {
                    case FtaApplicationStates.Default:
                    case FtaApplicationStates.LogedInAsLocalUser:
                    case FtaApplicationStates.LogedInAsCloudUser:
                        return false;
                    default:
                        return true;
                }
            }

            // A parameter other than "device" or "cloud" gives true whenever the offline check
            // passed.
            return true;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
