/*
 * Maps the security sync type enum to its localized label and back, comparing against the same
 * GlobalResource strings in both directions. Null input logs a warning and shows an empty string.
 * Any unlisted enum value displays as the Regular label.
 */
using System;
using System.Windows.Data;
using WmuxCommonCS;

namespace BraveRo.Converters
{
    public class SecuritySyncTypesConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value == null)
            {
                ErrorLogger.addToLog("SecuritySyncTypesConverter recievied null value or parameter.", string.Empty, LogLevel.Warning);
                return string.Empty;
            }

            // The cast throws for a value of another type, and only null is caught above.
            switch ((GlobalConsts.SecuritySyncTypes)value)
            {
                case GlobalConsts.SecuritySyncTypes.Regular:
                    return GlobalResource.SecuredSyncType_Regular;
                case GlobalConsts.SecuritySyncTypes.NetworkID:
                    return GlobalResource.SecuredSyncType_NetworkId;
                default:
                    return GlobalResource.SecuredSyncType_Regular;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The comparison is exact and case-sensitive, so the bound text must be one of the two
            // labels that Convert produces.
            string strValue = value as string;

            if (strValue.Equals(GlobalResource.SecuredSyncType_Regular))
            {
                return GlobalConsts.SecuritySyncTypes.Regular;
            }
            else if (strValue.Equals(GlobalResource.SecuredSyncType_NetworkId))
            {
                return GlobalConsts.SecuritySyncTypes.NetworkID;
            }
            else
            {
                // Unmatched text is logged as a warning naming the Regular label before returning.
                ErrorLogger.addToLog(
                    string.Format("SecuritySyncTypesConverter converter, problem converting back the value. Value option not found. Returning {0} as default.", GlobalResource.SecuredSyncType_Regular),
                    string.Empty, LogLevel.Warning);
                return GlobalResource.SecuredSyncType_Regular;
            }
        }
    }
}
