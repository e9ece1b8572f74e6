/*
 * Runs a device recovery dialog. After the user confirms, a background delegate rebuilds a
 * per-device working folder from a source copy, asks the helper to generate recovery files, then
 * to upload them and reset the device, and reports each stage through bound properties. The worker
 * writes the status text and the start flag as it goes. A completion callback reads the shared
 * _recoverySucceeded flag, colors the status and clears IsBusy. Closing the dialog is refused
 * while IsBusy is true.
 */
using LogoFX.Infra;
using str = WmuxCommonCS.GlobalResource;
using System;
using System.IO;
using System.Threading;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using BrireNor.Helpers;
using BraveRo.Dialogs.ViewModels;
using WmuxDALIntefaces;

namespace BrireNor.Shell.ViewModels
{
    internal class SwuDeviceRecoveryViewModel : Screen
    {
        #region private variables

        private string _windowTitle;
        private DeviceRecoveryHelper _recoveryHelper;
        private RecoveryDataItem _recoveryData;
        private bool _isBusy;
        private string _busyText;
        private string _labelStatusText;
        private string _labelInfoText;
        private bool _canStartRecovery;
        /// <summary>
        /// Written by InvokeRecovery on the worker thread and read by RecoveryFinishedCallback
        /// after the worker returns; it is true only when all three helper steps succeeded without
        /// an exception.
        /// </summary>
        private bool _recoverySucceeded;
        private SolidColorBrush _recoveryStatusColor;

        #endregion region private variables


