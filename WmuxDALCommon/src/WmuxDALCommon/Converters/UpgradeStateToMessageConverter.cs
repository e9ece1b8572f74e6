/*
 * Turns a backup or restore outcome into what a message box needs, selected by the converter
 * parameter: "msg" gives the text and "icon" gives the MessageBoxImage. Successes get the
 * information icon and failures the hand icon. Bypass and unlisted statuses give empty text and no
 * icon, so a caller can make both calls with one status to build the box. Any other parameter
 * returns null.
 */
using System;
using System.Windows;
using System.Windows.Data;
using System.Windows.Interop;
using WmuxDALIntefaces.SwuAPI;
using WmuxCommonCS;

namespace WmuxDALCommon.Converters
{
    public class UpgradeStateToMessageConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The value must be a boxed BackupRestoreStatus, and the parameter must be non-null
            // because ToString is called on it.
            BackupRestoreStatus msgState = (BackupRestoreStatus) value;

            if (parameter.ToString().Equals("msg"))
            {
                switch (msgState)
                {
                    case BackupRestoreStatus.BackupCompleted:
                        return GlobalResource.frmCnfgMilRTMsg_BackupCompleted;
                    case BackupRestoreStatus.RestoreCompleted:
                        // A completed restore adds a second line asking for a reset, while
                        // RestoreSuccessAndReset instead adds a line saying the reset was done.
                        return GlobalResource.frmCnfgMilRTMsg_RestoreCompleted + Environment.NewLine + GlobalResource.PerformReset;
                    case BackupRestoreStatus.BackupTimeout:
                        return GlobalResource.frmCnfgMilRTMsg_BackupTimeout;
                    case BackupRestoreStatus.BackupFailed:
                        return GlobalResource.genMsgBackUpFailed;
                    case BackupRestoreStatus.BackupFailedValidationData:
                        // The two validation-data failures use literal texts rather than
                        // resources.
                        return "Failed to retrieve validation data. Backup failed.";
                    case BackupRestoreStatus.RestoreInvalidRelease:
                        return GlobalResource.genMsg_InvalidRestoreRelease;
                    case BackupRestoreStatus.RestoreFailed:
                        return GlobalResource.frmCnfgMilRTMsg_RestoreFailed;
                    case BackupRestoreStatus.RestoreFailedValidationData:
                        return "Failed to retrieve validation data. Restore failed.";
                    case BackupRestoreStatus.RestoreFileCorrupted:
                        return GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted;
                    case BackupRestoreStatus.RestoreIncorrectConfiguration:
                        return GlobalResource.RestoreConfigurationErrorRestoreToDefaults;
                    case BackupRestoreStatus.RestoreFileDoesNotBelong:
                        return GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong;
                    case BackupRestoreStatus.RestoreIncorrectBandID:
                        return GlobalResource.RestoreConfigurationErrorBandIds;
                    case BackupRestoreStatus.Bypass:
                        // Bypass yields empty text here and also falls to None in the icon switch.
                        return string.Empty;
                    case BackupRestoreStatus.RestoreSuccessAndReset:
                        return GlobalResource.frmCnfgMilRTMsg_RestoreCompleted + Environment.NewLine + GlobalResource.i3010ResetDone;
                    default:
                        return string.Empty;

                }
            }


            if (parameter.ToString().Equals("icon"))
            {
                // The icon cases mirror the message cases. A status added to the message switch
                // also needs a case here, or it is shown with no icon.
                switch (msgState)
                {
                    case BackupRestoreStatus.BackupCompleted:
                        return MessageBoxImage.Information;
                    case BackupRestoreStatus.RestoreCompleted:
                    case BackupRestoreStatus.RestoreSuccessAndReset:
                        return MessageBoxImage.Information;
                    case BackupRestoreStatus.BackupFailedValidationData:
                    case BackupRestoreStatus.RestoreInvalidRelease:
                    case BackupRestoreStatus.RestoreFailedValidationData:
                    case BackupRestoreStatus.BackupFailed:
                    case BackupRestoreStatus.BackupTimeout:
                    case BackupRestoreStatus.RestoreFailed:
                    case BackupRestoreStatus.RestoreFileCorrupted:
                    case BackupRestoreStatus.RestoreIncorrectConfiguration:
                    case BackupRestoreStatus.RestoreFileDoesNotBelong:
                    case BackupRestoreStatus.RestoreIncorrectBandID:
                        // In WPF, MessageBoxImage.Hand has the same underlying value as Error and
                        // Stop.
                        return MessageBoxImage.Hand;
                    default:
                        return MessageBoxImage.None;
                }
            }

            return null;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
