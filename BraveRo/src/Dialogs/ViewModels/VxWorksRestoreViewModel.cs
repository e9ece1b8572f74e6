/*
 * Restores a whole backup file onto a device through a backup/restore helper created in restore
 * mode. Picking a file passes its path to the helper and shows the release the helper reports; Run
 * is enabled only for a file with a usable release. The helper drives the rest through events: it
 * asks whether to continue and keep licenses, shows validation errors, may open
 * ConfigurationRestoreViewModel with its backup configuration, and reports the final status. All
 * four handlers are detached on deactivation.
 */
using System;
using System.Diagnostics;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.SwuAPI;
using BraveRo.Helpers;
using BraveRo.Dialogs.ViewModels.ConfigurationRestore;
namespace BraveRo.Dialogs.ViewModels
{
    public class VxWorksRestoreViewModel : RestoreViewModelBase
    {
        #region fields
        private IBackupRestoreHelper _restoreHelper;

        #endregion
        /// <summary>
        /// Passed unchanged to RestoreData when Run is pressed.
        /// </summary>
        public bool FullRestore { get; set; }
        public VxWorksRestoreViewModel(IRestorable deviceToRestore, bool isFullRestore)
            : base(deviceToRestore)
        {
            FullRestore = isFullRestore;

            // Created and subscribed in the constructor, so helper events arrive from construction
            // until deactivation.
            InitBackupRestore();

      
        }
        protected override void OnActivate()
        {
            base.OnActivate();
            DisplayName = "Restore";
        }

        #region propeties
        protected override bool CanRestore
        {
            // A file must be chosen and the release text must be non-empty and not
            // RestoreFileCorrupted. For example, a chosen file whose release comes back as
            // RestoreFileCorrupted leaves Run disabled.
            get { return (!String.IsNullOrEmpty(FileToRestore) && !String.IsNullOrEmpty(AvailableRelease) && AvailableRelease != GlobalResource.RestoreFileCorrupted); }
        }
        #endregion
        #region commands
        protected override void RestoreCommand()
        {
            IsBusy = true;
            BusyText = "Restoring...";
            NotifyOfPropertyChange(() => BusyText);
            // IsBusy is cleared later by the finish or open-window handlers, not here.
            _restoreHelper.RestoreData(FullRestore);
        }
        #endregion



        protected override void ProcessFileForRestore(string fileName)
        {
            FileToRestore = fileName;
            _restoreHelper.FileToRestore = fileName;
            // The helper is given the path before the release data is requested from it.
            AvailableRelease = _restoreHelper.GetBackupReleaseData();
        }

        protected override string FileFilter
        {
            get { return "Backup files|*.backup"; }
        }

        protected override void OnDeactivate(bool close)
        {
            Dispose();
            base.OnDeactivate(close);
        }
        #region backup\restore helper


        private void InitBackupRestore()
        {
            // Reuses an existing helper rather than creating another.
            if (_restoreHelper == null)
            {
                _restoreHelper = IoC.Get<ISwuStandAloneProvider>().DeviceBackupRestoreHelper(_deviceToRestore,
                                                                                   GlobalConsts.BackupRestoreModes
                                                                                       .RestoreFull);
            }


            _restoreHelper.OnFinishBackupRestore += RestoreHelperOnFinishedAction;
            _restoreHelper.OnStartFtpRestore += RestoreHelperOnStartFtpRestore;
            _restoreHelper.OnOpenRestoreWindow += RestoreHelperOnOpenRestoreWindow;
            _restoreHelper.OnValidationMessage += RestoreHelperOnValidationMessage;

        }

        /// <summary>
        /// Raised before the FTP restore starts. The release fills the placeholder in errorMsg, and
        /// a "Keep Licenses" option is shown only when askToKeepLicenses is true. Both answers go
        /// back to the helper: KeepLicense from that option, and IsCanceled for any answer but Yes.
        /// </summary>
        private void RestoreHelperOnStartFtpRestore(string errorMsg, string release, bool askToKeepLicenses)
        {
            var keepLicense = string.Empty;
            if(askToKeepLicenses)
            {
                keepLicense = "Keep Licenses";
            }
            bool keepLicences;
            var dlgResult = MessageBoxViewModel.Show(string.Format(errorMsg + Environment.NewLine + (GlobalResource.genMsg_IF_CONTINUE), release),
                                  out keepLicences,keepLicense,
                                  GlobalConsts.SeltaVelName, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes;
                
            _restoreHelper.KeepLicense = keepLicences;
            _restoreHelper.IsCanceled = !dlgResult;
        }

        private void RestoreHelperOnValidationMessage(string msg)
        {
            MessageBoxViewModel.Show(msg, GlobalConsts.SeltaVelName, MessageBoxButton.OK, MessageBoxImage.Error);
        }

        private void FinishBackupRestore()
        {
            IsBusy = false;
        }
        /// <summary>
        /// Clears busy, then for an IDevice opens or shows the configuration restore window with
        /// the helper's BackupConfiguration. Exceptions are logged and not rethrown.
        /// </summary>
        private void RestoreHelperOnOpenRestoreWindow()
        {
            try
            {
                FinishBackupRestore();
                var device = _deviceToRestore as IDevice;
                if (device != null)
                    IoC.Get<IWindowFactory>().CreateOrShowWindow<ConfigurationRestoreViewModel>(device, null, _restoreHelper.BackupConfiguration);

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void ClearBackupRestoreHelper()
        {
            if (_restoreHelper == null)
                return;
            _restoreHelper.OnFinishBackupRestore -= RestoreHelperOnFinishedAction;
            _restoreHelper.OnStartFtpRestore -= RestoreHelperOnStartFtpRestore;
            _restoreHelper.OnOpenRestoreWindow -= RestoreHelperOnOpenRestoreWindow;
            _restoreHelper.OnValidationMessage -= RestoreHelperOnValidationMessage;
            _restoreHelper = null;
        }

        private void RestoreHelperOnFinishedAction(BackupRestoreStatus status)
        {
            IsBusy = false;

            var restorableDevice = _deviceToRestore as IDeviceForSwu;

            var restoreStatus = status;

            // On a two-step-reset device, RestoreSuccessfulResetNeeded is turned into
            // RestoreSuccessfulResetTriggered after SetReset, so the message shows that a reset
            // was already started.
            if (restorableDevice != null && restorableDevice.TwoStepResetSupported && status == BackupRestoreStatus.RestoreSuccessfulResetNeeded)
            {
                restoreStatus = BackupRestoreStatus.RestoreSuccessfulResetTriggered;
                restorableDevice.SetReset();
            }

            RestoreViewModelHelper.DisplayBackupRestoreStatusMessage(restoreStatus);

            // For any IDeviceForSwu device, the application shuts down after the status message.
            if (restorableDevice != null)
            {
                Application.Current.Shutdown();
            }
        }
        #endregion
        #region IDisposable
        /// <summary>
        /// Called from OnDeactivate before the base deactivation raises OnClose.
        /// </summary>
        private void Dispose()
        {
            ClearBackupRestoreHelper();
        }
        #endregion
    }
}