        #region public variables & screen management
        public string WindowTitle
        {
            get { return _windowTitle; }
            private set
            {
                _windowTitle = value;
                NotifyOfPropertyChange(() => WindowTitle);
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

        public string BusyText
        {
            get { return _busyText; }
            set
            {
                _busyText = value;
                NotifyOfPropertyChange(() => BusyText);
            }
        }

        public string LabelStatusText
        {
            get { return _labelStatusText; }
            set
            {
                _labelStatusText = value;
                NotifyOfPropertyChange(() => LabelStatusText);
            }
        }

        public string LabelInfoText
        {
            get { return _labelInfoText; }
            set
            {
                _labelInfoText = value;
                NotifyOfPropertyChange(() => LabelInfoText);
            }
        }

        /// <summary>
        /// Gates StartRecoveryCommand. It is cleared when a run begins and set back by each
        /// failing-step branch, so after a successful run it stays false.
        /// </summary>
        public bool CanStartRecovery
        {
            get { return _canStartRecovery; }
            set
            {
                _canStartRecovery = value;
                NotifyOfPropertyChange(() => CanStartRecovery);
            }
        }

        public SolidColorBrush RecoveryStatusColor
        {
            get { return _recoveryStatusColor; }
            set
            {
                _recoveryStatusColor = value;
                NotifyOfPropertyChange(() => RecoveryStatusColor);
            }
        }
        #endregion public variables & screen management
        ///<summary>
        ///constructor
        ///</summary>
        public SwuDeviceRecoveryViewModel(RecoveryDataItem recoveryData)
        {
            WindowTitle = str.RecoveryWindowTitle;
            _recoveryHelper = new DeviceRecoveryHelper();
            _recoveryData = recoveryData;
            // Assigned through the field, so no change notification is raised; the view starts in
            // the not-busy state.
            _isBusy = false;
            LabelStatusText = string.Empty;
            LabelInfoText = str.RecoveryInfo;
            CanStartRecovery = true;
            _recoveryStatusColor = new SolidColorBrush(Colors.Black);
        }

        /// <summary>
        /// While busy, the callback is never invoked, so the close request is left pending and the
        /// window stays open; otherwise Screen's default decides.
        /// </summary>
        public override void CanClose(Action<bool> callback)
        {
            if (IsBusy)
            {
                MessageBoxViewModel.Show(str.RecoveryInProgressWarning, WindowTitle, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }

            base.CanClose(callback);
        }

        #region commands

        public ICommand CancelCommand
        {
            get
            {
                // Always enabled; Cancel calls TryClose, which still passes through CanClose and
                // is blocked during a run.
                return ActionCommand<object>
                    .When(a => true)
                    .Do(a => Cancel());
            }
        }

        public ICommand StartRecoveryCommand
        {
            get
            {
                // Each read of the property builds a new command whose enabled state follows
                // CanStartRecovery.
                return ActionCommand
                    .When(() => CanStartRecovery)
                    .Do(() => ExecuteDeviceRecovery());
            }
        }

        #endregion commands

        private void ExecuteDeviceRecovery()
        {
            GlobalMethods.Log("Recovery started");

            // Answering No returns before IsBusy or any folder is touched.
            if (MessageBoxViewModel.Show(str.WarningBeforeRecovery, WindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.No)
            {
                return;
            }

            IsBusy = true;

            // BeginInvoke runs InvokeRecovery on a pool thread, so the dialog stays responsive;
            // RecoveryFinishedCallback runs once it returns, including after its early returns.
            Action act = () => InvokeRecovery();
            act.BeginInvoke(new AsyncCallback(RecoveryFinishedCallback), null);
        }

        private void InvokeRecovery()
        {
            LabelStatusText = string.Empty;
            BusyText = str.Recovery_GeneratingFiles;

            // Reset at the start of each run so an earlier success cannot color a failed retry.
            _recoverySucceeded = false;

            try
            {
                CanStartRecovery = false;
                if (!Directory.Exists(SwuProcessHelper.SwuRecoveryFolder))
                {
                    Directory.CreateDirectory(SwuProcessHelper.SwuRecoveryFolder);
                }

                string recoveryMessage;
                var workingDir = string.Format("{0}\\{1}", SwuProcessHelper.SwuRecoveryFolder, _recoveryData.Ip.Replace(".", "-"));

                // Deleting the folder before the copy means the helper works on a fresh copy of
                // the source, with no files left from an earlier run.
                CleanRecoveryFolder(workingDir);
                SwuProcessHelper.CopyDirectory(SwuProcessHelper.SwuSourcePath, workingDir);

                // recoveryMessage is produced here and passed on to the upload step.
                var result = _recoveryHelper.GenerateRecoveryFiles(_recoveryData, workingDir, out recoveryMessage);
                if (!result)
                {
                    LabelStatusText = str.RecoveryFailedGeneration;
                    CanStartRecovery = true;
                    return;
                }

                BusyText = str.Recovery_UploadingFiles;
                result = _recoveryHelper.UploadFilesFtp(workingDir, _recoveryData.Ip, _recoveryData.CpuId, recoveryMessage);
                if (!result)
                {
                    LabelStatusText = str.RecoveryFailedUpload;
                    CanStartRecovery = true;
                    return;
                }

                // This step runs only after generation and upload both returned true.
                result = _recoveryHelper.ResetDeviceViaTelnet(_recoveryData.Ip);
                if (result)
                {
                    LabelStatusText = str.RecoverySucceeded;
                }
                else
                {
                    LabelStatusText = str.RecoveryFailedReset;
                    CanStartRecovery = true;
                    return;
                }
            }
            catch (Exception ex)
            {
                // Any exception from the folder work or the helper is logged with its message and
                // shown as a generic failure; _recoverySucceeded stays false.
                ErrorLogger.AddToLog("Error during recovery: " + ex.Message);
                LabelStatusText = str.RecoveryFailedOther;
                return;
            }

            _recoverySucceeded = true;
        }

        private void RecoveryFinishedCallback(IAsyncResult ar)
        {
            // Blue marks success and red marks any failure. This runs on the worker's thread, not
            // the UI thread.
            RecoveryStatusColor = _recoverySucceeded ? Brushes.Blue : Brushes.Red;
            Thread.Sleep(20);
            IsBusy = false;
        }

        private void CleanRecoveryFolder(string folderName)
        {
            if (Directory.Exists(folderName))
            {
                // The recursive flag also deletes the files and subfolders inside the folder.
                Directory.Delete(folderName, true);
            }
        }

        private void Cancel()
        {
            TryClose();
        }
    }
}
