using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Timers;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.SiteSurveyor;
using WmuxSpectrum.ViewModels;

namespace WmuxSpectrum
{
    /// <summary>
    /// What the three providers (sector, direct terminal, point-to-point) share: the device
    /// elements, the scan settings, the scan's in-process state, and the answers to the hub's data
    /// requests. Each provider says how a scan starts and which command goes to which device.
    /// </summary>
    internal abstract class SpectrumDataProviderBase : NotifyPropertyChangedBase<SpectrumDataProviderBase>, ISpectrumDataProvider
    {
        protected const string HBS_TITLE = "HBS";
        protected const string HSU_TITLE = "HSU";
        /// <summary>Key of a device that reports no serial number (DeviceElementViewModel's default).</summary>
        private const string DEFAULT_SERIAL = "0";
        private const string MAX_ELEMENT_NAME = "MAX";

        protected IDevice _mainDevice;
        protected readonly List<DeviceElementViewModel> _deviceElementsList = new List<DeviceElementViewModel>();
        protected string _mainDeviceTitle = HBS_TITLE;
        protected string _remoteDeviceTitle = HSU_TITLE;

        private readonly SpectrumCommunicationService _communication = new SpectrumCommunicationService();
        private DeviceElementViewModel _mainDeviceElement;
        private bool _entireSectorChecked;
        private bool _isSpectrumInProcess;
        private bool _eventsAdded;
        private Timer _scanTimer;

        protected SpectrumDataProviderBase()
        {
            RemoteDeviceList = new List<DeviceElementViewModel>();
            MaxWindowHeight = double.PositiveInfinity;
            // A session opened while the site surveyor runs scans for it (the providers skip their
            // warnings and the remote end).
            var siteSurveyService = SiteSurveyService;
            IsSiteSurvayModeActive = siteSurveyService != null && siteSurveyService.IsSiteSurvayMode;
        }

        #region Properties

        public SpectrumCommunicationService Communication
        {
            get { return _communication; }
        }

        public DeviceElementViewModel MainDeviceElement
        {
            get { return _mainDeviceElement; }
            protected set
            {
                _mainDeviceElement = value;
                OnPropertyChanged(() => MainDeviceElement);
            }
        }

        public List<DeviceElementViewModel> RemoteDeviceList { get; private set; }

        public string MainDeviceTitle
        {
            get { return _mainDeviceTitle; }
        }

        public string RemoteDeviceTitle
        {
            get { return _remoteDeviceTitle; }
        }

        public double MaxWindowHeight { get; protected set; }
        public double MinWindowHeight { get; protected set; }

        public virtual bool IsRemoteDevicesCollectionVisible
        {
            get { return true; }
        }

        public virtual bool IsSpectrumSwitchVisible
        {
            get { return false; }
        }

        public bool IsMaxNumberOfElementsReached { get; set; }

        /// <summary>True: the main device scans (the whole sector); false: the checked terminals do.</summary>
        public bool EntireSectorChecked
        {
            get { return _entireSectorChecked; }
            set
            {
                _entireSectorChecked = value;
                OnPropertyChanged(() => EntireSectorChecked);
            }
        }

        public bool IsSpectrumConfigValid { get; set; }
        public int MinFrequency { get; set; }
        public int MaxFrequency { get; set; }
        public int MinBandFrequency { get; set; }
        public int MaxBandFrequency { get; set; }
        /// <summary>Scan time in seconds.</summary>
        public int SpectrumTimeOut { get; set; }
        /// <summary>Set by the window when the user answers a warning with No.</summary>
        public bool IsUserCanceled { get; set; }
        public bool IsSiteSurvayModeActive { get; set; }
        protected bool StopPressed { get; set; }

        public bool IsSpectrumInProcess
        {
            get { return _isSpectrumInProcess; }
            private set
            {
                _isSpectrumInProcess = value;
                OnPropertyChanged(() => IsSpectrumInProcess);
            }
        }

        public bool CanStartSpectrum
        {
            get { return !IsSpectrumInProcess && MainDeviceElement != null && MainDeviceElement.Model != null && MainDeviceElement.Model.IsAccessible; }
        }

        /// <summary>The max curve needs at least one reachable, idle remote terminal.</summary>
        public bool CanCalculateMaxInterference
        {
            get { return !IsSpectrumInProcess && RemoteDeviceList.Any(a => !a.IsDeviceBusy && a.Model is ICpeRemote); }
        }

