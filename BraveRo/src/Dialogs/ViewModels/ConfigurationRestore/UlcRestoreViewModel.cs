/*
 * Dialog view model for restoring a device's configuration from a backup. Devices that are
 * SwuDeviceUlcBase and report FullBackupRestoreSupported take the full path: the constructor loads
 * restore metadata, restoring asks for confirmation and resets the device, and stored restore data
 * can be cleared. Other devices validate restore data at construction and restore directly through
 * RestoreData. Device calls report back through callbacks that parse a comma-separated message
 * into AvailableRelease, DateAndTime and _isReleaseValid, which gate CanRestore and CanClear.
 * Deactivating the dialog releases the device's backup/restore resources.
 */
using Caliburn.Micro;
using LogoFX.Infra;
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;

namespace BraveRo.Dialogs.ViewModels.ConfigurationRestore
{
    public class UlcRestoreViewModel : RestoreViewModelBase
    {
        /// <summary>
        /// Same device that is passed to the base, kept under its interface type so this class can
        /// call its backup/restore methods.
        /// </summary>
        private ILinuxBackupRestore _device;

        public UlcRestoreViewModel(ILinuxBackupRestore device)
            : base(device)
        {
            _device = device;

            // Full-restore devices only read metadata here, with no busy indicator. Other devices
            // start validation and stay busy until the callback clears IsBusy.
            if (FullBackupRestoreSupportedForDevice())
            {
                _device.GetRestoreMetadata(UlcValidateRestoreCallbackAction);
            }
            else
            {
                _device.ValidateRestoreData(null, UlcValidateRestoreCallbackAction);
                IsBusy = true;
                BusyText = "Validating Restore...";
            }
        }

        protected override void OnActivate()
        {
            base.OnActivate();
            DisplayName = "Restore";
        }

        /// <summary>
        /// Any deactivation, closing or not, releases the backup/restore resources before the base
        /// runs.
        /// </summary>
        protected override void OnDeactivate(bool close)
        {
            Dispose();
            base.OnDeactivate(close);
        }

        protected override bool CanRestore
        {
            get { return _isReleaseValid; }
        }

        public bool IsDuoFeatVisible
        {
            get { return FullBackupRestoreSupportedForDevice(); }
        }

        public ICommand ClearRestoreCommand
        {
            get
            {
                // The command's availability comes from CanClear.
                return ActionCommand.When(() => CanClear).Do(ClearRestoreData);
            }
        }

        public bool CanClear
        {
            get 
            { 
                // Clearing needs a valid parsed release, a non-empty release text and no operation
                // in progress.
                return _isReleaseValid && !string.IsNullOrEmpty(AvailableRelease) && !IsBusy; 
            }
        }

        protected override void RestoreCommand()
        {
            if (!FullBackupRestoreSupportedForDevice())
            {
                bool preserveIpSetting;
                // Cancel aborts the restore. Yes preserves IP settings and No does not.
                if (GetPreserveIpSettingFromMsgBox(out preserveIpSetting))
                {
                    IsBusy = true;
                    BusyText = "Restoring...";
                    NotifyOfPropertyChange(() => BusyText);
                    // we run this on a new thread
                    new Action(() => 
                    {
                        // RestoreData runs through delegate BeginInvoke on a thread-pool thread,
                        // so the UI stays responsive. Its result arrives through
                        // UlcRestoreCallbackAction.
                        _device.RestoreData(UlcRestoreCallbackAction, null, preserveIpSetting);
                    }).BeginInvoke(null, null);
                }
            }
            else
            {
                //now that he can restore only from the restore metadata we should make sure we have something to restore from.
                RestoreCommandForDuo();
            }
        }

        private void RestoreCommandForDuo()
        {
            // With no available release there is nothing to restore from, so an information box is
            // shown and nothing else happens.
            if (string.IsNullOrEmpty(AvailableRelease))
            {
                MessageBoxViewModel.Show(WmuxCommonCS.GlobalResource.NoRestoreData, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButton.OK, MessageBoxImage.Information, false, null);
                return;
            }
            else
            {
                // Asking for confirmation.
                if (MessageBoxViewModel.Show(WmuxCommonCS.GlobalResource.genMsg_WmuxBTF_RESET_WithQuestion, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButton.YesNo, MessageBoxImage.Question, false, null) == MessageBoxResult.Yes)
                {
                    // On these devices the restore is carried out by resetting the device, and the
                    // dialog closes right after SetReset is called.
                    SwuDeviceUlcBase restoreDevice = _device as SwuDeviceUlcBase;
                    if (restoreDevice != null)
                    {
                        restoreDevice.SetReset();
                        CloseDialog();
                    }
                }
            }
        }

        private void ClearRestoreData()
        {
            if (FullBackupRestoreSupportedForDevice())
            {
                if (MessageBoxViewModel.Show(WmuxCommonCS.GlobalResource.CancelRestoreWarning, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButton.YesNo, MessageBoxImage.Question, false, null) == MessageBoxResult.Yes)
                {
                    CancelDeviceRestore();
                }
            }
        }

        private void CancelDeviceRestore()
        {
            // The busy state is set on the calling thread before the background call.
            // CancelRestoreFinishedAction clears it again through UpdateMetadataProperties.
            IsBusy = true;
            BusyText = "Clearing restore data...";
            NotifyOfPropertyChange(() => BusyText);
            new Action(() =>
            {
                _device.CancelRestore(CancelRestoreFinishedAction);

            }).BeginInvoke(null, null);
        }

