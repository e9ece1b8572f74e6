/*
 * Passes spectrum requests between the providers and the view models: each request method raises
 * its matching event and does nothing when no handler is attached. Chart element lookup uses a
 * delegate that the chart side assigns rather than an event, so its result returns straight to the
 * caller.
 */
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxSpectrum.ViewModels;

namespace WmuxSpectrum
{
    public class SpectrumCommunicationService : ISpectrumCommunicationService
    {
        /// <summary>
        /// Assigned by the chart owner; while null, every lookup through GetChartElementBySerial
        /// fails.
        /// </summary>
        public System.Func<string, SpectrumElementViewModel> GetChartElementBySerialAction { get; set; }

        public event System.Action OnUserInputValidationRequested;
        public event System.Action<SpectrumRange> ConfigParamsUpdated;
        public event System.Action<bool> CloseWindowRequest;
        public event System.Action<bool> OnSpectrumInProcess;
        public event System.Action<SpectrumMessageTypes> ErrorNotification;
        public event System.Action<string> DeviceDataRequested;
        public event System.Action<string> ShowDeviceDataInChart;
        public event System.Action<ISpectrumElement, bool, bool> ShowSpectrumElementInChart;
        public event System.Action<SpectrumElementViewModel> RemoveFromSpectrumChart;
        public event System.Action<SpectrumElementViewModel> OnElementRemovedFromChart;
        public event System.Action<SpectrumElementViewModel> OnElementAddedToChart;
        public event System.Action<SpectrumElementViewModel, int> MoveChartElement;
        public event System.Action SaveConfigurationToStorage;

        public void UpdateConfigParams(SpectrumRange minMaxData)
        {
            ConfigParamsUpdated?.Invoke(minMaxData);
        }

        public void CloseRequired(bool withMessage)
        {
            CloseWindowRequest?.Invoke(withMessage);
        }

        public void ErrorNotoficationRequest(SpectrumMessageTypes error)
        {
            ErrorNotification?.Invoke(error);
        }

        public void ElementDataRequested(string uniqueName)
        {
            DeviceDataRequested?.Invoke(uniqueName);
        }

        public void ShowDeviceDataInChartRequest(string serialNumber)
        {
            ShowDeviceDataInChart?.Invoke(serialNumber);
        }

        /// <summary>
        /// Defaults mark the element inactive and ask for a data request; the providers pass true
        /// and false to show freshly cleared data without a new request.
        /// </summary>
        public void ShowSpectrumElementInChartRequest(ISpectrumElement spectrumElement, bool isActive=false, bool requestRequired = true)
        {
            ShowSpectrumElementInChart?.Invoke(spectrumElement, isActive, requestRequired);
        }

        public void RemoveFromSpectrumChartRequest(SpectrumElementViewModel spectrumElement)
        {
            RemoveFromSpectrumChart?.Invoke(spectrumElement);
        }

        public void MoveChartElementRequest(SpectrumElementViewModel spectrumElementViewModel, int index)
        {
            MoveChartElement?.Invoke(spectrumElementViewModel, index);
        }

        public void SaveConfigurationToStorageRequest()
        {
            SaveConfigurationToStorage?.Invoke();
        }

        public void ElementRemovedFromChart(SpectrumElementViewModel element)
        {
            OnElementRemovedFromChart?.Invoke(element);
        }

        public void ElementAddedToChart(SpectrumElementViewModel element)
        {
            OnElementAddedToChart?.Invoke(element);
        }

        /// <summary>
        /// Returns false only when no lookup delegate is assigned. A true result can still give a
        /// null element when the serial has no chart entry, so callers check both.
        /// </summary>
        public bool GetChartElementBySerial(string serial, out SpectrumElementViewModel element)
        {
            element = null;
            if (GetChartElementBySerialAction == null)
            {
                return false;
            }
            element = GetChartElementBySerialAction.Invoke(serial);
            return true;
        }

        public void SpectrumInProcessRequest(bool isInProcess)
        {
            OnSpectrumInProcess?.Invoke(isInProcess);
        }

        /// <summary>
        /// Handlers run synchronously, so validation is finished before the caller reads the result
        /// flags.
        /// </summary>
        public void UserInvutValidationRequested()
        {
            OnUserInputValidationRequested?.Invoke();
        }
    }
}