        /// <summary>The site surveyor's service when the shell offers one, else null.</summary>
        internal static ISiteSurveyService SiteSurveyService
        {
            get
            {
                var serviceLocator = IoC.Get<IServiceLocator>();
                var factory = serviceLocator == null ? null : serviceLocator.ServiceFactory<ISingletoneServiceFactory>();
                return factory == null ? null : factory.Service<ISiteSurveyService>();
            }
        }
        #endregion

        #region Session

        /// <summary>
        /// Starts the session once its view models listen: handlers on, the main device's chart
        /// element shown (which asks for its data), and the device's frequency limits published to
        /// the settings.
        /// </summary>
        public void Init()
        {
            if (!_eventsAdded)
            {
                AddEvents();
            }

            AddMainDeviceElement();

            if (_mainDevice != null && _mainDevice.GlobalData != null && _mainDevice.GlobalData.SpectrumRangeFreq != null)
            {
                Communication.UpdateConfigParams(_mainDevice.GlobalData.SpectrumRangeFreq);
            }

            UpdateButtonsState();
        }

        public abstract void StartSpectrumProcess();

        /// <summary>
        /// Stops waiting for the running scan; the device ends its scan when its time is up.
        /// </summary>
        public void StopSpectrumProcess()
        {
            StopPressed = true;
            EndSpectrumInProcess();
        }

        /// <summary>Only a sector has terminals whose data make a max curve.</summary>
        public virtual void CalculateMaxInterference()
        {
        }

        /// <summary>Reads again the spectrum data of every device shown in the chart.</summary>
        public virtual void RefreshData()
        {
            _deviceElementsList.Where(a => a.IsInChart).ToList().ForEach(RequestDeviceData);
        }

        public void CleanUp()
        {
            StopPressed = true;
            StopScanTimer();
            RemoveEvents();
            _deviceElementsList.ForEach(a => a.CleanUpElement());
            SpectrumDataFactory.CleanUp();
        }

        protected abstract void StartLocalSpectrum(ResultCallback<IUIResponse> callback);

        protected abstract void SetOperation(IDevice device, ResultCallback<IUIResponse> callback, BLConsts.CpeOperationCmd cpeOperationCmd);

        protected abstract void AddMainDeviceElement();

        protected virtual void AddEvents()
        {
            _eventsAdded = true;
            Communication.DeviceDataRequested += CommunicationOnDeviceDataRequested;
            Communication.ShowDeviceDataInChart += CommunicationOnShowDeviceDataInChart;
            _deviceElementsList.ForEach(a => a.AddEvents());
        }

        protected virtual void RemoveEvents()
        {
            _eventsAdded = false;
            Communication.DeviceDataRequested -= CommunicationOnDeviceDataRequested;
            Communication.ShowDeviceDataInChart -= CommunicationOnShowDeviceDataInChart;
        }

        /// <summary>The session ends: the window is asked to close (telling the user why when withMessage).</summary>
        protected virtual void ForceClose(bool withMessage = true)
        {
            StopPressed = true;
            EndSpectrumInProcess();
            RemoveEvents();
            Communication.CloseRequired(withMessage);
        }
        #endregion

        #region Scan state

        /// <summary>
        /// Answer to a start command. A failed start frees the busy chart elements and tells the
        /// user; a started one puts the session in process for the scan time.
        /// </summary>
        protected void SetStartCommandCallBack(AsyncResponceEventArgs<IUIResponse> response)
        {
            Dispatch.BeginOnUiThread(() =>
            {
                if (response == null || response.Error != null ||
                    (response.Responce != null && response.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NoError))
                {
                    ErrorLogger.addToLog("Spectrum start command failed", response == null || response.Error == null ? "no response" : response.Error.ToString(), LogLevel.ERROR);
                    EndSpectrumInProcess();
                    _deviceElementsList.ForEach(a => ReleaseChartElement(a.SerialNumber));
                    if (!StopPressed)
                    {
                        Communication.ErrorNotoficationRequest(SpectrumMessageTypes.SpectrumStartFailed);
                    }
                    return;
                }

                if (!IsSpectrumInProcess)
                {
                    SpectrumInProcess();
                }
            });
        }

