/*
 * Manages one CPE radio device: it turns SNMP query results into link, Ethernet, channel,
 * performance-monitor and IP state, and runs backup and restore through a service state machine.
 * Query stages are queued with InsertQueryToQueue, and UpdateInternalData sends each finished
 * stage to the Update method for it, so the shared Results map is read after every response.
 * Backup and restore share _backupRestoreService and _callbackAction. The order is: create the
 * service, optionally start the FTPS server (StartFtpServer, then the overridable
 * StartFtpsCallback), run StartProcess, and finish in BackupRestoreProccessFinished, which reports
 * to the callback and cleans up.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Net.NetworkInformation;
using System.Text;
using System.Threading;
using System.Windows;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Services;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using ZalmeRio.Ftps;

namespace WmuxDALImpl
{
	/// <summary>
	/// Abstract base for CPE managers; derived classes supply StartFtpsCallback and drive the query
	/// stages that fill the fields below.
	/// </summary>
	public abstract class CCpeManager : CMpDeviceBase, ICpe, IDisposable, IEquatable<CCpeManager>, ILinuxBackupRestore
	{
		#region ICpe Members
		public eDeviceApplicationId ApplicationId { get { return eDeviceApplicationId.UbrCpe; } }

		/// <summary>
		/// Backing field for WorkingMode; LinkState also writes it through the property when the
		/// link enters SCAN.
		/// </summary>
		private CpeWorkingModes m_workingMode;
		protected NumOfResources _numberOfResources;
		protected int m_range;
		/// <summary>
		/// Cached read-only flags, rebuilt from scratch on every ReadOnlyModeState read;
		/// WorkingMode compares against it to detect a change.
		/// </summary>
		private eReadOnlyStates m_roState;
		private int m_MgNumber;
		protected CThroughput m_tput;
		protected CRss m_rss;
		protected BLConsts.eCpeStates m_linkState;
		protected BandMismatchData _bandMismatchData;
		protected AtpcHsu _atpc;
		/// <summary>
		/// Holds either a BackupService or a RestoreService; the concrete type decides which branch
		/// BackupRestoreProccessFinished and StartProcess take.
		/// </summary>
		private SwChangeServiceBase _backupRestoreService;
		/// <summary>
		/// Value written to the SecurityTempDisabled attribute in OpenSecurityAndFtpForBts.
		/// </summary>
		private const int DISABLE_SECURITY = 2;
		/// <summary>
		/// Caller's completion callback for the current backup, validation or restore; each entry
		/// point overwrites it, so only the latest caller is notified.
		/// </summary>
		protected Action<bool, string> _callbackAction;

	    /// <summary>
	    /// Raised on the UI thread through SynchlostOccuredInvocator.
	    /// </summary>
	    public event Action SynchlostDetected;

	    /// <summary>
	    /// Remote-side path passed to the FTP download when a backup completes over FTP.
	    /// </summary>
	    public string RemoteFilePath { get; set; }

	    public INumOfResources NumOfResources
		{
			get { return _numberOfResources; }
		}

		public BLConsts.eCpeStates LinkState
		{
			get { return m_linkState; }
			// Setting SCAN also forces WorkingMode to Scanning before LinkState listeners are
			// notified, so they already see the new mode.
			internal set
			{
				m_linkState = value;
				if (BLConsts.eCpeStates.SCAN == m_linkState)
				{
					WorkingMode = CpeWorkingModes.Scanning;
				}

				OnPropertyChanged(() => LinkState);
			}
		}

		public CpeWorkingModes WorkingMode
		{
			get { return m_workingMode; }
			protected set
			{
				m_workingMode = value;
				OnPropertyChanged(() => WorkingMode);

				// The left operand reads the old cached m_roState before the getter rebuilds it,
				// so ReadOnlyModeState listeners are notified only when the flags differ from the
				// last computed set.
				if (m_roState != ReadOnlyModeState)
				{
					OnPropertyChanged(() => ReadOnlyModeState);
				}
			}
		}

		public override eReadOnlyStates ReadOnlyModeState
		{
			get
			{
				// Starts from None each time, so a cleared condition drops its flag on the next
				// read.
				m_roState = eReadOnlyStates.None;
				if (m_settings.IsReadOnlyMode)
				{
					m_roState |= eReadOnlyStates.DeviceInReadOnlyMode;
				}

				if ((null != m_support) && m_support.FutureAgentVersion)
				{
					m_roState |= eReadOnlyStates.AgentVersionMismatch;
				}

				// A link in NotOperational phase makes the device read-only whatever the other
				// settings are.
				if (LinkState == BLConsts.eCpeStates.NotOperational)
				{
					m_roState |= eReadOnlyStates.NotOperationalLinkPhase;
				}

				if (null != m_globalData)
				{
					// Passes false, so IfEquipped always maps to OduSetModeIfEquipped here and
					// never to the distant-device flag.
					updateReadonlyState(m_globalData.OduSetMode, false);
				}

				if (!IsLocal)
				{
					IDataAccess provider = IoC.Get<IDataAccess>();
					IUserDataLayer dal = provider.DataLayer;
				}
				return m_roState;
			}
		}

		/// <summary>
		/// Adds one ODU-set-mode flag to m_roState without clearing the existing ones; a mode with
		/// no case adds nothing.
		/// </summary>
		public void updateReadonlyState(GlobalConsts.eOduSetModes oduSetMode, bool remoteDevice)
		{
			switch (oduSetMode)
			{
				case GlobalConsts.eOduSetModes.Single:
					m_roState |= eReadOnlyStates.OduSetModeSingle;
					break;
				case GlobalConsts.eOduSetModes.Standalone:
					m_roState |= eReadOnlyStates.OduSetModeStandalone;
					break;
				case GlobalConsts.eOduSetModes.IfEquipped:
					{
						if (remoteDevice)
						{
							m_roState |= eReadOnlyStates.OduSetModeDistantDevice;
						}
						else
						{
							m_roState |= eReadOnlyStates.OduSetModeIfEquipped;
						}
						break;
					}

				case GlobalConsts.eOduSetModes.FrequencyOnly:
					m_roState |= eReadOnlyStates.OduSetModeFrequencyOnly;
					break;
				case GlobalConsts.eOduSetModes.MinimalPower:
					m_roState |= eReadOnlyStates.OduSetModeMinimalPower;
					break;
			}
		}

		public IRss RssData
		{
			get { return m_rss; }
		}

		public IThroughput Throughput
		{
			get { return m_tput; }
		}

		public int Range
		{
			get { return m_range; }
			protected set
			{
				m_range = value;
				OnPropertyChanged(() => Range);
			}
		}

		public int MgNumber
		{
			get { return m_MgNumber; }
			protected set
			{
				m_MgNumber = value;
				OnPropertyChanged(() => MgNumber);
			}
		}

		public int CpeId { get; protected set; }

		public IAtpcHsu Atpc
		{
			get { return _atpc; }
		}
		#endregion

		#region ctor's
		/// <summary>
		/// Builds empty data holders for every sub-area so the Update methods can write into them
		/// before any query returns; sessionId defaults to the manager session.
		/// </summary>
		internal CCpeManager(IBLService blService, string sessionId = Definitions.ManagerSessionId)
			: base(blService)
		{
			SessionId = sessionId;
			m_projectType = GlobalConsts.eProjectType.CPE;
			m_productObj = new ProductDataCpe();
			m_tput = new CThroughput();
			m_rss = new CRss();
			m_support = new SupportCpe();
			_geoInformation = new GeoInformation();
			m_globalData = new CGlobalData();
			_atpc = new AtpcHsu();
            _security = new SecurityBts();
            _deviceDataForRestore = new VxWorksRestoreData(this);  
		}

		#endregion

		#region Querie Managment Methods

		/// <summary>
		/// Uses the Activated flag of the CurrentTxPower entry as a switch for the whole
		/// ConfigMonitor stage; the stage is queued only while StartConfigMonitor has it on.
		/// </summary>
		protected void RunConfigMonitor()
		{
			if (_queries.ContainsKey(GlobalConsts.eQueryStages.ConfigMonitor) &&
				_queries[GlobalConsts.eQueryStages.ConfigMonitor].ContainsKey(MibAttributes.CurrentTxPower))
			{
				if (_queries[GlobalConsts.eQueryStages.ConfigMonitor][MibAttributes.CurrentTxPower].Activated)
				{
					InsertQueryToQueue(GlobalConsts.eQueryStages.ConfigMonitor, SessionId, GlobalConsts.eBusinessLogicTypes.StatusMsgs);
				}
			}
		}

		/// <summary>
		/// Sends a completed query stage to the matching CPE update; stages not listed fall through
		/// to the base implementation, so CPE stages take precedence.
		/// </summary>
		protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.NullInterrup, int index = 0)
		{
			switch (e.QueryStage)
			{
				case GlobalConsts.eQueryStages.ConfigMonitor:
					UpdateConfigurationMonitorValues();
					break;
				case GlobalConsts.eQueryStages.BandMismatch:
					UpdateBandMismatchData();
					break;
				case GlobalConsts.eQueryStages.Changes:
					UpdateCpeMonitorChangesCounterValues();
					break;
				case GlobalConsts.eQueryStages.SwuGetUlcStatus:
					UpdateSwuStatus();
					break;
				case GlobalConsts.eQueryStages.SwuGetUlcError:
					UpdateSwuError();
					break;
				case GlobalConsts.eQueryStages.SwuGetUlcMetadata:
					UpdateSwuMetadata();
					break;
				default:
					base.UpdateInternalData(e, ref counter, interrupType, index);
					break;
			}
		}

		public override void StartConfigMonitor(BLConsts.eConfigPages page)
		{
			// Only the LinkStatus and Administration pages drive the live monitor; other pages
			// leave it unchanged.
			if ((page == BLConsts.eConfigPages.LinkStatus) || (page == BLConsts.eConfigPages.Administration))
			{
				foreach (string key in _queries[GlobalConsts.eQueryStages.ConfigMonitor].Keys)
				{
					_queries[GlobalConsts.eQueryStages.ConfigMonitor][key].Activated = true;
				}

				// WiFi monitor attributes are queried only while the WiFi power mode is something
				// other than Disable.
				ActivateWiFiMonitorAttributes(m_ethernet.WiFiPowerMode != WiFiPowerModes.Disable);

				// Schedules a repeating Monitor action at the runtime-settings interval;
				// StopConfigMonitor removes it again by the same action id.
				m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.Monitor), IoC.Get<IRuntimeSettings>().MonitorInterval, ServiceScheduleTimerFired);
			}
		}

		public override void StopConfigMonitor(BLConsts.eConfigPages page)
		{
			if ((page == BLConsts.eConfigPages.LinkStatus) || (page == BLConsts.eConfigPages.Administration))
			{
				if (_queries.ContainsKey(GlobalConsts.eQueryStages.ConfigMonitor))
				{
					foreach (string key in _queries[GlobalConsts.eQueryStages.ConfigMonitor].Keys)
					{
						_queries[GlobalConsts.eQueryStages.ConfigMonitor][key].Activated = false;
					}
				}

				// Dispose sets m_service to null, so after disposal only the query flags are
				// cleared.
				if (null != m_service)
				{
					m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.Monitor);
				}
			}
		}

		protected override void UpdateIndexesLists()
		{
			base.UpdateIndexesLists();

			// 101 is the default major index, the one that returns the larger compressed records;
			// UpdateIndexSwitch can later replace it with 1 or 2.
			const int majorIndex = 101;

			List<string> variables = new List<string> { MibAttributes.PerfMonCurrent };
			_queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.PerffMonCurr, variables, new List<string> { "101" });

			variables = new List<string> { MibAttributes.PerfMonInterval };
			// One index per 15-minute interval of a day, which gives the 96 used by
			// UpdatePerfMonData and UpdateIndexSwitch when a day has 1440 minutes.
			_queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.PerffMonInt, variables, CreateIndexesList(majorIndex, Definitions.MinutesInDay / 15));

			variables = new List<string> { MibAttributes.PerfMonDay };
			_queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.PerffMonHist, variables, CreateIndexesList(majorIndex, 30));
		}

		#endregion

		#region Updates

		protected override void UpdateInitValues() { }

		protected override void UpdatePostAgentVersionValues()
		{
			int value;
			string strValue = string.Empty;


			if (TryExtractIntVal(Results, MibAttributes.OduSupportExtendedImage + Definitions.DefIndex, out value))
			{
				ExtendedImageMode = (GlobalConsts.ExtendedImageSupportModes)value;
			}

			if (TryExtractStringVal(Results, MibAttributes.OduAdmBootVersion + Definitions.DefIndex, out strValue))
			{
				BootRevision = strValue;
			}
		}

		protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
		{
			switch (type)
			{
				case BLConsts.eMPBLInterrupts.PerfMonQueries:
					// The reported counter is 3 when the device supports Link32 and 2 otherwise,
					// so the caller waits for that many responses.
					InsertQueryToQueue(GlobalConsts.eQueryStages.PerffMonCompressed, SessionId, GlobalConsts.eBusinessLogicTypes.Changes);
					queriesCounter = Support.Link32Supported ? 3 :
																			2;
					return;

				// The HSU-direct performance monitor's record (009 CpeDirectPerfMonitorManager, PerfMonitorManagerBase).
				case BLConsts.eMPBLInterrupts.GETPERFMONDATA_PC_I:
					InsertQueryToQueue(GlobalConsts.eQueryStages.PerffMonCurr, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					return;

				case BLConsts.eMPBLInterrupts.GetBandMismatch:
					InsertQueryToQueue(GlobalConsts.eQueryStages.BandMismatch, SessionId, GlobalConsts.eBusinessLogicTypes.Changes);
					queriesCounter = 1;
					return;
			}
			base.GetDataRequestSwitch(type, out queriesCounter);
		}

		/// <summary>
		/// Parses the performance-monitor records for one stage into m_perfMonData, choosing the
		/// major index from the interrupt that asked for them.
		/// </summary>
		protected override void UpdatePerfMonData(GlobalConsts.eQueryStages stage, BLConsts.eMPBLInterrupts interrupt,
			int externalIfIndex)
		{
			int majorIndex = 0;

			switch (interrupt)
			{
				case BLConsts.eMPBLInterrupts.PerfMonCurrent:
				case BLConsts.eMPBLInterrupts.PerfMonDay:
				case BLConsts.eMPBLInterrupts.PerfMonInterval:
				case BLConsts.eMPBLInterrupts.GETPERFMONDATA_PC_I:
					// An interrupt not listed leaves majorIndex at 0, which is then handled like
					// the non-101 indexes with the basic parser.
					majorIndex = 101;
					break;
				case BLConsts.eMPBLInterrupts.PerfMonCurrentIndex1:
				case BLConsts.eMPBLInterrupts.PerfMonIntervalIndex1:
				case BLConsts.eMPBLInterrupts.PerfMonDayIndex1:
					majorIndex = 1;
					break;
				case BLConsts.eMPBLInterrupts.PerfMonDayIndex2:
				case BLConsts.eMPBLInterrupts.PerfMonIntervalIndex2:
				case BLConsts.eMPBLInterrupts.PerfMonCurrentIndex2:
					majorIndex = 2;
					break;
			}
			//Clean the Items only for the Compressed Data because it has all the performance monitor
			m_perfMonData.Clear();
			List<string> indexes;
			string variableName;

			switch (stage)
			{
				case GlobalConsts.eQueryStages.PerffMonCurr:
					indexes = new List<string> { majorIndex.ToString() };
					variableName = MibAttributes.PerfMonCurrent;
					break;
				case GlobalConsts.eQueryStages.PerffMonHist:
					indexes = CreateIndexesList(majorIndex, 30);
					variableName = MibAttributes.PerfMonDay;
					break;
				case GlobalConsts.eQueryStages.PerffMonInt:
					indexes = CreateIndexesList(majorIndex, 96);
					variableName = MibAttributes.PerfMonInterval;
					break;
				default:
					return;
			}

			int timestamp = 0;
			// major index
			int expectedSize = majorIndex == 101 ? 52 : 37;

			foreach (string index in indexes)
			{
				if (Results.ContainsKey(variableName + index))
				{
					if (Results[variableName + index].ValueBytes != null && Results[variableName + index].ValueBytes.Length >= expectedSize)
					{
						byte[] value = Results[variableName + index].ValueBytes;
						IPerformanceData performanceData = majorIndex == 101 ? CompressedDataHelper.ParsePerfMonMajorTable(value) : CompressedDataHelper.ParsePerfBasicTable(value);

						// The timestamp counter advances only for parsed records; with indexes A,
						// B and C where B is absent, A gets slot 0 and C gets slot 1.
						performanceData.DateAndTime = GetPerfMonTimeStamp(stage, timestamp++);
						m_perfMonData.Add(performanceData);
					}
					else
					{
						ErrorLogger.addToLog("Wrong data", "Performance Monitor Day " + index, LogLevel.Error);
					}
				}
			}
		}

		protected override void UpdateConfigurationMonitorValues()
		{
			base.UpdateConfigurationMonitorValues();
			int value;

			if (Results.ContainsKey(MibAttributes.RealTimeAndDate + Definitions.DefIndex))
			{
				byte[] bytes = Results[MibAttributes.RealTimeAndDate + Definitions.DefIndex].ValueBytes;
				// An empty or missing octet string leaves the previous real date and time in
				// place.
				if (bytes != null && bytes.Length != 0) m_dateTime.RealDateTime = GlobalMethods.ConvertOctetToDate(bytes);
			}

			if (TryExtractIntVal(Results, MibAttributes.ChangesCounter + Definitions.DefIndex, out value))
			{
				m_globalData.ChangesCounter = value;
			}
		}

		protected override void UpdateSiteConfigValues()
		{
			base.UpdateSiteConfigValues();
			int value;

			if (TryExtractIntVal(Results, MibAttributes.Buzzer + Definitions.DefIndex, out value))
			{
				m_globalData.BuzzerMode = (GlobalConsts.BuzzerMode)value;
			}

			if (TryExtractIntVal(Results, MibAttributes.AntennaType + Definitions.DefIndex, out value))
			{
				m_antenna.AntennaType = (GlobalConsts.eAntennaType)value;
			}

			if (TryExtractIntVal(Results, MibAttributes.HsuPoeSupported + Definitions.DefIndex, out value))
			{
				m_ethernet.PoeSupported = value == (int)GlobalConsts.eBinaryDataVals.Enabled;
			}

			// Per-port data is read only when the device reports exactly the Lan2 port count; the
			// loop covers ports Lan1 through Lan2 and creates missing port objects.
			if ((null != m_ethernet.Ports) && m_ethernet.NumberOfPorts == (int)GlobalConsts.LanPortNumber.Lan2)
			{
				m_ethernet.UpdateLanPortsNames(Support.Lan2Supported);

				for (int portIndex = (int)GlobalConsts.LanPortNumber.Lan1; portIndex <= (int)GlobalConsts.LanPortNumber.Lan2; portIndex++)
				{
					EthernetPort lanPort = m_ethernet.GetOrCreatePort(portIndex);

					if (TryExtractIntVal(Results, MibAttributes.PortAdminStatus + portIndex, out value))
					{
						lanPort.DesiredState = (GlobalConsts.eLanDesiredStatus)value;
					}

					if (TryExtractIntVal(Results, MibAttributes.PortOperationStatus + portIndex, out value))
					{
						lanPort.CurrentState = (GlobalConsts.eLanCurrentStatus)value;
					}

					if (TryExtractIntVal(Results, MibAttributes.IfInErrors + portIndex, out value))
					{
						lanPort.CrcErrors = value;
					}
				}

				// PoE consumption and voltage belong to the Lan2 port and are stored as strings,
				// and only when its properties are EthernetPortProperties.
				IEthernetPort port = m_ethernet.Ports.FirstOrDefault(a => a.PortIndex == (int)GlobalConsts.LanPortNumber.Lan2);
				if (null != port)
				{
					EthernetPortProperties sfpProperties = port.PortProperties as EthernetPortProperties;
					if (null != sfpProperties)
					{
						if (TryExtractIntVal(Results, MibAttributes.HsuPoeConsumption + Definitions.DefIndex, out value))
						{
							sfpProperties.Consumption = value.ToString();
						}

						if (TryExtractIntVal(Results, MibAttributes.HsuPoeVoltage + Definitions.DefIndex, out value))
						{
							sfpProperties.Voltage = value.ToString();
						}
					}
				}
			}

			//CBW
			if (m_productObj.IsHighResolution)
			{
				// The cast matches the manager type InitCpeChannelManager built from the same
				// IsHighResolution flag; the HR path also replaces the dynamic channel list from
				// the short frequency list.
				UpdateCbwListHR(m_channelMngr as ChannelManagerHR);

				string sLinksList;
				if (TryExtractStringVal(Results, MibAttributes.AirFreqShortList + Definitions.DefIndex, out sLinksList))
				{
					((ChannelManagerHR)m_channelMngr).DynamicChannelsList = ParseHelper.TryExtractListOfChannelListFromstring(sLinksList);
				}
			}
			else
			{
				UpdateCbwList(m_channelMngr as ChannelManagerCommon);
			}

			// The same MobilityRssThresholdInCpe value feeds both the channel manager's scanning
			// threshold and the RSS mobility threshold.
			if (TryExtractIntVal(Results, MibAttributes.MobilityRssThresholdInCpe + Definitions.DefIndex, out value))
			{
				m_channelMngr.ThresholdForScanning = value;
			}

			if (TryExtractIntVal(Results, MibAttributes.MobilityRssThresholdInCpe + Definitions.DefIndex, out value))
			{
				m_rss.RssMobilityThresholdCpe = value;
			}

			if (TryExtractIntVal(Results, MibAttributes.ShutdownTimerUserConfig + Definitions.DefIndex, out value))
			{
				m_globalData.ShutdownTimerUserConfig = value;
			}

			if (TryExtractIntVal(Results, MibAttributes.SiteSurveySupport + Definitions.DefIndex, out value))
			{
				m_globalData.IsSiteSurveySupported = value == (int)GlobalConsts.eBinaryDataVals.Enabled;
			}

			if (TryExtractIntVal(Results, MibAttributes.SiteSurveyMode + Definitions.DefIndex, out value))
			{
				m_globalData.IsSiteSurveyActive = value == (int)GlobalConsts.eBinaryDataVals.Enabled;
			}

			if (TryExtractIntVal(Results, MibAttributes.ReAlignmentOnStartup + Definitions.DefIndex, out value))
			{
				m_antenna.IsReAlignmentOnStartupEnabled = value == (int)GlobalConsts.eBinaryDataVals.Enabled;
			}

			string valueStr = string.Empty;

			// An empty manager IP is ignored, so both copies keep their last value; the ManagerIp
			// property is the copy used by software upgrade.
			if (TryExtractStringVal(Results, MibAttributes.ManagerIp + Definitions.DefIndex, out valueStr))
			{
				if (!string.IsNullOrEmpty(valueStr))
				{
					m_ipParams.ManagerIP = valueStr;

					//for SWU
					ManagerIp = valueStr;
				}
			}
		}

		protected override void UpdatePreSiteConfigValues()
		{
			base.UpdatePreSiteConfigValues();
			int value;

			var varsToUpdate = new List<string>()
					{
						MibAttributes.HsuPoeSupported,
						MibAttributes.HsuPoeConsumption,
						MibAttributes.HsuPoeVoltage
					};

			// PoE attributes are queried only on devices with at least the Lan2 port count;
			// otherwise they are turned off.
			_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.PreSiteConfigValues, varsToUpdate, m_ethernet.NumberOfPorts >= (int)GlobalConsts.LanPortNumber.Lan2);

            // With AntennaDescription support the port error counters are always queried; without
            // it they need at least one LAN port.
            if (m_support.AntennaDescription == true)
            {
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.PreSiteConfigValues,
                new List<string> { MibAttributes.IfInErrors }, true);
            }
            else
            {
                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.PreSiteConfigValues,
                new List<string> { MibAttributes.IfInErrors }, m_ethernet.NumberOfPorts >= (int)GlobalConsts.LanPortNumber.Lan1);
            }

			// HR products
			if (m_productObj.IsHighResolution)
			{
				// The short frequency list is switched on for HR products and is not switched off
				// here for others.
				_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.PreSiteConfigValues,
					new List<string> { MibAttributes.AirFreqShortList }, true);
			}
		}

		/// <summary>
		/// Sets the fixed major index (101, 1 or 2) of a performance-monitor stage, with 30 entries
		/// for day history, 96 for intervals and one entry for current data; it assumes the stage
		/// already holds the matching attribute.
		/// </summary>
		protected override void UpdateIndexSwitch(BLConsts.eMPBLInterrupts type, int index)
		{
			switch (type)
			{

				case BLConsts.eMPBLInterrupts.PerfMonDay:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonHist))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonHist][MibAttributes.PerfMonDay].Indices =
							CreateIndexesList(101, 30);
					}
					break;
				case BLConsts.eMPBLInterrupts.PerfMonInterval:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonInt))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonInt][MibAttributes.PerfMonInterval].Indices =
							CreateIndexesList(101, 96);
					}
					break;
				case BLConsts.eMPBLInterrupts.PerfMonCurrent:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonCurr))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonCurr][MibAttributes.PerfMonCurrent].Indices =
							new List<string> { "101" };
					}
					break;

				case BLConsts.eMPBLInterrupts.PerfMonDayIndex1:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonHist))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonHist][MibAttributes.PerfMonDay].Indices =
							CreateIndexesList(1, 30);
					}
					break;
				case BLConsts.eMPBLInterrupts.PerfMonIntervalIndex1:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonInt))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonInt][MibAttributes.PerfMonInterval].Indices =
							CreateIndexesList(1, 96);
					}
					break;
				case BLConsts.eMPBLInterrupts.PerfMonCurrentIndex1:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonCurr))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonCurr][MibAttributes.PerfMonCurrent].Indices =
							new List<string> { "1" };
					}
					break;
				case BLConsts.eMPBLInterrupts.PerfMonDayIndex2:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonHist))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonHist][MibAttributes.PerfMonDay].Indices =
							CreateIndexesList(2, 30);
					}
					break;
				case BLConsts.eMPBLInterrupts.PerfMonIntervalIndex2:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonInt))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonInt][MibAttributes.PerfMonInterval].Indices =
							CreateIndexesList(2, 96);
					}
					break;
				case BLConsts.eMPBLInterrupts.PerfMonCurrentIndex2:
					if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.PerffMonCurr))
					{
						_queries[GlobalConsts.eQueryStages.PerffMonCurr][MibAttributes.PerfMonCurrent].Indices =
							new List<string> { "2" };
					}
					break;
				default:
					base.UpdateIndexSwitch(type, index);
					break;
					
			}
		}

		/// <summary>
		/// Reads a comma-separated latitude and longitude; for example "32.5,34.9" sets latitude
		/// 32.5 and longitude 34.9. A part that fails to parse leaves that coordinate unchanged,
		/// and parsing follows the current culture.
		/// </summary>
		protected override void UpdateGeoInformationData()
		{
			if (Results.ContainsKey(MibAttributes.GeoLocation + Definitions.DefIndex))
			{
				string multiValue = Results[MibAttributes.GeoLocation + Definitions.DefIndex].Value;
				string[] parts = multiValue.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
				if (parts.Length != 0)
				{
					double value;
					if (double.TryParse(parts[0], out value))
					{
						this._geoInformation.DeviceLatitude = value;
					}

					if (parts.Length > 1 && double.TryParse(parts[1], out value))
					{
						this._geoInformation.DeviceLongitude = value;
					}
				}
			}
		}

		/// <summary>
		/// Turns on the default frequency and channel allowability attributes in the
		/// PreSiteConfigValues stage.
		/// </summary>
		protected override void ActivateCommonChannelsAttributes()
		{
			var varsToUpdate = new List<string>()
					{
						MibAttributes.ChannelDefaultFreq,
						MibAttributes.ChannelAllowabilityStr
					};


			_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.PreSiteConfigValues, varsToUpdate, true);
		}

		protected override bool IsOduPortRequired
		{
			get
			{
				// A device with at least the Lan2 port count never needs the ODU port; otherwise
				// the base class decides.
				if ((null != m_ethernet) && m_ethernet.NumberOfPorts >= (int)GlobalConsts.LanPortNumber.Lan2)
				{
					return false;
				}
				return base.IsOduPortRequired;
			}
		}

		/// <summary>
		/// Created lazily; a frequency missing from Results keeps its previous value.
		/// </summary>
		protected void UpdateBandMismatchData()
		{
			if (_bandMismatchData == null)
			{
				_bandMismatchData = new BandMismatchData();
			}

			int value;

			if (TryExtractIntVal(Results, MibAttributes.MinFrequency + Definitions.DefIndex, out value))
			{
				_bandMismatchData.MinFreq = value;
			}
			if (TryExtractIntVal(Results, MibAttributes.MaxFrequency + Definitions.DefIndex, out value))
			{
				_bandMismatchData.MaxFreq = value;
			}
		}

		protected void SynchlostOccuredInvocator()
		{
			if (SynchlostDetected != null)
			{
				// BeginOnUiThread queues the handlers on the UI thread instead of running them on
				// the query thread.
				Dispatch.BeginOnUiThread(() => SynchlostDetected.Invoke());
			}
		}


		/// <summary>
		/// A resolution above 100 marks the product as high resolution; for example 250 selects
		/// ChannelManagerHR and 5 selects ChannelManagerCommon. If the attribute is absent, the
		/// flag keeps its prior value.
		/// </summary>
		protected void InitCpeChannelManager()
		{
			int res;
			string variableName =  MibAttributes.FrequencyResolution + Definitions.DefIndex;
			if (TryExtractIntVal(Results, variableName, out res))
			{
				m_productObj.IsHighResolution = res > 100;
			}

			// Replaces any existing channel manager, so call this before UpdateSiteConfigValues,
			// which casts m_channelMngr to the type chosen here.
			m_channelMngr = m_productObj.IsHighResolution ? (CChannelManager)new ChannelManagerHR() : (CChannelManager)new ChannelManagerCommon();

			m_channelMngr.Resolution = res;
		}

		private void UpdateCpeMonitorChangesCounterValues()
		{
			string ipv6AddressStr;

			if (TryExtractStringVal(Results, MibAttributes.IPv6Address + Definitions.DefIndex, out ipv6AddressStr))
			{
				m_ipParams.IPv6Address = ipv6AddressStr.ToLower();

				// The unspecified address "::" is stored as empty, so a device without IPv6 shows
				// no address.
				if (m_ipParams.IPv6Address.Equals("::"))
				{
					m_ipParams.IPv6Address = string.Empty;
				}
			}

			// A missing IPStackMode attribute means IPv4; a value that is not numeric leaves the
			// stack setting unchanged.
			if (Results.ContainsKey(MibAttributes.IPStackMode + Definitions.DefIndex))
			{
				var ipMode = Results[MibAttributes.IPStackMode + Definitions.DefIndex].Value;
				int ipv4addressenabled;

				if (int.TryParse(ipMode, out ipv4addressenabled))
				{
					m_ipParams.IPStack = (GlobalConsts.IpStack)ipv4addressenabled;
				}
			}
			else
			{
				m_ipParams.IPStack = GlobalConsts.IpStack.IPv4;
			}

		}

		protected void UpdateWifiClientsData()
		{
			// Client slots are numbered 1 to 5 through the attribute suffix; a missing slot is
			// skipped and its earlier data is kept.
			for (int i = 1; i <= 5; i++)
			{
				string dataValueStr;
				if (TryExtractStringVal(this.Results, MibAttributes.ulcWifiClients + i, out dataValueStr))
				{
					_wiFiConfig.UpdateClientData(dataValueStr, i);
				}
			}
		}
		#endregion

		#region Device Type Methods
		protected override bool IsDeviceTypeULC()
		{
			string value;

			// Linux SWU support alone marks the device as ULC; otherwise the SysObjectID is stored
			// and its mapped project type decides. Both true paths add CpeUlc to _mibDeviceType.
			if (Support.LinuxSwuSupported)
			{
				_mibDeviceType |= MibDeviceTypes.CpeUlc;
				return true;
			}
			else if (TryExtractStringVal(Results, MibAttributes.SysObjectID + Definitions.DefIndex, out value))
			{
				m_system.SysObjectId = value;
				if (m_service.GetMyProjectType(value) == GlobalConsts.eProjectType.CPE_ULC)
				{
					_mibDeviceType |= MibDeviceTypes.CpeUlc;
					return true;
				}
			}
			return false;
		}
		#endregion

		#region Methods

		/// <summary>
		/// Equal when the CPE ids match and are not -1, when the session ids match and are not the
		/// manager session, or when both sides have id -1 and session "-1". For example, two CPEs
		/// with id 5 are equal whatever their sessions.
		/// </summary>
		public bool Equals(CCpeManager other)
		{
			if (CpeId == other.CpeId && CpeId != -1)
				return true;
			if (SessionId.Equals(other.SessionId) && !SessionId.Equals(Definitions.ManagerSessionId))
				return true;
			if (CpeId == -1 & SessionId.Equals("-1") & other.CpeId == -1 & "-1".Equals(other.SessionId))
				return true;
			return false;
		}

		/// <summary>
		/// Disposes the state machine, then deregisters results under the proxy address if one is
		/// used or the device IP otherwise; IsDisposed is set even when neither step runs.
		/// </summary>
		public virtual void Dispose()
		{
			if (null != m_stateMachine)
			{
				m_stateMachine.Dispose();
				m_stateMachine = null;
			}

			if (null != m_service && null != IpParams && null != IpParams.IPAddress)
			{
				m_service.ResultsDeRegistration(m_settings.WithProxy ? m_settings.ProxyIpAddress : IpParams.IPAddress, SessionId);
				m_service = null;
			}

			IsDisposed = true;
		}
		#endregion

		#region ILinuxBackupRestore implementation
		/// <summary>
		/// Starts a backup into filePath; when FTP is used the flow continues in StartFtpsCallback
		/// once the server is up, otherwise StartProcess sends the backup event straight away.
		/// </summary>
		public void BackupData(string filePath, Action<bool, string> callbackAction)
		{
			_backupRestoreService = new BackupService(this, true) { BackupFileName = filePath };
			GlobalMethods.Log("Backup Started");
			_callbackAction = callbackAction;

			var forceFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
			if (BLMethods.UseFtpForDevice(this, forceFtp))
			{
				StartFtpServer();
			}
			else
			{
				StartProcess();
			}
		}

		/// <summary>
		/// Final step of backup or restore, chosen by the service type; a successful FTP backup
		/// still has to download the file, and a failed download turns the result into a failure
		/// with its own message.
		/// </summary>
		public void BackupRestoreProccessFinished(bool succeed, string errMsg)
		{
			if (_backupRestoreService is BackupService)
			{
				GlobalMethods.Log("Backup form ULC finished successfully? " + succeed + ", " + errMsg);

				if (succeed)
				{
					var forceFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
					if (BLMethods.UseFtpForDevice(this, forceFtp))
					{
						succeed = FtpHelperMethods.DownloadBackupFromFtpServer((_backupRestoreService as BackupService).BackupFileName, RemoteFilePath);
					}

					if (!succeed)
					{
						errMsg = "Failed to download backup file.";
					}
				}

				if (_callbackAction != null)
				{
					_callbackAction(succeed, errMsg);
				}

				// Runs after the callback, so the caller is notified before the FTPS server stops
				// and the service is disposed.
				CleanUpAfterFinish();
			}
			else
			{
				GlobalMethods.Log("Restore finished successfully? " + succeed + ", " + errMsg);

				if (_callbackAction != null)
				{
					_callbackAction(succeed, errMsg);
				}

				CleanUpAfterFinish();
			}
		}

		/// <summary>
		/// Stops the FTPS server and disposes the current service, but leaves both fields set.
		/// </summary>
		protected void CleanUpAfterFinish()
		{
			if (_ftpsServer != null)
			{
				_ftpsServer.StopServer();
			}

			if (_backupRestoreService != null)
			{
				_backupRestoreService.Dispose();
			}
		}

		/// <summary>
		/// Creates the RestoreService that RestoreData later casts to, so validation has to run
		/// before RestoreData; the result comes back through RestoreValidationFinished or
		/// UpdateSwuMetadata.
		/// </summary>
		public void ValidateRestoreData(string filePath, Action<bool, string> callbackAction)
		{
			_backupRestoreService = new RestoreService(this);
			GlobalMethods.Log("Restore validation Started");
			_callbackAction = callbackAction;
			_backupRestoreService.SendEvent(SwuUlcEventIds.RestoreValidate);
		}

		public void RestoreValidationFinished(bool succeed, string errMsgOrMetadata)
		{
			GlobalMethods.Log("Restore validation finished successfully? " + succeed + ", " + errMsgOrMetadata);

			if (_callbackAction != null)
			{
				_callbackAction(succeed, errMsgOrMetadata);
			}
		}

		/// <summary>
		/// A null filePath sends RestoreData straight away without an upload; otherwise the file is
		/// stored for StartProcess and sent over FTP or passed by name.
		/// </summary>
		public void RestoreData(Action<bool, string> callbackAction, string filePath, bool preserveIp)
		{
			GlobalMethods.Log("Restore Started");
			_callbackAction = callbackAction;
			((RestoreService)_backupRestoreService).PreserveIp = preserveIp;

			if (filePath == null)
			{
				_backupRestoreService.SendEvent(SwuUlcEventIds.RestoreData);
				return;
			}

			_backupFilePath = filePath;

			var forceFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
			if (BLMethods.UseFtpForDevice(this, forceFtp))
			{
				StartFtpServer();
			}
			else
			{
				StartProcess();
			}
		}

		/// <summary>
		/// Queues a stage under this device's own session id.
		/// </summary>
		public void InsertQueryToQueue(GlobalConsts.eQueryStages query)
		{
			InsertQueryToQueue(query, SessionId);
		}

		public void CleanBackupRestoreResources()
		{
			CleanUpAfterFinish();
		}
		#endregion

		#region Data

		public string ManagerIp { get; protected set; }

		#endregion

		#region Swu ULC Commands and methods
		/// <summary>
		/// Passes the ULC software status from Results to the running service's state machine; this
		/// needs a service created by a backup or restore call.
		/// </summary>
		private void UpdateSwuStatus()
		{
			int value;
			if (TryExtractIntVal(Results, MibAttributes.ulcSwStatus + Definitions.DefIndex, out value))
			{
				GlobalMethods.Log("SWU UpdateSwuStatus: " + value);
				_backupRestoreService.UlcDeviceSwuStatus = (UlcSmStatuses)value;
			}
		}

		/// <summary>
		/// Always ends the current process as failed; with no description it reads the device error
		/// text (an empty one is accepted), and if that read fails the previous Description is
		/// reported.
		/// </summary>
		public void UpdateSwuError(string description = null)
		{
			if (description == null)
			{
				string strout;
				if (this.TryExtractStringValEmptyAllowed(this.Results, MibAttributes.ulcSwError + Definitions.DefIndex, out strout))
				{
					this.Description = strout;
				}
			}
			else
			{
				this.Description = description;
			}

			BackupRestoreProccessFinished(false, Description);
		}

		public bool DeviceSwuWithoutIpSupported { get; private set; }

		public void GetRestoreMetadata(Action<bool, string> callbackAction)
		{
			//not used for Cpes, kept to be compiled
		}

		public void CancelRestore(Action<bool, string> callbackAction)
		{
			//not used for Cpes, kept to be compiled
		}

		public bool IsCancel { get; set; }

		public bool SwuWithoutIpSupported { get; private set; }

		/// <summary>
		/// Metadata goes to the callback only when it has more than three comma-separated fields;
		/// "a,b,c,d" qualifies and "a,b,c" does not. The service is told either way.
		/// </summary>
		private void UpdateSwuMetadata()
		{
			string strout;
			if (this.TryExtractStringVal(this.Results, MibAttributes.ulcSwMetadate + Definitions.DefIndex, out strout))
			{
				if (strout.Split(',').Length > 3 && _callbackAction != null)
				{
					_callbackAction.Invoke(true, strout);
				}

				_backupRestoreService.MetadataUpdated();
			}
		}


		#endregion

		#region FTPS
		FtpsServerWrapper _ftpsServer;
		private string _backupFilePath;

		/// <summary>
		/// Gets the server lazily from IoC; if it is already running, StartFtpsCallback is called
		/// synchronously with success instead of starting it again.
		/// </summary>
		private void StartFtpServer()
		{
			if (_ftpsServer == null)
			{
				_ftpsServer = IoC.Get<FtpsServerWrapper>();
			}

			if (!_ftpsServer.IsRunning)
			{
				string password = FtpSecurityHelper.GetPassword(true);
				_ftpsServer.StartServer(StartFtpsCallback, "swu_and_backup", password);
			}
			else
			{
				StartFtpsCallback(true, null);
			}
		}

		/// <summary>
		/// Empty here; derived classes continue the backup or restore once the FTPS server reports,
		/// typically through StartProcess, FtpProblemMsg or CommunicationProblem.
		/// </summary>
		protected virtual void StartFtpsCallback(bool succeed, string errMsg)
		{
		}

		/// <summary>
		/// Reports an FTP start failure to the caller with the port-or-firewall message.
		/// </summary>
		protected void FtpProblemMsg()
		{
			GlobalMethods.Log("StartFtpsCallback: can not start ftp server");
			if (_callbackAction != null)
			{
				_callbackAction(false, GlobalResource.FtpFailedPortOrFirewall);
			}
		}

		/// <summary>
		/// Reports a failure to get the manager IP to the caller as a communication failure.
		/// </summary>
		protected void CommunicationProblem()
		{
			GlobalMethods.Log("StartFtpsCallback: can't get manager ip");
			if (_callbackAction != null)
			{
				_callbackAction(false, GlobalResource.genMsg_WmuxUnableToCommunicate);
			}
		}

		/// <summary>
		/// Restore over FTP first uploads the package and sends the size with
		/// RestoreDataNoComplete; without FTP the file name is passed instead. Any non-restore
		/// service gets the backup event.
		/// </summary>
		protected void StartProcess()
		{
			if (_backupRestoreService is RestoreService)
			{
				var forceFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
				if (BLMethods.UseFtpForDevice(this, forceFtp))
				{
					long fileSize;
					var uploaded = FtpHelperMethods.UploadPackageToFtpServer(_backupFilePath, out fileSize);

					if (uploaded)
					{
						(_backupRestoreService as RestoreService).PackageSizeInBytes = fileSize;
						_backupRestoreService.SendEvent(SwuUlcEventIds.RestoreDataNoComplete);
						return;
					}

					// On upload failure the caller is notified, but no cleanup runs here.
					GlobalMethods.Log("StartFtpsCallback: can not upload package to ftp server");
					if (_callbackAction != null)
					{
						_callbackAction(false, "Failed to upload package");
					}
				}
				else
				{
					(_backupRestoreService as RestoreService).BackupFileName = _backupFilePath;
					_backupRestoreService.SendEvent(SwuUlcEventIds.RestoreDataNoComplete);
				}
			}
			else
			{
				_backupRestoreService.SendEvent(SwuUlcEventIds.backupData);
			}
		}

		#region ftp - security

		/// <summary>
		/// Devices with secured SWU get a one-time password; others get the security-disable value
		/// written and applied through a request, followed by a ping with a 50 ms timeout. Any
		/// exception is logged and not rethrown.
		/// </summary>
		internal void OpenSecurityAndFtpForBts(IDevice device)
		{
			try
			{
				if (device.Support.SecuredSwuSupported)
				{
					BLMethods.GetOtPasswordifNeed(device);
				}
				else
				{
					device.SetAttributeData(MibAttributes.SecurityTempDisabled, DISABLE_SECURITY);
					device.SetDataRequest(BLConsts.eMPBLInterrupts.NullInterrup);
					var ping = new Ping();
					ping.Send(device.IpParams.IPAddress, 50, Encoding.ASCII.GetBytes("abcdefghijklmnopqrstuwvabcdefghi"));
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		#endregion

		#region IDeviceBase memebers

		/// <summary>
		/// Explicit IDeviceBase members forward to the inherited implementations so the interface
		/// exposes them unchanged.
		/// </summary>
		string IDeviceBase.SessionId { get { return SessionId; } }
		string IDeviceBase.Location { get { return Location; } }
		bool IDeviceBase.HasDataToSet { get { return HasDataToSet; } }

		void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt,
										ResultCallback<IUIResponse> callback,
										int mibIndex)
		{
			base.GetDataRequest(interrupt, callback, mibIndex);
		}

		void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index,
									byte[] bytesString,
									ResultCallback<IUIResponse> callback)
		{
			base.SetHexDataRequest(type, variable, index, bytesString, callback);
		}

		void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
		{
			base.InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
		}
		#endregion

		#endregion

	}
}
