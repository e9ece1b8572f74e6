/*
 * Runs an interference cancellation batch file with the order number (scan, enable or disable) as
 * its argument. Setting the enable or disable flag to true, or invoking the scan command, starts a
 * worker thread. That thread launches the process, waits for it, and reports back on the UI
 * thread. IsInProcess is raised for the run and cleared when it ends or throws. A scan whose exit
 * code is zero sets IsScanPerformed.
 */
using System;
using System.Linq.Expressions;
using System.Threading;
using System.Windows.Input;
using System.Windows.Threading;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using System.Diagnostics;

namespace PelveTro.MainScreen.ViewModels
{
    public class InterferenceCancellationViewModel : ObjectViewModel
    {
        #region consts

        private const string EXTERNAL_FILE_NAME = "InterferenceCancellation.bat";

        #endregion

        #region Private Fields

        private bool _isCancellatioEnabled;
        private bool _isCancellatioDisabled;
        private bool _isInProcess;
        private bool _isScanPerformed;

        #endregion

        #region properties

        public bool IsCancellatioEnabled
        {
            get
            {
                return _isCancellatioEnabled;
            }
            set
            {
                // Only a true value starts an Enable run; setting false just stores the flag and
                // notifies.
                _isCancellatioEnabled = value;
                if(_isCancellatioEnabled)
                {
                    StartSendCommandProcess(InterferenceOrder.Enable);
                }
                NotifyOfPropertyChange(() => IsCancellatioEnabled);
            }
        }

        public bool IsCancellatioDisabled
        {
            get
            {
                return _isCancellatioDisabled;
            }
            set
            {
                // Only a true value starts a Disable run; setting false just stores the flag and
                // notifies.
                _isCancellatioDisabled = value;
                if(_isCancellatioDisabled)
                {
                    StartSendCommandProcess(InterferenceOrder.Disable);
                }
                NotifyOfPropertyChange(() => IsCancellatioDisabled);
            }
        }

        public bool IsScanPerformed
        {
            get { return _isScanPerformed; }
            set { 
                _isScanPerformed = value;
                NotifyOfPropertyChange(() => IsScanPerformed);
            }
        }

        public bool IsInProcess
        {
            get { return _isInProcess; }
            set
            {
                _isInProcess = value;
                NotifyOfPropertyChange(() => IsInProcess);
            }
        }

        public ICommand StartScanCommand
        {
            get
            {
                // Scan is allowed only while no run is active, and the command re-checks this
                // whenever IsInProcess changes.
                return ActionCommand.When(() => !IsInProcess).Do(() =>
                {
                    StartSendCommandProcess(InterferenceOrder.Scan);
                    // The flags are cleared after the thread is started; setting enable and
                    // disable to false sends no order, and IsScanPerformed turns true only after
                    // the scan process exits successfully.
                    IsScanPerformed = false;
                    IsCancellatioEnabled = false;
                    IsCancellatioDisabled = false;
                }).RequeryOnPropertyChanged(this, "IsInProcess");
            }
        }

        #endregion

        #region Private methods

        private void StartSendCommandProcess(InterferenceOrder interferenceOrder)
        {
            // Each call gets its own thread, so the caller returns at once while the process runs.
            var thread = new Thread(() => SetCommandToDevice(interferenceOrder));
            thread.Start();
        }

        private void SetCommandToDevice(InterferenceOrder order)
        {
            try
            {
                // Property changes go through the UI thread because views are bound to them.
                Dispatch.OnUiThread(() => IsInProcess = true);

                // The order's integer value is the only argument, and the process runs without a
                // window or the shell.
                var proc = new Process
                {
                    StartInfo =
                    {
                        FileName = EXTERNAL_FILE_NAME,
                        Arguments = ((int) order).ToString(),
                        UseShellExecute = false,
                        WindowStyle = ProcessWindowStyle.Hidden,
                        CreateNoWindow = true
                    }
                };

                proc.Start();

                // This blocks only the worker thread until the batch file ends.
                proc.WaitForExit();

                Dispatch.OnUiThread(() =>
                    {
                        IsInProcess = false;
                        // Exit code 0 counts as success, and only a successful scan sets
                        // IsScanPerformed. Example: a scan exiting with 1 clears IsInProcess but
                        // leaves IsScanPerformed false.
                        if (proc.ExitCode == 0)
                        {
                            if (order == InterferenceOrder.Scan)
                                IsScanPerformed = true;
                        }
                    });
            }
            catch (Exception ex)
            {
                // Failures are logged, and the run is marked as finished.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                Dispatch.OnUiThread(() => IsInProcess = false);
            }
        }

        #endregion

    }
}
