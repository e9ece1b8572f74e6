/*
 * Turns 1588 TC or SyncE performance-state enums into display text. The binding's converter
 * parameter picks which enum value is cast to, so it must match the bound property's type. A null
 * parameter gives an empty string. An unrecognized parameter gives null. The two branches handle
 * unlisted values differently: the TC switch has no default, so an unlisted TC value falls through
 * and returns null. An unlisted SyncE value returns "Not Supported".
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace WmuxCommonCS
{
    public class SyncServicePerformanceConverter : IValueConverter
    {
        /// <summary>
        /// Converts performance state enums to display strings.
        /// </summary>
        public Object Convert(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            // With no parameter there is no way to pick the enum type, so the value is never
            // inspected.
            if (parameter == null)
            {
                return String.Empty;
            }

            // The match is exact and case-sensitive; e.g. "TC perf state" will not match and ends
            // in null.
            if (parameter.ToString().Equals("tc perf state"))
            {
                switch ((BLConsts.SyncSrv1588TcPerfStates)value)
                {
                    // None shares the N/A label with NotApplicable.
                    case BLConsts.SyncSrv1588TcPerfStates.None: 
                    case BLConsts.SyncSrv1588TcPerfStates.NotApplicable:
                        return "N/A";
                    case BLConsts.SyncSrv1588TcPerfStates.NotSupported:
                        return "Not Supported";
                    case BLConsts.SyncSrv1588TcPerfStates.High:
                        return "High";
                    case BLConsts.SyncSrv1588TcPerfStates.Low:
                        return "Low";
                }
            }

            if (parameter.ToString().Equals("synce perf state"))
            {
                switch ((BLConsts.SyncSrvSyncEPerfStates)value)
                {
                    case BLConsts.SyncSrvSyncEPerfStates.None:
                    case BLConsts.SyncSrvSyncEPerfStates.NotApplicable:
                        return "N/A";
                    case BLConsts.SyncSrvSyncEPerfStates.NotSupported:
                        return "Not Supported";
                    case BLConsts.SyncSrvSyncEPerfStates.High:
                        return "High";
                    case BLConsts.SyncSrvSyncEPerfStates.Low:
                        return "Low";
                    case BLConsts.SyncSrvSyncEPerfStates.Holdover:
                        return "Hold Over";
                    case BLConsts.SyncSrvSyncEPerfStates.Failure:
                        return "Failure";
                    case BLConsts.SyncSrvSyncEPerfStates.RefClk:
                        return "Reference Clock";
                    // Any SyncE state not listed above, including values added to the enum later,
                    // is shown as "Not Supported".
                    default:
                        return "Not Supported";
                }
            }

            // should not reach here, but if it does return null
            return null;
        }

        /// <summary>
        /// Back conversion is not supported; always returns null.
        /// </summary>
        public Object ConvertBack(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            return null;  
        }
    }
}
