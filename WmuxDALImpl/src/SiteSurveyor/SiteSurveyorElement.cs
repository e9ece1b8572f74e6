/*
 * Runs a frequency-by-frequency throughput scan for a site survey, gathers monitor samples per
 * channel and writes the results as CSV files. PerformTputTest builds a result holder and an empty
 * sample list for each channel. It starts an overall timer sized to the estimated scan time. For
 * point-to-point it then puts the HBS into throughput mode and sends a sweep command; for
 * multipoint it sends evaluation commands to the HSU every 20 seconds. The data layer then drives
 * everything through UpadteMonitorData, which refreshes GPS values and files each sample under its
 * frequency. On the first update after the timer or StopTputTest has set its flag, that method
 * aggregates results, saves them and ends the test. The timer thread, device callbacks and monitor
 * updates coordinate only through _isTestFinished, _isCanceled and IsTestInProcess.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.SiteSurveyor;
using WmuxCommonCS;
using Caliburn.Micro;
using LogoFX.Data;
using Dispatch = System.Windows.Threading.Dispatch;
using CpeOperationCmd = WmuxCommonCS.BLConsts.CpeOperationCmd;
using eMPBLInterrupts = WmuxCommonCS.BLConsts.eMPBLInterrupts;
using eCpeStates = WmuxCommonCS.BLConsts.eCpeStates;
using System.IO;
using System.Text;
using WmuxDALImpl.Classes.Fta.Helpers;
using System.Timers;

namespace WmuxDALImpl.SiteSurveyor
{
	public class SiteSurveyorElement : Model, ISiteSurveyor, IDisposable
	{
		private string _channelBw;

		private const int DEFAULT_SAMPLES_COUNT = 10;
		/// <summary>
		/// Seconds added to each channel's slot in the time estimate, on top of the registry
		/// out-of-sync time and one second per required sample.
		/// </summary>
		private const int LINK_ESTABLISH_TIME = 30; // Seconds
		private const string TPUT_FOLDER_NAME = "Throughput";
		/// <summary>
		/// Column order matches the appends in SaveTputDataToFile. Each data row ends with an extra
		/// delimiter, so rows carry one more empty field than the header.
		/// </summary>
		private const string HEADER = "Frequency,Synchronized,RSS Min Local[dBm],RSS Min Remote[dBm],RSS Max Local[dBm],RSS Max Remote[dBm],RSS Avg Local[dBm],RSS Avg Remote[dBm],Tput Min Local [Mbps],Tput Min Remote [Mbps],Tput Max Local [Mbps],Tput Max Remote [Mbps],Tput Avg Local [Mbps],Tput Avg Remote [Mbps]";
		private const string STABILITY_HEADER = "Frequency,RSS Local[dBm],RSS Remote[dBm],Tput Local [Mbps],Tput Remote [Mbps]";
		private const string DELIMETER = ",";
		private const int NUMBER_OF_BEST_FREQUENCIES = 3;
		/// <summary>
		/// Slot-count multipliers used by CalculateMultipoitTput: 63 for a multipoint test, 64
		/// otherwise.
		/// </summary>
		private const int MAX_NUMBER_OF_TS_MP = 63;
		private const int MAX_NUMBER_OF_TS_PTP = 64;

		private string _testStatus;
		private bool _isTestInProcess;

		/// <summary>
		/// Invoked on the UI thread when a test ends without being canceled.
		/// </summary>
		private Action _finishAct;

		IWin8GpsDevice _gps;
		private Win8GpsStatuses _gpsStatus;
		private double? _altitude;
		private double _longitude;
		private double _latitude;
		private bool _isCanceled;
		private DateTime _timeStamp;
		private string _monitorRunningTime;
		private readonly LocalDeviceMonitorData _monitorData;
		private List<ITputChannelData> _tputChannelDataList;
		private List<double> _channelsList;
		private int _testStep;
		/// <summary>
		/// Set on the timer's thread-pool thread and only acted on by the next monitor update, so
		/// the test ends at the first sample after the timer fires.
		/// </summary>
		private bool _isTestFinished = false;
		private Timer _timer = null;
		private double _testEstimatedTime;
		private string _testTimeStamp;
		/// <summary>
		/// Samples a channel needs before it gets a result; CalculateBestChannels and the stability
		/// export depend on it.
		/// </summary>
		private int _requiredNumberOfSamples;

		/// <summary>
		/// Keys are the text of each double channel from _channelsList, so a sample is kept only
		/// when its Frequency string matches that text exactly.
		/// </summary>
		private Dictionary<string /*channel*/, List<ILocalDeviceMonitorData>> _monitorSamplingDict = null;
		private IFtaConfigHelper _configHelper;
		/// <summary>
		/// Multipoint only; re-sends the evaluation command every 20 seconds until StopEvalTimer
		/// runs.
		/// </summary>
		private Timer _evaluationTimer;

		public event Action OnCloseDueToDusconnection;

		public event Action GpsDataUpdated;

		public ILocalDevice LocalDevice { get; internal set; }
		public IBtsPtp HbsDevice { get; internal set; }
		public ICpe HsuDevice { get; internal set; }

		public string ChannelBw
		{
			get
			{
				return _channelBw;
			}
			set
			{
				_channelBw = value;
				NotifyOfPropertyChange(() => ChannelBw);
			}
		}

		public List<ITputChannelData> TputChannelDataList
		{
			get
			{
				return _tputChannelDataList;
			}
		}

		public string TestStatus
		{
			get
			{
				return _testStatus;
			}
			set
			{
				_testStatus = value;
				NotifyOfPropertyChange(() => TestStatus);
			}
		}

		public bool IsTestInProcess
		{
			get
			{
				return _isTestInProcess;
			}
			set
			{
				_isTestInProcess = value;

				Dispatch.OnUiThread(() =>
				{
					NotifyOfPropertyChange(() => IsTestInProcess);
				});
			}
		}

		public double Latitude
		{
			get
			{
				return _latitude;
			}
			private set
			{
				_latitude = value;
				NotifyOfPropertyChange(() => Latitude);
			}
		}

		public double Longitude
		{
			get
			{
				return _longitude;
			}

			private set
			{
				_longitude = value;
				NotifyOfPropertyChange(() => Longitude);
			}
		}

		public double? Altitude
		{
			get
			{
				return _altitude;
			}

			private set
			{
				_altitude = value;
				NotifyOfPropertyChange(() => Altitude);
			}
		}

		public Win8GpsStatuses GpsStatus
		{
			get
			{
				return _gpsStatus;
			}

			private set
			{
				_gpsStatus = value;
				NotifyOfPropertyChange(() => GpsStatus);
			}
		}

		public List<ITputChannelData> TputTestData
		{
			get { return _tputChannelDataList; }
		}

		public string MonitorRunningTime
		{
			get { return _monitorRunningTime; }
			set
			{
				_monitorRunningTime = value;
				NotifyOfPropertyChange(() => MonitorRunningTime);
			}
		}

		public ILocalDeviceMonitorData MonitorData
		{
			get
			{
				return _monitorData;
			}
		}

		/// <summary>
		/// True only for the four PPS-bearing GPS states; any other or unknown state, or missing
		/// monitor data, counts as not synchronized.
		/// </summary>
		public bool OduGpsIsSynch
		{
			get
			{
				if (_monitorData == null)
				{
					return false;
				}
				switch (_monitorData.GpsState)
				{
					case GpsStates.GpsStateNotConfigured:
					case GpsStates.GpsStateNotReady:
					case GpsStates.GpsStateReady:
					case GpsStates.GpsStateNoPps:
						{
							return false;
						}
					case GpsStates.GpsStateGpsPps:
					case GpsStates.GpsStateCmdPps:
					case GpsStates.GpsStatePpsOnly:
					case GpsStates.GpsStateCmdPpsOnly:
						{
							return true;
						}
					default:
						{
							return false;
						}
				}
			}
		}

		public bool IsHighResolution
		{
			get
			{
				// Depends on LocalDevice and its ChannelManager being set; reading it before that
				// throws.
				return LocalDevice.ChannelManager.Resolution > 100;
			}
		}

		/// <summary>
		/// Subscribes to monitor updates first, so updates can arrive before GPS lookup and folder
		/// creation finish.
		/// </summary>
		public SiteSurveyorElement()
		{
			_monitorData = new LocalDeviceMonitorData();
			AddEvents();
			InitGpsDevice();
			InitOutPutFolders();
		}

		/// <summary>
		/// Creates the SiteSurveyor folder and its Throughput subfolder under the user's Personal
		/// folder. All three CSV writers expect this path to exist.
		/// </summary>
		private void InitOutPutFolders()
		{
			string outputFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), GlobalResource.WINTouch, GlobalResource.SiteSurveyor);
			if (!Directory.Exists(outputFolder))
			{
				Directory.CreateDirectory(outputFolder);
			}

			string outputFileDir = Path.Combine(outputFolder, TPUT_FOLDER_NAME);
			if (!Directory.Exists(outputFileDir))
			{
				Directory.CreateDirectory(outputFileDir);
			}
		}

		/// <summary>
		/// If resolving the GPS service throws, the error is logged and _gps stays null.
		/// UpadteMonitorData then reports GPS as not connected unless the ODU GPS is synchronized.
		/// </summary>
		private void InitGpsDevice()
		{
			try
			{
				if (_gps == null)
				{
					_gps = IoC.Get<IWin8GpsDevice>();
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
			}
		}

		protected void AddEvents()
		{
			IoC.Get<IDataAccess>().DataLayer.MoitorDataUpdated += UpadteMonitorData;
		}

		/// <summary>
		/// Detaches the same handler AddEvents attached; Dispose calls it.
		/// </summary>
		protected void RemoveEvents()
		{
			var userDataLayer = IoC.Get<IDataAccess>().DataLayer;
			if (userDataLayer != null)
			{
				userDataLayer.MoitorDataUpdated -= UpadteMonitorData;
			}
		}

		/// <summary>
		/// Writes one row per channel from TputTestData, including channels that never got a
		/// result. A file with the same suffix is overwritten.
		/// </summary>
		private void SaveTputDataToFile()
		{
			var sb = new StringBuilder();
			sb.Append(HEADER).AppendLine();
			TputTestData.ForEach(a =>
			{
				sb.Append(a.Frequency).Append(DELIMETER)
				.Append(a.IsSync).Append(DELIMETER)
				.Append(a.MinRss).Append(DELIMETER)
				.Append(a.MinRssRemote).Append(DELIMETER)
				.Append(a.MaxRss).Append(DELIMETER)
				.Append(a.MaxRssRemote).Append(DELIMETER)
				.Append(a.AverageRss).Append(DELIMETER)
				.Append(a.AverageRssRemote).Append(DELIMETER)
				.Append(a.MinTput).Append(DELIMETER)
				.Append(a.MinTputRemote).Append(DELIMETER)
				.Append(a.MaxTput).Append(DELIMETER)
				.Append(a.MaxTputRemote).Append(DELIMETER)
				.Append(a.AverageTput).Append(DELIMETER)
				.Append(a.AverageTputRemote).Append(DELIMETER).AppendLine();
			});
			var fileFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), GlobalResource.WINTouch, GlobalResource.SiteSurveyor, TPUT_FOLDER_NAME);
			var fileSufix = IoC.Get<IFtaSharedDataService>().GetOutputFileSuffix();
			var fullPath = Path.Combine(fileFolder, "ThroughputScan" + "_" + fileSufix + ".csv");

			if (!String.IsNullOrEmpty(fullPath))
			{
				File.WriteAllText(fullPath, sb.ToString());
			}
		}

		/// <summary>
		/// Writes every sample collected for one channel, not just the last required ones. It reads
		/// stabilityData[0], so the list must not be empty. The file name uses only the shared
		/// suffix, so a later channel writes over an earlier one's file when the suffix is
		/// unchanged.
		/// </summary>
		private void SaveStabilityDataToFile(List<ILocalDeviceMonitorData> stabilityData)
		{
			var sb = new StringBuilder();
			sb.Append(STABILITY_HEADER).AppendLine();
			string channel = stabilityData[0].Frequency;
			stabilityData.ForEach(a =>
			{
				sb.Append(a.Frequency).Append(DELIMETER)
					.Append(a.LocalData.RssComb).Append(DELIMETER)
					.Append(a.RemoteData.RssComb).Append(DELIMETER)
					.Append(a.LocalData.Tput).Append(DELIMETER)
					.Append(a.RemoteData.Tput).Append(DELIMETER).AppendLine();
			});
			var fileFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), GlobalResource.WINTouch, GlobalResource.SiteSurveyor, TPUT_FOLDER_NAME);
			var fileSufix = IoC.Get<IFtaSharedDataService>().GetOutputFileSuffix();
			var fullPath = Path.Combine(fileFolder, "StabilityScan" + "_" + fileSufix + ".csv");

			if (!String.IsNullOrEmpty(fullPath))
			{
				File.WriteAllText(fullPath, sb.ToString());
			}
		}

		/// <summary>
		/// Sets _configHelper, which InitiateChannelTest, UpadteMonitorData and TputTestFinished
		/// all read. The other overload does not set it, so this one, or an earlier call of it,
		/// must run first.
		/// </summary>
		public void PerformTputTest(Action finishAct)
		{
			_configHelper = IoC.Get<IDataAccess>().FtaController.ConfigHelper;
			var finiAct = finishAct;
			var testFreqList = _configHelper.ChoosenFrequencysList.ToList();
			var testStep = _configHelper.TputTestStep;
			PerformTputTest(testFreqList, testStep, finiAct);
		}

		/// <summary>
		/// Copies the channel list so later changes to the caller's list do not affect a running
		/// test.
		/// </summary>
		public void PerformTputTest(List<double> channelsList, int step, Action finishAct, int numberOfSamples = DEFAULT_SAMPLES_COUNT)
		{
			_finishAct = finishAct;
			_channelsList = channelsList.ToList();
			_testStep = step;
			_requiredNumberOfSamples = numberOfSamples;
			_testTimeStamp = DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss");

			InitiateChannelTest();
		}

		/// <summary>
		/// Resets both end flags and rebuilds every per-test collection, so each run starts empty.
		/// </summary>
		private void InitiateChannelTest()
		{
			_isTestFinished = false;
			_isCanceled = false;
			_tputChannelDataList = new List<ITputChannelData>();

			foreach (var channel in _channelsList)
			{
				_tputChannelDataList.Add(new TputChannelData((int)channel));
			}
			var outOfSynchTime = FtaRegistryReaderHelper.SiteSurveyOutOfSynchTimeViaRegistry();
			var timeToScanEachChannel = outOfSynchTime + LINK_ESTABLISH_TIME + _requiredNumberOfSamples;
			// Example: with 20 s out-of-sync time and 10 samples, each channel gets 20 + 30 + 10 =
			// 60 s; five channels give 300 s, and the timer is set to 300000 ms.
			_testEstimatedTime = _tputChannelDataList.Count * timeToScanEachChannel;

			_monitorSamplingDict = new Dictionary<string, List<ILocalDeviceMonitorData>>();
			// Adding a duplicate frequency key makes Dictionary.Add throw, so the channel list
			// must hold distinct values.
			_channelsList.ForEach(a => _monitorSamplingDict.Add(a.ToString(), new List<ILocalDeviceMonitorData>()));
			InitOverallTimer();

			// Multipoint skips the HBS commands. It sends one evaluation at once, lets the timer
			// repeat it, and marks the test running straight away.
			if (_configHelper.IsMultipointTest)
			{
				// Some magic way to initiate T-put for MP
				StartEvalProcess();
				InitEvalTimer();
				IsTestInProcess = true;
				return;
			}

			// Point-to-point: the throughput sweep is sent only from the callback after the HBS
			// has taken the mode change.
			var cpeOpCmd = new CpeOperationCmd();
			cpeOpCmd.Operation = GlobalConsts.CpeOperation.EnterTputMode;
			HbsDevice.SetAttributeData(MibAttributes.ServiceCommandStr, cpeOpCmd.ToString());
			HbsDevice.SetDataRequest(eMPBLInterrupts.UpdateConfigInterrupt, (ev) =>
			{
				SendStartTputTestToTarget(timeToScanEachChannel);
			});
		}

		/// <summary>
		/// The sweep runs from the first to the last list entry in steps of _testStep, so the list
		/// must be non-empty and ordered. Each channel gets the same per-channel time used in the
		/// estimate.
		/// </summary>
		private void SendStartTputTestToTarget(int timeToScanEachChannel)
		{
			var tputCmd = new CpeOperationCmd();
			tputCmd.Operation = GlobalConsts.CpeOperation.ExecTptTest;
			tputCmd.Time = timeToScanEachChannel;
			tputCmd.FromFreq = (int)_channelsList[0];
			tputCmd.ToFreq = (int)_channelsList[_channelsList.Count - 1];
			tputCmd.FreqStep = _testStep;

			HbsDevice.SetAttributeData(MibAttributes.ServiceCommandStr, tputCmd.ToString());
			HbsDevice.SetDataRequest(eMPBLInterrupts.UpdateConfigInterrupt, (e) =>
			{
				// A failed or missing reply ends the test at once, and IsTestInProcess never
				// becomes true.
				if (e == null || e.Error != null)
				{
					ErrorLogger.addToLog("FTA TputBugInvestigation: InitiateChannelTest --> FinishChannelTest due to e == null || e.Error != null", String.Empty);
					TputTestFinished();
					return;
				}

				IsTestInProcess = true;
				return;
			});
		}

		private void InitEvalTimer()
		{
			// Timer's AutoReset defaults to true, so the evaluation command is re-sent every 20 s
			// rather than once.
			_evaluationTimer = new Timer(20000);
			_evaluationTimer.Elapsed += new ElapsedEventHandler((object o, ElapsedEventArgs e) => { StartEvalProcess(); });
			_evaluationTimer.Enabled = true;
		}

		private void StopEvalTimer()
		{
			if (_evaluationTimer != null && _evaluationTimer.Enabled)
			{
				_evaluationTimer.Enabled = false;
			}
		}

		/// <summary>
		/// Sent without a completion callback, so a failure here is not seen by this class.
		/// </summary>
		private void StartEvalProcess()
		{
			var tputData = new CpeOperationCmd();
			tputData.Operation = GlobalConsts.CpeOperation.Evaluation;
			tputData.Parameter = 1;
			tputData.AntTxMode = 3;

			HsuDevice.SetAttributeData(MibAttributes.HsuServiceCommandStr, tputData.ToString());
			HsuDevice.SetDataRequest(eMPBLInterrupts.UpdateConfigInterrupt);
		}

		private void StopEvalProcess()
		{
			var stopEvalCmd = new CpeOperationCmd();
			stopEvalCmd.Operation = GlobalConsts.CpeOperation.StopEvaluation;
			stopEvalCmd.Parameter = 2;
			stopEvalCmd.AntTxMode = 3;

			HsuDevice.SetAttributeData(MibAttributes.HsuServiceCommandStr, stopEvalCmd.ToString());
			HsuDevice.SetDataRequest(eMPBLInterrupts.UpdateConfigInterrupt);
		}

		/// <summary>
		/// Called by the data layer on each monitor update. Position comes from the ODU when its
		/// GPS is synchronized, otherwise from the local GPS service, otherwise none is reported.
		/// </summary>
		internal void UpadteMonitorData(ILocalDeviceMonitorData data)
		{
			_monitorData.UpdateInternalData(data);
			if (OduGpsIsSynch)
			{
				Latitude = _monitorData.Latitude;
				Longitude = _monitorData.Longitude;
				Altitude = _monitorData.Altitude;
				GpsStatus = Win8GpsStatuses.GPS_STATUS_OK;
			}
			else if (_gps != null && !OduGpsIsSynch)
			{
				Latitude = _gps.Latitude;
				Longitude = _gps.Longitude;
				Altitude = _gps.Altitude;
				GpsStatus = _gps.GpsStatus;
			}
			else
			{
				GpsStatus = Win8GpsStatuses.GPS_STATUS_NOT_CONNECTED;
			}

			if (GpsDataUpdated != null)
			{
				GpsDataUpdated();
			}

			//Test is in process and monitor data is incoming
			if (IsTestInProcess)
			{
				// When finishing, results are built and saved only for a completed test. A
				// canceled test goes straight to TputTestFinished, so no CSV is written.
				if (_isTestFinished || _isCanceled)
				{
					IsTestInProcess = false;
					if (_isTestFinished)
					{
						GenerateFinalChannelData();
						SaveTputDataToFile();
					}
					TputTestFinished();
				}

				// Execution continues past the finish block, so the update that ends the test is
				// still filed, after results were computed. Samples whose frequency is not a
				// scanned channel are dropped.
				if (_monitorSamplingDict.ContainsKey(data.Frequency))
				{
					// Evaluation-based readings are per slot and are scaled to a full-frame figure
					// before storing.
					if (_configHelper.IsMultipointTest || IoC.Get<IDataAccess>().DataLayer.SiteSurveyor.HbsDevice.Support.SurveyViaEval)
					{
						CalculateMultipoitTput(data);
					}
					_monitorSamplingDict[data.Frequency].Add(data);
				}

				// Elapsed time since ResetMonitorTime.
				MonitorRunningTime = CalculateTime();
			}
		}

		/// <summary>
		/// Changes the sample in place, so the stored sample and any other holder of it see the
		/// scaled values. Example: a local Tput of 0.5 in a multipoint test becomes Math.Round(0.5
		/// * 63, 1) = 31.5. MaxTput is scaled but not rounded.
		/// </summary>
		private void CalculateMultipoitTput(ILocalDeviceMonitorData data)
		{
			int maxNumOfTs = _configHelper.IsMultipointTest ? MAX_NUMBER_OF_TS_MP : MAX_NUMBER_OF_TS_PTP;
			data.LocalData.Tput = Math.Round((data.LocalData.Tput) * maxNumOfTs, 1);
			data.RemoteData.Tput = Math.Round((data.RemoteData.Tput) * maxNumOfTs, 1);
			data.LocalData.MaxTput *= maxNumOfTs;
			data.RemoteData.MaxTput *= maxNumOfTs;
		}

		/// <summary>
		/// A channel gets a result only if its last _requiredNumberOfSamples samples all have a
		/// positive local Tput. Example: 12 samples with one zero among the last 10 leave 9, so a
		/// sync loss is logged and the channel keeps no result.
		/// </summary>
		private void GenerateFinalChannelData()
		{
			if (FtaRegistryReaderHelper.DebugPrintAllSurveySamplesViaReg())
				DebugPrintAllSamples();

			foreach (var channelKey in _monitorSamplingDict.Keys)
			{
				var dataSamples = _monitorSamplingDict[channelKey];
				if (_monitorSamplingDict[channelKey].Count >= _requiredNumberOfSamples)
				{
					ITputChannelData tputChannelData = _tputChannelDataList.FirstOrDefault(a => channelKey.Equals(a.Frequency.ToString()));
					if (tputChannelData != null)
					{
						// TakeLast comes from an extension that is not part of System.Linq in the
						// using list here. The zero filter counts a zero-throughput sample as a
						// moment out of sync.
						var tmpDataSamplesList = dataSamples.TakeLast(_requiredNumberOfSamples).ToList().Where(a => a.LocalData.Tput > 0).ToList();
						ErrorLogger.AddToLog("Survey T-put test for Freq {0} have {1} samples.", channelKey, tmpDataSamplesList.Count);
						if (tmpDataSamplesList.Count < _requiredNumberOfSamples)
						{
							ErrorLogger.AddToLog("SyncLoss During Survey Test on Freq {0} have {1} samples.", channelKey, tmpDataSamplesList.Count);
						}
						else
						{
							// Stability export happens only when a caller asked for a non-default
							// sample count.
							if (_requiredNumberOfSamples != DEFAULT_SAMPLES_COUNT)
							{
								SaveStabilityDataToFile(_monitorSamplingDict[channelKey]);
							}
							// Here the filtered list holds exactly _requiredNumberOfSamples items,
							// so Skip removes nothing.
							var tempDataSampleList = tmpDataSamplesList.Skip(tmpDataSamplesList.Count - _requiredNumberOfSamples).ToList();
							tputChannelData.CalculateAndSaveResult(tempDataSampleList);
						}
					}
				}
			}
		}

		/// <summary>
		/// Dumps every raw sample of every channel, ahead of any filtering. It runs only when the
		/// registry switch is on.
		/// </summary>
		private void DebugPrintAllSamples()
		{
			var sb = new StringBuilder();

			// Add out of sync value and time
			sb.Append("Link out of sync time:").Append(",")
				.Append(FtaRegistryReaderHelper.SiteSurveyOutOfSynchTimeViaRegistry())
				.Append(Environment.NewLine).Append(Environment.NewLine);

			// Add header
			sb.Append("Frequency").Append(",")
				.Append("T-Put (Local)").Append(",")
				.Append("T-Put (Remote)").Append(",")
				.Append("RSS (Local)").Append(",")
				.Append("RSS (Remote)").Append(",")
				.Append(Environment.NewLine);
			
			// T-put T-Tests
			foreach (var channelKey in _monitorSamplingDict.Keys)
			{
				_monitorSamplingDict[channelKey].ForEach(a =>
				{
					sb.Append(a.Frequency).Append(",")
					.Append(a.LocalData.Tput).Append(",")
					.Append(a.RemoteData.Tput).Append(",")
					.Append(a.LocalData.RssComb).Append(",")
					.Append(a.RemoteData.RssComb).Append(",")
					.Append(Environment.NewLine);
				});
			}
			sb.Append(Environment.NewLine).Append(Environment.NewLine);

			// File save
			var fileFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), GlobalResource.WINTouch, GlobalResource.SiteSurveyor, TPUT_FOLDER_NAME);
			var fileSufix = IoC.Get<IFtaSharedDataService>().GetOutputFileSuffix();
			var fullPath = Path.Combine(fileFolder, "DebugSurveySamples" + "_" + fileSufix + ".csv");

			if (!String.IsNullOrEmpty(fullPath))
			{
				File.WriteAllText(fullPath, sb.ToString());
			}
		}

		/// <summary>
		/// Multipoint stops the evaluation timer and commands, then calls the finish action unless
		/// canceled. Point-to-point sends EnterTputMode to the HBS again. If not canceled, its
		/// callback waits in WaitForSync before calling the finish action on the UI thread. If
		/// canceled, the request is sent with no callback and the finish action is never called.
		/// </summary>
		private void TputTestFinished()
		{
			if (_configHelper.IsMultipointTest)
			{
				StopEvalTimer();
				StopEvalProcess();
				if (!_isCanceled)
				{
					Dispatch.OnUiThread(() => { _finishAct(); });
				}

				return;
			}

			var cpeOpCmd = new CpeOperationCmd();
			cpeOpCmd.Operation = GlobalConsts.CpeOperation.EnterTputMode;

			HbsDevice.SetAttributeData(MibAttributes.ServiceCommandStr, cpeOpCmd.ToString());
			if (!_isCanceled)
			{
				HbsDevice.SetDataRequest(eMPBLInterrupts.UpdateConfigInterrupt, (ev) =>
				{
					WaitForSync(() =>
					{
						Dispatch.OnUiThread(() => { _finishAct(); });
					});
				});
			}
			else
			{
				HbsDevice.SetDataRequest(eMPBLInterrupts.UpdateConfigInterrupt, null);
			}
		}

		/// <summary>
		/// Picks up to three channels with Max(), which uses the element type's own ordering. Each
		/// pick is inserted at the front, so the best ends up last: with A &gt; B &gt; C the result
		/// is [C, B, A]. Nothing is picked once no remaining channel has a positive AverageTput.
		/// </summary>
		public List<ITputChannelData> CalculateBestChannels()
		{
			var bestChannelsList = new List<ITputChannelData>();
			var channelsCopyList = new List<ITputChannelData>(TputChannelDataList);
			for (int i = 0; i < NUMBER_OF_BEST_FREQUENCIES; i++)
			{
				if (channelsCopyList.Any())
				{
					if (channelsCopyList.Any(a => a.AverageTput > 0))
					{
						var maxTputChannel = channelsCopyList.Max();
						bestChannelsList.Insert(0, maxTputChannel);
						channelsCopyList.Remove(maxTputChannel);
					}
				}
			}

			return bestChannelsList;
		}

		/// <summary>
		/// Blocks the calling callback thread. It waits 3 s, then polls every second while the HSU
		/// link is in LinkSync, and returns when the state changes or the test is canceled.
		/// </summary>
		private void WaitForSync(Action act)
		{
			System.Threading.Thread.Sleep(3000);
			while (HsuDevice.LinkState == eCpeStates.LinkSync)
			{
				if (_isCanceled)
				{
					act();
					return;
				}
				System.Threading.Thread.Sleep(1000);
			}

			act();
		}

		private void InitOverallTimer()
		{
			// _testEstimatedTime is in seconds; Timer takes milliseconds.
			var timerTime = _testEstimatedTime * 1000;
			_timer = new Timer(timerTime);
			_timer.Elapsed += new ElapsedEventHandler(OverallTimerElapsed);
			_timer.Start();
			ErrorLogger.AddToLog("Survey Test is started at {0}, for {1} seconds ({2})", DateTime.Now.ToString("yyyy-MM-dd hh:mm:ss"), timerTime, _timer.GetHashCode());
		}

		/// <summary>
		/// Only raises the flag. The results are built by the next monitor update on its own
		/// thread.
		/// </summary>
		private void OverallTimerElapsed(object sender, ElapsedEventArgs e)
		{
			_isTestFinished = true;
			KillOverallTimer();
			ErrorLogger.AddToLog("Survey Test is finished at {0}", DateTime.Now.ToString("yyyy-MM-dd hh:mm:ss"));
		}

		private void KillOverallTimer()
		{
			if (_timer != null)
			{
				ErrorLogger.AddToLog("Survey Timer stopped at {0} ({1})", DateTime.Now.ToString("yyyy-MM-dd hh:mm:ss"), _timer.GetHashCode());
				// Removing a new delegate instance works because delegates compare by target and
				// method.
				_timer.Elapsed -= new ElapsedEventHandler(OverallTimerElapsed);
				_timer.Stop();
				// Setting the field to null makes later calls from StopTputTest or Dispose do
				// nothing.
				_timer.Dispose();
				_timer = null;
			}
		}

		internal void CloseDueToDisconnection()
		{
			if (OnCloseDueToDusconnection != null)
			{
				OnCloseDueToDusconnection();
			}
		}

		#region Stop test

		/// <summary>
		/// Killing the timer first keeps OverallTimerElapsed from marking the test finished. The
		/// next monitor update then ends it as canceled, without saving or calling the finish
		/// action.
		/// </summary>
		public void StopTputTest()
		{
			KillOverallTimer();
			_isCanceled = true;
		}

		#endregion

		public void ResetMonitorTime()
		{
			_timeStamp = DateTime.Now;
		}

		private string CalculateTime()
		{
			var currentTime = DateTime.Now;
			var duration = currentTime - _timeStamp;

			// Only the Hours component is shown, so whole days drop out: 25 h 3 min appears as
			// 01:03:00.
			return String.Format("{0:00}:{1:00}:{2:00}", duration.Hours, duration.Minutes, duration.Seconds);
		}

		public bool IsMaster
		{
			get
			{
				// Master here means the local device implements IBts.
				var bts = LocalDevice as IBts;
				return (bts != null);
			}
		}

		#region Implementation of IDisposable

		/// <summary>
		/// Performs custom disposal.
		/// </summary>
		public void Dispose()
		{
			// The timer is stopped before the handler is detached, so no end flag is raised after
			// disposal.
			KillOverallTimer();
			RemoveEvents();
		}

		#endregion

	}
}
