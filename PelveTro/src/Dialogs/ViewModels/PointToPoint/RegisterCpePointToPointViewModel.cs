/*
 * Drives the point-to-point CPE registration dialog, which either replaces the registered device
 * or sets its antenna type. InvokeRegister picks the path. A required replace sends a Replace
 * operation. Otherwise, if the base station allows replacement, a TurnOff operation goes first and
 * its callback continues into DefineAntennaType; if replacement is not allowed, DefineAntennaType
 * runs at once. For an external antenna the chosen type is written and sent, a resync and air-fail
 * request follow, and a one-second timer reports progress until the wait ends, calls the
 * completion action and closes the dialog. While the dialog is active, an EXIT on the remote
 * device's state machine closes it with a link-loss message.
 */
namespace PelveTro.Dialogs.ViewModels.PointToPoint
{
    using System;
    using System.Collections.Generic;
    using System.Timers;
    using System.Windows;
    using Caliburn.Micro;
    using LogoFX.Async;
    using LogoFX.Infra;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using BraveRo.Dialogs.ViewModels;
    using System.Windows.Threading;
    using System.Linq.Expressions;
    using System.Windows.Input;
    using PelveTro.MainScreen.ViewModels;

    internal class RegisterCpePointToPointViewModel : Screen
    {
        /// <summary>
        /// Written to the AirResync attribute after the antenna type has been applied.
        /// </summary>
        private const string RESYNC_VALUE = "-1";

        private const string OPERATION_SUCCESS = "Device was replaced successfully.";

        private readonly string OPERATION_FAILED = GlobalResource.PtPHsuName + " Replacement is failed.";

        /// <summary>
        /// Display strings for the antenna choices; the triple entry is appended in the constructor
        /// only for a triple external connector.
        /// </summary>
        private readonly List<string> _antennaTypes = new List<string>
                {
                    GlobalResource.antDual,
                    GlobalResource.antSingle
                };

        private readonly IBtsPtp _bts;

        private readonly ICpePtp _cpe;

        private readonly IRemoteDevice _remoteDevice;

        private GlobalConsts.eAntennaType _deviceAntennaType;

        private bool _isAntennaTypeInProcess;

        private int _antennaTypeProgress;

        public List<string> AntennaTypes
        {
            get
            {
                return _antennaTypes;
            }
        }

        public bool IsReplaceRequired { get; set; }

       /// <summary>
       /// Called when the antenna step finishes on the internal-antenna path and after the timed
       /// wait on the external path.
       /// </summary>
       private readonly Action _antennaDefenitionComplited;
        public bool IsReplaceAvailable
        {
            get { return _bts.IsCpeReplaceAllowed; }
        }

        /// <summary>
        /// True for both listed external connector variants; DefineAntennaType sends nothing to the
        /// device when this is false.
        /// </summary>
        public bool IsAntennaExternal
        {
            get
            {
                return _cpe.Antenna.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.externalConnector ||
                       _cpe.Antenna.AntennaConnectionType ==
                       GlobalConsts.eAntennaConnectionType.externalConnectorWithQRShaking;
            }
        }

        public GlobalConsts.eAntennaType DeviceAntennaType
        {
            get
            {
                return _deviceAntennaType;
            }
            set
            {
                _deviceAntennaType = value;
                NotifyOfPropertyChange(() => DeviceAntennaType);
            }
        }

        public bool IsAntennaTypeInProcess
        {
            get
            {
                return _isAntennaTypeInProcess;
            }
            set
            {
                _isAntennaTypeInProcess = value;
                NotifyOfPropertyChange(() => IsAntennaTypeInProcess);
            }
        }

        public int AntennaTypeProgress
        {
            get
            {
                return _antennaTypeProgress;
            }
            set
            {
                _antennaTypeProgress = value;
                NotifyOfPropertyChange(() => AntennaTypeProgress);
            }
        }

