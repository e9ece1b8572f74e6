/*
 * Drives an antenna beam alignment run on a CPE device from a dialog. StartCommand sends a
 * start-alignment command and, once the device acknowledges it, a start-measuring command, then
 * polls the alignment measuring status every second on a timer. Each poll result updates Progress;
 * a success or error report triggers a request for final data, whose uplink and downlink
 * throughput decide whether IsAlignmentDone is set. IsInProcess and IsAlignmentDone gate the
 * commands and choose which confirmation the close path shows. Link-loss and disconnection events
 * stop polling and close the dialog, and every close path calls RemoveEvents before TryClose.
 */
using System;
using System.Diagnostics;
using System.Timers;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Core.Extensions;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Services;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Screen from Caliburn.Micro supplies DisplayName, OnActivate and TryClose, which are used
    /// below.
    /// </summary>
    public class AlignAntennaBeamsViewModel : Screen
    {
        private const string WINDOW_TITLE = "Align antenna beams";
        private const string WARNING_ABORT_TEXT = "Align antenna beams is currently in progress. \nWould you like to close dialog and abort process?";
        private const string WARNING_NOT_SAVE_TEXT = "Align antenna beams is done, all data is collected. \nWould you like to close dialog with no save results?";
        private const string UNSUCCESSFUL_FINISH = "Alignment was not performed successfully, realignment is required";
        private const string UNABLE_TO_START = "Unable to start process";
        /// <summary>
        /// Polling period in milliseconds for the System.Timers.Timer that requests the measuring
        /// status.
        /// </summary>
        private const int TIMER_POLLING_INTERVAL = 1000;

        /// <summary>
        /// True from StartAlignAntennaBeams until a final status or an AbortFinished report clears
        /// it; it blocks the Start and CloseWhenFinish commands and makes closing ask before
        /// aborting.
        /// </summary>
        private bool _isInProcess;
        /// <summary>
        /// A new timer is created only after the device answers the StartMeasuring request, so it
        /// stays null until then; the close and disconnection paths check it for null.
        /// </summary>
        private Timer _timer;
        /// <summary>
        /// Set only when final data reports non-zero uplink and downlink throughput; while it is
        /// set, closing without finishing asks before discarding the results.
        /// </summary>
        private bool _isAlignmentDone;
        private readonly IAppAdministrationService _appAdminService;    

        public bool IsInProcess
        {
            get { return _isInProcess; }
            set
            {
                _isInProcess = value;
                NotifyOfPropertyChange(() => IsInProcess);
            }
        }

        public bool IsAlignmentDone
        {
            get
            {
                return _isAlignmentDone;
            }
            set
            {
                _isAlignmentDone = value;
                NotifyOfPropertyChange(() => IsAlignmentDone);
            }
        }

        /// <summary>
        /// Percentage shown to the user; it is set from status steps and forced to 100 on a success
        /// or error report.
        /// </summary>
        private int _progress;

        public int Progress
        {
            get { return _progress; }
            set
            {
                _progress = value;
                NotifyOfPropertyChange(() => Progress);
            }
        }

        public ICpe Device { get; private set; }

        /// <summary>
        /// Each getter builds a new ActionCommand; the When predicates gate execution on
        /// IsInProcess.
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(CloseDialog);
            }
        }

        public ICommand CloseWhenFinishCommand
        {
            get
            {
                return ActionCommand.
                    When(() => !IsInProcess).
                    Do(CompliteProcessAndClose);
            }
        }

        public ICommand StartCommand
        {
            get
            {
                return ActionCommand.
                    When(() => !IsInProcess).
                    Do(StartAlignAntennaBeams);
            }
        }

        /// <summary>
        /// The device is expected to have the UbrCpe application id, but this is checked only in
        /// debug builds; the administration service is resolved from the IoC container so its
        /// disconnection event can be observed.
        /// </summary>
        public AlignAntennaBeamsViewModel(ICpe device)
        {
            Device = device;
            Debug.Assert(device.ApplicationId == eDeviceApplicationId.UbrCpe);

            _appAdminService = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();
        }

        #region overrides

        /// <summary>
        /// Events are subscribed on activation rather than in the constructor, and RemoveEvents
        /// undoes them before each TryClose.
        /// </summary>
        protected override void OnActivate()
        {
            DisplayName = WINDOW_TITLE;

            AddEvents();
        }

        #endregion

        private void AddEvents()
        {
            Debug.Assert(_appAdminService != null);
            _appAdminService.OnDisconnectionDetected += AppAdminServiceOnDisconnectionDetected;
            Debug.Assert(Device != null);
            Device.SynchlostDetected += CpeOnSynchlostDetected;
        }

        /// <summary>
        /// Each unsubscription is null-guarded, so it can be called no matter how far setup got.
        /// </summary>
        private void RemoveEvents()
        {
            if (_appAdminService != null)
            {
                _appAdminService.OnDisconnectionDetected -= AppAdminServiceOnDisconnectionDetected;
            }

            if (Device != null)
            {
                Device.SynchlostDetected -= CpeOnSynchlostDetected;
            }
        }

        /// <summary>
        /// Elapsed runs on a thread-pool thread, and the response arrives in
        /// AlignmentMeasuringCallBack, which marshals most state changes with Dispatch.OnUiThread.
        /// </summary>
        private void TimerFiredCallback(object sender, ElapsedEventArgs elapsedEventArgs)
        {
            Device.GetDataRequest(BLConsts.eMPBLInterrupts.iAlignmentMeasuringStatus, 
                AlignmentMeasuringCallBack);
        }

        private void StartAlignAntennaBeams()
        {
            Debug.Assert(!IsInProcess);

            IsAlignmentDone = false;
            IsInProcess = true;

            // Each command is sent as a pair: SetAttributeData sets the AlignmentCmd value, then
            // SetDataRequest with the default interrupt value sends it; every command in this
            // class uses this order.
            Device.SetAttributeData(MibAttributes.AlignmentCmd, AlignmentUserCommand.StartAlignment, 0); 
            Device.SetDataRequest(default(BLConsts.eMPBLInterrupts), 
                asyncResult =>
                {
                    // StartMeasuring is sent only if the SNMP response to the start command
                    // reports eOK; otherwise the error is logged and shown, and no timer is
                    // created.
                    if (asyncResult == null || asyncResult.Responce == null ||
                        asyncResult.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.eOK)
                    {
                        ErrorLogger.AddToLog("ERROR: Problem to set EvaluateCurrentManualAngle", string.Empty);
                        MessageBoxViewModel.Show(UNABLE_TO_START, WINDOW_TITLE, MessageBoxButton.OKCancel, MessageBoxImage.None, false, null);
                        return;
                    }

                    Device.SetAttributeData(MibAttributes.AlignmentCmd, AlignmentUserCommand.StartMeasuring, 0);
                    Device.SetDataRequest(default(BLConsts.eMPBLInterrupts),
                        args =>
                        {
                            // Polling starts once the StartMeasuring request is answered; the
                            // content of that answer is not examined.
                            _timer = new Timer(TIMER_POLLING_INTERVAL);
                            _timer.Elapsed += TimerFiredCallback;
                            _timer.Start();
                        });
                });
        }

        /// <summary>
        /// Step 1 maps to 10 and step 2 to 20, while step 3 spans 20 to 100 by the 3x3 step ratio;
        /// for example, step 4 of 8 gives 20 + 0.5 * 80 = 60. Other statuses leave Progress
        /// unchanged.
        /// </summary>
        public void UpdateProcessState(IAlignmentPollingData data)
        {
            switch (data.AlignmentStatus)
            {
                case DeviceAlignmentStatuses.Aligning_Step1:
                    Progress = 10;
                    break;

                case DeviceAlignmentStatuses.Aligning_Step2:
                    Progress = 20;
                    break;

                case DeviceAlignmentStatuses.Aligning_Step3:
                    Progress = (int)(20 + data.Alignment3X3Step / (double)(data.Alignment3X3TotalSteps) * 80);
                    break;
            }
        }

        /// <summary>
        /// A running alignment or a finished but unsaved result needs confirmation; after OK,
        /// polling stops and AbortAlignmentNoWrite is sent with no callback. With neither flag set,
        /// the dialog closes at once.
        /// </summary>
        private void CloseDialog()
        {
            if (IsInProcess || IsAlignmentDone)
            {
                var msgRes = MessageBoxViewModel.Show(IsInProcess ? WARNING_ABORT_TEXT : WARNING_NOT_SAVE_TEXT,
                    WINDOW_TITLE, MessageBoxButton.OKCancel);

                if (msgRes == MessageBoxResult.Cancel)
                {
                    return;
                }
                
                if (_timer != null)
                {
                    _timer.Elapsed -= TimerFiredCallback;
                    _timer.Stop();
                }

                if (Device != null)
                {
                    Device.SetAttributeData(MibAttributes.AlignmentCmd, AlignmentUserCommand.AbortAlignmentNoWrite, 0);
                    Device.SetDataRequest(default(BLConsts.eMPBLInterrupts), null);
                }
            }

            RemoveEvents();
            TryClose();
        }

        private void AlignmentMeasuringCallBack(AsyncResponceEventArgs<IUIResponse> ev)
        {
            // Responses that arrive after the run has ended are ignored.
            if (!IsInProcess)
            {
                return;
            }

            // On an error the poll result is logged and skipped, and the timer keeps running.
            if (ev == null || (ev.Error != null && (ev.Responce == null || ev.Responce.DataObject == null )))
            {
                ErrorLogger.AddToLog("ERROR::AlignAntennaBeamsViewModel: Measuring data received with error", string.Empty);
                return;
            }

            GlobalMethods.Log("Measuring Polling data received: " + ev.Responce.DataObject, false);

            if (!(ev.Responce.DataObject is IAlignmentPollingData))
            {
                GlobalMethods.Log("ERROR in Measuring Polling data: " + ev.Responce.DataObject, false);
                return;
            }

            var data = (IAlignmentPollingData)ev.Responce.DataObject;
            UpdateProcessState(data);

            // Success and error both fetch the final data; the result decides the outcome there.
            // AbortFinished ends the run without a final status and stops polling. Any other
            // report state ends the run as unsuccessful.
            switch (data.ReportStat)
            {
                case AlignmentReportStates.AlignmentSuccess:
                case AlignmentReportStates.AlignmentError:
                    Progress = 100;
                    Device.GetDataRequest(BLConsts.eMPBLInterrupts.iAlignmentFinalData, AlignmentFinalDataReceived);
                    break;

                case AlignmentReportStates.AbortFinished:
                    Dispatch.OnUiThread(() => IsInProcess = false);
                    break;

                default:
                    Dispatch.OnUiThread(() => RiseFinalStatus(null)); 
                    break;
            }

            // Polling is detached and stopped here once a response has passed the checks above and
            // been handled by the switch.
            _timer.Elapsed -= TimerFiredCallback;
            _timer.Stop();
        }

        /// <summary>
        /// A missing or failed response is reported as an unsuccessful finish. Data that is not
        /// IAlignmentFinalData becomes null through the as cast and is treated the same way.
        /// </summary>
        private void AlignmentFinalDataReceived(AsyncResponceEventArgs<IUIResponse> ev)
        {
            if (ev == null || (ev.Error != null && (ev.Responce == null || ev.Responce.DataObject == null)))
            {
                ErrorLogger.AddToLog("ERROR::AlignAntennaBeamsViewModel Final data received with error", string.Empty);
                Dispatch.OnUiThread(() => RiseFinalStatus(null));
                return;
            }

            var data = ev.Responce.DataObject as IAlignmentFinalData;
            Dispatch.OnUiThread(() => RiseFinalStatus(data));
        }

        /// <summary>
        /// Always clears IsInProcess. Zero throughput in either direction counts as failure; for
        /// example, uplink 50 with downlink 0 shows the unsuccessful message and leaves
        /// IsAlignmentDone false.
        /// </summary>
        private void RiseFinalStatus(IAlignmentFinalData data)
        {
            IsInProcess = false;
                        
            if (data == null || data.UplinkTput == 0 || 
                data.DownlinkTput == 0)
            {
                MessageBoxViewModel.Show(UNSUCCESSFUL_FINISH, WINDOW_TITLE, MessageBoxButton.OK);
                return;                
            }
            
            IsAlignmentDone = true;
        } 

        /// <summary>
        /// Sends FinishProcess with no response callback, then closes; it is reached through
        /// CloseWhenFinishCommand only when no run is in progress.
        /// </summary>
        public void CompliteProcessAndClose()
        {              
            Device.SetAttributeData(MibAttributes.AlignmentCmd, AlignmentUserCommand.FinishProcess, 0);
            Device.SetDataRequest(default(BLConsts.eMPBLInterrupts), null);

            RemoveEvents();
            TryClose();
        }

        /// <summary>
        /// Shows the link-loss message, then stops polling, unsubscribes and closes. Unlike
        /// CloseDialog, it sends no abort command to the device, and any exception from the
        /// teardown is logged rather than thrown.
        /// </summary>
        public void CpeOnSynchlostDetected()
        {
            MessageBoxViewModel.Show(GlobalResource.genMsgLinkDisconnectionDetected, WINDOW_TITLE,
                MessageBoxButton.OK);

            try
            {
                if (_timer != null)
                {
                    _timer.Elapsed -= TimerFiredCallback;
                    _timer.Stop();
                }

                RemoveEvents();
                TryClose();
            }
            catch (Exception exception)
            {
                ErrorLogger.AddToLog(exception.StackTrace, exception.Message);
            }         
        }


        /// <summary>
        /// Same teardown as CpeOnSynchlostDetected, triggered by the administration service's
        /// disconnection event and showing a device-unreachable message.
        /// </summary>
        private void AppAdminServiceOnDisconnectionDetected()
        {
            MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine + GlobalResource.DialogWillBeClosed, WINDOW_TITLE,
                MessageBoxButton.OK);

            try
            {
                if (_timer != null)
                {
                    _timer.Elapsed -= TimerFiredCallback;
                    _timer.Stop();
                }

                RemoveEvents();
                TryClose();
            }
            catch (Exception exception)
            {
                ErrorLogger.AddToLog(exception.StackTrace, exception.Message);
            }            
        }
    }
}
