using System;
using System.IO;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;

namespace WmuxDALImpl.Fta
{
    /// <summary>
    /// The field tool's shared state (IFtaSharedDataService), which 009's controller, helpers and
    /// 022's screens fetch with IoC.Get: the project and order in work, the version numbers sent to
    /// the server, the connection states of the unit and the server, and the folders under
    /// Documents\WINTouch where orders, results, logs and map tiles are kept. The shell that starts
    /// the field tool registers one instance.
    /// </summary>
    public class FtaSharedDataService : Model, IFtaSharedDataService
    {
        /// <summary>Upper end of the aggregate throughput gauges, Mbps.</summary>
        private const int MAXIMAL_AGGREGATE_TPUT = 1000;

        private FtaModes _ftaWorkingMode;
        private ConnectionStates _deviceConnectionState = ConnectionStates.Disconnected;
        private ConnectionStates _serverConnectionState = ConnectionStates.Disconnected;
        private ConnectionToDeviceErrors _connectionToDeviceErrorState;
        private IWorkingOrder _currentOrder;
        private bool _isManualMode;

        public FtaSharedDataService()
        {
            FtaRootDirPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), GlobalResource.WINTouch);
            WorkingOrdersPath = Path.Combine(FtaRootDirPath, "WorkingOrders");
            ResultsPath = Path.Combine(FtaRootDirPath, "Results");
            HttpLogsPath = Path.Combine(FtaRootDirPath, "HttpLogs");
            OfflineTilesPath = Path.Combine(FtaRootDirPath, "Tiles");
            LastUpdateFromServer = DefaultUpdateTime;
        }

        /// <summary>Raised with the new error state when the link to the unit changes.</summary>
        public event Action<ConnectionToDeviceErrors> ConnectionToDeviceStateChanged;
        public event Action OnCloseApplication;
        public event Action OnShowAppAboutRequested;

        public bool IsProjectExists { get; set; }
        public bool SwuRecommended { get; set; }
        public bool SwuRequired { get; set; }
        public bool IsUserLoggedIn { get; set; }
        public int ProjectId { get; set; }
        public int ClientVersion { get; set; }
        public int MinorVersion { get; set; }
        public int MajorVersion { get; set; }
        public int InterfaceVersion { get; set; }
        public string ProjectName { get; set; }
        public IFtaScreenManager ScreenManager { get; set; }
        public double ApplicationHeght { get; set; }
        public double ApllicationWidth { get; set; }

        public bool IsManualMode
        {
            get { return _isManualMode; }
            set { _isManualMode = value; OnPropertyChanged(() => IsManualMode); }
        }

        public string FtaRootDirPath { get; private set; }
        public string WorkingOrdersPath { get; private set; }
        public string ResultsPath { get; private set; }
        public string HttpLogsPath { get; private set; }
        public string OfflineTilesPath { get; private set; }

        /// <summary>The "last updated" sent with the first working-order request: nothing fetched yet.</summary>
        public string DefaultUpdateTime { get { return "0"; } }

        public string LastUpdateFromServer { get; set; }

        /// <summary>This computer's name, sent with the requests and written into the results.</summary>
        public string HostName { get { return Environment.MachineName; } }

        /// <summary>Format of the dates in the results and the HTTP log.</summary>
        public string TimeFormat { get { return "yyyy-MM-dd HH:mm:ss"; } }

        public string ApplicationName { get { return GlobalResource.WINTouch; } }

        public int MaximalAggTput { get { return MAXIMAL_AGGREGATE_TPUT; } }

        public FtaModes FtaWorkingMode
        {
            get { return _ftaWorkingMode; }
            set { _ftaWorkingMode = value; OnPropertyChanged(() => FtaWorkingMode); }
        }

        public IWorkingOrder CurrentOrder
        {
            get { return _currentOrder; }
            set { _currentOrder = value; OnPropertyChanged(() => CurrentOrder); }
        }

        public ConnectionStates DeviceConnectionState { get { return _deviceConnectionState; } }

        public ConnectionStates ServerConnectionState { get { return _serverConnectionState; } }

        public ConnectionToDeviceErrors ConnectionToDeviceErrorState
        {
            get { return _connectionToDeviceErrorState; }
            set
            {
                _connectionToDeviceErrorState = value;
                OnPropertyChanged(() => ConnectionToDeviceErrorState);
                ConnectionToDeviceStateChanged?.Invoke(value);
            }
        }

        public void UpdateDeviceConnectionState(ConnectionStates state)
        {
            _deviceConnectionState = state;
            OnPropertyChanged(() => DeviceConnectionState);
        }

        public void UpdateServerConnectionState(ConnectionStates state)
        {
            _serverConnectionState = state;
            OnPropertyChanged(() => ServerConnectionState);
        }

        public void CloseApplicationRequest()
        {
            OnCloseApplication?.Invoke();
        }

        public void ShowAppAbout()
        {
            OnShowAppAboutRequested?.Invoke();
        }

        /// <summary>Suffix of the files a test writes: project, order and time, e.g. "12_7_20240131_142500".</summary>
        public string GetOutputFileSuffix()
        {
            return string.Format("{0}_{1}_{2:yyyyMMdd_HHmmss}", ProjectId, CurrentOrder != null ? CurrentOrder.ID : 0, DateTime.Now);
        }
    }
}