        /// <summary>
        /// A new command is built on each read. It is enabled when the antenna type is not auto or
        /// a replace is required; since the constructor maps auto to multiPath, it starts enabled.
        /// </summary>
        public ICommand RegisterCommand
        {
            get
            {
                return ActionCommand.When(() => DeviceAntennaType != GlobalConsts.eAntennaType.auto || IsReplaceRequired)
                    .Do(InvokeRegister);
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(TryClose);
            }
        }

        /// <summary>
        /// Reads the BTS, CPE and remote device from the PtP data layer once and keeps these
        /// references for the dialog's lifetime.
        /// </summary>
        public RegisterCpePointToPointViewModel(Action antennaDefenitionComplited)
        {
            _antennaDefenitionComplited = antennaDefenitionComplited;
            _bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
            _cpe = IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
            _remoteDevice = IoC.Get<IDataAccess>().PtpDataLayer.RemoteDevice;

            if (_cpe.Antenna.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.externalConnectorTriple &&
                    !_antennaTypes.Contains(GlobalResource.antTriple))
            {
                _antennaTypes.Add(GlobalResource.antTriple);
            }

            // An auto antenna type is shown as multiPath, so a CPE reporting auto opens with
            // multiPath selected rather than auto.
            _deviceAntennaType = _cpe.Antenna.AntennaType == GlobalConsts.eAntennaType.auto
                                ? GlobalConsts.eAntennaType.multiPath
                                : _cpe.Antenna.AntennaType;
        }

        /// <summary>
        /// Replace takes priority over the antenna step. The TurnOff command targets CPE 1 with
        /// parameter 1, and only a successful response goes on to DefineAntennaType.
        /// </summary>
        private void InvokeRegister()
        {
            if (IsReplaceRequired)
            {
                PerformReplaceAction();
                return;
            }

            if (!IsReplaceAvailable)
            {
                DefineAntennaType();
                return;
            }

            var cmd = new BLConsts.CpeOperationCmd()
                {
                    Operation = GlobalConsts.CpeOperation.TurnOff,
                    CpeId = "1",
                    Parameter = 1
                };
           
            DeviceMonitorViewModelBase.SetOperation(_bts, DeregistrationCallback, cmd);
        }

        /// <summary>
        /// A null response or an error stops the flow with the failure message and leaves the
        /// dialog open.
        /// </summary>
        private void DeregistrationCallback(AsyncResponceEventArgs<IUIResponse> ev)
        {
            if (ev == null || ev.Error != null)
            {
                MessageBoxViewModel.Show(OPERATION_FAILED, DisplayName);
                return;
            }

            DefineAntennaType();
        }

        /// <summary>
        /// Sends the CPE MAC address with the Replace operation, using an empty string when the
        /// product has none.
        /// </summary>
        private void PerformReplaceAction()
        {
            var cmd = new BLConsts.CpeOperationCmd
                          {
                              Operation = GlobalConsts.CpeOperation.Replace,
                              CpeId = "1",
                              MacAddress = _cpe.Product.MacAddress ?? string.Empty
                          };

            DeviceMonitorViewModelBase.SetOperation(_bts, OnComplete, cmd);
        }

        /// <summary>
        /// Only success closes the dialog; on failure the message is shown and the dialog stays
        /// open.
        /// </summary>
        private void OnComplete(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(OPERATION_FAILED, DisplayName);
                return;
            }

            MessageBoxViewModel.Show(OPERATION_SUCCESS, DisplayName);
            TryClose();
        }