        protected override void ProcessFileForRestore(string fileName)
        {
            // Defaults to true so devices without full restore upload without being asked.
            // Full-restore devices are asked, and Cancel stops the upload.
            bool preserveIpSetting = true;
            if (FullBackupRestoreSupportedForDevice() && !GetPreserveIpSettingFromMsgBox(out preserveIpSetting))
            {
                return;
            }
            IsBusy = true;
            BusyText = "Uploading file...";
            NotifyOfPropertyChange(() => BusyText);
            // we run this on a new thread
            new Action(() =>
            {
                // The upload reuses the validate callback, so the reply refreshes the shown
                // release rather than showing a completion box.
                _device.RestoreData(UlcValidateRestoreCallbackAction, fileName, preserveIpSetting);
            }).BeginInvoke(null, null);
        }

        protected override string FileFilter
        {
            get { return "Backup files|*.backupl"; }
        }

        private bool GetPreserveIpSettingFromMsgBox(out bool preserveIpSetting)
        {
            MessageBoxResult res = MessageBoxViewModel.Show(WmuxCommonCS.GlobalResource.PreserveIPQuestion, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButton.YesNoCancel, MessageBoxImage.Question, false, null);
            preserveIpSetting = (res == MessageBoxResult.Yes);
            return res != MessageBoxResult.Cancel;
        }

        /// <summary>
        /// Shared by the metadata read, validation and upload replies. It rebuilds the parsed state
        /// and then notifies both gates.
        /// </summary>
        private void UlcValidateRestoreCallbackAction(bool succeed, string message)
        {
            UpdateMetadataProperties(succeed, message);

            NotifyOfPropertyChange(() => CanRestore);
            NotifyOfPropertyChange(() => CanClear);
        }

        private void UlcRestoreCallbackAction(bool succeed, string message)
        {
            MessageBoxImage messageImg;
            if (succeed)
            {
                // On success the device's message is replaced by the completion text. On failure
                // the device's message is appended below the failure text.
                message = WmuxCommonCS.GlobalResource.frmCnfgMilRTMsg_RestoreCompleted;
                messageImg = MessageBoxImage.Information;
            }
            else
            {
                message = WmuxCommonCS.GlobalResource.frmCnfgMilRTMsg_RestoreFailed + Environment.NewLine + message;
                messageImg = MessageBoxImage.Error;
            }
            // Trigger a dispatch on UI thread (can't Access GUI elements from a diffrent thread)
            Dispatch.OnUiThread(() =>
            {
                // Only the message box is marshalled to the UI thread. IsBusy is set from the
                // callback's own thread right after the box is queued.
                MessageBoxViewModel.Show(message, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButton.OK, messageImg, false, null);
            });
            IsBusy = false;
        }

        private bool FullBackupRestoreSupportedForDevice()
        {
            var dev = _device as SwuDeviceUlcBase;

            // False for any other device type, which then takes the simple validate-and-restore
            // path.
            return dev != null && dev.FullBackupRestoreSupported;
        }

        private void CancelRestoreFinishedAction(bool succeed, string message)
        {
            UpdateMetadataProperties(succeed, message);

            NotifyOfPropertyChange(() => CanRestore);
            NotifyOfPropertyChange(() => CanClear);
        }

        #region helpers

        /// <summary>
        /// All metadata is reset first, so a failed call leaves the release invalid and shows the
        /// message itself as the release text. On success the message is split on commas, and a
        /// field's text after its first '=' is used.
        /// </summary>
        private void UpdateMetadataProperties(bool succeed, string message)
        {
            IsBusy = false;
            AvailableRelease = string.Empty;
            DateAndTime = string.Empty;
            _isReleaseValid = false;
            if (succeed)
            {
                //parse release
                string[] data = message.Split(new char[] { ',' });

                //if we are a duo then we need to account for a HasRF tag
                if (FullBackupRestoreSupportedForDevice())
                {
                    // When there are more than two fields, the release is the third field,
                    // otherwise the second, with semicolons removed. For example, "p=q,r=s,t=7.1;"
                    // has three fields and gives "7.1". Other devices always use the second field
                    // and keep semicolons.
                    AvailableRelease = data.Length > 2 ? data[2].Substring(data[2].IndexOf('=') + 1).Replace(";", "")
                                                         : data[1].Substring(data[1].IndexOf('=') + 1).Replace(";", "");
                }
                else
                {
                AvailableRelease = data[1].Substring(data[1].IndexOf('=') + 1);
                }

                // A date is present only when there are at least four fields, for example
                // "a=1,b=2,c=3,d=T;" gives "T".
                if (data.Length > 3)
                {
                    DateAndTime = data[3].Substring(data[3].IndexOf('=') + 1).Replace(";", "");
                }
                _isReleaseValid = true;
            }
            else
            {
                AvailableRelease = message;
            }
        }        

        private void CloseDialog()
        {
            TryClose();
        }

        /// <summary>
        /// Called on every deactivation, so the device's backup/restore resources are released
        /// whenever the dialog goes away.
        /// </summary>
        private void Dispose()
        {
            _device.CleanBackupRestoreResources();
        }

        #endregion
    }
}
