/*
 * Chooses the restore view model for a device and reports backup or restore results.
 * GetRestoreViewModel first sorts devices into Ulc and other kinds. For Ulc devices it picks the
 * VxWorks model only for a non-config restore on an SNMP-based device that has two-step reset but
 * no version support for full backup restore. DisplayBackupRestoreStatusMessage turns a status
 * into text and an icon through one converter and shows a message box.
 */
using System.Windows;
using WmuxCommonCS;
using WmuxDALCommon.Converters;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.SwuAPI;
using BraveRo.Dialogs.ViewModels;
using BraveRo.Dialogs.ViewModels.ConfigurationRestore;

namespace BraveRo.Helpers
{
    public class RestoreViewModelHelper
    {
        public static RestoreViewModelBase GetRestoreViewModel(IRestorable deviceToRestore, bool fromConfig, bool fullRestore)
        {
            if (IsUlcDevice(deviceToRestore))
            {
                if (UseVxWorksViewModelForUlc(deviceToRestore, fromConfig))
                    return new VxWorksRestoreViewModel(deviceToRestore, false);
                return new UlcRestoreViewModel((ILinuxBackupRestore)deviceToRestore);
            }
            return new VxWorksRestoreViewModel(deviceToRestore, fullRestore);

        }
        public static void DisplayBackupRestoreStatusMessage(BackupRestoreStatus status)
        {
            UpgradeStateToMessageConverter converter = new UpgradeStateToMessageConverter();
            // The same converter returns either the text or the icon, depending on the parameter
            // string. A null or empty message means no box is shown.
            string message = (string)converter.Convert(status, null, "msg", null);
            MessageBoxImage messageBoxImage = (MessageBoxImage)converter.Convert(status, null, "icon", null);
            if (!string.IsNullOrEmpty(message))
                MessageBoxViewModel.Show(message, GlobalConsts.SeltaVelName, MessageBoxButton.OK, messageBoxImage);
        }

        #region private helper methods
        private static bool IsUlcDevice(IRestorable deviceToRestore)
        {
            if (deviceToRestore is IDeviceForSwu)
            {
                return deviceToRestore is ISwuDeviceUlc;
            }
            
            // A device that is not IDeviceForSwu must implement IDevice, or device is null on the
            // next line.
            var device = deviceToRestore as IDevice;

            return device.IsUlcProduct;
        }

        private static bool UseVxWorksViewModelForUlc(IRestorable deviceToRestore, bool fromConfig)
        {
            var device = deviceToRestore as SwuSnmpBasedDeviceBase;

            return !fromConfig && device!= null && device.TwoStepResetSupported && !device.Support.FullBackupRestoreSupportedByVer;
        }

        #endregion

    }
}
