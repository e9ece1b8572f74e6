/*
 * Declares the hub that a spectrum session's provider and its window talk through, as request
 * methods and the events they are named for. In the shown code, the provider listens to
 * DeviceDataRequested and ShowDeviceDataInChart, and it calls UpdateConfigParams,
 * SpectrumInProcessRequest, ErrorNotoficationRequest and CloseRequired. The window listens to
 * ErrorNotification and CloseWindowRequest, and it calls SaveConfigurationToStorageRequest as it
 * closes.
 */
using System;
using WmuxDALIntefaces;
using WmuxSpectrum.ViewModels;

namespace WmuxSpectrum
{
    /// <summary>
    /// The event hub between the spectrum providers and view models (SpectrumCommunicationService).
    /// </summary>
    public interface ISpectrumCommunicationService
    {
        Func<string, SpectrumElementViewModel> GetChartElementBySerialAction { get; set; }

        event Action OnUserInputValidationRequested;
        event Action<SpectrumRange> ConfigParamsUpdated;
        event Action<bool> CloseWindowRequest;
        event Action<bool> OnSpectrumInProcess;
        event Action<SpectrumMessageTypes> ErrorNotification;
        event Action<string> DeviceDataRequested;
        event Action<string> ShowDeviceDataInChart;
        event Action<ISpectrumElement, bool, bool> ShowSpectrumElementInChart;
        event Action<SpectrumElementViewModel> RemoveFromSpectrumChart;
        event Action<SpectrumElementViewModel> OnElementRemovedFromChart;
        event Action<SpectrumElementViewModel> OnElementAddedToChart;
        event Action<SpectrumElementViewModel, int> MoveChartElement;
        event Action SaveConfigurationToStorage;

        void UpdateConfigParams(SpectrumRange minMaxData);
        /// <summary>
        /// The provider calls this after removing its own handlers; with true, the window tells the
        /// user it cannot communicate before it closes.
        /// </summary>
        void CloseRequired(bool withMessage);
        void ErrorNotoficationRequest(SpectrumMessageTypes error);
        void ElementDataRequested(string uniqueName);
        void ShowDeviceDataInChartRequest(string serialNumber);
        void ShowSpectrumElementInChartRequest(ISpectrumElement spectrumElement, bool isActive = false, bool requestRequired = true);
        void RemoveFromSpectrumChartRequest(SpectrumElementViewModel spectrumElement);
        void MoveChartElementRequest(SpectrumElementViewModel spectrumElementViewModel, int index);
        void SaveConfigurationToStorageRequest();
        void ElementRemovedFromChart(SpectrumElementViewModel element);
        void ElementAddedToChart(SpectrumElementViewModel element);
        /// <summary>
        /// The provider passes a serial number or "MAX", and it treats false and a null element
        /// alike, as nothing to update.
        /// </summary>
        bool GetChartElementBySerial(string serial, out SpectrumElementViewModel element);
        void SpectrumInProcessRequest(bool isInProcess);
        void UserInvutValidationRequested();
    }
}
