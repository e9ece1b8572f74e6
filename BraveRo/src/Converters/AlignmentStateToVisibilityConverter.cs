/*
 * Decides, from a device's alignment status, its link state and whether it supports automatic
 * realignment, whether an alignment indicator is shown and what text it carries. One multi-binding
 * drives both uses. The converter parameter "Visibility" routes to GetVisibility, "Text" routes to
 * GetText, and any other parameter yields null. Conversion runs one way only.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.AntennaAlignment;

namespace BraveRo.Converters
{
    public class AlignmentStateToVisibilityConverter : IMultiValueConverter
    {
        private const string ALIGNMENT_REQUIRED = "Alignment required";
        private const string ALIGNMENT_IN_PROCESS = "Alignment in process";

        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            // Binding order is fixed: values[0] is the status, values[1] the link state and
            // values[2] the auto-realignment flag. Each is a direct cast, so a missing or wrongly
            // typed value throws rather than falling back.
            var status = (DeviceAlignmentStatuses)values[0];
            var linkState = (BLConsts.eCpeStates) values[1];
            var autoRealignmentSupported = (bool)values[2];

            // The parameter must be a string, and the comparisons below are exact and
            // case-sensitive.
            var conveterArgument = (string) parameter;

            if(conveterArgument.Equals("Visibility"))
            {
                return GetVisibility(autoRealignmentSupported, linkState, status);
            }
            else if(conveterArgument.Equals("Text"))
            {
                return GetText(autoRealignmentSupported, status);
            }

            return null;
        }

        private object GetText(bool autoRealignmentSupported, DeviceAlignmentStatuses status)
        {
            switch(status)
            {
                case DeviceAlignmentStatuses.AlignmentRequiredFirst:
                case DeviceAlignmentStatuses.AlignmentRequiredSecond:
                    return ALIGNMENT_REQUIRED;
                case DeviceAlignmentStatuses.AlignmentInProcessFirst:
                case DeviceAlignmentStatuses.AlignmentInProcessSecond:
                case DeviceAlignmentStatuses.RealignmentInProcess:
                    // Without auto-realignment support, an in-process state is still reported as
                    // required. For example, RealignmentInProcess with false gives "Alignment
                    // required".
                    return autoRealignmentSupported ? ALIGNMENT_IN_PROCESS : ALIGNMENT_REQUIRED;
                case DeviceAlignmentStatuses.AlignmentNotRequired:
                    return string.Empty;
            }
            return string.Empty;
        }

        private object GetVisibility(bool autoRealignmentSupported, BLConsts.eCpeStates linkState, DeviceAlignmentStatuses status)
        {
            // Without auto-realignment, a device that is Unregistered or operational (with or
            // without ARQ) hides the indicator whatever its status. Any other link state falls
            // through to the status check.
            if(!autoRealignmentSupported)
            {
                switch (linkState)
                {
                    case BLConsts.eCpeStates.Unregistered:
                    case BLConsts.eCpeStates.OperationalNoArq:
                    case BLConsts.eCpeStates.OperationalArq:
                        return Visibility.Collapsed;
                }
            }
            // Every required or in-process status is Visible. AlignmentNotRequired and any other
            // value collapse.
            switch (status)
            {
                case DeviceAlignmentStatuses.AlignmentRequiredFirst:
                case DeviceAlignmentStatuses.AlignmentRequiredSecond:
                case DeviceAlignmentStatuses.AlignmentInProcessFirst:
                case DeviceAlignmentStatuses.AlignmentInProcessSecond:
                case DeviceAlignmentStatuses.RealignmentInProcess:
                    return Visibility.Visible;
                default:
                    return Visibility.Collapsed;
            }
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
