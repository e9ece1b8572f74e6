/*
 * Runs a spectrum scan on a directly connected CPE, with that device as the only chart element.
 * StartSpectrumProcess resets the cancel flags, asks for user input to be validated, then starts
 * the local scan. The scan clears and shows the device's spectrum data, writes a SCAN_FREQ command
 * into the device's HSU service-command attribute, then sends the set-operation request. A
 * state-machine Timeout event closes the window on the UI thread.
 */
using Caliburn.Micro;
using LogoFX.Async;
using System.ComponentModel;
using System.Windows.Threading;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using WmuxSpectrum.ViewModels;

namespace WmuxSpectrum
{
    internal partial class CpeDirectSpectrumDataProvider : SpectrumDataProviderBase
    {
        /// <summary>
        /// Takes the CPE from the IoC data layer and makes it the main and only device element.
        /// </summary>
        public CpeDirectSpectrumDataProvider()
        {
            _mainDevice = IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect;
            MainDeviceElement = new DeviceElementViewModel(_mainDevice, this) { IsMainDevice = true };
            _deviceElementsList.Add(MainDeviceElement);
            // Example: a 700 px work area gives 700; 1000 gives max(750, 768) = 768; 1200 gives
            // max(900, 768) = 900. The minimum equals the maximum, so the height is fixed.
            MaxWindowHeight = System.Windows.SystemParameters.WorkArea.Height < 768 ? System.Windows.SystemParameters.WorkArea.Height : System.Math.Max(System.Windows.SystemParameters.WorkArea.Height * 0.75, 768);
            MinWindowHeight = MaxWindowHeight;
            _mainDeviceTitle = HSU_TITLE;
        }

        public override bool IsRemoteDevicesCollectionVisible => false;

        public override void StartSpectrumProcess()
        {
            StopPressed = false;
            IsUserCanceled = false;

            Communication.UserInvutValidationRequested();

            // Proceeds when the configuration is valid, or always in site-survey mode.
            if (!IsSpectrumConfigValid && !IsSiteSurvayModeActive)
            {
                return;
            }

            StartLocalSpectrum(SetStartCommandCallBack);
        }

        protected override void StartLocalSpectrum(ResultCallback<IUIResponse> callback)
        {
            var mainDevice = MainDeviceElement;

            if (MainDeviceElement.Model == null || mainDevice == null || mainDevice.Model == null)
            {
                return;
            }

            //warning signal
            if (!IsSiteSurvayModeActive)
            {
                // The warning is raised synchronously, so a cancel set while it is handled is seen
                // by the IsUserCanceled check below.
                Communication.ErrorNotoficationRequest(
                    SpectrumMessageTypes.DirectSpectrumWarning);
            }

            if (IsUserCanceled)
                return;

            SpectrumElementViewModel element;

            if (Communication.GetChartElementBySerial(mainDevice.SerialNumber, out element)
                && (element != null))
            {
                // Clears the old data before showing the element as active, without asking for a
                // new data request.
                mainDevice.ModelWitAntenna.SpectrumData.Clear();
                Communication.ShowSpectrumElementInChartRequest(mainDevice.ModelWitAntenna.SpectrumData, true,
                    false);
            }

            // The range and timeout come from the base class's current spectrum settings.
            SetOperation(mainDevice.Model, callback,
                new CpeOperationCmd
                {
                    Operation = GlobalConsts.CpeOperation.SCAN_FREQ,
                    FromFreq = MinFrequency,
                    ToFreq = MaxFrequency,
                    Time = SpectrumTimeOut
                });

            SpectrumInProcess();
        }

        protected override void SetOperation(IDevice device, ResultCallback<IUIResponse> callback, CpeOperationCmd cpeOperationCmd)
        {
            // The command string is written into the attribute before the request, so the
            // set-operation request carries the new command.
            device.SetAttributeData(MibAttributes.HsuServiceCommandStr, cpeOperationCmd.ToString());
            device.SetDataRequest(BLConsts.eMPBLInterrupts.intSET_OPERATION, callback);
        }

        protected override void AddMainDeviceElement()
        {
            // The single direct CPE is keyed as "0" rather than by serial number.
            AddElementToChart("0");
        }

        protected override void AddEvents()
        {
            base.AddEvents();
            _mainDevice.StateMachine.TransitionCompleted += CpeStateMachineTransitionCompletedHandler;
            _mainDevice.PropertyChanged += CpeDirectPropertyChanged;
        }

        protected override void RemoveEvents()
        {
            base.RemoveEvents();

            if (_mainDevice != null && _mainDevice.StateMachine != null)
            {
                _mainDevice.StateMachine.TransitionCompleted -= CpeStateMachineTransitionCompletedHandler;
            }

            // Both checks must hold before the property-changed handler is removed.
            if (_mainDevice != null && _mainDevice is ICpeDirect)
            {
                _mainDevice.PropertyChanged -= CpeDirectPropertyChanged;
            }
        }

        private void CpeStateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            var transitionEnum = (BtsEventID)e.EventID;

            // Only Timeout closes the window; every other transition is ignored.
            if (transitionEnum != BtsEventID.Timeout) return;

            // The event may arrive off the UI thread, so the close is marshalled to the
            // dispatcher.
            Dispatch.BeginOnUiThread(() => ForceClose(true));
        }
    }
}