        /// <summary>
        /// IsAntennaTypeInProcess is raised first and, for an internal antenna, dropped at once:
        /// the completion action runs and the dialog closes on the UI thread without contacting the
        /// device. For an external antenna the type is written as its integer value before the
        /// BTS_ANTENNA request. A failed result shows the set-failed message and closes the dialog
        /// on the UI thread, and the completion action is not called on that path.
        /// </summary>
        private void DefineAntennaType()
        {
            IsAntennaTypeInProcess = true;
            if (!IsAntennaExternal)
            {
                IsAntennaTypeInProcess = false;
                _antennaDefenitionComplited(); 
                Dispatch.BeginOnUiThread(TryClose);
                return;
            }
            
            _cpe.SetAttributeData(MibAttributes.AntennaType, (int)DeviceAntennaType);

            _cpe.SetDataRequest(BLConsts.eMPBLInterrupts.BTS_ANTENNA, result =>
            {
                if (result.Error != null)
                {
                    Dispatch.BeginOnUiThread(() =>
                        {
                            MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, DisplayName);
                            TryClose();
                        });
                    return;
                }
                // After the antenna is set, a resync value is written and an air-fail request
                // sent; the progress wait follows. The link drop that the resync causes is
                // expected, so the disconnection handler is detached first.
                _remoteDevice.StateMachine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
                _cpe.SetAttributeData(MibAttributes.AirResync, RESYNC_VALUE);
                _cpe.SetDataRequest(BLConsts.eMPBLInterrupts.AirFail, null);
                WaitForAntennaProcess();
            });
        }

        /// <summary>
        /// Waits at least 15 one-second ticks, or MonitorInterval in whole seconds if that is
        /// larger. For example, 10000 ms gives 10, raised to 15, with a progress chunk of
        /// (int)(100.0/15) = 6; 30000 ms gives 30 ticks and a chunk of 3.
        /// </summary>
        private void WaitForAntennaProcess()
        {
            var timeToWaitForFinish = Math.Max(IoC.Get<IRuntimeSettings>().MonitorInterval / 1000, 15);
            var timer = new Timer(1000);
            int i = timeToWaitForFinish;
            var progressChunk = (int)(100.0/i);
            // Progress is computed before the countdown, so with 15 ticks it reports 0, 6, 12 and
            // so on up to 84 on the last tick. When i reaches zero the timer stops, the busy flag
            // clears, the completion action runs and the dialog closes through the UI dispatcher,
            // since System.Timers.Timer raises Elapsed on a pool thread.
            timer.Elapsed += delegate {
                                             AntennaTypeProgress = progressChunk * (timeToWaitForFinish - i);
                                             if (--i != 0)
                                             {
                                                 return;
                                             }
                                             timer.Stop();
                                             IsAntennaTypeInProcess = false;
                                             _antennaDefenitionComplited();
                                             Dispatch.BeginOnUiThread(TryClose);
            };

            timer.Start();
        }

        /// <summary>
        /// The dialog title is set on each activation, and the remote device handler is attached
        /// only when a state machine exists.
        /// </summary>
        protected override void OnActivate()
        {
            base.OnActivate();
            DisplayName = "Device Registration";
            if (_remoteDevice.StateMachine != null)
            {
                // Watches the remote device for a link loss while the dialog is open.
                _remoteDevice.StateMachine.TransitionCompleted += CpeStateMachineTransitionCompleted;
            }
        }

        /// <summary>
        /// Detaching here pairs with OnActivate, so a closed dialog no longer reacts to link loss.
        /// </summary>
        protected override void OnDeactivate(bool close)
        {
            if (_remoteDevice.StateMachine != null)
            {
                _remoteDevice.StateMachine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
            }
            base.OnDeactivate(close);
        }

        /// <summary>
        /// Only EXIT is handled. The handler detaches from the sender when it is an
        /// IPassiveStateMachine, then shows the disconnection message and closes the dialog on the
        /// UI thread.
        /// </summary>
        private void CpeStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            var eventId = (CpeRemoteEventID) e.EventID;
            if (eventId == CpeRemoteEventID.EXIT)
            {
                var crAnswerStateMachine = sender as IPassiveStateMachine;
                if (crAnswerStateMachine != null)
                {
                    crAnswerStateMachine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
                }
                Dispatch.BeginOnUiThread(
                    () =>
                    {
                        MessageBoxViewModel.Show(GlobalResource.genMsgLinkDisconnectionDetected + Environment.NewLine +
                                                 GlobalResource.DialogWillBeClosed, DisplayName);
                        TryClose();
                    });
            }
        }
    }
}
