/*
 * Shared state of the field application: login, project and manual-mode flags, project ID and
 * version numbers, output and data paths, the current working order, the screen manager and the
 * window size. Device and server connection states are read-only here and change only through
 * their two Update methods. Events report device connection errors, application close and requests
 * for the About view, and request methods with matching names sit beside the last two.
 */
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.Interfaces.Fta;
using System;

namespace WmuxDALIntefaces.Fta
{
    public interface IFtaSharedDataService
    {
        event Action<ConnectionToDeviceErrors> ConnectionToDeviceStateChanged;
        event Action OnCloseApplication;
        event Action OnShowAppAboutRequested;
        /// <summary>
        /// These are plain settable flags. The interface does not tie SwuRecommended to SwuRequired
        /// or IsProjectExists to ProjectId.
        /// </summary>
        bool IsProjectExists { get; set; }
        bool SwuRecommended { get; set; }
        bool SwuRequired { get; set; }
        bool IsUserLoggedIn { get; set; }
        bool IsManualMode { get; set; }
        int ProjectId { get; set; }
        int ClientVersion { get; set; }
        int MinorVersion { get; set; }
        int MajorVersion { get; set; }
        int InterfaceVersion { get; set; }
        string ResultsPath { get; }
        string WorkingOrdersPath { get; }
        string FtaRootDirPath { get; }
        string OfflineTilesPath { get; }
        string HttpLogsPath { get; }
        string DefaultUpdateTime { get; }
        string LastUpdateFromServer { get; set; }
        string HostName { get; }
        string TimeFormat { get; }        
        string ProjectName { get; set; }
        FtaModes FtaWorkingMode { get; set; }
        /// <summary>
        /// This has no setter here, so callers change it with UpdateDeviceConnectionState.
        /// ServerConnectionState below works the same way with UpdateServerConnectionState.
        /// </summary>
        ConnectionStates DeviceConnectionState { get; }
        ConnectionStates ServerConnectionState { get; }
        /// <summary>
        /// This is settable separately from the ConnectionToDeviceStateChanged event, which carries
        /// a value of the same type.
        /// </summary>
        ConnectionToDeviceErrors ConnectionToDeviceErrorState { get; set; }        
        IWorkingOrder CurrentOrder { get; set; }
        IFtaScreenManager ScreenManager { get; set; }
        void CloseApplicationRequest();
        void ShowAppAbout();
        void UpdateDeviceConnectionState(ConnectionStates state);
        void UpdateServerConnectionState(ConnectionStates state);
        double ApplicationHeght { get; set; }
        double ApllicationWidth { get; set; }
        string ApplicationName { get; }
        string GetOutputFileSuffix();
        int MaximalAggTput { get; }
    }
}
