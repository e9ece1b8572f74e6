/*
 * Abstract data layer that ties runtime settings to a scheduler service and activates devices from
 * a license key file. Setting changes and the scheduler's timer callbacks drive periodic work:
 * writing monitor rows to files, checking for web updates and Wi-Fi power, and renewing a RADIUS
 * session over SNMP or Telnet. Key activation parses the file on a background worker, pairs each
 * serial with a device, activates the pairs one after another, and posts the collected results
 * back to the caller's synchronization context. Subclasses supply the devices, monitor rows and
 * headers, and must assign m_service before Init or any scheduling method runs. Init subscribes to
 * settings and applies them, and Dispose releases the surveyor and the session timer.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Timers;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Data;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Services;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Services;
using WmuxDALIntefaces.SiteSurveyor;
using WmuxDALImpl.AntennaAlignment;
using WmuxDALImpl.Classes.Helpers;
using WmuxDALImpl.SiteSurveyor;
using System.Text.RegularExpressions;
using LogoFX.Infra;
using GlobalConsts = WmuxCommonCS.GlobalConsts;
using IMonitorFileHelper = WmuxDALIntefaces.Interfaces.IMonitorFileHelper;

namespace WmuxDALImpl
{
	/// <summary>
	/// Holds the scheduler-driven behaviour shared by every data layer. Subclasses provide device
	/// access, monitor formatting and update retrieval through the abstract members.
	/// </summary>
	public abstract class CDataLayerBase : Model, IUserDataLayer
	{
		/// <summary>
		/// Serves as both the log text and the reported status when reading back an activation
		/// result fails.
		/// </summary>
		private const string ACTIVATION_KEY_FAILED = "get activation key response failed";


		protected const string TAB_DELIMETER = "\t";

		/// <summary>
		/// Upper bound on lines read from a license key file. Reaching it makes parsing fail, not
		/// just stop reading.
		/// </summary>
		private const int LINES_IN_LICENSE_KEY_FILE = 10000;

		protected const string FAILED_TO_ENABLE_FTA = "{0} - Failed to Enable FTA";

		protected const string INVALID_SERIAL_NUMBER = "Invalid Serial Number";

		#region Private Members

		protected const int ENABLE_FTA = 2;

		#endregion

		#region Protected Members

		/// <summary>
		/// Scheduler service that every periodic action here is registered with and removed from.
		/// It is not assigned in this class, so a subclass must set it first.
		/// </summary>
		protected IBLService m_service;
		protected IDiagnosticManager m_diagnosticManager;
		protected IRuntimeSettings m_settings;
		/// <summary>
		/// Three separate writers, one each for the monitor file, utilization output and the site
		/// surveyor CSV, so the streams can be opened and closed on their own.
		/// </summary>
		protected readonly IOutFile _fileWriterMonitor;
		protected readonly IOutFile _fileWriterUtilization;
		protected readonly IOutFile _fileWriterSurveyorMonitor;

		protected WebUpdatesManager m_updatesManager;

		protected BackgroundWorker _backgroundWorker;

		protected SiteSurveyorElement _siteSurveyor = null;

		protected AntennaAlignmentElement _alignmnetElement = null;

		protected MonitorFileHelperBase _monitorFileHelper = null;
		#endregion

		/// <summary>
		/// Resolves settings and the file writers from the IoC container, so the container must be
		/// configured before any data layer is built.
		/// </summary>
		protected CDataLayerBase()
		{
			m_settings = IoC.Get<IRuntimeSettings>();
			// Each call asks the factory for a new writer, which gives the three fields
			// independent instances.
			_fileWriterMonitor = IoC.Get<IDataAccess>().OutFileWriter.GetFileWriter();
			_fileWriterUtilization = IoC.Get<IDataAccess>().OutFileWriter.GetFileWriter();
			_fileWriterSurveyorMonitor = IoC.Get<IDataAccess>().OutFileWriter.GetFileWriter();

			_backgroundWorker = new BackgroundWorker();
			IsInitialized = true;
		}

		#region Abstract Methods

		public abstract IDiagnosticManager DiagnosticMngr { get; }

		protected abstract string GetMonitorRow(bool fromDiagnostic, string delimiter = "\t");

		protected abstract string GetMonitorFileHeader(string delimiter = "\t");

		protected abstract void GetUpdatesData(ResultCallback<IUIResponse> callback);

		protected abstract List<IDevice> GetDevices();

		public abstract string GetTrapLocation(string ipAddress, string ipv6Address);

		public abstract IPerfMonitorManager GetPerfMonitorManager(IDevice device);

		public abstract List<string> GetDevicesForSWU();

		public abstract void GetBands(Action<AsyncResponceEventArgs<IList<IBand>>> resultCallback);

		public abstract void ChangeBand(IBand selectedBand, Action<AsyncResponceEventArgs<IChangeBandResponse>> resultCallback);

		public abstract void ChangeTarget(string newIpAddress);

		public abstract void ResetAllDevices();

		public abstract ILocalDevice LocalDevice { get; }

		public abstract bool IsAutoReAlignmentSupported(IDevice device);

		#endregion

		/// <summary>
		/// Already set to true by the constructor. OnInitializedInvocator sets it again before
		/// raising OnInitialized.
		/// </summary>
		public bool IsInitialized { get; protected set; }

		/// <summary>
		/// Marks the layer initialized, then queues OnInitialized on the UI thread without waiting,
		/// so handlers run later on the dispatcher and not on the caller's thread.
		/// </summary>
		protected virtual void OnInitializedInvocator()
		{
			IsInitialized = true;

			if (OnInitialized != null)
			{
				Dispatch.BeginOnUiThread(OnInitialized);
			}
		}

		public virtual ISiteSurveyor SiteSurveyor
		{
			// Created on first access. Dispose clears the field, so a later access builds a new
			// element.
			get { return _siteSurveyor ?? (_siteSurveyor = new SiteSurveyorElement()); }
		}

		public IWebUpdatesManager WebUpdatesMngr
		{
			get { return m_updatesManager; }
		}

		public virtual IConfigurationUploadProvider ConfigurationUploadProvider { get; private set; }


		/// <summary>
		/// Keeps scheduler registrations and open files in step with the settings. It reacts only
		/// to MonitorToFile, MonitorFilePeriod and CheckUpdates and ignores every other property.
		/// </summary>
		protected virtual void SettingsPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			switch (e.PropertyName)
			{
				case "MonitorToFile":
					if (m_settings.MonitorToFile)
					{
						// The action is scheduled only when the file opens, so a failed open
						// leaves no timer writing into a closed writer.
						if (_fileWriterMonitor.OpenFile(m_settings.MonitorFilePath, this.GetMonitorFileHeader(TAB_DELIMETER), false))
						{
							m_service.AddActionToScheduler(
								new SchedulerData(BLConsts.eMpScheduleActions.WriteToFile),
								m_settings.MonitorFilePeriod,
								WeakDelegate.From<object>(ServiceScheduleTimerFired));
						}
					}
					else
					{
						m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.WriteToFile);
						_fileWriterMonitor.CloseFile();
					}
					break;

				// The scheduler has no period update, so each active action is removed and added
				// again with the new period. Utilization output uses MonitorFilePeriod as well.
				case "MonitorFilePeriod":
					if (m_settings.MonitorToFile)
					{
						m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.WriteToFile);
						m_service.AddActionToScheduler(
							new SchedulerData(BLConsts.eMpScheduleActions.WriteToFile),
							m_settings.MonitorFilePeriod,
							WeakDelegate.From<object>(ServiceScheduleTimerFired));
					}

					// Only re-registers an action that is already on. Turning UtilizationToFile on
					// is not handled in this switch.
					if (m_settings.UtilizationToFile)
					{
						m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.SaveUtilizationParamToFile);
						m_service.AddActionToScheduler(
							new SchedulerData(BLConsts.eMpScheduleActions.SaveUtilizationParamToFile),
							m_settings.MonitorFilePeriod,
							WeakDelegate.From<object>(ServiceScheduleTimerFired));
					}
					break;

				// Turning updates on starts the one-shot first check. Turning them off removes
				// both the first check and the recurring check, because either one may be
				// registered at that moment.
				case "CheckUpdates":
					if (m_settings.CheckUpdates == true)
					{
						AddUpdatesToScheduler();
					}
					else if (m_settings.CheckUpdates == false)
					{
						this.RemoveUpdatesFromScheduler(BLConsts.eMpScheduleActions.CheckUpdates);
						this.RemoveUpdatesFromScheduler(BLConsts.eMpScheduleActions.CheckUpdatesNotFirst);
					}
					break;
			}
		}

		public event Action<ILocalDeviceMonitorData> MoitorDataUpdated;
		public event Action OnInitialized;

		/// <summary>
		/// GenerateCpeDirectMonitorData runs only when a handler is attached. The base version
		/// returns null, so subscribers get null unless a subclass overrides it.
		/// </summary>
		protected void RaiseMonitorUpdatedEvent()
		{
			if (MoitorDataUpdated != null)
			{
				var data = GenerateCpeDirectMonitorData();

				MoitorDataUpdated(data);
			}
		}

		protected virtual void AddEvents()
		{
			m_settings.PropertyChanged += SettingsPropertyChanged;
		}

		protected virtual void RemoveEvents()
		{
			m_settings.PropertyChanged -= SettingsPropertyChanged;
		}

		#region BLTimerFired other than default

		/// <summary>
		/// Shared timer callback for the scheduled actions. The SchedulerData passed back tells
		/// which action fired, and one switch dispatches on its ActionName.
		/// </summary>
		protected virtual void ServiceScheduleTimerFired(object data)
		{
			// Runs on the scheduler's thread, so the culture is set there to keep number and date
			// formatting in the written rows consistent.
			Thread.CurrentThread.CurrentCulture = GlobalConsts.DefaultCulture;

			var schedulerData = data as SchedulerData;
			if (schedulerData == null)
			{
				ErrorLogger.addToLog("Empty scheduler data.", "m_service_ScheduleTimerFired", LogLevel.WRITE_TO_FILE);
				return;
			}

			switch (schedulerData.ActionName)
			{
				// Monitor rows are tab-separated to match the header written when the file was
				// opened. Write errors are logged and the timer keeps running.
				case BLConsts.eMpScheduleActions.WriteToFile:
					var dataJoinedWithSeparator = GetMonitorRow(false, TAB_DELIMETER);
					try
					{
						_fileWriterMonitor.WriteToFile(dataJoinedWithSeparator);
					}
					catch (Exception ex)
					{
						ErrorLogger.addToLog(ex.Message, ex.StackTrace);
					}

					break;

				// Surveyor rows use commas, matching the comma header that StartSurveyorMonitor
				// writes.
				case BLConsts.eMpScheduleActions.SurveyorWriteToFile:
					var DataSurveyorJoinedWithSeparator = GetMonitorRow(false, ",");
					try
					{
						_fileWriterSurveyorMonitor.WriteToFile(DataSurveyorJoinedWithSeparator);
					}
					catch (Exception ex)
					{
						ErrorLogger.addToLog(ex.Message, ex.StackTrace);
					}

					break;

				case BLConsts.eMpScheduleActions.CheckUpdatesNotFirst:
					GetUpdatesData(m_updatesManager.Callback);
					break;

				// The first check fires once. It fetches updates, unregisters itself and registers
				// CheckUpdatesNotFirst, which then repeats with the longer interval.
				case BLConsts.eMpScheduleActions.CheckUpdates:
					{
						GetUpdatesData(m_updatesManager.Callback);
						RemoveUpdatesFromScheduler(BLConsts.eMpScheduleActions.CheckUpdates);
						AddUpdatesToSchedulerNotFirst();
					}
					break;

				// The cast assumes the local device's Ethernet object is a CEthernet.
				case BLConsts.eMpScheduleActions.CheckWiFiPower:
					((CEthernet)LocalDevice.Ethernet).NotifyWiFiPowerMode();
					break;

				default:
					ErrorLogger.AddToLog("ERROR: DataLayerBase::ServiceScheduleTimerFired - unknown action name", String.Empty);
					break;
			}

		}

		/// <summary>
		/// Registers the one-shot first update check after 10000 scheduler units. It does nothing
		/// when no service is assigned yet.
		/// </summary>
		public void AddUpdatesToScheduler()
		{
			if (m_service != null)
			{
				m_service.AddActionToScheduler(
					new SchedulerData(BLConsts.eMpScheduleActions.CheckUpdates),
					10000,
					WeakDelegate.From<object>(ServiceScheduleTimerFired));
			}
		}

		/// <summary>
		/// Registers the recurring update check at 3600000 units. It is called after the first
		/// check has fired.
		/// </summary>
		public void AddUpdatesToSchedulerNotFirst()
		{

			if (m_service != null)
			{
				m_service.AddActionToScheduler(
					new SchedulerData(BLConsts.eMpScheduleActions.CheckUpdatesNotFirst),
					3600000,
					WeakDelegate.From<object>(ServiceScheduleTimerFired));
			}
		}

		private void RemoveUpdatesFromScheduler(BLConsts.eMpScheduleActions action)
		{
			if (m_service != null)
			{
				m_service.RemoveActionFromScheduler(action);
			}
		}

		/// <summary>
		/// Also reads LocalDevice, so a subclass must be able to supply it by the time this is
		/// called.
		/// </summary>
		public void AddWifiWarningToScheduler()
		{
			if (m_service != null && LocalDevice.Support.WifiSupported)
			{
				m_service.AddActionToScheduler(
					new SchedulerData(BLConsts.eMpScheduleActions.CheckWiFiPower),
					3600000,
					WeakDelegate.From<object>(ServiceScheduleTimerFired));
			}
		}
		#endregion

		/// <summary>
		/// The adapter parameter is not used here. Events are hooked before the settings are
		/// applied, so no change made after this point is missed.
		/// </summary>
		public virtual void Init(ICommunicationAdapter snmpAdapter)
		{
			AddEvents();

			CheckSettingsActions();
		}

		/// <summary>
		/// Applies settings already in force at start-up, the same way SettingsPropertyChanged
		/// applies later changes. Any exception is logged and swallowed, so start-up continues.
		/// </summary>
		protected virtual void CheckSettingsActions()
		{
			try
			{
				// Opens the monitor file with true as the last argument, where
				// SettingsPropertyChanged passes false.
				if (m_settings.MonitorToFile &&
					_fileWriterMonitor.OpenFile(
					m_settings.MonitorFilePath,
					GetMonitorFileHeader(TAB_DELIMETER),
					true))
				{
					m_service.AddActionToScheduler(
						new SchedulerData(BLConsts.eMpScheduleActions.WriteToFile),
						m_settings.MonitorFilePeriod,
						WeakDelegate.From<object>(ServiceScheduleTimerFired));
				}

				// Making sure there is a connection to snmp from the server
				// Only during management with Wmux, since Wmux requires SNMP being allowed
				if (IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive)
				{
					// SNMP-based renewal and Telnet-based renewal both use the
					// SnmpConnectMonitorTimer action, so only one of them can be registered at a
					// time.
					if (IoC.Get<IRuntimeSettings>().IsSnmpRadiusAuthenticationRequired)
					{
						InitSnmpConnectTimer();
					}
					else
					{
						InitTelnetTimer();
					}
				}

			}
			catch (Exception eTemp)
			{
				ErrorLogger.addToLog(eTemp.StackTrace, eTemp.Message);
			}
		}

		/// <summary>
		/// Schedules RADIUS SNMP renewal at the current RadiusSessionTimeOut. A failure to register
		/// is logged.
		/// </summary>
		private void InitSnmpConnectTimer()
		{
			try
			{
				m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.SnmpConnectMonitorTimer), IoC.Get<IRuntimeSettings>().RadiusSessionTimeOut,
					WeakDelegate.From<object>(RenewRadiusSnmpConnection));
			}
			catch (Exception eTemp)
			{
				ErrorLogger.addToLog(eTemp.StackTrace, eTemp.Message);
			}
		}

		/// <summary>
		/// Runs on each renewal tick. Local devices that are not CMpDeviceBase are skipped.
		/// </summary>
		private void RenewRadiusSnmpConnection(object obj)
		{
			GlobalMethods.Log("RenewRadiusSnmpConnection called", false);
			CMpDeviceBase deviceTemp = LocalDevice as CMpDeviceBase;
			if (deviceTemp != null)
				deviceTemp.HandleRadiusSnmpAuthentication();
		}

		private void InitTelnetTimer()
		{
			try
			{
				ActivateTelnetTimer();
			}
			catch (Exception eTemp)
			{
				ErrorLogger.addToLog(eTemp.StackTrace, eTemp.Message);
			}
		}

		/// <summary>
		/// Each tick creates a new authentication service and sends one Telnet request. The reply
		/// arrives in RadiusResponceRceived.
		/// </summary>
		private void RenewTelnetSession(
			object o)
		{
			TelnetAuthentificationService telnetAuthenticationService = new TelnetAuthentificationService();
			telnetAuthenticationService.SendTelnetRequest(RadiusResponceRceived);
		}

		/// <summary>
		/// For Ok, ActiveSessionExists and AccessRejected, the user is logged off on the UI thread.
		/// Any other status stores the returned session timeout in the settings.
		/// </summary>
		private void RadiusResponceRceived(TesnetAuthentificationResponce responce)
		{
			switch (responce.Status)
			{
				case TesnetAuthentificationStatus.Ok:
				case TesnetAuthentificationStatus.ActiveSessionExists:
				case TesnetAuthentificationStatus.AccessRejected:
					{
						// log off

						Dispatch.BeginOnUiThread(() =>
						{
							IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().LogOff(null);
						});
					}
					break;
				default:
					{
						IoC.Get<IRuntimeSettings>().RadiusSessionTimeOut = responce.SessionTimeOut;
					}
					break;
			}
		}

		/// <summary>
		/// Removes the shared SnmpConnectMonitorTimer action, so it stops either kind of renewal.
		/// </summary>
		private void StopTelnetTimer()
		{
			try
			{
				m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.SnmpConnectMonitorTimer);
			}
			catch (Exception eTemp)
			{
				ErrorLogger.addToLog(eTemp.StackTrace, eTemp.Message);
			}
		}

		/// <summary>
		/// Uses the timeout read at registration time. A timeout stored later by
		/// RadiusResponceRceived takes effect only when the action is registered again.
		/// </summary>
		private void ActivateTelnetTimer()
		{
			m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.SnmpConnectMonitorTimer), IoC.Get<IRuntimeSettings>().RadiusSessionTimeOut,
						WeakDelegate.From<object>(RenewTelnetSession));
		}

		#region ActivateKeyFile::background worker

		/// <summary>
		/// Runs on the worker thread. It invokes the callback there directly, so everything the
		/// callback does also starts off the caller's thread.
		/// </summary>
		private void ParseLicenseKeyFileDoWork(object sender, DoWorkEventArgs e)
		{
			var arg = e.Argument as ParsingArgument;

			if (arg == null)
				return;

			string message;
			AsyncResponceEventArgs<ParsingResult> result;

			Dictionary<string, List<string>> serialsKeys;
			if (TryParseLicenseKeyFile(arg.Path, out serialsKeys, out message))
			{
				result = new AsyncResponceEventArgs<ParsingResult>(new ParsingResult { SerialsKeys = serialsKeys });
			}
			else
			{
				result = new AsyncResponceEventArgs<ParsingResult>(null) { Error = new Error(message, null) };
			}

			// A missing argument or callback makes the parse end quietly, with no result reported.
			if (arg.Callback != null)
			{
				arg.Callback(result);
			}
		}

		/// <summary>
		/// ActivateKeyFile attaches both handlers on every call, so they are detached here once a
		/// run finishes. This keeps the next call from running them twice.
		/// </summary>
		private void ParseLicenseKeyFileCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			_backgroundWorker.DoWork -= ParseLicenseKeyFileDoWork;
			_backgroundWorker.RunWorkerCompleted -= ParseLicenseKeyFileCompleted;
		}

		/// <summary>
		/// Builds a map from serial number to every key listed for it. It returns false with a
		/// resource message if the file is missing, reaches the line limit or has no matching
		/// lines.
		/// </summary>
		private bool TryParseLicenseKeyFile(string path, out Dictionary<string, List<string>> serialsKeys, out string errMsg)
		{
			errMsg = string.Empty;
			serialsKeys = null;

			if (File.Exists(path))
			{
				using (StreamReader input = new StreamReader(path))
				{
					serialsKeys = new Dictionary<string, List<string>>();

					int index = 0;
					string s;
					// A matching line holds the word Key, a tab, an alphanumeric serial, a tab and
					// the key text. For example "Key\tAB12\tXYZ" gives serial AB12 and key XYZ.
					Regex reg = new Regex(@"Key\t[a-zA-Z0-9]+\t.+");

					// The check on index comes after ReadLine, so the loop stops once 10000 lines
					// have been read.
					while (((s = input.ReadLine()) != null) && (index < LINES_IN_LICENSE_KEY_FILE))
					{
						++index;

						if (reg.IsMatch(s))
						{
							// Empty entries are dropped, so several tabs in a row still count as
							// one separator before the fields are indexed.
							string[] strArray = s.Split(new[] { TAB_DELIMETER }, StringSplitOptions.RemoveEmptyEntries);

							string serial = strArray[1];
							string key = strArray[2];

							if (serialsKeys.ContainsKey(serial))
							{
								serialsKeys[serial].Add(key);
							}
							else
							{
								serialsKeys.Add(serial, new List<string> { key });
							}
						}
					}

					// Compares the count of lines read, not of keys found. A file whose line count
					// reaches 10000 is rejected, even when the limit falls on its last line.
					if (index >= LINES_IN_LICENSE_KEY_FILE)
					{
						errMsg = GlobalResource.LicenseKeyFileTooLongErrorMsg;
						return false;
					}

					if (serialsKeys.Count == 0)
					{
						errMsg = GlobalResource.LicenseKeySerialListIsEmptyErrorMsg;
						return false;
					}
				}
			}
			else
			{
				errMsg = GlobalResource.LicenseKeyFileNotFoundErrorMsg;
				return false;
			}

			return true;
		}

		/// <summary>
		/// Produces one DeviceKey for each key. For example, serial S1 with keys K1 and K2 and no
		/// device with that serial yields two entries with a null Device and IsKnownDevice false.
		/// </summary>
		private List<DeviceKey> BuildDeviceKeysList(List<IDevice> devices, Dictionary<string, List<string>> serialKeys)
		{
			var result = new List<DeviceKey>();

			foreach (string serial in serialKeys.Keys)
			{
				// Takes the first device whose serial matches exactly, comparing by case.
				IDevice device = devices.Find(d => d.Product.SerialNumber == serial);
				bool isKnownDevice = device != null;

				List<string> keys = serialKeys[serial];
				result.AddRange(
					keys.Select(key => new DeviceKey { Device = device, Serial = serial, Key = key, IsKnownDevice = isKnownDevice }));
			}

			return result;
		}

		internal class ParsingArgument
		{
			public string Path { get; set; }

			public Action<AsyncResponceEventArgs<ParsingResult>> Callback { get; set; }
		}

		internal class ParsingResult
		{
			public Dictionary<string, List<string>> SerialsKeys { get; set; }
		}

		internal class DeviceKey
		{
			public IDevice Device { get; set; }
			public string Serial { get; set; }
			public string Key { get; set; }
			public bool IsKnownDevice { get; set; }
		}

		#endregion

		/// <summary>
		/// Takes the first entry off the shared list and handles it. Only after its result is added
		/// does it recurse on the rest, so activations run one at a time in file order. The
		/// caller's callback is called once, after the last entry.
		/// </summary>
		private void ActivateDevices(List<DeviceKey> deviceKeys, IList<IActivationData> activationResult, Action<AsyncResponceEventArgs<IList<IActivationData>>> callback)
		{
			DeviceKey info = deviceKeys[0];
			deviceKeys.RemoveAt(0);

			// Known devices go through ActivateDevice asynchronously. The recursion continues
			// inside its callback.
			if (info.IsKnownDevice)
			{
				ActivateDevice(info.Device, info.Key,
					activationData =>
					{
						activationResult.Add(activationData.Responce);

						if (deviceKeys.Count == 0)
						{
							callback(new AsyncResponceEventArgs<IList<IActivationData>>(activationResult));
							return;
						}

						ActivateDevices(deviceKeys, activationResult, callback);
					});
			}
			else
			{
				// A serial that matches no device is recorded as Not Applied straight away, with
				// no request sent.
				activationResult.Add(new ActivationDataHolder { Name = string.Empty, Serial = info.Serial, Key = info.Key, Status = "Not Applied", IsActivated = false });
				if (deviceKeys.Count == 0)
				{
					callback(new AsyncResponceEventArgs<IList<IActivationData>>(activationResult));
					return;
				}

				ActivateDevices(deviceKeys, activationResult, callback);
			}
		}

		/// <summary>
		/// Collects a diagnostic snapshot: a tab-separated header followed by one row for each
		/// timer tick, returned through the callback.
		/// </summary>
		public void GetMonitorDiagnosticData(string textDelimiter, ResultCallback<string> callback)
		{
			// Ten ticks each append one row. The eleventh tick removes the action and delivers the
			// text, so the callback gets the header plus 10 rows.
			var counter = 10;
			var monitorData = GetMonitorFileHeader(TAB_DELIMETER) + "\r\n";

			if (!m_service.IsRunning)
			{
				callback(new AsyncResponceEventArgs<string>(string.Empty));
			}

			// This callback is passed directly, not through WeakDelegate.From as the other
			// registrations are.
			Action<object> timerCallback = delegate(object o)
			  {
				  var scheduleData = o as SchedulerData;

				  if (scheduleData == null ||
					  scheduleData.ActionName != BLConsts.eMpScheduleActions.LicenseKeyDiagnosticMonitor)
				  {
					  return;
				  }

				  if (DiagnosticManagerBase.DesiredCpesList == null ||
					  DiagnosticManagerBase.DesiredCpesList.Count < 1)
				  {
					  m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.LicenseKeyDiagnosticMonitor);
					  return;
				  }

				  // The timer stops without calling the callback when DesiredCpesList is null or
				  // empty.
				  if (counter <= 0)
				  {
					  m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.LicenseKeyDiagnosticMonitor);
					  callback(new AsyncResponceEventArgs<string>(monitorData));
				  }
				  else
				  {
					  counter--;
					  monitorData += this.GetMonitorRow(true, textDelimiter);
				  }
			  };

			m_service.AddActionToScheduler(
				new SchedulerData(BLConsts.eMpScheduleActions.LicenseKeyDiagnosticMonitor),
				m_settings.MonitorFilePeriod,
				timerCallback);
		}

		/// <summary>
		/// Sends a reset request to each reachable device and posts an informational trap for it.
		/// Devices that cannot be reached are skipped.
		/// </summary>
		public void ResetDevice(IList<IDevice> devices, ResultCallback<IUIResponse> callback = null)
		{
			foreach (var device in devices)
			{
				// A local device in the BTS self-test state is reset even when it is not
				// accessible.
				var toReset = device is ILocalDevice && ((ILocalDevice)device).Status == BLConsts.eBtsStates.BTS_SELF_TEST;
				if (device.IsAccessible || toReset)
				{
					device.SetAttributeData(MibAttributes.Reset, 3,
											(int)BLConsts.eMPInterruptAtts.noAttribute);
					device.SetDataRequest(BLConsts.eMPBLInterrupts.set_Reset, callback);

					try
					{
						IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(String.Format("{0} {1}", device.Name,
																	GlobalResource.frmMDIMsg_SiteWillbeReset),
												   GlobalConsts.eTrapType.INFO_TRAP);
					}
					catch (Exception e)
					{
						ErrorLogger.addToLog("CDataLayerBase::ResetDevice - Reset failed", e.Message);
					}
				}
			}
		}

		public bool IsConnected { get; protected set; }

		/// <summary>
		/// Copies the handler to a local first, so a handler removed on another thread between the
		/// check and the call does not cause a null call.
		/// </summary>
		protected void InvokeOnDisconnected(EventArgs e)
		{
			var onDisc = OnDisconnected;
			if (onDisc != null)
			{
				onDisc(this, e);
			}
		}

		public event EventHandler OnDisconnected;

		/// <summary>
		/// Clears the surveyor so a later SiteSurveyor access builds a new one, and removes the
		/// RADIUS renewal action. Monitor file writers are not closed here.
		/// </summary>
		public virtual void Dispose()
		{
			if (this._siteSurveyor != null)
			{
				this._siteSurveyor.Dispose();
				this._siteSurveyor = null;
			}
			StopTelnetTimer();
		}

        public IMultipleAlertsManager GetMultiAlertManager(string deviceType)
        {
            return new MultipleAlertsManager(deviceType);
        }

        #region IUserDataLayer

        /// <summary>
        /// Parsing runs on the background worker. The operation created here captures the caller's
        /// synchronization context, and both outcomes are posted through it, so the callback runs
        /// in the caller's context.
        /// </summary>
        public void ActivateKeyFile(string path, Action<AsyncResponceEventArgs<IList<IActivationData>>> callback)
		{
			var operation = AsyncOperationManager.CreateOperation(null);

			var activationResult = new List<IActivationData>();

			// The handlers are attached per call and detached in ParseLicenseKeyFileCompleted.
			_backgroundWorker.DoWork += ParseLicenseKeyFileDoWork;
			_backgroundWorker.RunWorkerCompleted += ParseLicenseKeyFileCompleted;

			// Runs on the worker thread. A parse error goes straight back to the caller; otherwise
			// devices are fetched and the sequential activation chain starts from that thread.
			Action<AsyncResponceEventArgs<ParsingResult>> parsingCallback =
				parsingResult =>
				{
					if (parsingResult.Error != null)
					{
						if (callback != null)
						{
							var resp = new AsyncResponceEventArgs<IList<IActivationData>> { Error = parsingResult.Error };
							operation.Post(state =>
												{
													callback(resp);
												}, null);
						}
					}
					else
					{
						// The device list is read at this point, after parsing, so it reflects
						// devices known when the file finished parsing.
						List<IDevice> devices = GetDevices();
						Dictionary<string, List<string>> serialKeys = parsingResult.Responce.SerialsKeys;
						List<DeviceKey> deviceKeys = BuildDeviceKeysList(devices, serialKeys);

						this.ActivateDevices(deviceKeys, activationResult,
							result =>
							{
								if (callback != null)
								{
									operation.Post(state =>
													{
														callback(result);
													}, null);
								}
							});
					}
				};

			var argument = new ParsingArgument { Callback = parsingCallback, Path = path };

			_backgroundWorker.RunWorkerAsync(argument);
		}

		/// <summary>
		/// Writes the key to the device, then reads the capture result back. Each outcome adds a
		/// trap and reports a single ActivationDataHolder through the callback.
		/// </summary>
		public void ActivateDevice(IDevice device, string licenseKey, Action<AsyncResponceEventArgs<IActivationData>> callback)
		{
			// Inaccessible devices are reported at once as Not Accessible, with no request sent.
			if (!device.IsAccessible)
			{
				IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(device.Name + " Not Accessible", GlobalConsts.eTrapType.ERROR_TRAP);
				callback(new AsyncResponceEventArgs<IActivationData>(new ActivationDataHolder { Name = device.Name, Serial = device.Product.SerialNumber, Key = licenseKey, Status = "Not Accessible", IsActivated = false }));

				return;
			}

			device.SetAttributeData(MibAttributes.ActivationKey, licenseKey, (int)BLConsts.eMPInterruptAtts.noAttribute);
			// A null set result or an Offline error status counts as a failed set. In that case
			// the read-back is skipped.
			device.SetDataRequest(BLConsts.eMPBLInterrupts.set_CaptureKeyFile, result =>
			{
				if ((result == null) || (result.Responce != null && result.Responce.ErrorStatus == BLConsts.eErrorStatus.Offline))
				{
					IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(String.Format("{0} {1}", device.Name, GlobalResource.genMsg_SET_FAILED), GlobalConsts.eTrapType.ERROR_TRAP);
					callback(new AsyncResponceEventArgs<IActivationData>(new ActivationDataHolder { Name = device.Name, Serial = device.Product.SerialNumber, Key = licenseKey, Status = GlobalResource.genMsg_SET_FAILED, IsActivated = false }));

					return;
				}

				// The status text is whatever the read-back returns, or ACTIVATION_KEY_FAILED when
				// the read fails.
				device.GetDataRequest(BLConsts.eMPBLInterrupts.get_CaptureKeyFile, getResponse =>
				{
					string response;

					if (getResponse == null || getResponse.Error != null || getResponse.Responce == null)
					{
						ErrorLogger.addToLog(ACTIVATION_KEY_FAILED, device.Name, LogLevel.WRITE_TO_FILE);

						response = ACTIVATION_KEY_FAILED;
					}
					else
					{
						response = getResponse.Responce.DataObject.ToString();
					}

					IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(
						String.Format("{0} {1}", device.Name, response),
						GlobalConsts.eTrapType.INFO_TRAP);

					// IsActivated depends on the set request's error, not on the read-back. A
					// failed read after a successful set still reports activated.
					callback(new AsyncResponceEventArgs<IActivationData>(
						new ActivationDataHolder { Name = device.Name, Serial = device.Product.SerialNumber, Key = licenseKey, Status = response, IsActivated = (result.Error == null) }));
				}, 0);
			});
		}

		/// <summary>
		/// Picks the devices from an activation summary that need an air resync and resyncs them.
		/// </summary>
		public void FilterDevicesToReSyncAndReSyncThem(IEnumerable<IActivationData> listOfActivationDataFromSummary)
		{
			var listOfDevices = this.GetDevices();
			var listOfDevicesToResync = new List<IDevice>();
			foreach (var data in listOfActivationDataFromSummary)
			{
				IDevice device = null;
				// Devices with empty serials are ignored. The first device whose serial equals the
				// entry's serial is used.
				if (listOfDevices.Any((deviceInList => !String.IsNullOrEmpty(deviceInList.Product.SerialNumber) && deviceInList.Product.SerialNumber.Equals(data.Serial))))
				{
					device = listOfDevices.First((deviceFromList => !String.IsNullOrEmpty(deviceFromList.Product.SerialNumber) && deviceFromList.Product.SerialNumber.Equals(data.Serial)));
				}

				// Needs a matched device whose entry is both activated and flagged for resync. BTS
				// devices are never resynced here.
				if (device != null && data.IsResyncCondition && data.IsActivated && !(device is IBts))
				{
					listOfDevicesToResync.Add(device);
				}
			}

			this.ReSyncDevices(listOfDevicesToResync);
		}

        public List<Action> AfterResetActions { get; protected set; }

		/// <summary>
		/// Sends the resync only to accessible devices, with no callback, so results are not
		/// reported.
		/// </summary>
		private void ReSyncDevices(IEnumerable<IDevice> listOfDevicesToResync)
		{
			foreach (IDevice device in listOfDevicesToResync)
			{
				if (device.IsAccessible)
				{
					// The attribute is set before the request is sent, because the request carries
					// the value that was set.
					device.SetAttributeData(MibAttributes.AirResync, "-1", (int)BLConsts.eMPInterruptAtts.noAttribute);
					device.SetDataRequest(BLConsts.eMPBLInterrupts.set_AirResync, null);
				}
			}
		}
		#endregion

		/// <summary>
		/// GetDevices runs now, but the predicate and projection run only when the result is
		/// enumerated, so they see device state at that later time.
		/// </summary>
		public IEnumerable<string> GetDevicesProperties(Predicate<IDevice> predicate, Func<IDevice, string> returnPropertyFunc)
		{
			var resultCpes = this.GetDevices().Where(device => predicate(device))
												.Select(device => returnPropertyFunc(device));

			return resultCpes;
		}

		public virtual void UpdateBand(IBand selectedBand, Action<bool> resultCallback)
		{
			return;
		}
		public virtual void CollectFixDevicesSettings(Action<IFixDevices> callback)
		{
			return;
		}

		/// <summary>
		/// Fills fixDevicesSettings one CPE at a time. It consumes the cpes list from the front and
		/// recurses after the QoS and VLAN replies for the current CPE, then calls callback once
		/// the list is empty.
		/// </summary>
		protected void CollectFixDeviceSettings(FixDevices fixDevicesSettings, List<ICpe> cpes, IBts bts, Action callback)
		{
			if (cpes.Count == 0)
			{
				callback();
				return;
			}

			// The caller's list is emptied as a side effect.
			var cpe = cpes[0];
			cpes.RemoveAt(0);
			var fixSettings = new FixDeviceSettings();
			// Initialization Wi5
			if ((bts is IBtsSector) && bts.Support.Gen4Supported)
			{
				// Gen4 BTS sectors also record the HSU resource type and delay sensitivity, which
				// assumes each CPE is an ICpeRemote.
				fixSettings.CpeId = cpe.CpeId;
				fixSettings.Name = cpe.Name;
				// Falls back to the air MAC address held by the BTS when the CPE's own MAC address
				// is empty.
				fixSettings.MacAddress = String.IsNullOrEmpty(cpe.Product.MacAddress) ? ((IProductDataCpe)cpe.Product).AirMacAddressInBts : cpe.Product.MacAddress;
				fixSettings.Location = cpe.Location;
				// Uses invariant culture, so coordinates always use a dot as the decimal mark, for
				// example "32.5,34.9".
				fixSettings.GeoLocation = string.Format(CultureInfo.InvariantCulture, "{0},{1}", cpe.GeoInformation.DeviceLatitude, cpe.GeoInformation.DeviceLongitude);
				fixSettings.TimeSlots = cpe.NumOfResources.DownLink;
				fixSettings.TimeSlotsUL = cpe.NumOfResources.UpLink;
				fixSettings.AntennaMode = cpe.Antenna.AntennaTxMode;
				fixSettings.EthernetData = cpe.Ethernet as IEthernetCpe;
				// The cast assumes every CPE under a Gen4 sector is an ICpeRemote.
				fixSettings.HsuResourceType = ((ICpeRemote)cpe).HsuResourceType;
				fixSettings.DelaySensitivity = ((ICpeRemote)cpe).DelaySensitivity;
			}
			else // Wi3
			{
				fixSettings.CpeId = cpe.CpeId;
				fixSettings.Name = cpe.Name;
				fixSettings.MacAddress = String.IsNullOrEmpty(cpe.Product.MacAddress) ? ((IProductDataCpe)cpe.Product).AirMacAddressInBts : cpe.Product.MacAddress;
				fixSettings.Location = cpe.Location;
				fixSettings.GeoLocation = string.Format(CultureInfo.InvariantCulture, "{0},{1}", cpe.GeoInformation.DeviceLatitude, cpe.GeoInformation.DeviceLongitude);
				fixSettings.TimeSlots = cpe.NumOfResources.DownLink;
				fixSettings.TimeSlotsUL = cpe.NumOfResources.UpLink;
				fixSettings.AntennaMode = cpe.Antenna.AntennaTxMode;
				fixSettings.EthernetData = cpe.Ethernet as IEthernetCpe;
			}

			// The QoS request is made first and the VLAN request only inside its reply. A failed
			// or null reply leaves that field unset, and collection goes on.
			bts.GetDataRequest(BLConsts.eMPBLInterrupts.get_SwitchPortParams, qos =>
			{
				if (qos != null && qos.Error == null)
				{
					fixSettings.QosData = qos.Responce.DataObject as IQosCpeData;
				}
				bts.GetDataRequest(BLConsts.eMPBLInterrupts.get_ToBts_Vlan, vlan =>
				{
					if (vlan != null && vlan.Error == null)
					{
						fixSettings.VlanData = vlan.Responce.DataObject as IVlanConfig;
					}

					// The entry is keyed by CpeId and added only after both replies have arrived.
					fixDevicesSettings.FixDevicesSettings.Add(fixSettings.CpeId, fixSettings);
					CollectFixDeviceSettings(fixDevicesSettings, cpes, bts, callback);
				}, cpe.CpeId);
			}, cpe.CpeId);
		}

		/// <summary>
		/// Opens the surveyor file with a comma header and schedules rows every 1000 scheduler
		/// units. If the file cannot be opened, nothing is scheduled.
		/// </summary>
		public void StartSurveyorMonitor(string path)
		{
			if (_fileWriterSurveyorMonitor.OpenFile(path, GetMonitorFileHeader(","), false))
			{
				m_service.AddActionToScheduler(
					new SchedulerData(BLConsts.eMpScheduleActions.SurveyorWriteToFile),
					1000,
					WeakDelegate.From<object>(ServiceScheduleTimerFired));
			}
		}

		/// <summary>
		/// Removes the action before closing the file, so no scheduled write reaches the closed
		/// writer.
		/// </summary>
		public void StopSurveyorMonitor()
		{
			m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.SurveyorWriteToFile);
			_fileWriterSurveyorMonitor.CloseFile();
		}

		public virtual void ResetAllowableChannels()
		{
		}


		public IMonitorFileHelper MonitorFileHelper
		{
			get { return this._monitorFileHelper; }
		}

		public virtual List<IDevice> DevicesWithAutoRealignmentEnabled()
		{
			return new List<IDevice>();
		}

		public virtual void SetRemoteRequest(string serviceCommandStr, string toString, ResultCallback<IUIResponse> callback)
		{
			throw new InvalidOperationException("Current Data layer cannot perform remote requests");
		}

		public virtual IAntennaAlignmentElement AntAlignmnetElement
		{
			get
			{
				return null;
			}
		}

		public void ClearAntAlignmnetElement()
		{
			if (this._alignmnetElement != null)
			{
				this._alignmnetElement.Dispose();
				this._alignmnetElement = null;
			}
		}

		/// <summary>
		/// Removes pending queued queries at the given site for the stages tied to an interrupt.
		/// BTS stages go with the BTS reset and TX power cases, and the green field stage with RX
		/// traffic. Other interrupts leave the queues unchanged.
		/// </summary>
		public void CleanQueuedQueries(BLConsts.eMPBLInterrupts interrupt)
		{
			List<GlobalConsts.eQueryStages> stageListToRemove = new List<GlobalConsts.eQueryStages>();
			switch (interrupt)
			{
				case BLConsts.eMPBLInterrupts.set_ResetBts:
					{
						stageListToRemove = new List<GlobalConsts.eQueryStages>
						{
							GlobalConsts.eQueryStages.ReadCpeData,
							GlobalConsts.eQueryStages.ReadCpeDataAndResource,
							GlobalConsts.eQueryStages.ReadBtsStatus
						};

						m_service.CleanQueuedQueries(GlobalConsts.eSites.AT_BTS, stageListToRemove);
					}
					break;
				case BLConsts.eMPBLInterrupts.get_TxPowerLinear:
					{
						stageListToRemove = new List<GlobalConsts.eQueryStages>
						{
							GlobalConsts.eQueryStages.StartTxPower,
							GlobalConsts.eQueryStages.StartRSL,
							GlobalConsts.eQueryStages.StartTxPower
						};

						m_service.CleanQueuedQueries(GlobalConsts.eSites.AT_BTS, stageListToRemove);
					}
					break;
				case BLConsts.eMPBLInterrupts.get_RxTraffic:
					{
						stageListToRemove = new List<GlobalConsts.eQueryStages>
						{
							GlobalConsts.eQueryStages.ReadGreenField
						};

						m_service.CleanQueuedQueries(GlobalConsts.eSites.AT_CPE, stageListToRemove);
					}
					break;

			}
		}

		public virtual IProgressReporter ChangeBandProgressReporter
		{
			get { return null; }
		}

		/// <summary>
		/// The base version returns null, which RaiseMonitorUpdatedEvent passes to subscribers.
		/// </summary>
		protected virtual ILocalDeviceMonitorData GenerateCpeDirectMonitorData()
		{
			return null;
		}

		public virtual int GetRegisteredCpeIdFromName(string name)
		{
			return 0;
		}

		public virtual string GetRegisteredCpeNameFromId(int cpeId)
		{
			return String.Empty;
		}

		public virtual List<String> GetHsusSyncEServiceNoSupport()
		{
			return null;
		}

		public virtual List<String> GetHsus1588ServiceNoSupport()
		{
			return null;
		}

		public virtual string MatchFreqIdToBandDescription(int freq, List<IBand> bandData, out string status)
		{
			status = string.Empty;
			return null;
		}

		/// <summary>
		/// The base version reports completion at once with an empty string and does not activate
		/// anything.
		/// </summary>
		public virtual void PerformSitesurveyActivation(List<string> listofFtaDevices, Action<string> callBack)
		{
			if (callBack != null)
				callBack(String.Empty);
		}
	}
}
