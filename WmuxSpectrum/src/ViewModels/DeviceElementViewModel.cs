/*
 * Wraps one device for a list view and tracks whether it is shown on the spectrum chart and
 * whether it is busy. It subscribes to the communication service's chart add and remove events,
 * matching elements by serial number to set IsInChart, and for non-main devices it also listens to
 * state machine transitions. A lost link marks the device busy. A created link swaps in the new
 * device model, schedules a provider refresh after 5 seconds and, if the device is on the chart,
 * polls every 2 seconds until the remote device reports it is initialized, then requests spectrum
 * data and clears busy. Handlers are detached before a model change and before disposal.
 */
using System;
using System.Timers;
using System.Windows.Input;
using System.Windows.Threading;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using IoC = Caliburn.Micro.IoC;

namespace WmuxSpectrum.ViewModels
{
    public class DeviceElementViewModel:LogoFX.ViewModels.ObjectViewModel
    {
        #region Consts
        /// <summary>
        /// Serial used when the product has none, so chart matching compares against a non-null
        /// string.
        /// </summary>
        private const string DEFAULT_SERIAL = "0";
        /// <summary>
        /// Poll period in milliseconds while waiting for a relinked remote device to finish
        /// initializing.
        /// </summary>
        private const double DEVICE_INIT_TIME_OUT = 2000;
        /// <summary>
        /// Delay in milliseconds before the provider refresh that follows a link creation.
        /// </summary>
        private const double MAIN_DEVICE_INIT_TIME_OUT = 5000;
        #endregion

        #region Memebers
        private bool _isChecked;
        /// <summary>
        /// Denoted whether the instrument is busy and chopping, or not
        /// </summary>
        private bool _isDeviceBusy;
        private bool _isInChart;
        #endregion

        #region Latest Events

        /// <summary>
        /// Taken from the data provider in the constructor; it raises the chart add and remove
        /// events.
        /// </summary>
        public SpectrumCommunicationService _communication;

        #endregion

        #region Properties

        /// <summary>
        /// Runtime Settings
        /// </summary>
        public IRuntimeSettings RuntimeSettings { get; set; }

        /// <summary>
        /// indicates whether an element is checked
        /// </summary>
        public bool IsChecked 
        {
            get { return _isChecked; }
            set 
            {
                _isChecked = value;
                OnPropertyChanged(()=>IsChecked);
            }
        }

        /// <summary>
        /// Indicates whether the element is shown on chart or not
        /// </summary>
        public bool IsInChart
        {
            get { return _isInChart; }
            set
            {
                _isInChart = value; 
                // Notify for all listeners including the Main Spectrum GUI components that were unassigned to Measurement Elements.
                NotifyOfPropertyChange(() => IsInChart);
            }
        }

        /// <summary>
        /// Serial number reflection
        /// </summary>
        public string SerialNumber
        {
            get
            {
                // Model.Product must be non-null here; a missing serial reads as DEFAULT_SERIAL.
                return Model.Product.SerialNumber ?? DEFAULT_SERIAL;
            }
        }

        /// <summary>
        /// Denoted whether the given element device is busy, or not.
        /// </summary>
        public bool IsDeviceBusy
        {
            get
            {
                return _isDeviceBusy;
            }
            set
            {
                _isDeviceBusy = value;
                OnPropertyChanged(() => IsDeviceBusy);
            }
        }
        
        /// <summary>
        /// Model reflection
        /// </summary>
        public IHaveAntenna ModelWitAntenna
        {
            get
            {
                // A direct cast, so it throws InvalidCastException when the model does not
                // implement IHaveAntenna.
                return (IHaveAntenna)Model;
            }
        }

        /// <summary>
        /// Model reflection
        /// </summary>
        public IDevice Model
        {
            get 
            {
                return (IDevice)base.Model;
            }
            internal set
            {
                // Handlers leave the old model before the swap and attach to the new one after it,
                // so the old device's state machine stops calling in.
                RemoveEvents();
                base.Model = value;
                AddEvents();

                OnPropertyChanged(() => Model);
            }
        }

        public string HelpID
        {
            get
            {
                // The help key is the runtime type's name plus a suffix chosen by whether the
                // model is an IBts.
                var suffix = Model is IBts ? "Hbs" : "Hsu";
                return GetType() + suffix;
            }
        }

        public ICommand ShowDeviceDataInChartCommand
        {
            get
            {
                // Each read builds a new command object.
                return ActionCommand.Do(InvokeShowDeviceDataInChart);
            }
        }

        public bool IsMainDevice { get; set; }

        public ISpectrumDataProvider DataProvider { get; set; }
        #endregion

        #region Constructor

        internal DeviceElementViewModel(IDevice model, ISpectrumDataProvider provider)
            : base(model)
        {
            DataProvider = provider;
            // Communication is read at once, so the provider must not be null.
            _communication = DataProvider.Communication;

            RuntimeSettings = IoC.Get<IRuntimeSettings>();
        }

        #endregion

        #region Event Registration


        /// <summary>
        /// Registers to necesasry events
        /// </summary>
        public void AddEvents()
        {
            _communication.OnElementAddedToChart += CommunicationOnOnElementAddedToChart;
            _communication.OnElementRemovedFromChart += CommunicationOnOnElementRemovedFromChart;

            // Main devices subscribe only to the chart events, not to state machine transitions.
            if (!IsMainDevice)
            {
                AddRemoteDeviceEvents();
            }
        }

