/*
 * Builds the window title text from the working mode and the application state. A mode title is
 * produced only while the state is one of the three data download or upload states. Every other
 * state, and any mode outside Surveyor, Installation and Viewer, yields an empty string. The first
 * value must be an FtaModes and the second an FtaApplicationStates, or the casts throw.
 */
using System;
using System.Windows;
using System.Windows.Data;
using WmuxDALIntefaces.Fta;


namespace VelmeVan.Converters
{
    /// <summary>
    /// Converter for application title, based on working mode and application state
    /// </summary>
    public class AppWorkingModeToTitleConverter : IMultiValueConverter
    {
        /// <summary>
        /// These three literals are the only non-empty results the converter can return, one per
        /// mode.
        /// </summary>
        private const string SURVEYOR_MODE = "Surveyor Mode";
        private const string INSTALLATION_MODE = "Installation Mode";
        private const string VIEWER_MODE = "Viewer Mode";

        #region IMultiValueConverter Members

        /// <summary>
        /// Converts working mode and application state to the title text
        /// </summary>
        /// <param name="values">Working mode and application state</param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var mode = (FtaModes)values[0];
            var state = (FtaApplicationStates)values[1];
            // The state decides first whether any title is shown; the mode only chooses which
            // title.
            switch (state)
            {
                case FtaApplicationStates.DataDownloaded:
                case FtaApplicationStates.DataUploadToCloud:
                case FtaApplicationStates.DataUploadToDevice:
                {
                    // A mode matching none of these cases leaves the inner switch without
                    // returning and reaches the break below.
                    switch (mode)
                    {
                        case FtaModes.Surveyor:
                            return SURVEYOR_MODE;
                        case FtaModes.Installation:
                            return INSTALLATION_MODE;
                        case FtaModes.Viewer:
                            return VIEWER_MODE;
                    }
                }
                    
                    // Reached only from the three data states when the mode had no case; control
                    // then goes on to the empty-string return after the switch.
                    break;

                default:
                    return string.Empty;
            }
            
            return string.Empty;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