        /// <summary>
        /// The scan runs on the device for SpectrumTimeOut seconds; after that the data are read
        /// again and the session leaves the in-process state.
        /// </summary>
        protected void SpectrumInProcess()
        {
            IsSpectrumInProcess = true;
            Communication.SpectrumInProcessRequest(true);
            UpdateButtonsState();

            StopScanTimer();
            if (SpectrumTimeOut <= 0)
            {
                return;
            }

            _scanTimer = new Timer(SpectrumTimeOut * 1000.0) { AutoReset = false };
            _scanTimer.Elapsed += (sender, args) => Dispatch.BeginOnUiThread(OnScanTimeElapsed);
            _scanTimer.Start();
        }

        protected void UpdateButtonsState()
        {
            OnPropertyChanged(() => CanStartSpectrum);
            OnPropertyChanged(() => CanCalculateMaxInterference);
        }

        private void OnScanTimeElapsed()
        {
            if (!IsSpectrumInProcess)
            {
                return;
            }

            EndSpectrumInProcess();
            RefreshData();
        }

        private void EndSpectrumInProcess()
        {
            StopScanTimer();
            if (!IsSpectrumInProcess)
            {
                return;
            }

            IsSpectrumInProcess = false;
            Communication.SpectrumInProcessRequest(false);
            UpdateButtonsState();
        }

        private void StopScanTimer()
        {
            if (_scanTimer == null)
            {
                return;
            }

            _scanTimer.Stop();
            _scanTimer.Dispose();
            _scanTimer = null;
        }
        #endregion

        #region Chart elements

        /// <summary>
        /// Shows the device's spectrum in the chart (and asks for its data). Nothing is added once
        /// the chart holds its maximum number of elements.
        /// </summary>
        protected void AddElementToChart(string serialNumber)
        {
            var device = FindDeviceElement(serialNumber);
            if (device == null || device.Model == null || IsMaxNumberOfElementsReached)
            {
                return;
            }

            Communication.ShowSpectrumElementInChartRequest(device.ModelWitAntenna.SpectrumData, true, true);
        }

        /// <summary>The main device's reachability decides what can be started.</summary>
        protected void BtsPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (string.IsNullOrEmpty(e.PropertyName) || e.PropertyName == "IsAccessible")
            {
                Dispatch.BeginOnUiThread(UpdateButtonsState);
            }
        }

        private void CommunicationOnShowDeviceDataInChart(string serialNumber)
        {
            AddElementToChart(serialNumber);
        }

        /// <summary>A chart element asks for its data: "MAX" is calculated again, a device is read.</summary>
        private void CommunicationOnDeviceDataRequested(string uniqueName)
        {
            if (MAX_ELEMENT_NAME.Equals(uniqueName))
            {
                ReleaseChartElement(uniqueName);
                CalculateMaxInterference();
                return;
            }

            var device = FindDeviceElement(uniqueName);
            if (device == null || device.Model == null)
            {
                ReleaseChartElement(uniqueName);
                return;
            }

            RequestDeviceData(device);
        }

        private void RequestDeviceData(DeviceElementViewModel device)
        {
            var serialNumber = device.SerialNumber;
            // A device whose link is lost is not asked; its element keeps the last data.
            if (device.IsDeviceBusy || !device.Model.IsAccessible)
            {
                ReleaseChartElement(serialNumber);
                return;
            }

            device.Model.GetDataRequest(BLConsts.eMPBLInterrupts.eMPBLInterruptGetSpectrumData, response =>
                Dispatch.BeginOnUiThread(() =>
                {
                    SpectrumElementViewModel element;
                    if (!Communication.GetChartElementBySerial(serialNumber, out element) || element == null)
                    {
                        return;
                    }

                    var data = response != null && response.Error == null && response.Responce != null
                        ? response.Responce.DataObject as ISpectrumElement
                        : null;
                    // Without new data the element is drawn again from what it holds, which also
                    // ends its busy state.
                    element.Update(data ?? element.Model);
                }), 0);
        }

        private void ReleaseChartElement(string uniqueName)
        {
            SpectrumElementViewModel element;
            if (Communication.GetChartElementBySerial(uniqueName, out element) && element != null)
            {
                element.Update(element.Model);
            }
        }

        /// <summary>By serial number; "0" (no serial) also names the main device.</summary>
        private DeviceElementViewModel FindDeviceElement(string serialNumber)
        {
            if (serialNumber == null)
            {
                return null;
            }

            return _deviceElementsList.FirstOrDefault(a => a.Model != null && serialNumber.Equals(a.SerialNumber))
                   ?? (DEFAULT_SERIAL.Equals(serialNumber) ? MainDeviceElement : null);
        }
        #endregion
    }
}