        /// <summary>
        /// Removes all event registrations
        /// </summary>
        private void RemoveEvents()
        {
            _communication.OnElementAddedToChart -= CommunicationOnOnElementAddedToChart;
            _communication.OnElementRemovedFromChart -= CommunicationOnOnElementRemovedFromChart;

            RemoveRemoteDeviceEvents();
        }

        private void RemoveRemoteDeviceEvents()
        {
            if (Model != null && Model.StateMachine != null)
            {
                Model.StateMachine.TransitionCompleted -= RemoteDeviceStateMachineTransitionCompleted;
            }
        }

        private void AddRemoteDeviceEvents()
        {
            if (Model != null && Model.StateMachine != null)
            {
                Model.StateMachine.TransitionCompleted +=
                    RemoteDeviceStateMachineTransitionCompleted;
            }
        }
        #endregion

        #region events registration Handling


        private void CommunicationOnOnElementRemovedFromChart(SpectrumElementViewModel element)
        {
            // Chart elements are matched to this device by comparing the element's UniqueName with
            // this serial number.
            if (SerialNumber.Equals(element.Model.UniqueName))
            {
                IsInChart = false;
            }
        }
        private void CommunicationOnOnElementAddedToChart(SpectrumElementViewModel element)
        {
            if (SerialNumber.Equals(element.Model.UniqueName))
            {
                IsInChart = true;
            }
        }

        private void RemoteDeviceStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // Only transitions from a remote device state machine whose Manager is an IDevice are
            // handled; anything else returns early.
            var sm = sender as IRemoteDeviceStateMachine;
            if (sm == null || sm.Manager == null)
                return;

            var device = sm.Manager as IDevice;
            if (device == null)
                return;

            // Link events are handled on the UI thread via BeginOnUiThread; other event ids are
            // ignored.
            switch ((CpeRemoteEventID)e.EventID)
            {
                case CpeRemoteEventID.REMOTE_DEVICE_LINK_CREATED:
                    Dispatch.BeginOnUiThread(() => RemoteDeviceLinkCreated(device));
                    break;
                case CpeRemoteEventID.REMOTE_DEVICE_LINK_LOST:
                    Dispatch.BeginOnUiThread(() => RemoteDeviceLinkLost(device));
                    break;
            }
        }

        private void RemoteDeviceLinkLost(IDevice changedDevice)
        {
            // These events arrive for any device, and only the one whose serial matches reacts.
            if (changedDevice.Product.SerialNumber != null &&
                changedDevice.Product.SerialNumber.Equals(SerialNumber))
            {
                // device in a busy state
                IsDeviceBusy = true;
            }
        }

        private void RemoteDeviceLinkCreated(IDevice changedDevice)
        {
            if (changedDevice.Product.SerialNumber != null &&
                changedDevice.Product.SerialNumber.Equals(SerialNumber))
            {
                SpectrumElementViewModel chartElement;
                // Remove old lost-link entry
                RemoveRemoteDeviceEvents();
                Model = changedDevice;
                // insert the new instance
                AddRemoteDeviceEvents();

                //On main device creation should be refreshed in order to validate control units
                RefreshMainDeviceData();

                // Initialize the element 
                if (_communication.GetChartElementBySerial(SerialNumber, out chartElement))
                {
                    // Pushes the new device's spectrum data into the chart element that is already
                    // shown.
                    if (chartElement != null)
                    {
                        chartElement.Update(ModelWitAntenna.SpectrumData);
                    }
                    // Polls every 2 seconds until the remote model reports IsInitialized; until
                    // then the device stays busy.
                    var timer = new Timer(DEVICE_INIT_TIME_OUT);
                    timer.Elapsed += (o, e) =>
                        {
                            // Validate initialization procedure for the CHILD device
                            if (Model is IRemoteDevice && (Model as IRemoteDevice).IsInitialized)
                            {
                                timer.Stop();
                                timer.Dispose();
                                timer = null;
                                if (chartElement != null) {
                                    // Data is requested only when a chart element was found, while
                                    // busy is cleared in every case.
                                    Model.GetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptGetSpectrumData, null);
                                }
                                IsDeviceBusy = false;
                            }
                        };

                    timer.Start();
                }
                else
                {
                    // A device that is not on the chart waits for nothing and becomes usable at
                    // once.
                    IsDeviceBusy = false;
                }
            }
        }

        private void RefreshMainDeviceData()
        {
            // A one-shot timer: it stops and disposes itself on its first tick, then asks the
            // provider to refresh. System.Timers raises Elapsed on a thread-pool thread, not the
            // UI thread.
            Timer refreshTimer = new Timer(MAIN_DEVICE_INIT_TIME_OUT);
            refreshTimer.Elapsed += (o, e) =>
                {
                    refreshTimer.Stop();
                    refreshTimer.Dispose();
                    DataProvider.RefreshData();
                };

            refreshTimer.Start();
        }

        private void InvokeShowDeviceDataInChart()
        {
            // Requests are ignored while the device is busy.
            if (!IsDeviceBusy)
            {
                SpectrumDataFactory.Communicator.ShowDeviceDataInChartRequest(SerialNumber);
            }
        }

        #endregion

        public void CleanUpElement()
        {
            // Handlers are detached before Dispose so the communication service and state machine
            // stop calling into this object.
            RemoveEvents();
            Dispose();
        }
    }
}
