/*
 * Contract of the data layer between the views and the devices reached through a communication
 * adapter. Init takes the adapter, and IsInitialized with OnInitialized show when the layer is
 * ready, while OnDisconnected and IsConnected report the link. Device operations such as
 * activation, band listing and change, and resets answer through callbacks. Getters hand out
 * managers and helpers for monitoring, alerts, site surveying and antenna alignment.
 */
using System;
using System.Collections.Generic;
using System.Windows.Controls;
using WmuxCommonCS;
using WmuxDALIntefaces.SiteSurveyor;
using LogoFX.Async;
using LogoFX.Data;
using Caliburn.Micro;
using WmuxDALIntefaces.DebugTools;
using System.Device.Location;
using System.Collections;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.AntennaAlignment;

namespace WmuxDALIntefaces
{
    public interface IUserDataLayer : IDisposable
    {
        event System.Action OnInitialized;
        event System.EventHandler OnDisconnected;
        /// <summary>
        /// Init takes the communication adapter that the layer works through. IsInitialized and the
        /// OnInitialized event are how callers learn that the layer is ready.
        /// </summary>
        void Init(ICommunicationAdapter snmpAdapter);
        bool IsConnected { get; }
        bool IsInitialized { get; }
        IDiagnosticManager DiagnosticMngr { get; }
        IPerfMonitorManager GetPerfMonitorManager(IDevice device);
        IMultipleAlertsManager GetMultiAlertManager(string deviceType);
        ILocalDevice LocalDevice { get; }
        IWebUpdatesManager WebUpdatesMngr { get; }
        IProgressReporter ChangeBandProgressReporter { get; }
        string GetTrapLocation(string ipAddress, string ipv6Address);
        void GetMonitorDiagnosticData(string textDelimiter, ResultCallback<string> callback);
        //Updates
        event Action<ILocalDeviceMonitorData> MoitorDataUpdated;
        void AddUpdatesToScheduler();
        void AddWifiWarningToScheduler();
        /// <summary>
        /// Support swu feature - return the devices supporting swu at tool tip position
        /// </summary>
        List<string> GetDevicesForSWU();
        /// <summary>
        /// Activation results come back as AsyncResponceEventArgs through the callback, not as a
        /// return value, so they are not available when the call returns.
        /// </summary>
        void ActivateDevice(IDevice device, string licenseKey, System.Action<AsyncResponceEventArgs<IActivationData>> callback);
        void ActivateKeyFile(string path, System.Action<AsyncResponceEventArgs<IList<IActivationData>>> callback);
        /// <summary>
        /// Selects devices with the predicate and maps each chosen device to a string with
        /// returnPropertyFunc.
        /// </summary>
        IEnumerable<string> GetDevicesProperties(Predicate<IDevice> predicate, Func<IDevice, string> returnPropertyFunc);
        void GetBands(System.Action<AsyncResponceEventArgs<IList<IBand>>> resultCallback);
        void UpdateBand(IBand selectedBand, System.Action<bool> resultCallback);
        void ChangeBand(IBand selectedBand, System.Action<AsyncResponceEventArgs<IChangeBandResponse>> resultCallback);
        /// <summary>
        /// callback defaults to null, so a caller may request the reset without asking for a reply.
        /// </summary>
        void ResetDevice(IList<IDevice> devices, ResultCallback<IUIResponse> callback = null);
        /// <summary>
        /// Filter devices connected to local device
        /// </summary>
        void FilterDevicesToReSyncAndReSyncThem(IEnumerable<IActivationData> listOfActivationDataFromSummary);
        /// <summary>
        /// Exposed as a mutable List, so callers can add or remove actions on it directly.
        /// </summary>
        List<System.Action> AfterResetActions { get; }
        IConfigurationUploadProvider ConfigurationUploadProvider { get; }
        void CollectFixDevicesSettings(Action<IFixDevices> callback);        
        ISiteSurveyor SiteSurveyor { get; }
        IAntennaAlignmentElement AntAlignmnetElement {get;}
        void ClearAntAlignmnetElement();
        void StartSurveyorMonitor(string path);
        void StopSurveyorMonitor();
        void ChangeTarget(string newIpAddress);
        void ResetAllowableChannels();
        void SetRemoteRequest(string serviceCommandStr, string toString, ResultCallback<IUIResponse> callback);
        void ResetAllDevices();
        IMonitorFileHelper MonitorFileHelper { get; }
        List<IDevice> DevicesWithAutoRealignmentEnabled();
        /// <summary>
        /// These two methods translate between a registered CPE's name and its numeric id, one in
        /// each direction.
        /// </summary>
        int GetRegisteredCpeIdFromName(string name);
        string GetRegisteredCpeNameFromId(int cpeId);
        List<string> GetHsusSyncEServiceNoSupport();
        List<string> GetHsus1588ServiceNoSupport();
        /// <summary>
        /// Returns a band description for the frequency id and hands a second string back through
        /// the out parameter status.
        /// </summary>
        string MatchFreqIdToBandDescription(int freq, List<IBand> bandData, out string status);
        void PerformSitesurveyActivation(List<string> listofFtaDevices, Action<string> callBack);
        bool IsAutoReAlignmentSupported(IDevice device);
        void CleanQueuedQueries(BLConsts.eMPBLInterrupts  interrupt);
    }
}
