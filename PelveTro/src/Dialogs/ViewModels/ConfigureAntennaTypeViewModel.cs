/*
 * Dialog view model that lets the user pick an antenna type for a remote CPE, writes it to the
 * device and then waits for the sector to come back before handing over to a registration dialog.
 * The constructor subscribes to the CPE state machine so a link-down event closes the dialog; that
 * subscription is dropped once the type has been accepted, and again on deactivation. After a
 * successful set, an air resync is requested and a System.Timers countdown drives
 * AntennaTypeProgress. When the countdown ends, the CPE is looked up again by MAC address in the
 * current sector and either the registration dialog opens or a not-found message is shown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Timers;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    public class ConfigureAntennaTypeViewModel : Screen
    {
        private List<string> _antennaTypes = new List<string>
                                                 {
                                                     GlobalResource.antSingle,
                                                     GlobalResource.antDual
                                                 };

        private ICpeRemote _cpe;

        private GlobalConsts.eAntennaType _deviceAntennaType;

        private bool _isAntennaTypeInProcess;

        private int _antennaTypeProgress;

        public ConfigureAntennaTypeViewModel(ICpeRemote cpe)
        {
            _cpe = cpe;
            _cpe.StateMachine.TransitionCompleted += CpeStateMachineTransitionCompleted;
            DeviceAntennaType = GlobalConsts.eAntennaType.Unknown;
            // The third choice is offered only for a MIMO 2x2 connection; the Contains check keeps
            // it from appearing twice in the list.
            if (_cpe.Antenna.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.MIMO2x2
                && !_antennaTypes.Contains(GlobalResource.antTriple))
            {
                _antennaTypes.Add(GlobalResource.antTriple);
            }
        }

        public ICommand DefineAntennaTypeCommand
        {
            // A new command is built on each read; the constructor starts at Unknown, so the
            // command stays disabled until the user chooses a type.
            get { return ActionCommand.When(() => DeviceAntennaType != GlobalConsts.eAntennaType.Unknown).Do(DefineAntennaType); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(TryClose); }
        }

        public List<string> AntennaTypes
        {
            get { return _antennaTypes; }
        }

        public GlobalConsts.eAntennaType DeviceAntennaType
        {
            get { return _deviceAntennaType; }
            set
            {
                _deviceAntennaType = value;
                NotifyOfPropertyChange(() => DeviceAntennaType);
            }
        }

        public bool IsAntennaTypeInProcess
        {
            get { return _isAntennaTypeInProcess; }
            set
            {
                _isAntennaTypeInProcess = value;
                NotifyOfPropertyChange(() => IsAntennaTypeInProcess);
            }
        }

        public int AntennaTypeProgress
        {
            get { return _antennaTypeProgress; }
            set
            {
                _antennaTypeProgress = value;
                NotifyOfPropertyChange(() => AntennaTypeProgress);
            }
        }

        private void DefineAntennaType()
        {
            IsAntennaTypeInProcess = true;
            _cpe.SetAttributeData(MibAttributes.AntennaType, (int)DeviceAntennaType, 0);
            _cpe.SetDataRequest(
                BLConsts.eMPBLInterrupts.DeviceAntennaTypeSet,
                result =>
                    {
                        if (result.Error != null)
                        {
                            Dispatch.BeginOnUiThread(() =>
                                {
                                    MessageBoxViewModel.Show(
                                        GlobalResource.genMsg_SET_FAILED,
                                        DisplayName,
                                        MessageBoxButton.OK,
                                        MessageBoxImage.None);
                                    TryClose();
                                });
                            return;
                        }

                        // From here a link drop during the resync no longer reaches the
                        // disconnection handler, so the dialog stays open for the countdown.
                        _cpe.StateMachine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
                        // The resync option is the string "-1" when PmSupported is true and "0"
                        // otherwise; the resync request passes no callback, so its outcome is not
                        // checked before waiting starts.
                        string forceOpt = _cpe.Support.PmSupported ? "-1" : "0";
                        _cpe.SetAttributeData(MibAttributes.AirResync, forceOpt, 0);
                        _cpe.SetDataRequest(BLConsts.eMPBLInterrupts.AirResyncSet, null);
                        WaitForAntennaProcess();
                    });
        }

        /// <summary>
        /// When antenna type is set sector become busy with reinitialization within 8 seconds.
        /// Therefore, ensure that sector is back and register CPE or show error that CPE is not found.
        /// </summary>
        private void WaitForAntennaProcess()
        {
            // MonitorInterval / 1000 is integer division floored at 8, and the result counts
            // 3-second ticks, not seconds. For example, an interval of 5000 gives max(5, 8) = 8
            // ticks, about 24 seconds, with progressChunk = (int)(100 / 8) = 12, so progress
            // climbs 12, 24 ... 96 and ends short of 100 unless the tick count divides 100 evenly.
            int timeToWaitForFinish = Math.Max(IoC.Get<IRuntimeSettings>().MonitorInterval / 1000, 8);
            var cpeMacAdress = _cpe.Product.MacAddress;
            var timer = new Timer(3000);
            int t = timeToWaitForFinish;
            int progressChunk = (int)(100d / t);
            // Elapsed runs on a thread-pool thread, so the progress and busy properties are set
            // from there, while every dialog call goes through Dispatch.BeginOnUiThread.
            timer.Elapsed += (sender, args) =>
            {
                t--;
                AntennaTypeProgress = progressChunk * (timeToWaitForFinish - t);
                if (t == 0)
                {
                    timer.Stop();
                    timer.Dispose();
                    IsAntennaTypeInProcess = false;
                    var sector = IoC.Get<IDataAccess>().Sector;
                    // The CPE must be both accessible and have the saved MAC; a missing sector
                    // counts as not found.
                    if (sector == null || !sector.Cpes.Any(cpe => cpe.IsAccessible && cpe.Product.MacAddress.Equals(cpeMacAdress)))
                    {
                        Dispatch.BeginOnUiThread(() =>
                        {
                            MessageBoxViewModel.Show(
                                            string.Format(GlobalResource.HsuForRegisterNotFound, _cpe.Name),
                                            "MessageBox",
                                            MessageBoxButton.OK,
                                            MessageBoxImage.None);
                            TryClose();
                        });
                        return;
                    }

                    // _cpe is replaced with the sector's current object for this MAC, so the
                    // registration dialog receives that object.
                    _cpe = sector.Cpes.First(cpe => cpe.Product.MacAddress.Equals(cpeMacAdress));
                    Dispatch.BeginOnUiThread(() =>
                                                 {
                                                     TryClose(); 
                                                     // Dynamic bandwidth allocation support on the BTS
                                                     // picks between the DBA registration dialog and the
                                                     // regular one.
                                                     if (sector.Bts.Support.DynamicBandwidthAllocation)
                                                     {
                                                         IoC.Get<IWindowManager>().ShowDialog(new RegisterCpeDbaViewModel(_cpe));
                                                     }
                                                     else
                                                     {
                                                         IoC.Get<IWindowManager>().ShowDialog(new RegisterCpeViewModel(_cpe));
                                                     }
                                                 });
                }
            };
            timer.Start();
        }

        /// <summary>
        /// Disconnect from CPE
        /// </summary>
        /// <param name="sender">Who invoked</param>
        /// <param name="e">Event parameters</param>
        private void CpeStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // EventID is converted to CpeRemoteEventID; every event except swLinkDown is ignored.
            var id = (CpeRemoteEventID)Enum.ToObject(typeof(CpeRemoteEventID), e.EventID);
            if (id == CpeRemoteEventID.swLinkDown)
            {
                // Unsubscribe from event
                var machine = sender as IPassiveStateMachine;
                // The handler detaches from the machine that raised the event, taken from sender,
                // so a later link-down from it does not show another message.
                if (machine != null)
                {
                    machine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
                }

                // Show message, then close
                Dispatch.BeginOnUiThread(() =>
                    {
                        MessageBoxViewModel.Show(
                            GlobalResource.genMsgLinkDisconnectionDetected + Environment.NewLine + GlobalResource.DialogWillBeClosed,
                            DisplayName,
                            MessageBoxButton.OK,
                            MessageBoxImage.None);

                        TryClose();
                    });
            }
        }

        protected override void OnActivate()
        {
            base.OnActivate();
            // DisplayName also serves as the caption of the failure and disconnection message
            // boxes.
            DisplayName = "Configure Antenna Type";
        }

        protected override void OnDeactivate(bool close)
        {
            // Deactivation detaches the handler whenever the state machine is present, which
            // covers the cancel and error paths as well.
            if (_cpe.StateMachine != null)
            {
                _cpe.StateMachine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
            }

            base.OnDeactivate(close);
        }
    }
}
