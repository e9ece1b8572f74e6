/*
 * Lets the user pick which features of a backup configuration to restore onto a device, then runs
 * a safety backup, the restore and an optional rollback. When the view loads, each feature of the
 * backup is marked either enabled and selected or not supported, and the list is wrapped in a
 * FeatureDataViewModel for display. Running the command asks for confirmation, backs up the device
 * on a worker thread through a backup/restore helper, and starts the provider's restore only after
 * that backup returns. If the restore's messages report failures, the user may roll back through
 * the same helper, whose finish event then closes the dialog. IsBusy blocks closing while work is
 * in progress.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.SwuAPI;
namespace BraveRo.Dialogs.ViewModels.ConfigurationRestore
{
    public class ConfigurationRestoreViewModel : Screen, IMultiWindowItem
    {
        private IList<IFeature> _featuresItems;
        private FeatureDataViewModel _featureData;
        /// <summary>
        /// The constructor uses an explicit cast, so a device that does not implement IRestorable
        /// throws InvalidCastException there.
        /// </summary>
        private readonly IRestorable _deviceToRestore;
        /// <summary>
        /// Taken from the data layer in IoC; its Messages list is cleared before each run and
        /// scanned for "Failed" after the restore.
        /// </summary>
        private readonly IConfigurationUploadProvider _configurationProvider;
        private readonly IBackupConfiguration _backupConfiguration;

        private bool _isBusy;
        private bool _restoreButtonDisable;
        /// <summary>
        /// Created for each run in BackupDevice and kept after the safety backup so RollBack can
        /// use it; ClearBackupRestoreHelper detaches and nulls it.
        /// </summary>
        private IBackupRestoreHelper _backupRestoreHelper;

        /// <summary>
        /// CanClose asks the window factory to close this window only when IsKey is true.
        /// </summary>
        private WindowKey _windowKey;

        private bool _isOnTop;


        public IList<IFeature> FeaturesItems
        {
            get { return _featuresItems; }
            set
            {
                _featuresItems = value;
                NotifyOfPropertyChange(() => FeaturesItems);
            }
        }

        public FeatureDataViewModel FeatureData
        {
            get { return _featureData; }
            set
            {
                if (_featureData == value)
                    return;

                _featureData = value;
                NotifyOfPropertyChange(() => FeatureData);
            }
        }

        /// <summary>
        /// Plain auto-property with no notification, so the code raises the BusyText change itself
        /// after setting it.
        /// </summary>
        public string BusyText { get; set; }

        public bool RestoreButtonDisable
        {
            get { return _restoreButtonDisable; }
            set
            {
                _restoreButtonDisable = value;
                NotifyOfPropertyChange(() => RestoreButtonDisable);
            }
        }

        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }
        public bool IsOnTop
        {
            get
            {
                return _isOnTop;
            }
            protected set
            {
                _isOnTop = value;
                NotifyOfPropertyChange(() => IsOnTop);
            }
        }

        public ConfigurationRestoreViewModel(IDevice device, WindowKey key, IBackupConfiguration backupConfiguration)
        {
            _deviceToRestore = (IRestorable)device;
            _windowKey = key;
            _configurationProvider = IoC.Get<IDataAccess>().DataLayer.ConfigurationUploadProvider;
            _backupConfiguration = backupConfiguration;

        }

        public ICommand RunCommand
        {
            get
            {
                // Enabled only while at least one feature of the backup is selected; an empty
                // feature list leaves it disabled. The check reads _backupConfiguration.Features
                // directly.
                return ActionCommand.When(() => _backupConfiguration.Features.Any(feature => feature.IsSelected))
                                .Do(RestoreCommnad);
            }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(TryClose); }
        }

        protected override void OnActivate()
        {
            base.OnActivate();
            DisplayName = "Configuration Restore";
        }

        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);
            // If the device is not an IDevice, the method logs and returns, so no feature states
            // are set and FeatureData stays null.
            if (!(_deviceToRestore is IDevice))
            {
                GlobalMethods.Log("ERROR in Loading ConfigurationRestoreViewModel");
                return;
            }

            // Read once and passed to every feature's version check.
            int agentVersion = ((IDevice)_deviceToRestore).Support.AgentVersion;
            foreach (var feature in _backupConfiguration.Features)
            {
                // A feature is offered only when both its own check against the device and the
                // provider's version check pass; otherwise it is disabled, deselected and labelled
                // N/A / Not Supported.
                if (feature.Validate((IDevice)_deviceToRestore) && _configurationProvider.ValidateFeatureVersion(feature, agentVersion))
                {
                    feature.IsEnabled = true;
                    feature.IsSelected = true;
                    feature.Status = string.Empty;

                    // The system feature passes the checks but is locked as selected and disabled,
                    // so it is always part of the restore and cannot be deselected.
                    if (feature.Name.Equals(GlobalResource.SystemFeatureTitle))
                    {
                        feature.IsEnabled = false;
                        feature.IsSelected = true;
                        feature.Errors = "Mandatory";
                    }
                }
                else
                {
                    feature.IsEnabled = false;
                    feature.IsSelected = false;
                    feature.Status = "N/A";
                    feature.Errors = "Not Supported";
                }
            }

            // Built after the loop so the view shows the states just set.
            FeatureData = new FeatureDataViewModel(_backupConfiguration.Features);

            RestoreButtonDisable = false;

        }

        protected override void OnDeactivate(bool close)
        {
            Dispose();
            base.OnDeactivate(close);
        }

        public override void CanClose(Action<bool> callback)
        {
            // While busy, the method shows a message and returns without invoking the callback, so
            // the close does not go ahead.
            if (IsBusy)
            {
                MessageBoxViewModel.Show(GlobalResource.WindowCannotBeClosedWhileRestoreProcess, DisplayName);
                return;
            }

            // This runs after the busy check, so the factory window close and the helper detach
            // happen only when the close is allowed.
            if (_windowKey.IsKey)
            {
                IoC.Get<IWindowFactory>().CloseWindow(_windowKey);
                ClearBackupRestoreHelper();
            }
            base.CanClose(callback);
        }

        private void RestoreCommnad()
        {
            // Nothing runs unless the user answers Yes.
            if (MessageBoxViewModel.Show(string.Format(GlobalResource.NewConfiguratiobRestore + Environment.NewLine +
                                                       GlobalResource.genMsg_IF_CONTINUE),
                                         GlobalConsts.SeltaVelName, MessageBoxButton.YesNo, MessageBoxImage.Question) != MessageBoxResult.Yes)
            {
                return;
            }

            // Blanks every status except N/A and resets the provider's messages, so the later
            // "Failed" scan sees only this run's output.
            ClearPreviousStates();

            IsBusy = true;
            RestoreButtonDisable = true;
            BusyText = "Preparing Backup...";
            NotifyOfPropertyChange(() => BusyText);


            // BackupDevice runs on a thread-pool thread through the delegate's BeginInvoke, and
            // the completion callback runs there too. Restore therefore starts only after the
            // backup returns without throwing; an exception clears the busy flags, shows its
            // message on the UI thread and skips the restore.
            var backupaAync = new Action(BackupDevice);
            backupaAync.BeginInvoke(ar =>
                {
                    try
                    {
                        backupaAync.EndInvoke(ar);
                    }
                    catch (Exception ex)
                    {
                        GlobalMethods.Log(ex.Message);
                        IsBusy = false;
                        RestoreButtonDisable = false;
                        Dispatch.BeginOnUiThread(() => MessageBoxViewModel.Show(ex.Message, "MessageBox"));
                        return;
                    }
                    Restore();
                }, null);
        }

        private void Restore()
        {

            if (_backupConfiguration == null)
                return;
            BusyText = "Restoring...";
            NotifyOfPropertyChange(() => BusyText);
            // The provider calls back with the result. An error only shows its description;
            // otherwise any provider message containing "Failed" sets FinishedWithErrors and
            // offers a rollback, and if there is none the text becomes FinishedSuccessfully.
            _configurationProvider.NewRestore(_deviceToRestore as IDevice, _backupConfiguration
                , result =>
                      {
                          if (result.Error != null)
                          {
                              Dispatch.BeginOnUiThread(() => MessageBoxViewModel.Show(result.Error.Description, "MessageBox"));
                          }
                          else if (_configurationProvider.Messages.Any(msg => msg.Contains("Failed")))
                          {
                              BusyText = GlobalResource.FinishedWithErrors;
                              // The rollback question is shown on the UI thread. A Yes sets busy
                              // again and runs RollBack on a worker, and ResetDevice is called
                              // when that worker returns.
                              Dispatch.BeginOnUiThread(() =>
                              {
                                  if (MessageBoxViewModel.Show(GlobalResource.RestoreRollbackMsg, "Rollback", MessageBoxButton.YesNo) == MessageBoxResult.Yes)
                                  {
                                      IsBusy = true;
                                      var rollbackasync = new Action(RollBack);
                                      rollbackasync.BeginInvoke(
                                          ar => { ResetDevice(); }, null);
                                  }
                              });
                          }
                          else
                          {
                              BusyText = GlobalResource.FinishedSuccessfully;
                          }
                          // Reached after whichever branch ran.
                          IsBusy = false;
                      });
        }

        private void RollBack()
        {
            BusyText = GlobalResource.RollbackInProcess;
            NotifyOfPropertyChange(() => BusyText);
            // Uses the helper created for the safety backup, so its finish event reports the
            // rollback outcome to BackuprestoreFinishedAction.
            _backupRestoreHelper.RollBack();
        }

        private void InitBackupRestore()
        {
            // A new helper in full-backup mode for each run; the subscription is removed in
            // ClearBackupRestoreHelper, at the end of a rollback or on close.
            _backupRestoreHelper = IoC.Get<ISwuStandAloneProvider>().DeviceBackupRestoreHelper(_deviceToRestore,
                                                                                   GlobalConsts.BackupRestoreModes
                                                                                       .FullBackup);

            _backupRestoreHelper.OnFinishBackupRestore += BackuprestoreFinishedAction;
        }

        private void BackupDevice()
        {
            InitBackupRestore();
            _backupRestoreHelper.BackUpSoftware();
        }

        private void BackuprestoreFinishedAction(BackupRestoreStatus status)
        {
            // Only the end of a rollback changes the text, clears busy, detaches the helper and
            // closes the dialog. The safety backup's own end keeps the helper for the rollback.
            switch (status)
            {
                case BackupRestoreStatus.RollBackFinished:
                    BusyText = GlobalResource.RollbackFinished;
                    break;
                case BackupRestoreStatus.RollBackFailed:
                    BusyText = GlobalResource.RollbackFailed;
                    break;
                default:
                    return;
            }
            NotifyOfPropertyChange(() => BusyText);
            IsBusy = false;
            ClearBackupRestoreHelper();
            // IsBusy is already false here, so the CanClose check that TryClose goes through lets
            // the window close.
            TryClose();
        }

        private void ClearBackupRestoreHelper()
        {
            // A second call returns at once because the field is already null.
            if (_backupRestoreHelper == null)
                return;
            _backupRestoreHelper.OnFinishBackupRestore -= BackuprestoreFinishedAction;
            _backupRestoreHelper = null;
        }

        private void ResetDevice()
        {
            _configurationProvider.ResetDevice(_deviceToRestore as IDevice);
        }

        private void ClearPreviousStates()
        {
            // Features marked N/A at load keep that label across runs; all others are blanked.
            foreach (var feature in _backupConfiguration.Features.Where(feature => !feature.Status.Equals("N/A")))
            {
                feature.Status = string.Empty;
            }

            _configurationProvider.InitMessages();
        }

        private void Dispose()
        {
        }

        /// <summary>
        /// Assigned by the multi-window host; nothing in this class calls it.
        /// </summary>
        public Action CloseItem { get; set; }

        /// <summary>
        /// Explicit interface member that routes to Screen.TryClose, so closes requested by the
        /// host also pass through CanClose.
        /// </summary>
        void IMultiWindowItem.TryClose()
        {
            base.TryClose();
        }

        public void BringToFront()
        {
            // The setter is protected; nothing in this class sets it back to false.
            IsOnTop = true;
        }
    }
}
