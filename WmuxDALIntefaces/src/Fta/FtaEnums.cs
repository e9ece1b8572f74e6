using System.ComponentModel;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;

namespace WmuxDALIntefaces.Fta
{
	/// <summary>
	/// The Description attributes give the display text; members without one show their enum name.
	/// </summary>
	public enum FtaModes
	{
		Unknown = 0,
		[Description("Site Walk")]
		SiteWalk = 1,
		[Description("Commissioning")]
		Commissioning = 2,
		Viewer = 3,
		Commission = Commissioning,
		// Online is the mode while no unit answers (009 sets it on disconnection); it follows Viewer.
		Online = 4,
		// 022's names (field app): shown both ways.
		Both = 5,
		None = Unknown,
		SiteSurvey = SiteWalk,
		Surveyor = SiteWalk,
		SurveyAndInstall = SiteWalk,
		Ppsitesurvey = SiteWalk,
		Installation = Commissioning,
		InstallOnly = Commissioning,
		RemoteMonitoring = Viewer,
		Disconnect = Online,
	};

	public enum ConnectionToDeviceErrors
	{
		Unknown = 0,
		Success = 1,
		[Description("No Responce from Host")]
		NoResponce = 2,
		NotSupported = 3,
		NotRecongnized = 4,
		ProxyServerBusy = 5,
		ProxyServerUnreachable = 6,
		OemNotSupported = 7,
		// The login checks of 019 (AccessHelper) reject the input before connecting.
		_ERROR_USER_INPUT = 8,
		// Names that 019's detection gives the outcomes above.
		WMUX_CONNECTED = Success,
		WMUX_NOT_CONNECTED = Unknown,
		WMUX_NOT_FOUND = NoResponce,
		WMUX_UNSUPPORTED = NotSupported,
		WMUX_UNKNOWN = NotRecongnized,
		WMUX_PROXY_SERVER_BUSY = ProxyServerBusy,
		WMUX_PROXY_SERVER_UNREACHABLE = ProxyServerUnreachable,
		WMUX_EVNELIA5K_NOT_SUPPORTED = OemNotSupported,
	}

	/// <summary>
	/// InProcess is shown as "Connecting", so the display text and the member name differ.
	/// </summary>
	public enum ConnectionStates
	{
		Unknown = 0,
		[Description("Connected")]
		Connected = 1,
		[Description("Connecting")]
		InProcess = 2,
		[Description("Not Connected")]
		Disconnected = 3,
		CONNECTED = Connected,
		CONNECTING = InProcess,
		DISCONNECTED = Disconnected,
	}

	/// <summary>
	/// The application steps in order from Login to Close; Viewer and ManualMode lead off the main
	/// path.
	/// </summary>
	public enum FtaApplicationStates
	{
		Unknown = 0,
		[Description("Login")]
		Login = 1,
		[Description("Mode Selection")]
		ModeSelection = 2,
		[Description("Project Selection")]
		ProjectSelection = 3,
		[Description("Work")]
		Work = 4,
		[Description("Report Viewer")]
		Viewer = 5,
		[Description("Manual Mode")]
		ManualMode = 6,
		[Description("Close")]
		Close = 7,
		AppTermination = Close,
		ManualSelection = ManualMode,
		OrdersSelection = Work,
		// 009 asks for the project code where 022's pages show the mode selection (project, manual).
		ProjectCodeInput = ModeSelection,
		ViewerMode = Viewer,
		// 022's names: the pages it switches to (manual mode goes straight to the antenna alignment).
		WorkingOrders = Work,
		RemoteMonitoring = Viewer,
		AntennaAlignment = ManualMode,
		Closing = Close,
		Default = Unknown,
		// States that only 022's title and upload converters name.
		LogedInAsLocalUser = 8,
		LogedInAsCloudUser = 9,
		DataDownloaded = 10,
		DataUploadToCloud = 11,
		DataUploadToDevice = 12,
	}
}
