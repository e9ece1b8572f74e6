/*
 * Abstract device base that turns SNMP query-stage responses, read from Results, into typed
 * holders and hands them back by interrupt type. The holders cover system, IP, antenna, bands,
 * alarms, events, performance, spectrum, licences and RADIUS data. A read starts in
 * GetDataRequestSwitch, which queues the first stage and gives the number of stage answers the
 * request expects. UpdateInternalData then parses each answer and, for multi-step reads, queues
 * the next stage or zeroes the counter to end the read early. Index lists in _queries are resized
 * from earlier answers, such as band counts, event counters and channel counts, before the stage
 * that reads them is sent, so stage order matters. GetResponseDataObject returns the holder for
 * the finished interrupt, and RADIUS SNMP login is a set request followed by scheduler-driven
 * polling.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Threading;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALImpl.Classes;
using WmuxDALImpl.Classes.Helpers;
using WmuxDALImpl.Classes.Holders;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Services;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using QueryStages = WmuxCommonCS.GlobalConsts.eQueryStages;

namespace WmuxDALImpl
{
	/// <summary>
	/// Derived classes supply the device-specific hooks: spectrum element creation, geo data,
	/// conflict states, ULC detection, init values and config-page monitors. They must also set
	/// m_globalData, m_ethernet, m_channelMngr and _security, which the constructor leaves unset
	/// but the site-config and alignment parsers dereference.
	/// </summary>
	public abstract class CMpDeviceBase : DeviceBase
	{
		/// <summary>Sets the prepared changes without waiting for the answer (no callback).</summary>
		public void SetDataRequest(BLConsts.eMPBLInterrupts type = BLConsts.eMPBLInterrupts.None)
		{
			// Forwards to the overload that takes a callback, passing null, so the queued set is
			// sent and nobody is told when it completes.
			SetDataRequest(type, null);
		}

		#region Protected fields

		/// <summary>
		/// Instance suffix under which MaxTxPower is queried and later read back.
		/// UpdateIndexesLists switches it between "136" and "200" by AC support, and
		/// UpdateAntennaParameters must read the same value, so both places depend on this single
		/// field.
		/// </summary>
		protected string m_minDualRateIndex = "136";

		protected string m_sectorId;
		protected CAntenna m_antenna;
		/// <summary>
		/// Maps interface index (ifIndex) to the first value of that interface's row. Event and
		/// alarm parsing use it to turn an ifIndex into a display name.
		/// </summary>
		protected Dictionary<int, string> m_interfaces;
		protected CIPParams m_ipParams;
		protected CTxRxRate m_txRxRate;
		protected CSystem m_system;
		protected CDateTime m_dateTime;
		protected List<IBand> m_comboBands;
		/// <summary>
		/// Band ids whose admin state is 1, filled by the ComboBandsValidation stage and returned
		/// for eComboBandsValidationData.
		/// </summary>
		private List<string> m_bandsValidation;
		protected List<IBand> m_freqIdSubBandData;
		protected IList<IModel> m_updatesModels;
		protected FalseRadarData _falseRadarData;
		protected VlanManagment m_vlanManagement;
		protected CEthernet m_ethernet;
		protected SpectrumElement _spectrumElement;
		protected GeoInformation _geoInformation;
		protected ManagementData _managementData;

		protected CGlobalData m_globalData;
		protected CChannelManager m_channelMngr;
		private string m_activationKey;
		protected ITableDataList<IPerformanceData> m_perfMonData;
		/// <summary>
		/// Created once in the constructor and only cleared and refilled afterwards, so callers
		/// that hold the list reference see each refresh.
		/// </summary>
		private readonly ITableDataList<IActiveAlarmItem> m_activeAlarms;
		private readonly ITableDataList<IRecentEventItem> m_recentEvents;
		protected Thresholds m_tresholds;

		/// <summary>
		/// Event count reported by the unit. It sizes the RecentEvents index lists and bounds the
		/// parse loop, both capped at 256.
		/// </summary>
		private int m_recentEventsCounter;
		protected GeneralCookie5K m_generalCookie;

		protected IRuntimeSettings m_settings;
		protected IAppAdministrationService m_appAdminService;

		#endregion

		#region Protected and Private Properties

		protected QueriesHelper _queriesHelper;
		protected bool _isLocal = true;
		protected WiFiConfig _wiFiConfig;
		protected RadiusAuthentication _radiusAuthentication;
		private int _numOfLicenses;
		protected Security _security;
		protected IVxWorksRestorable _deviceDataForRestore;

		#endregion


		#region Public properties


		public IPassiveStateMachine StateMachine
		{
			get { return m_stateMachine; }
		}


		public string SectorId
		{
			get { return m_sectorId; }
			// Raises the change notification only when the value actually differs. A null old
			// value always counts as a change, even when the new value is null too.
			protected set
			{
				if (m_sectorId != null && m_sectorId.Equals(value))
				{
					return;
				}
				m_sectorId = value;
				OnPropertyChanged(() => SectorId);
			}
		}

		public IProductDataMp Product
		{
			get { return (IProductDataMp)m_productObj; }
		}

		public IIpParams IpParams
		{
			get { return m_ipParams; }
		}

		public IAntenna Antenna
		{
			get { return m_antenna; }
		}

		public IDateTime DateTimeParams
		{
			get { return m_dateTime; }
		}

		public ISystem SystemParams
		{
			get { return m_system; }
		}

		public ITxRxRate TxRxRate
		{
			get { return m_txRxRate; }
		}

		public IGlobalData GlobalData
		{
			get { return m_globalData; }
		}

		public ISupportMp Support
		{
			get { return (ISupportMp)m_support; }
		}

		public List<IBand> Bands { get; set; }

		public IBand CurrentBand { get; internal set; }

		public IEthernet Ethernet
		{
			get { return m_ethernet; }
		}

		public ISpectrumElement SpectrumData
		{
			get
			{
				// Each read either creates the element on first access or refreshes it on later
				// ones. Both hooks are empty in this class, so here the getter simply returns
				// whatever _spectrumElement holds.
				if (_spectrumElement == null)
				{
					InitSpectrumElement();
				}
				else
				{
					UpdateSpectrumElement();
				}
				return _spectrumElement;
			}
		}

		public IGeoInformation GeoInformation
		{
			get { return _geoInformation; }
		}

		public IVlanManagement VlanManagement
		{
			get { return m_vlanManagement; }
		}

		public IManagementData ManagementData
		{
			get { return _managementData; }
		}

		public IWiFiConfig WiFiConfig
		{
			get { return _wiFiConfig; }
		}

		public GlobalConsts.eCommunityType Community { get { return m_communityType; } }

		public bool IsLocal { get { return _isLocal; } }

		/// <summary>
		/// Number of channel-bandwidth indices the unit can report. It sizes the ChannelAdminState
		/// and ChannelBwAvailable index lists and bounds the CBW loops. With 7/14 MHz support it is
		/// CBW.MaxCbwIndex; otherwise it is 5 with AC support and 4 without.
		/// </summary>
		protected int NumberOfSupportedCbw
		{
			get
			{
				if (Support.CBw7and14Supported)
				{
					return CBW.MaxCbwIndex;
				}
				return Support.AcSupported ? 5 : 4;
			}
		}

		public ISecurity Security { get { return _security; } }

		/// <summary>
		/// True only for pre-shared-key or PKI modes. It reads _security without a null check, so
		/// _security must be set before this is used.
		/// </summary>
		public bool SecurityModeEnabled
		{
			get
			{
				return (BLConsts.SecurityMode.PreSharedKey == _security.SecurityMode) ||
				       (BLConsts.SecurityMode.PublicKeyInfrastructure == _security.SecurityMode);
			}
		}

		public bool IsUlcProduct { get; protected set; }


		/// <summary>
		/// Packs the version as major*100 + minor. For example, major 8 and minor 31 give 831, and
		/// major 81 and minor 31 give 8131, the value UpdateSiteConfigValues checks for.
		/// </summary>
		public int AgentVersion
		{
			get { return m_productObj.MajorVersion*MAJOR_AGENT_VERSION_MULT + m_productObj.MinorVersion; }
		}

		public IRestorable DeviceDataForRestore { get { return _deviceDataForRestore; } }
		public GlobalConsts.ExtendedImageSupportModes ExtendedImageMode { get; protected set; }
		public string BootRevision { get; protected set; }
		protected string _otPassword;
		private const int MAJOR_AGENT_VERSION_MULT = 100;
		/// <summary>
		/// Minimum byte length of a compressed performance blob that UpdatePerfMonData will parse;
		/// shorter blobs are logged and skipped.
		/// </summary>
		protected const int DEVICE_PM_COMPRESSED_DATA_LENGTH = 52;
		protected const int BTS_PM_COMPRESSED_DATA_LENGTH = 37;
		public string RemoteDevicesessionId { get; set; }
		public System.Action RadiusSnmpConnectionErrorHandler { get; set; }
		protected string _radiusAuthenticationAccessResponse;
		protected int _radiusAccessRetryCount;
		/// <summary>
		/// Number of polling ticks allowed while waiting for the RADIUS access answer before the
		/// attempt is treated as failed.
		/// </summary>
		protected const int MAX_RADIUS_ACCESS_RETRIES = 20;
		/// <summary>
		/// Scheduler interval for RADIUS access polling. ParseRadiusAccessResponseString also uses
		/// it to scale the session timeout.
		/// </summary>
		private const int RADIUS_SNMP_DETECTION_INTERVAL = 1000;
		protected string _pwdFromToken;
		protected RadiusSnmpConnectionStateHelper _snmpConnectionStateHelper;


		#endregion

		#region Protected methods


		/// <summary>
		/// Builds every holder this class owns and an empty request queue, and resolves runtime
		/// settings and the app administration service from the IoC container. The container must
		/// already be configured when a device is constructed.
		/// </summary>
		protected CMpDeviceBase(IBLService snmpService)
			: base(snmpService)
		{
			m_antenna = new CAntenna();
			m_interfaces = new Dictionary<int, string>();
			m_ipParams = new CIPParams();
			m_system = new CSystem();
			m_dateTime = new CDateTime();
			m_perfMonData = new CMajorPerfDataList();
			m_activeAlarms = new CActiveAlarmList();
			m_recentEvents = new CRecentEventList();
			m_tresholds = new Thresholds();
			m_vlanManagement = new VlanManagment();
			_managementData = new ManagementData();
			_falseRadarData = new FalseRadarData();
			m_generalCookie = new GeneralCookie5K();
			_wiFiConfig = new WiFiConfig();
			_radiusAuthentication = new RadiusAuthentication();
			_isSnmpBusy = false;
			m_requestQueue = new Queue<RequestItem>();
			m_settings = IoC.Get<IRuntimeSettings>();
			m_appAdminService = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();
			_queriesHelper = new MpQueriesHelper();
			ExtendedImageMode = GlobalConsts.ExtendedImageSupportModes.NoExtendedImagingSupport;
			BootRevision = string.Empty;
		}

		/// <summary>
		/// Fills every query stage for this device type, feature mask and software capabilities. It
		/// then resizes the indexed attributes, because the fill alone gives them default index
		/// lists.
		/// </summary>
		protected override void FillQueriesWithAttributes()
		{
			_queriesHelper.FillQueries(_queries, _mibDeviceType, m_support.SupportedMask, m_support.SwCapabilitiesFeatures);
			UpdateIndexesLists();
		}

		/// <summary>
		/// Sets the instance lists that depend on unit features. CBW attributes get
		/// 1..NumberOfSupportedCbw, trap and false-radar rows get 1..10, and SNMP users get 1..10
		/// with new user management or 1..7 without. Each list has to match the loops in the
		/// matching parsers.
		/// </summary>
		protected virtual void UpdateIndexesLists()
		{
			var channelAdminStateMibs = new List<string> { MibAttributes.ChannelAdminState };
			// For example, with AC support but no 7/14 MHz support, NumberOfSupportedCbw is 5, so
			// this list is "1".."5".
			_queriesHelper.UpdateIndexes(QueryStages.ModificationReset, channelAdminStateMibs, CreateIndexesList(NumberOfSupportedCbw));

			var chanelBwsToUpdateOidList = new List<string> { MibAttributes.ChannelBwAvailable };
			_queriesHelper.UpdateIndexes(QueryStages.SiteConfig, chanelBwsToUpdateOidList, CreateIndexesList(NumberOfSupportedCbw));
			_queriesHelper.UpdateIndexes(QueryStages.InitAlignment, chanelBwsToUpdateOidList, CreateIndexesList(NumberOfSupportedCbw));

			var maxTxPower = new List<string> { MibAttributes.MaxTxPower };
			// Set before MaxTxPower is queried, so that UpdateAntennaParameters reads the key with
			// the same suffix.
			m_minDualRateIndex = Support.AcSupported ? "200" : "136";
			_queriesHelper.UpdateIndexes(QueryStages.SiteConfig, maxTxPower, new List<string> { m_minDualRateIndex });

			var trapMibsToUpdateOidList = new List<string>
			                              {
				                              MibAttributes.TrapDestination, MibAttributes.TrapPort, MibAttributes.TrapSecurityModel,
				                              MibAttributes.TrapUserName, MibAttributes.TrapPassword, MibAttributes.TrapDestinationIPv6,
				                              MibAttributes.FalseRadarLastDetectedTime, MibAttributes.FalseRadarLastDetectedAlgorithmType,
				                              MibAttributes.FalseRadarLastDetectedFrequency
			                              };
			_queriesHelper.UpdateIndexes(QueryStages.SiteConfig, trapMibsToUpdateOidList, CreateIndexesList(10));

			var snmpUsersMibs = new List<string>
			                    {
				                    MibAttributes.SnmpUserName,
				                    MibAttributes.SnmpProfile,
				                    MibAttributes.SnmpLastAccessTime
			                    };
			var arraySize = Support.NewSnmpUserManagementSupported ? 10 : 7;
			_queriesHelper.UpdateIndexes(QueryStages.SiteConfig, snmpUsersMibs, CreateIndexesList(arraySize));

			var radiusAuthenticationMibs = new List<string>
			                               {
				                               MibAttributes.UserAuthenticationBypassIp,
				                               MibAttributes.UserAuthenticationBypassNetMask,
				                               MibAttributes.AccessControlListIpAddr,
				                               MibAttributes.AccessControlListSubnetMask
			                               };
			// The RADIUS bypass and ACL rows are fetched in their own stage, ten rows each,
			// matching the 1..10 loop in UpdateRadiusAuthenticationData.
			_queriesHelper.UpdateIndexes(QueryStages.RadiusAuthenticationData, radiusAuthenticationMibs, CreateIndexesList(10));
				// The same attributes also sit in SiteConfig, where they are only polled when the
				// app runs SNMP v3.
				var isEnable = IoC.Get<IRuntimeSettings>().SnmpWorkingMode == GlobalConsts.SnmpMode.V3;
				_queriesHelper.UpdateActivation(QueryStages.SiteConfig, radiusAuthenticationMibs, isEnable);
		}

		/// <summary>
		/// Fills only the three stages the active-alarms chain needs (ActiveAlarmsPre, then
		/// InterfacesTable, then ActiveAlarms), so alarms can still be read without the full
		/// catalogue.
		/// </summary>
		protected virtual void FillBitFailedQueriesWithAttributes()
		{
			_queriesHelper.FillQuery(_queries, QueryStages.InterfacesTable, _mibDeviceType, m_support.SupportedMask);
			_queriesHelper.FillQuery(_queries, QueryStages.ActiveAlarmsPre, _mibDeviceType, m_support.SupportedMask);
			_queriesHelper.FillQuery(_queries, QueryStages.ActiveAlarms, _mibDeviceType, m_support.SupportedMask);
		}

		protected override bool IsMyResponse(string sessionId)
		{
			return (sessionId.Equals(SessionId));
		}

		protected virtual void UpdateGeoInformationData()
		{
		}

		/// <summary>
		/// Rebuilds the ifIndex-to-name map from a table answer, keeping the first variable of each
		/// row. A row with no variables throws, and the catch logs it, which leaves the map partly
		/// rebuilt.
		/// </summary>
		protected virtual void UpdateInterfacesTable(Dictionary<int, SNMPVariables> table)
		{
			try
			{
				if (m_interfaces == null)
				{
					m_interfaces = new Dictionary<int, string>();
				}
				else
				{
					m_interfaces.Clear();
				}

				foreach (var key in table.Keys)
				{
					m_interfaces.Add(key, table[key][0].Value);
				}

				GlobalMethods.Log("Interface Table query updated..." + m_communityType, false);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Stores the unit's event count only when it parses as an integer, then resizes the
		/// RecentEvents stage. The counter must be read before the events stage is queued.
		/// </summary>
		protected void UpdateHistoryEventsCounter()
		{
			int myVal;

			if (Results.ContainsKey(MibAttributes.RecentEventsCounter + "0") &&
			    int.TryParse(Results[MibAttributes.RecentEventsCounter + "0"].Value, out myVal))
			{
				m_recentEventsCounter = myVal;
				UpdateRecentEventIndicies();
			}
		}
		/// <summary>
		/// Stores the raw RADIUS access answer string. ServiceScheduleTimerFired parses it after
		/// GetResponseDataObject returns it.
		/// </summary>
		protected void UpdateRadiusAthenticationAccessResponse()
		{
			string value;
			if (TryExtractStringVal(Results, MibAttributes.OduServiceUserAuthenticationRadiusAccess + "0", out value))
			{
				_radiusAuthenticationAccessResponse = value;
			}
		}

		/// <summary>
		/// Queues the first stage for each read request. queriesCounter is the number of stage
		/// answers the request expects, and it must match the chain that UpdateInternalData builds
		/// from that stage.
		/// </summary>
		protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
		{
			switch (type)
			{
				case BLConsts.eMPBLInterrupts.eKeepAlive:
					InsertQueryToQueue(QueryStages.InitAlignment, SessionId);
					queriesCounter = 1;
					break;
				case BLConsts.eMPBLInterrupts.iGetGeneral:
					InsertQueryToQueue(QueryStages.CommonConfig, SessionId);
					// CommonConfig queues SiteConfig when it is parsed, so two answers are
					// expected.
					queriesCounter = 2;
					break;
				case BLConsts.eMPBLInterrupts.iGetNumberOfLicenses:
					InsertQueryToQueue(QueryStages.LicencesIndicesQuery, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				case BLConsts.eMPBLInterrupts.iGetLicenes:
					InsertQueryToQueue(QueryStages.LicencesTable, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				case BLConsts.eMPBLInterrupts.eRadiusAuthenticationData:
					InsertQueryToQueue(QueryStages.RadiusAuthenticationData, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				// The performance monitor's thresholds (009 PerfMonitorManagerBase).
				case BLConsts.eMPBLInterrupts.iGetPerfMonThreshold:
					InsertQueryToQueue(QueryStages.AgtPdmPmTresh, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				// The unit's models for the check for updates (009 WebUpdatesManager).
				case BLConsts.eMPBLInterrupts.eModelUpdated:
					InsertQueryToQueue(QueryStages.CheckUpdateGeneral, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				// The licence key read back after an activation (009 CDataLayerBase.ActivateDevice).
				case BLConsts.eMPBLInterrupts.eGetDeviceActivationKey:
					InsertQueryToQueue(QueryStages.GetActivationKey, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				// The bands (change band): the combo stage, then the bands' data and the bands.
				case BLConsts.eMPBLInterrupts.eComboBandData:
					InsertQueryToQueue(QueryStages.Combo, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					// With Link32 the chain is Combo, ComboBandsData, ComboBands (3 answers);
					// without it, Combo goes straight to ComboBands (2 answers).
					queriesCounter = Support.Link32Supported ? 3 : 2;
					break;
				// The recent events and active alarms dialogs: the events and alarms follow the interfaces
				// table, in the kind of the request.
				case BLConsts.eMPBLInterrupts.eHistoryEventsDataCounter:
					InsertQueryToQueue(QueryStages.RecentEventsCounter, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				case BLConsts.eMPBLInterrupts.eHistoryEventsData:
					InsertQueryToQueue(QueryStages.InterfacesTable, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					// InterfacesTable is followed by RecentEvents, unless the counter is zero, in
					// which case UpdateInternalData ends the read after one answer.
					queriesCounter = 2;
					break;
				case BLConsts.eMPBLInterrupts.iActiveAlarms:
					InsertQueryToQueue(QueryStages.ActiveAlarmsPre, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					// ActiveAlarmsPre, then InterfacesTable, then ActiveAlarms; an empty pre-table
					// stops the chain with an error status instead.
					queriesCounter = 3;
					break;
				// The spectrum (009 SpectrumAnalisysDiagnosticItem): the channels' count, the timestamp, the channels.
				case BLConsts.eMPBLInterrupts.iSpectrumViewData:
					InsertQueryToQueue(QueryStages.NumSpectrumChannels, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 3;
					break;
				case BLConsts.eMPBLInterrupts.iGetSysUpTime:
					InsertQueryToQueue(QueryStages.SysUpTimeQuery, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				// The coordinates dialog: the unit's location.
				case BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage:
					InsertQueryToQueue(QueryStages.GeoInformation, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
					queriesCounter = 1;
					break;
				case BLConsts.eMPBLInterrupts.iGetRadiusAthenticationAccessResponse:
					InsertQueryToQueue(QueryStages.RadiusAthenticationAccessResponse, SessionId);
					queriesCounter = 1;
					break;
				case BLConsts.eMPBLInterrupts.iRadiusSessionKeepAlive:
					InsertQueryToQueue(QueryStages.RadiusSessionKeepAlive, SessionId);
					queriesCounter = 1;
					break;
				default:
					// Every interrupt not handled here is left to the base class, including its
					// counter value.
					base.GetDataRequestSwitch(type, out queriesCounter);
					break;
			}
		}

		/// <summary>
		/// Returns the holder filled for the finished interrupt, or null for types not listed here.
		/// Many performance interrupts share one list, so only the last parsed stage survives in
		/// it.
		/// </summary>
		protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType)
		{
			object res = null;
			switch (dataType)
			{
				case BLConsts.eMPBLInterrupts.eHistoryEventsDataCounter:
					res = m_recentEventsCounter;
					break;
				case BLConsts.eMPBLInterrupts.eHistoryEventsData:
					res = m_recentEvents;
					break;
				case BLConsts.eMPBLInterrupts.eComboBandData:
					res = m_comboBands;
					break;
				case BLConsts.eMPBLInterrupts.eComboBandsValidationData:
					res = m_bandsValidation;
					break;
				case BLConsts.eMPBLInterrupts.eComboFreqIdConversionData:
					res = m_freqIdSubBandData;
					break;
				case BLConsts.eMPBLInterrupts.eModelUpdated:
					res = m_updatesModels;
					break;
				case BLConsts.eMPBLInterrupts.eGetDeviceActivationKey:
					res = m_activationKey;
					break;
				case BLConsts.eMPBLInterrupts.eCurrentPmData:
				case BLConsts.eMPBLInterrupts.ePerformanceMonitorData:
				case BLConsts.eMPBLInterrupts.ePerfMonDayData:
				case BLConsts.eMPBLInterrupts.eBtsPerfMonMinorData:
				case BLConsts.eMPBLInterrupts.eBtsPerfMonDayData:
				case BLConsts.eMPBLInterrupts.eBtsPerfMonCurrentData:
				case BLConsts.eMPBLInterrupts.ePerfMonVlanData:
				case BLConsts.eMPBLInterrupts.iPerfMonPrioData:
				case BLConsts.eMPBLInterrupts.iGetPerfMonBack:
				case BLConsts.eMPBLInterrupts.iInitPerfMon:
				case BLConsts.eMPBLInterrupts.iGetPerfMonRefresh:
				case BLConsts.eMPBLInterrupts.iGetPerfMonData:
				case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceCurrentReadyLocal:
				case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceCurrentReadyLocalRf:
				case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceDayReadyLocal:
				case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceDayReadyLocalRf:
				case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceReadyLocal:
				case BLConsts.eMPBLInterrupts.wm_OnMpPerformanceReadyLocalRf:
					res = m_perfMonData;
					break;
				case BLConsts.eMPBLInterrupts.iPerfMonTreshold:
				case BLConsts.eMPBLInterrupts.iGetPerfMonThreshold:
					res = m_tresholds;
					break;
				case BLConsts.eMPBLInterrupts.iActiveAlarms:
					res = m_activeAlarms;
					break;
				case BLConsts.eMPBLInterrupts.iGetGlobal:
					// Performance-related interrupts also read the threshold holder from here;
					// UpdatePerfMonThresh replaces it with a new object on each parse, so older
					// references keep stale values.
					res = GlobalData;
					break;
				case BLConsts.eMPBLInterrupts.iSpectrumViewData:
					// Goes through the property, so each read also runs the spectrum refresh hook.
					res = SpectrumData;
					break;
				case BLConsts.eMPBLInterrupts.iGetGeoInformation:
				case BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage:
					res = GeoInformation;
					break;
				case BLConsts.eMPBLInterrupts.eCookieUpdate:
					res = m_generalCookie;
					break;
				case BLConsts.eMPBLInterrupts.eKeepAlive:
					res =  true;
					break;
				case BLConsts.eMPBLInterrupts.iGetNumberOfLicenses:
					res = _numOfLicenses;
					break;
				case BLConsts.eMPBLInterrupts.iGetLicenes:
					res = m_productObj.Licenses;
					break;
				case BLConsts.eMPBLInterrupts.eRadiusAuthenticationData:
					// A clone is returned so that edits made by the caller do not change the
					// cached RADIUS data before it is written back.
					res = _radiusAuthentication.Clone();
					break;
				case BLConsts.eMPBLInterrupts.ResetPasswordToken:
					res = _otPassword;
					break;
				case BLConsts.eMPBLInterrupts.iGetRadiusAthenticationAccessResponse:
					res = _radiusAuthenticationAccessResponse;
					break;
			}
			return res;
		}

		protected virtual void ContinueAfterRadiusAuthenticationPassed()
		{
		}

		#endregion

		#region Private methods

		/// <summary>
		/// Sets every attribute of the RecentEvents stage to indices 1..min(counter, 256). A
		/// counter of 300 gives "1".."256"; a counter of 0 gives an empty list.
		/// </summary>
		private void UpdateRecentEventIndicies()
		{
			if ((_queries != null) && _queries.ContainsKey(QueryStages.RecentEvents))
			{
				foreach (var key in _queries[QueryStages.RecentEvents].Keys)
				{
					_queries[QueryStages.RecentEvents][key].Indices = CreateIndexesList(m_recentEventsCounter > 256
						                  ? 256
						                  : m_recentEventsCounter);
				}
			}
		}

		/// <summary>
		/// Rebuilds the event list from indices 1..min(counter, 256). A row is kept only when text,
		/// time, severity and ifIndex are all present and non-empty. An unknown ifIndex still
		/// yields a row with an empty interface, but it is counted as a problem. A non-numeric
		/// severity throws, and the catch logs it, leaving the rows parsed so far.
		/// </summary>
		protected void UpdateHistoryEvents()
		{
			try
			{
				var problemsCounter = 0;
				var description = string.Empty;
				var time = string.Empty;
				var severity = 1;
				var foundRecords = 0;
				int iIfIndex = 0;

				if (m_recentEvents == null)
				{
					return;
				}
				m_recentEvents.Clear();
				// The 256 cap matches the index list built in UpdateRecentEventIndicies, so rows
				// past it were never queried.
				for (var j = 1; (j <= m_recentEventsCounter) && (j <= 256); j++)
				{
					if (
						Results.ContainsKey(MibAttributes.RecentEventsText + j) &&
						Results.ContainsKey(MibAttributes.RecentEventsTime + j) &&
						Results.ContainsKey(MibAttributes.RecentEventsSeverity + j) &&
						Results.ContainsKey(MibAttributes.RecentEventsIfIndex + j))
					{
						if (!string.IsNullOrEmpty(Results[MibAttributes.RecentEventsText + j].Value) &&
						    !string.IsNullOrEmpty(Results[MibAttributes.RecentEventsTime + j].Value) &&
						    !string.IsNullOrEmpty(Results[MibAttributes.RecentEventsSeverity + j].Value) &&
						    !string.IsNullOrEmpty(Results[MibAttributes.RecentEventsIfIndex + j].Value))
						{
							iIfIndex = 0;
							time = Results[MibAttributes.RecentEventsTime + j].Value;
							description = Results[MibAttributes.RecentEventsText + j].Value;
							severity = Convert.ToInt32(Results[MibAttributes.RecentEventsSeverity + j].Value);
							int.TryParse(Results[MibAttributes.RecentEventsIfIndex + j].Value, out iIfIndex);

							if (!m_interfaces.Keys.Contains(iIfIndex))
							{
								problemsCounter++;
							}

							// Number counts only the rows kept, so skipped indices leave no gaps.
							// For example, rows 1 and 3 valid with row 2 missing are numbered 1
							// and 2.
							var temp = new CRecentEventItem
							           {
								           Number = foundRecords + 1,
								           Description = description,
								           DateAndTime = GlobalMethods.GetDateTimeStrNew(time, _rebootTime),
								           Severity = (GlobalConsts.eTrapType) severity,
								           Interface = (m_interfaces.Keys.Contains(iIfIndex)) ? m_interfaces[iIfIndex] : ""
							           };
							m_recentEvents.Add(temp);
							foundRecords++;
						}
						else
						{
							problemsCounter++;
						}
					}
					else
					{
						problemsCounter++;
					}
				}
				if ((problemsCounter > 0))
				{
					ErrorLogger.addToLog("Events Log", "Note: Bad Values were found during Events Log building, Num of Errors: " + problemsCounter);
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Builds a new threshold holder and replaces the old one, so any value missing or
		/// non-numeric in this answer goes back to the holder's default. Index 0 reads the ".0"
		/// instance; index k &gt; 0 reads 100 + k, so index 1 reads suffix "101".
		/// </summary>
		protected virtual void UpdatePerfMonThresh(int index = 0)
		{
			var pmTreshold = new Thresholds();
			var agentVersion = 0;

			if (index > 0)
			{
				agentVersion = MAJOR_AGENT_VERSION_MULT + index;
			}

			int myVal;
			if (Results.ContainsKey(MibAttributes.PerfMonTxThresh + agentVersion) &&
			    int.TryParse(Results[MibAttributes.PerfMonTxThresh + agentVersion].Value, out myVal))
			{
				pmTreshold.TslThresh = myVal.ToString();
			}
			if (Results.ContainsKey(MibAttributes.PerfMonRxThresh1 + agentVersion) &&
			    int.TryParse(Results[MibAttributes.PerfMonRxThresh1 + agentVersion].Value, out myVal))
			{
				pmTreshold.RslThresh_1 = myVal.ToString();
			}
			if (Results.ContainsKey(MibAttributes.PerfMonRxThresh2 + agentVersion) &&
			    int.TryParse(Results[MibAttributes.PerfMonRxThresh2 + agentVersion].Value, out myVal))
			{
				pmTreshold.RslThresh_2 = myVal.ToString();
			}
			if (Results.ContainsKey(MibAttributes.PerfMonBBERThresh + agentVersion) &&
			    int.TryParse(Results[MibAttributes.PerfMonBBERThresh + agentVersion].Value, out myVal))
			{
				pmTreshold.BberThresh = myVal.ToString();
			}
			if (Results.ContainsKey(MibAttributes.PerfMonEthCapacityThreshKbps + agentVersion) &&
			    int.TryParse(Results[MibAttributes.PerfMonEthCapacityThreshKbps + agentVersion].Value, out myVal))
			{
				pmTreshold.CapacityThresh = myVal.ToString();
			}
			if (Results.ContainsKey(MibAttributes.PerfMonHighTrafficThreshKbps + agentVersion) &&
			    int.TryParse(Results[MibAttributes.PerfMonHighTrafficThreshKbps + agentVersion].Value, out myVal))
			{
				pmTreshold.TrafficThresh = myVal.ToString();
			}

			m_tresholds = pmTreshold;
		}

		/// <summary>
		/// Central parser for every stage answer. It updates the matching holder and, for chained
		/// reads, queues the next stage or sets counter to 0 so the request completes without it.
		/// Any exception, including a failed cast to a table answer, is logged and swallowed.
		/// </summary>
		protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.None, int index = 0)
		{
			try
			{
				switch (e.QueryStage)
				{
					case QueryStages.AgtVersTest:
						UpdateAgentVersionValues();
						break;
					case QueryStages.SwCapabilitiesQuery:
						UpdateSwCapabilitiesQuery();
						break;
					case QueryStages.PnmTestQuery:
						UpdatePostAgentVersionValues();
						break;
					case QueryStages.CommonConfig:
						{
							UpdatePreSiteConfigValues();
							// The SiteConfig indices depend on values parsed in
							// UpdatePreSiteConfigValues, so that stage is queued only after the
							// parse.
							InsertQueryToQueue(QueryStages.SiteConfig, SessionId, e.BLType);
							break;
						}
					case QueryStages.InterfacesTable:
						// Both the events and the alarms chains need the interface names first,
						// which is why this stage runs ahead of them.
						UpdateInterfacesTable(((ResponseTableEventArgs<Dictionary<int, SNMPVariables>>)e).MessageData);
						if (interrupType == BLConsts.eMPBLInterrupts.eHistoryEventsData)
						{
							if (m_recentEventsCounter > 0)
								InsertQueryToQueue(QueryStages.RecentEvents, SessionId, e.BLType);
							else
							{
								// A unit without events: the empty table ends the request.
								UpdateHistoryEvents();
								counter = 0;
							}
						}

						if (interrupType == BLConsts.eMPBLInterrupts.iActiveAlarms)
						{
							InsertQueryToQueue(QueryStages.ActiveAlarms, SessionId, e.BLType);
						}
						break;
					case QueryStages.RecentEventsCounter:
						UpdateHistoryEventsCounter();
						break;
					case QueryStages.RecentEvents:
						UpdateHistoryEvents();
						break;
					case QueryStages.SiteConfig:
						UpdateSiteConfigValues();
						break;
					case QueryStages.Combo:
						{
							// Resizes the follow-up stage from the band count for this interrupt
							// before queuing it, so the next query asks for exactly those rows.
							UpdatePreComboValues(interrupType);
							if (interrupType == BLConsts.eMPBLInterrupts.eComboBandData)
							{
								InsertQueryToQueue(Support.Link32Supported ? QueryStages.ComboBandsData : QueryStages.ComboBands, SessionId, e.BLType);
							}
							if (interrupType == BLConsts.eMPBLInterrupts.eComboBandsValidationData)
							{
								InsertQueryToQueue(QueryStages.ComboBandsValidation, SessionId);
							}
							if (interrupType == BLConsts.eMPBLInterrupts.eComboFreqIdConversionData)
							{
								InsertQueryToQueue(QueryStages.ComboFreqIdSubBandsData, SessionId);
							}
							break;
						}
					case QueryStages.ComboBandsData:
						// The bands' data stage only precedes the bands stage; its values are left
						// in Results and are read when ComboBands is parsed.
						InsertQueryToQueue(QueryStages.ComboBands, SessionId, e.BLType);
						break;
					case QueryStages.ComboBands:
						UpdateComboBandsList();
						break;
					case QueryStages.ComboBandsValidation:
						UpdateBandsValidationList();
						break;
					case QueryStages.ComboFreqIdSubBandsData:
						UpdateFreqIdSubBandData();
						break;
					case QueryStages.CheckUpdateGeneral:
						UpdateCheckUpdatesData();
						break;
					case QueryStages.GetActivationKey:
						UpdateLicenseKey();
						break;
					case QueryStages.AgtPdmPmCurr:
					case QueryStages.AgtPdmPmPrev:
					case QueryStages.AgtPdmPmInt:
						UpdatePerfMonData(e.QueryStage, interrupType, index);
						break;
					case QueryStages.AgtPdmPmTresh:
						UpdatePerfMonThresh(0);
						break;
					case QueryStages.ActiveAlarmsPre:
						// An empty pre-table means there is nothing to list, so the chain stops
						// here with ExpectedValuesMissing instead of queuing the interfaces table.
						if (((ResponseTableEventArgs<Dictionary<int, SNMPVariables>>)e).MessageData.Count > 0)
						{
							InsertQueryToQueue(QueryStages.InterfacesTable, SessionId, e.BLType);
						}
						else
						{
							e.ErrorStatus = GlobalConsts.ErrorStatusSNMP.ExpectedValuesMissing;
						}
						break;
					case QueryStages.ActiveAlarms:
						UpdateActiveAlarmsTable();
						break;
					case QueryStages.NumSpectrumChannels:
						UpdateNumberOfSpectrumChannels();
						// The spectrum element must exist here; UpdateNumberOfSpectrumChannels
						// reads it through SpectrumData.
						if (_spectrumElement.NumOfChannels > 0)
						{
							InsertQueryToQueue(QueryStages.SpectrumViewPre, SessionId);
						}
						else
						{
							counter = 0;
							//When the spectrum channels returns 0, it means that the spectrum map not activate on this radio,
							// so need to set updated to true in order to count it.
							_spectrumElement.Updated = true;
						}
						break;
					case QueryStages.SpectrumViewPre:
						UpdatePreSpectrumViewData();
						if (_spectrumElement.NeedsToUpdate)
						{
							InsertQueryToQueue(QueryStages.SpectrumView, SessionId);
						}
						else
						{
							counter = 0;
							_spectrumElement.Updated = true;
						}
						break;
					case QueryStages.SpectrumView:
						UpdateSpectrumViewData();
						break;
					case QueryStages.MinMaxSpectrumChannels:
						UpdateMinMaxSpectrumChannels();
						break;
					case QueryStages.GeoInformation:
						UpdateGeoInformationData();
						break;
					case QueryStages.CookieUpdate:
						UpdateCookie();
						break;
					case QueryStages.InitAlignment:
						UpdataAlignmentInitData();
						break;
					case QueryStages.LicencesIndicesQuery:
						UpdateLicensesTableIndicies();
						break;
					case QueryStages.LicencesTable:
						UpdateLicensesTable();
						break;
					case QueryStages.RadiusAuthenticationData:
						UpdateRadiusAuthenticationData();
						break;
					case QueryStages.SysUpTimeQuery:
						UpdateUpTimeValue();
						break;
					case QueryStages.CloudLogin:
						UpdateSwuOtp();
						break;
					case  QueryStages.RadiusAthenticationAccessResponse:
						UpdateRadiusAthenticationAccessResponse();
						break;
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Reads rows 1.._numOfLicenses and splits each value at its first '-' into type and key.
		/// For example, "ABC-12-34" gives type "ABC" and key "12-34". The licence count must
		/// already be set by UpdateLicensesTableIndicies.
		/// </summary>
		private void UpdateLicensesTable()
		{
			m_productObj.Licenses.Clear();
			for (int i = 1; i <= _numOfLicenses; i++)
			{
				string res;
				if (TryExtractStringVal(Results, MibAttributes.LicensesRowData + i, out res))
				{
					var splittedVal = res.Split(new[] { '-' }, 2);
					if (!string.IsNullOrEmpty(res))
					{
						LicenseKeyRow row = new LicenseKeyRow { KeyType = splittedVal[0], Key = splittedVal[1] };
						m_productObj.Licenses.Add(row);
					}
				}
			}
		}

		/// <summary>
		/// A non-positive count is stored as 0, so the row index list and the table loop then ask
		/// for nothing. A failed parse keeps the previous count.
		/// </summary>
		private void UpdateLicensesTableIndicies()
		{
			int numOfLicenses;
			if (TryExtractIntVal(Results, MibAttributes.NumOfLicenses + "0", out numOfLicenses))
			{
				_numOfLicenses = numOfLicenses;

				if (numOfLicenses <= 0)
				{
					_numOfLicenses = 0;
				}
			}
		}

		/// <summary>
		/// Rebuilds the frequency-id sub-band list. Its length comes from the stage's ComboBandId
		/// index list, which UpdateIndexSwitch sets from the band count. Rows use 0-based suffixes,
		/// and a band is added even when some of its fields are missing.
		/// </summary>
		private void UpdateFreqIdSubBandData()
		{
			try
			{
				if (m_freqIdSubBandData == null)
				{
					m_freqIdSubBandData = new List<IBand>();
				}
				else
				{
					m_freqIdSubBandData.Clear();
				}

				var numFreqIdSubBands = _queries[QueryStages.ComboFreqIdSubBandsData][MibAttributes.ComboBandId].Indices.Count;
				for (var i = 0; i < numFreqIdSubBands; i++)
				{
					var band = new CBand();
					string str;
					if (TryExtractStringVal(Results, MibAttributes.ComboBandId + i, out str))
					{
						band.BandId = str;
					}
					if (TryExtractStringVal(Results, MibAttributes.ComboBandDescription + i, out str))
					{
						band.BandDescription = str;
					}
					if (TryExtractStringVal(Results, MibAttributes.ComboFreqBandId + i, out str))
					{
						band.FreqId = str;
					}
					m_freqIdSubBandData.Add(band);
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// The card range arrives as one "min|max" string. For example, "5150|5925" sets the
		/// minimum to 5150 and the maximum to 5925. Any other part count is ignored, and a
		/// non-numeric part throws to the caller's catch. The band range is read separately from
		/// its own attributes.
		/// </summary>
		private void UpdateMinMaxSpectrumChannels()
		{
			if (Results.ContainsKey(MibAttributes.MinMaxSpectrumFreq + "0"))
			{
				var freqs = Results[MibAttributes.MinMaxSpectrumFreq + "0"].Value.Split(new[] { '|' });
				if (freqs.Count() == 2)
				{
					GlobalData.SpectrumRangeFreq.MinCardFreq = int.Parse(freqs[0]);
					GlobalData.SpectrumRangeFreq.MaxCardFreq = int.Parse(freqs[1]);
				}
			}

			int myVal;
			if (Results.ContainsKey(MibAttributes.MinFrequency + "0") && int.TryParse(Results[MibAttributes.MinFrequency + "0"].Value, out myVal))
			{
				GlobalData.SpectrumRangeFreq.MinBandFreq = myVal;
			}
			if (Results.ContainsKey(MibAttributes.MaxFrequency + "0") && int.TryParse(Results[MibAttributes.MaxFrequency + "0"].Value, out myVal))
			{
				GlobalData.SpectrumRangeFreq.MaxBandFreq = myVal;
			}
		}
		/// <summary>
		/// Turns the unit's one-time password into the reset token using the Ethernet MAC. The
		/// result is returned for ResetPasswordToken, so the MAC must already be known from site
		/// config.
		/// </summary>
		protected void UpdateSwuOtp()
		{
			string str;
			if (TryExtractStringVal(Results, MibAttributes.OduAdmOneTimePassword + "0", out str))
			{
				 _otPassword = BLMethods.ProcessOneTimePassword(str, Product.EthMacAddress);
			}
		}

		protected virtual void InitSpectrumElement() { }
		protected virtual void UpdateSpectrumElement() { }

		/// <summary>
		/// Each key containing the alarm counter attribute with a non-null value supplies one alarm
		/// id. ToList runs before the loop, which matters because the next line writes to Results
		/// and a dictionary cannot change while its keys are being enumerated.
		/// </summary>
		private void UpdateActiveAlarmsTable()
		{
			m_activeAlarms.Clear();
			var activeAlarmsIds = Results.Keys.Where(a => a.Contains(MibAttributes.ActiveAlarmCounter) && Results[a].Value != null).Select(a => Results[a].Value).ToList();
			// Each counter key for a found id is overwritten with an empty variable.
			activeAlarmsIds.ForEach(a => Results[MibAttributes.ActiveAlarmCounter + a] = new SNMPVariable());

			// Missing fields default to an empty time and text, ifIndex 0 and severity 0, so an
			// alarm row is still added for every id found.
			activeAlarmsIds.ForEach(activeAlarmId =>
				{
					string str;
					int iVal;
					var time = String.Empty;
					var description = String.Empty;
					var ifIndex = 0;
					var severity = 0;

					if (TryExtractStringVal(Results, MibAttributes.ActiveAlarmTimeT + activeAlarmId, out str))
					{
						time = str;
					}

					if (TryExtractStringVal(Results, MibAttributes.ActiveAlarmText + activeAlarmId, out str))
					{
						description = str;
					}

					if (TryExtractIntVal(Results, MibAttributes.ActiveAlarmIfIndex + activeAlarmId, out iVal))
					{
						ifIndex = iVal;
					}

					if (TryExtractIntVal(Results, MibAttributes.ActiveAlarmSeverity + activeAlarmId, out iVal))
					{
						severity = iVal;
					}

					m_activeAlarms.Add(new CActiveAlarmItem
					                   {
						                   DateAndTime = GlobalMethods.GetDateTimeStrNew(time, _rebootTime),
						                   Description = description,
						                   Interface = m_interfaces.ContainsKey(ifIndex) ? m_interfaces[ifIndex] : String.Empty,
						                   Severity = (GlobalConsts.eTrapType)severity
					                   });
				});
		}

		/// <summary>
		/// Collects the compressed channel blobs 1..NumOfChannels, skipping missing ones and
		/// logging those shorter than 26 bytes. The rest go to the parser in channel order, and the
		/// element is marked updated even if some channels were skipped.
		/// </summary>
		protected virtual void UpdateSpectrumViewData()
		{
			try
			{
				var spectrumStr = MibAttributes.SpectrumChannelComp;
				var dataSnmpVariable = new List<byte[]>();
				for (var index = 1; index <= _spectrumElement.NumOfChannels; index++)
				{
					if (!Results.ContainsKey(spectrumStr + index))
					{
						continue;
					}

					if (
						(Results[spectrumStr + index].ValueBytes != null) &&
						(Results[spectrumStr + index].ValueBytes.Length >= 26))
					{
						dataSnmpVariable.Add(Results[spectrumStr + index].ValueBytes);
					}
					else
					{
						ErrorLogger.addToLog("Wrong data", "Spectrum View " + index, LogLevel.Minor);
					}
				}
				CompressedDataHelper.ParseSpectrumData(dataSnmpVariable, ref _spectrumElement);
				_spectrumElement.Updated = true;
			}
			catch (Exception runExc)
			{
				ErrorLogger.addToLog(runExc.StackTrace, runExc.Message);
			}
		}

		/// <summary>
		/// Resets the channel count to 0 first, so a missing key leaves 0 and an empty SpectrumView
		/// index list. A non-numeric value returns before the resize, which leaves the previous
		/// index list in place.
		/// </summary>
		private void UpdateNumberOfSpectrumChannels()
		{
			SpectrumData.NumOfChannels = 0;
			if (Results.ContainsKey(MibAttributes.NumberOfSpectrumChannels + "0"))
			{
				int myVal;
				if (int.TryParse(Results[MibAttributes.NumberOfSpectrumChannels + "0"].Value, out myVal))
				{
					SpectrumData.NumOfChannels = myVal;
				}
				else
				{
					return;
				}
			}

			UpdateIndexSwitch(BLConsts.eMPBLInterrupts.iSpectrumViewData, (_spectrumElement.NumOfChannels));
		}

		/// <summary>
		/// Stores the converted uptime and the spectrum timestamp, which is read at instance 1.
		/// UpdateInternalData then checks NeedsToUpdate to decide whether to fetch the channel
		/// data.
		/// </summary>
		protected virtual void UpdatePreSpectrumViewData()
		{
			try
			{
				double sysUptimeVal;
				var strRecentEventsCounter = "1";
				if (Results.ContainsKey(MibAttributes.SysUpTime + "0") && Double.TryParse(Results[MibAttributes.SysUpTime + "0"].Value, out sysUptimeVal))
				{
					var mySysUpTime = GlobalMethods.CalcSysUpTime(sysUptimeVal);
					_spectrumElement.SysUpTime = mySysUpTime;
				}

				double myVal;
				if (Results.ContainsKey(MibAttributes.SpectrumTimestamp + strRecentEventsCounter) &&
				    Double.TryParse(Results[MibAttributes.SpectrumTimestamp + strRecentEventsCounter].Value, out myVal))
				{
					_spectrumElement.TimeStamp = myVal;
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Rebuilds the performance list for one stage. Interface 0 maps to agent index 101, and
		/// interface k maps to 100 + k. Current data reads one row "101". Daily data reads
		/// "101.1".."101.30", and 15-minute intervals read "101.1".."101.96".
		/// </summary>
		protected virtual void UpdatePerfMonData(GlobalConsts.eQueryStages stage, BLConsts.eMPBLInterrupts interrupt, int externalIfIndex)
		{
			var agentVersion = (externalIfIndex == 0) ? 101 : MAJOR_AGENT_VERSION_MULT + externalIfIndex;

			m_perfMonData.Clear();
			List<string> indices;
			string prefix;
			switch (stage)
			{
				case QueryStages.AgtPdmPmCurr:
					indices = new List<string> { agentVersion.ToString(CultureInfo.InvariantCulture) };
					prefix = MibAttributes.PerfMonCurrent;
					break;
				case QueryStages.AgtPdmPmPrev:
					indices = CreateIndexesList(agentVersion, 30);
					prefix = MibAttributes.PerfMonDay;
					break;
				case QueryStages.AgtPdmPmInt:
					indices = CreateIndexesList(agentVersion, 96);
					prefix = MibAttributes.PerfMonInterval;
					break;
				default:
					return;
			}
			var i = 0;
			foreach (var d in indices)
			{
				if (Results.ContainsKey(prefix + d))
				{
					if (Results[prefix + d].ValueBytes != null && Results[prefix + d].ValueBytes.Length >= DEVICE_PM_COMPRESSED_DATA_LENGTH)
					{
						var pm = CompressedDataHelper.ParsePerfMonMajorTable(Results[prefix + d].ValueBytes);
						// i advances only for parsed blobs, so the time offsets count accepted
						// rows, not row positions.
						pm.DateAndTime = GetPerfMonTimeStamp(stage, i++);
						m_perfMonData.Add(pm);
					}
					else
					{
						ErrorLogger.addToLog("Wrong data", "Performance Monitor Day " + d, LogLevel.Minor);
					}
				}
			}
		}

		/// <summary>
		/// Builds the label for row counter. Current rows get the present time, daily rows get
		/// today minus (counter + 1) days, and interval rows get the start of the current quarter
		/// hour minus counter × 15 minutes.
		/// </summary>
		protected string GetPerfMonTimeStamp(GlobalConsts.eQueryStages stage, int counter)
		{
			DateTime time;
			switch (stage)
			{
				case QueryStages.AgtPdmPmCurr:
					time = DateTime.Now;
					return time.ToString();
				case QueryStages.AgtPdmPmPrev:
					time = (DateTime.Now - TimeSpan.FromDays(counter + 1));
					return time.ToShortDateString();
				case QueryStages.AgtPdmPmInt:
					const int minutesInQuarterHour = 15;
					// Worked example at 10:37:20: quarterHour is 30, quarter becomes 10:30:20, and
					// dropping the 20 seconds gives 10:30:00. Counter 2 then yields 10:00:00.
					var quarterHour = minutesInQuarterHour*(DateTime.Now.Minute/minutesInQuarterHour);
					time = DateTime.Now;
					var quarter = DateTime.Now - TimeSpan.FromMinutes((double) (time.Minute - quarterHour));
					time = DateTime.Now;
					time = quarter - TimeSpan.FromSeconds(time.Second) - TimeSpan.FromMinutes(counter*minutesInQuarterHour);
					return time.ToString();
				default:
					return String.Empty;
			}
		}

		/// <summary>
		/// A present but non-numeric connection type is marked Incorrect, while a missing key keeps
		/// the old value. The other antenna fields change only when a numeric value arrives.
		/// </summary>
		protected virtual void UpdateAntennaParameters()
		{
			int myVal;
			if (Results.ContainsKey(MibAttributes.AntennaConnectionType + "0"))
			{
				if (int.TryParse(Results[MibAttributes.AntennaConnectionType + "0"].Value, out myVal))
				{
					m_antenna.AntennaConnectionType = (GlobalConsts.eAntennaConnectionType)myVal;
				}
				else
				{
					m_antenna.AntennaConnectionType = GlobalConsts.eAntennaConnectionType.Incorrect;
				}
			}
			if (Results.ContainsKey(MibAttributes.AntennaGain + "0") &&
			    int.TryParse(Results[MibAttributes.AntennaGain + "0"].Value, out myVal))
			{
				m_antenna.AntennaGain = myVal;
			}
			if (Results.ContainsKey(MibAttributes.MaxAntennaGain + "0") &&
			    int.TryParse(Results[MibAttributes.MaxAntennaGain + "0"].Value, out myVal))
			{
				m_antenna.MaxAntennaGain = myVal;
			}
			if (Results.ContainsKey(MibAttributes.MinAntennaGain + "0") &&
			    int.TryParse(Results[MibAttributes.MinAntennaGain + "0"].Value, out myVal))
			{
				m_antenna.MinAntennaGain = myVal;
			}
			if (Results.ContainsKey(MibAttributes.FeederLoss + "0") &&
			    int.TryParse(Results[MibAttributes.FeederLoss + "0"].Value, out myVal))
			{
				m_antenna.FeederLoss = myVal;
			}
			if (Results.ContainsKey(MibAttributes.DesiredTxPower + "0") &&
			    int.TryParse(Results[MibAttributes.DesiredTxPower + "0"].Value, out myVal))
			{
				m_antenna.DesiredTxPower = myVal;
			}
			if (Results.ContainsKey(MibAttributes.MinTxPower + "0") &&
			    int.TryParse(Results[MibAttributes.MinTxPower + "0"].Value, out myVal))
			{
				m_antenna.MinTxPower = myVal;
			}
			if (Results.ContainsKey(MibAttributes.MaxTxPower + m_minDualRateIndex) &&
			    int.TryParse(Results[MibAttributes.MaxTxPower + m_minDualRateIndex].Value, out myVal))
			{
				m_antenna.MaxTxPower = myVal;
			}
			if (Results.ContainsKey(MibAttributes.CurrentTxPower + "0") &&
			    int.TryParse(Results[MibAttributes.CurrentTxPower + "0"].Value, out myVal))
			{
				m_antenna.CurrentTxPower = myVal;
			}
			if (Results.ContainsKey(MibAttributes.FrequencyBandID + "0") &&
			    int.TryParse(Results[MibAttributes.FrequencyBandID + "0"].Value, out myVal))
			{
				m_antenna.FrequencyBandId = myVal;
			}
			if (Results.ContainsKey(MibAttributes.AttachedAntennaIndication + "0") &&
			    int.TryParse(Results[MibAttributes.AttachedAntennaIndication + "0"].Value, out myVal))
			{
				m_antenna.AttachedAntennaType = (AttachedAntennaTypes) myVal;
			}
		}

		/// <summary>
		/// Applies the monitor-stage values: TX power, EIRP and WiFi AP status. The client RSSI is
		/// stored with its MAC, or an empty MAC if none arrives. The five ULC WiFi client slots are
		/// stored by their position 1..5.
		/// </summary>
		protected virtual void UpdateConfigurationMonitorValues()
		{
			int iVal;
			string str;
			int iRSSI;
			var mac = String.Empty;

			if (TryExtractIntVal(Results, MibAttributes.CurrentTxPower + "0", out iVal))
			{
				m_antenna.CurrentTxPower = iVal;
			}

			if (TryExtractIntVal(Results, MibAttributes.TotalTxPower + "0", out iVal))
			{
				m_antenna.TotalTxPower = iVal;
			}

			if (TryExtractIntVal(Results, MibAttributes.MaxEIRP + "0", out iVal))
			{
				m_antenna.MaxEIRP = iVal;
			}

			if (TryExtractIntVal(Results, MibAttributes.WifiApStatus + "0", out iVal))
			{
				_wiFiConfig.ApStatus = (BLConsts.WiFiApStatuses)iVal;
			}

			if (TryExtractIntVal(Results, MibAttributes.WifiRSSI + "0", out iVal))
			{
				iRSSI = iVal;

				if (TryExtractStringVal(Results, MibAttributes.WifiMac + "0", out str))
				{
                    mac = str;
				}
				_wiFiConfig.UpdateClientData(mac, iRSSI, 0);
			}

			for (int i = 1; i <= 5; i++)
			{
				if (TryExtractStringVal(Results, MibAttributes.ulcWifiClients + i, out str))
				{
					_wiFiConfig.UpdateClientData(str, i);
				}
			}
		}

		/// <summary>
		/// The cookie string is parsed by GeneralCookie5K; when its syntax is rejected, the failure
		/// is written to both logs.
		/// </summary>
		protected void UpdateCookie()
		{
			string value;
			if (TryExtractStringVal(Results, MibAttributes.GeneralCookie + "0", out value))
			{
				if (!m_generalCookie.Update(value))
				{
					ErrorLogger.addToLog("UpdateCookie error - cookie string syntax not valid.", "", LogLevel.Minor);
					GlobalMethods.Log("UpdateCookie error - cookie string syntax not valid.", true);
				}
			}
		}


		/// <summary>
		/// Parses the whole SiteConfig answer. System strings are reset to empty when missing,
		/// while most other fields keep their old value unless a valid one arrives. It dereferences
		/// m_globalData, m_ethernet and _security, which must already exist.
		/// </summary>
		protected virtual void UpdateSiteConfigValues()
		{
			int iVal;
			string str;
			m_system.SysDescription = TryExtractStringVal(Results, MibAttributes.SysDescription + "0", out str)
				                          ? str
				                          : String.Empty;
			m_system.SysObjectId = TryExtractStringVal(Results, MibAttributes.SysObjectID + "0", out str) ? str : String.Empty;
			m_system.SysName = TryExtractStringVal(Results, MibAttributes.SysName + "0", out str) ? str : String.Empty;
			m_system.SysContact = TryExtractStringVal(Results, MibAttributes.SysContact + "0", out str) ? str : String.Empty;
			m_system.SysLocation = TryExtractStringVal(Results, MibAttributes.SysLocation + "0", out str) ? str : String.Empty;
			m_system.SysUpTime = TryExtractStringVal(Results, MibAttributes.SysUpTime + "0", out str) ? str : String.Empty;

			UpdateAntennaParameters();

			if (TryExtractStringVal(Results, MibAttributes.IpAddress + "0", out str))
			{
				m_ipParams.IPAddress = str;
			}
			if (TryExtractStringVal(Results, MibAttributes.SubnetMask + "0", out str))
			{
				m_ipParams.SubnetMask = str;
			}
			if (TryExtractStringVal(Results, MibAttributes.DefaultGateway + "0", out str))
			{
				m_ipParams.DefaultGateway = str;
			}
			// A missing or non-numeric stack mode means IPv4 only.
			if (TryExtractIntVal(Results, MibAttributes.IPStackMode + "0", out iVal))
			{
				m_ipParams.IPStack = (GlobalConsts.IpStack)iVal;
			}
			else
			{
				m_ipParams.IPStack = GlobalConsts.IpStack.Version4;
			}

			if (TryExtractStringVal(Results, MibAttributes.IPv6Address + "0", out str))
			{
				// Addresses are lowercased, and the unspecified address "::" is stored as empty.
				m_ipParams.IPv6Address = str.ToLower();
				if (m_ipParams.IPv6Address.Equals("::"))
					m_ipParams.IPv6Address = String.Empty;
			}
			if (TryExtractIntVal(Results, MibAttributes.IPv6SubnetPrefix + "0", out iVal))
			{
				m_ipParams.IPv6SubnetPrefix = iVal;
			}
			if (TryExtractStringVal(Results, MibAttributes.IPv6DefaultGateway + "0", out str))
			{
				m_ipParams.IPv6DefaultGateway = str.ToLower();
				if (m_ipParams.IPv6DefaultGateway.Equals("::"))
					m_ipParams.IPv6DefaultGateway = String.Empty;
			}

			//IP addresses
			var tmpTrapHosts = new List<TrapHosts>(10);
			// Trap rows 1..10 match the ten indices set in UpdateIndexesLists. A row is skipped
			// when it has no destination key, no port key, no non-empty destination, or an empty
			// port.
			for (int jj = 1; jj <= 10; jj++)
			{
				var desString = MibAttributes.TrapDestination + jj;
				var desIPv6String = MibAttributes.TrapDestinationIPv6 + jj;
				var portString = MibAttributes.TrapPort + jj;

				// The trap model defaults to v2c when the security model is missing or
				// non-numeric.
				var tempModelType = GlobalConsts.SnmpTrapMode.Snmpv2c;
				var userName = string.Empty;
				var password = string.Empty;
				if (!Results.ContainsKey(desString) && !Results.ContainsKey(desIPv6String))
				{
					continue;
				}

				if (!Results.ContainsKey(portString))
				{
					continue;
				}
				
				// The guard above only ensures one of the destination keys exists, so a missing
				// key is treated as an empty destination.
				if ((!Results.ContainsKey(desString) || string.IsNullOrEmpty(Results[desString].Value)) &&
				    (!Results.ContainsKey(desIPv6String) || string.IsNullOrEmpty(Results[desIPv6String].Value)))
				{
					continue;
				}

				if (string.IsNullOrEmpty(Results[portString].Value))
				{
					continue;
				}

				if (Results.ContainsKey(MibAttributes.TrapSecurityModel + jj) && !string.IsNullOrEmpty(Results[MibAttributes.TrapSecurityModel + jj].Value))
				{
					int modelType;
					if (int.TryParse(Results[MibAttributes.TrapSecurityModel + jj].Value, out modelType))
					{
						tempModelType = (GlobalConsts.SnmpTrapMode) modelType;
					}
				}

				if (Support.SnmpV3Supported)
				{
					userName = Results[MibAttributes.TrapUserName + jj].Value;
					password = Results[MibAttributes.TrapPassword + jj].Value;
				}

				var ipAddress = "0.0.0.0";
				if (Results.ContainsKey(desIPv6String) && !string.IsNullOrEmpty(Results[desIPv6String].Value))
				{
					if (!Results[desIPv6String].Value.Equals("::"))
					{
						ipAddress = Results[desIPv6String].Value;
					}
				}
				if (Results.ContainsKey(desString) && Results[desString].Value != "0.0.0.0")
				{
					ipAddress = Results[desString].Value;
				}

				var newHolder = new TrapHosts
				                {
					                Index = jj,
					                IP = ipAddress,
					                Port = Results[portString].Value,
					                Model = tempModelType,
					                User = userName,
					                Password = password
				                };

				tmpTrapHosts.Add(newHolder);
			}
			// The list is replaced only when at least one row was valid, so an answer with no
			// valid rows keeps the previous hosts.
			if (tmpTrapHosts.Count > 0)
				m_ipParams.TrapHosts = tmpTrapHosts;

			//VLAN Management
			if (TryExtractStringVal(Results, MibAttributes.VlanId + "0", out str))
			{
				// Convert.ToInt32 throws on a non-numeric value; the catch in UpdateInternalData
				// then skips the rest of this parse.
				m_vlanManagement.VlanId = Convert.ToInt32(str);
			}
			if (TryExtractStringVal(Results, MibAttributes.VlanPriority + "0", out str))
			{
				m_vlanManagement.VlanPriorityId = Convert.ToInt32(str);
			}
			if (TryExtractIntVal(Results, MibAttributes.TelnetProtocol + "0", out iVal))
			{
				m_globalData.TelnetProtocolState = (GlobalConsts.TelnetSupportState) iVal;
			}
			if (TryExtractIntVal(Results, MibAttributes.WebProtocol + "0", out iVal))
			{
				m_globalData.WebProtocolState = (GlobalConsts.eWISupportState)iVal;
			}
			if (TryExtractIntVal(Results, MibAttributes.GeneralStrictHTTPS + "0", out iVal))
			{
				m_globalData.StrictHttpsState = (GlobalConsts.StrictHttpsSupportStates)iVal;
			}
			if (Results.ContainsKey(MibAttributes.DfsType + "0"))
			{
				int myVal;
				// A present but non-numeric DFS type falls back to Off.
				m_globalData.DfsType = int.TryParse(Results[MibAttributes.DfsType + "0"].Value, out myVal)
					                       ? (m_globalData.DfsType = (GlobalConsts.eDFSType)myVal)
					                       : (m_globalData.DfsType = GlobalConsts.eDFSType.Off);
			}
			if (TryExtractIntVal(Results, MibAttributes.SecurityModel + "0", out iVal))
			{
				// A missing security model is treated as SNMP v2.
				m_globalData.SecutityModel = (GlobalConsts.SnmpMode)iVal;
			}
			else
			{
				m_globalData.SecutityModel = GlobalConsts.SnmpMode.V2;
			}
			var isEnabled = Support.NewSnmpUserManagementSupported;
			// SNMP users replace the stored list only when at least one was read.
			var holders = GetSnmpUsersArray(isEnabled);
			if (holders.Count > 0)
			{
				_managementData.SnmpUsers = holders;
			}

			if (TryExtractIntVal(Results, MibAttributes.SshProtocol + "0", out iVal))
			{
				m_globalData.SshProtocol = (GlobalConsts.SshProtocol)iVal;
			}
			if (TryExtractStringVal(Results, MibAttributes.SyslogServerIp + "0", out str))
			{
				m_globalData.SysLogIpAddress = str;
			}
			// Product identity fields are overwritten only by non-empty values; the MAC is read at
			// instance 1, not 0.
			if (Results.ContainsKey(MibAttributes.ProductName + "0"))
			{
				var myStr = Results[MibAttributes.ProductName + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.ProductName = myStr;
				}
			}

			if (Results.ContainsKey(MibAttributes.HwRevision + "0"))
			{
				var myStr = Results[MibAttributes.HwRevision + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.HwVersion = myStr;
				}
			}

			if (Results.ContainsKey(MibAttributes.SwRevision + "0"))
			{
				var myStr = Results[MibAttributes.SwRevision + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.SwVersion = myStr;
				}
			}
			if (Results.ContainsKey(MibAttributes.MacAddress + 1))
			{
				var myStr = Results[MibAttributes.MacAddress + 1].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					((ProductDataMp)m_productObj).EthMacAddress = myStr;
				}
			}
			if (Results.ContainsKey(MibAttributes.SerialNumber + "0"))
			{
				var myStr = Results[MibAttributes.SerialNumber + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.SerialNumber = myStr;
				}
			}
			if (Results.ContainsKey(MibAttributes.AggregateCapacity + "0"))
			{
				var myStr = Results[MibAttributes.AggregateCapacity + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.AggregateCapacity = myStr;
				}
			}
			if (Results.ContainsKey(MibAttributes.RadioRevision + "0"))
			{
				var myStr = Results[MibAttributes.RadioRevision + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					((ProductDataMp)m_productObj).RadioRevision = myStr;
				}
			}
			if (TryExtractStringValEmptyAllowed(Results, MibAttributes.AntennaDescription + "0", out str))
			{
				m_productObj.AntennaDescription = str;
			}
			if (TryExtractIntVal(Results, MibAttributes.DeviceTypeState + "0", out iVal))
			{
				m_globalData.CurrentTypeState = (DeviceTypeState)iVal;
			}


			if (TryExtractStringVal(Results, MibAttributes.NtpServerIp + "0", out str))
			{
				m_dateTime.IpNtpServer = str;
			}
			// A non-"::" IPv6 NTP server replaces the IPv4 one read just above.
			if (TryExtractStringVal(Results, MibAttributes.NtpServerIpv6 + "0", out str) && !str.Equals("::"))
			{
				m_dateTime.IpNtpServer = str;
			}

			if (TryExtractIntVal(Results, MibAttributes.NtpOffset + "0", out iVal))
			{
				m_dateTime.Offset = iVal;
			}
			if (Results.ContainsKey(MibAttributes.RealTimeAndDate + "0"))
			{
				var objBytes = Results[MibAttributes.RealTimeAndDate + "0"].ValueBytes;
				if (objBytes != null && objBytes.Length != 0)
				{
					m_dateTime.RealDateTime = GlobalMethods.ConvertOctetToDate(objBytes);
				}
			}
			if (Results.ContainsKey(MibAttributes.FalseRadarAlgorithmTypeState + "0"))
			{
				int type;
				int.TryParse(Results[MibAttributes.FalseRadarAlgorithmTypeState + "0"].Value, out type);
				// The parsed value is subtracted from 31 and the result parsed as the enum. For
				// example, a read of 3 gives 28. A non-numeric read parses as 0 and gives 31.
				type = 31 - type;
				_falseRadarData.RadarsConfiguration =
					(eFalseRadarType)Enum.Parse(typeof(eFalseRadarType), type.ToString(CultureInfo.InvariantCulture));
			}
			// The list is rebuilt on every parse, reading up to ten entries.
			_falseRadarData.LastDetectedRadars.Clear();
			for (int i = 1; i <= 10; i++)
			{
				if (Results.ContainsKey(MibAttributes.FalseRadarLastDetectedTime + i) &&
				    Results.ContainsKey(MibAttributes.FalseRadarLastDetectedAlgorithmType + i) &&
				    Results.ContainsKey(MibAttributes.FalseRadarLastDetectedFrequency + i))
				{
					double lastDetected;
					double.TryParse(Results[MibAttributes.FalseRadarLastDetectedTime + i].Value, out lastDetected);
					double upTime;
					double.TryParse(m_system.SysUpTime, out upTime);
					int algorithm;
					int.TryParse(Results[MibAttributes.FalseRadarLastDetectedAlgorithmType + i].Value, out algorithm);
					int frequency;
					int.TryParse(Results[MibAttributes.FalseRadarLastDetectedFrequency + i].Value, out frequency);
					// An entry with zero time or frequency ends the list, so later slots are not
					// read.
					if (lastDetected == 0 || frequency == 0)
					{
						break;
					}
					// The age is the system uptime parsed above, which is 0 if it is not numeric,
					// minus the detection time.
					_falseRadarData.LastDetectedRadars.Add(new RadarDetectedInfo
					                                       {
						                                       RadarDifferenceTime = (upTime - lastDetected),
						                                       Type = algorithm,
						                                       Frequency = frequency
					                                       });
				}
			}


			//is modular supported - if so get external ethenet elements
			if (IsOduPortRequired)
			{
				if (TryExtractIntVal(Results, MibAttributes.OduEthernetGbeSupport + "0", out iVal))
				{
					// Only the value 2 marks GbE as supported.
					m_ethernet.GbeOduSupported = (iVal == 2);
				}
				m_ethernet.UpdateLanPortsNames(Support.Lan2Supported);

				// GetOrCreatePort lets the loop fill ports that did not exist yet, up to
				// NumberOfPorts.
				for (int i = 1; i <= m_ethernet.NumberOfPorts; i++)
				{
					EthernetPort port = m_ethernet.GetOrCreatePort(i);

					if (TryExtractIntVal(Results, MibAttributes.PortAdminStatus + i, out iVal))
					{
						port.DesiredState = (GlobalConsts.eLanDesiredStatus)iVal;
					}
					if (TryExtractIntVal(Results, MibAttributes.PortOperationStatus + i, out iVal))
					{
						port.CurrentState = (GlobalConsts.eLanCurrentStatus)iVal;
					}
					if (TryExtractIntVal(Results, MibAttributes.IfInErrors + i, out iVal))
					{
						port.CrcErrors = iVal;
					}
				}
			}

			//SFP properties
			if (TryExtractStringValEmptyAllowed(Results,MibAttributes.SfpProperties + "0"  , out str))
			{
				((ProductDataMp)m_productObj).SfpProperties = !String.IsNullOrEmpty((str)) ? str : String.Empty;
				// On units with LAN2 and SFP, the second port is renamed to show the SFP cage.
				if (Support.Lan2Supported && ((ProductDataMp)m_productObj).SfpSupported)
				{
					if (m_ethernet.Ports.Count > 1)
					{
						((EthernetPort)m_ethernet.Ports[1]).PortName = "LAN2 (SFP)";
					}
				}
			}

			//Temperature
			if (TryExtractIntVal(Results, MibAttributes.Temperature + "0", out iVal))
			{
				m_globalData.Temperature = iVal;
			}

			if (TryExtractIntVal(Results, MibAttributes.OduPowerConsumption + "0", out iVal))
			{
				m_globalData.PowerConsumption = iVal;
			}
			if (TryExtractIntVal(Results, MibAttributes.AntennaTemperature + "0", out iVal))
			{
				m_antenna.Temperature = iVal;
			}

			//wifi 
			if (TryExtractIntVal(Results, MibAttributes.WifiChannel + "0", out iVal))
			{
				_wiFiConfig.Channel = iVal;
			}

			if (TryExtractStringVal(Results, MibAttributes.WifiNetwork + "0", out str))
			{
				_wiFiConfig.IpAddress = str;
			}

			if (TryExtractStringVal(Results, MibAttributes.WifiSSID + "0", out str))
			{
				_wiFiConfig.SSID = str;
			}

			if (TryExtractIntVal(Results, MibAttributes.WifiSecurityType + "0", out iVal))
			{
				_wiFiConfig.Security = (BLConsts.WiFiSecurityTypes)iVal;
			}

			if (TryExtractIntVal(Results, MibAttributes.WifiTxPower + "0", out iVal))
			{
				_wiFiConfig.TxPower = iVal;
			}

			if (TryExtractIntVal(Results, MibAttributes.ulcWifiMaxTxPower + "0", out iVal))
			{
				_wiFiConfig.MaxTxPower = iVal;
			}

			if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCSupport + "0", out iVal))
			{
				((ProductDataMp)m_productObj).TcLicenseEnabled = (iVal == 2);
			}

			if (TryExtractIntVal(Results, MibAttributes.SrvSyncESupport + "0", out iVal))
			{
				((ProductDataMp)m_productObj).SynceLicenseEnabled = (iVal == 2);
			}
			// When the mode is missing and the agent version is exactly 8131, the mode is forced
			// to Disable; any other version keeps the old value.
			if (TryExtractIntVal(Results, MibAttributes.SecurityMode + "0", out iVal))
			{
				_security.SecurityMode = (BLConsts.SecurityMode)iVal;
			}
			else if(AgentVersion == 8131)
			{
				_security.SecurityMode = BLConsts.SecurityMode.Disable;
			}

			if (TryExtractIntVal(Results, MibAttributes.OduAgnSNMPV3AuthenticationMode + "0", out iVal))
			{
				m_globalData.AuthenticationMode = (GlobalConsts.AuthenticationMode)iVal;
			}
		}

		/// <summary>
		/// Resizes the next stage's index lists from the band count for this interrupt, and records
		/// the current band id. ComboBands later compares each band against that id.
		/// </summary>
		protected virtual void UpdatePreComboValues(BLConsts.eMPBLInterrupts interrupType)
		{
			int iVal;
			string str;
			if (TryExtractIntVal(Results, MibAttributes.ComboBandNumber + "0", out iVal))
			{
				int bandNumber = iVal;
				UpdateIndexSwitch(interrupType, bandNumber);
			}
			if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out str))
			{
				if (CurrentBand == null)
				{
					CurrentBand = new CBand();
				}
				var currBand = CurrentBand as CBand;
				if (currBand != null) currBand.BandId = str;
			}
		}

		/// <summary>
		/// Rebuilds the band list from the rows that the band count sized. Only bands with admin
		/// state 1 are kept. CurrentBand must already be set by the Combo stage, because IsCurrent
		/// compares against it.
		/// </summary>
		protected virtual void UpdateComboBandsList()
		{
			try
			{
				if (m_comboBands == null)
				{
					m_comboBands = new List<IBand>();
				}
				else
				{
					m_comboBands.Clear();
				}

				int numberOfBands = _queries[QueryStages.ComboBands][MibAttributes.ComboBandId].Indices.Count;
				// The order matters: position i holds the admin state for CBW index i + 1 in
				// UpdateBandsCbwList, and more available states than entries makes that method
				// reject the band's CBWs.
				var adminStateMibs = new List<string>
				                     {
					                     MibAttributes.ComboBandCbw5AdminState,
					                     MibAttributes.ComboBandCbw10AdminState,
					                     MibAttributes.ComboBandCbw20AdminState,
					                     MibAttributes.ComboBandCbw40AdminState,
					                     MibAttributes.ComboBandCbw80AdminState,
					                     MibAttributes.ComboBandCbw7AdminState,
					                     MibAttributes.ComboBandCbw14AdminState
				                     };

				for (var i = 0; i < numberOfBands; i++)
				{
					string str;
					int iVal;
					if (TryExtractStringVal(Results, MibAttributes.ComboBandId + i, out str)
					    && TryExtractIntVal(Results, MibAttributes.ComboBandAdminState + i, out iVal)
					    && (iVal == 1))
					{
						var band = new CBand
						           {
							           Index = i,
							           BandId = Results[MibAttributes.ComboBandId + i].Value,
							           BandDescription = Results[MibAttributes.ComboBandDescription + i].Value,
							           InstallFreq = Results[MibAttributes.ComboBandInstallFreq + i].Value,
							           FreqId = Results[MibAttributes.ComboFreqBandId + i].Value,
							           IsCurrent = Results[MibAttributes.ComboBandId + i].Value.Equals(CurrentBand.BandId),
							           IsDefault = Results[MibAttributes.ComboBandId + i].Value.Equals(m_productObj.ProductId)
						           };

						if (Support.Link32Supported)
						{
							int res32;
							// A resolution above 100 selects full 32 switching with the
							// high-resolution channel manager; otherwise, the common manager is
							// used.
							if (TryExtractIntVal(Results, MibAttributes.ComboBandResolution + i, out res32) && res32 > 100)
							{ band.SwitchOperation = BLConsts.eComboSwitchOperations.Full32; }
							if (band.SwitchOperation == BLConsts.eComboSwitchOperations.Full32)
							{ band.ChannelManager = new ChannelManagerHR(); }
							else
							{ band.ChannelManager = new ChannelManagerCommon(); }
							band.ChannelManager.Resolution = res32;
							UpdateBandsCbwList(i, band, adminStateMibs);
						}

						m_comboBands.Add(band);
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Refreshes the alignment data: sector id, channel bandwidth, CBW list and current band.
		/// ChannelBW arrives in kHz, so 20000 becomes 20. m_channelMngr must be the manager type
		/// that IsHighResolution implies, because the casts below assume it.
		/// </summary>
		private void UpdataAlignmentInitData()
		{
			string str;
			if (Results.ContainsKey(MibAttributes.SectorId + "0"))
			{
				str = Results[MibAttributes.SectorId + "0"].Value;
				if (str != null)
				{
					SectorId = str;
				}
			}

			int myVal;
			if (Results.ContainsKey(MibAttributes.ChannelBW + "0") &&
			    int.TryParse(Results[MibAttributes.ChannelBW + "0"].Value, out myVal))
			{
				var channelBw = myVal/1000;
				if (channelBw != m_channelMngr.ChannelBW)
				{
					m_channelMngr.ChannelBW = channelBw;
				}
			}

			if (m_productObj.IsHighResolution)
			{
				UpdateCbwListHR(m_channelMngr as ChannelManagerHR);
			}
			else
			{
				int numChan;
				if (TryExtractIntVal(Results, MibAttributes.NumberOfChannels + "0", out numChan))
				{
					(m_channelMngr as ChannelManagerCommon).NumOfChannels = numChan;
				}
				UpdateCbwList(m_channelMngr as ChannelManagerCommon);
			}
			string iStr;
			if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out iStr))
			{
				if (CurrentBand == null)
				{
					CurrentBand = new CBand();
				}
				var curentBand = CurrentBand as CBand;
				if (curentBand != null) curentBand.BandId = iStr;
			}
		}

		/// <summary>
		/// Fills one band's channel manager from its combo rows. It sets the default bandwidth in
		/// kHz divided by 1000 and the frequency range. For each available state, it adds a CBW
		/// when that position has an admin-state string and a supported state.
		/// </summary>
		protected void UpdateBandsCbwList(int bandIndex, IBand band, List<string> adminStateMibs)
		{
			band.ChannelManager.CbwList.Clear();

			int intRes;
			if (TryExtractIntVal(Results, MibAttributes.ComboBandDefaultCbw + bandIndex, out intRes))
			{
				band.ChannelManager.ChannelBW = intRes/1000;
			}

			if (TryExtractIntVal(Results, MibAttributes.ComboBandMinFreq + bandIndex, out intRes))
			{
				band.ChannelManager.MinFrequency = intRes;
			}
			if (TryExtractIntVal(Results, MibAttributes.ComboBandMaxFreq + bandIndex, out intRes))
			{
				band.ChannelManager.MaxFrequency = intRes;
			}
			var chBitStr = string.Empty;
			var allowedCh = string.Empty;

			string str;
			if (band.ChannelManager is IChannelManagerCommon &&
			    TryExtractStringVal(Results, MibAttributes.ComboBandDefaultChannels + bandIndex, out str))
			{
				chBitStr = str;
				// Every channel of the default bit string is treated as allowed. For example,
				// "0110" gives "1111".
				allowedCh = new string('1', chBitStr.Length);
				(band.ChannelManager as IChannelManagerCommon).IsAcsEnabled = true;
			}

			string strBandStates;
			string[] bandCbwAvailableStates = null;
			if (TryExtractStringVal(Results, MibAttributes.ComboBandAvailableCbw + bandIndex, out strBandStates))
			{
				// For example, "2|1|0" gives three states for CBW indices 1, 2 and 3.
				bandCbwAvailableStates = strBandStates.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
			}

			// A missing list, or more states than admin-state attributes, logs the problem and
			// returns with CbwList left empty.
			if (bandCbwAvailableStates == null || bandCbwAvailableStates.Length > adminStateMibs.Count)
			{
				ErrorLogger.addToLog("Band available channel bandwidth arrive empty or without correct number of params", string.Empty, LogLevel.Minor);
				return;
			}
			var adminStates = new List<string>();
			for (var i = 0; i < bandCbwAvailableStates.Length; i++)
			{
				var state = bandCbwAvailableStates[i];
				GlobalConsts.eCBWACSStates cbwState;
				if (TryExtractStringVal(Results, adminStateMibs[i] + bandIndex, out str) &&
				    Enum.TryParse(state, out cbwState) &&
				    (cbwState != GlobalConsts.eCBWACSStates.NotSupported))
				{
					var cbw = new CBW
					          {
						          CbwIndex = (i + 1),
						          CbwValue = GlobalConsts.CbwIndexMapping[i + 1],
						          CbwDisplayValue = GlobalConsts.CbwIndexMapping[i + 1].ToString(CultureInfo.InvariantCulture),
						          CbwState = cbwState
					          };

					if (band.ChannelManager is IChannelManagerCommon)
					{
						// Argument order is admin-state bits, then default bits, then allowed
						// bits; UpdateCbwList uses the same order.
						cbw.ChannelsList = ChannelManagerCommon.BuildChannelsList(str, chBitStr, allowedCh, band.ChannelManager.MinFrequency, band.ChannelManager.Resolution);
					}
					band.ChannelManager.CbwList.Add(cbw);
				}
				// One entry is added per state position, keeping the list aligned with CBW indices
				// for InitCbwAdminStates.
				adminStates.Add(str);
			}

			if (band.ChannelManager is IChannelManagerHR)
			{
				((ChannelManagerHR)band.ChannelManager).ChannelsList = ChannelManagerHR.BuildChannelsList(band.ChannelManager.MinFrequency, band.ChannelManager.MaxFrequency, band.ChannelManager.Resolution);
				band.ChannelManager.CbwList.Sort((cbw1, cbw2) => cbw1.CbwValue.CompareTo(cbw2.CbwValue));
			}
			else if (band.ChannelManager is ChannelManagerCommon)
			{
				(band.ChannelManager as ChannelManagerCommon).InitCbwAdminStates(adminStates);
			}
			band.BandDescription = Results[MibAttributes.ComboBandDescription + bandIndex].Value;
		}

		/// <summary>
		/// Rebuilds the common manager's CBW list. Only NotSelected or Selected states become
		/// entries. Each entry's channels come from the admin-state bit string, preferring the copy
		/// cached by UpdateChannelAdminState over Results.
		/// </summary>
		protected void UpdateCbwList(IChannelManagerCommon channelMngr)
		{
			channelMngr.CbwList.Clear();

			string str;
			var defFreqStr = String.Empty;
			if (Results.ContainsKey(MibAttributes.ChannelDefaultFreq + "0"))
			{
				str = Results[MibAttributes.ChannelDefaultFreq + "0"].Value;
				if (!String.IsNullOrEmpty(str))
				{
					defFreqStr = str;
				}
			}

			var allowedCh = String.Empty;
			if (Results.ContainsKey(MibAttributes.ChannelAllowabilityStr + "0"))
			{
				str = Results[MibAttributes.ChannelAllowabilityStr + "0"].Value;
				if (!String.IsNullOrEmpty(str))
				{
					allowedCh = str;

					// ACS counts as enabled only when at least two channels are allowed. For
					// example, "0110" enables it, while "0100" and "0000" do not, because the
					// first and last positions of '1' are equal.
					if (allowedCh.IndexOf("1") != allowedCh.LastIndexOf("1"))
					{
						channelMngr.IsAcsEnabled = true;
					}
					else
					{
						channelMngr.IsAcsEnabled = false;
					}
				}
			}
			else
				channelMngr.IsAcsEnabled = false;

			for (int i = 1; i <= NumberOfSupportedCbw; i++)
			{
				int cbwAsInt;
				GlobalConsts.eCBWACSStates cbwAsCbwAcsState;
				if (Results.ContainsKey(MibAttributes.ChannelBwAvailable + i) && int.TryParse(Results[MibAttributes.ChannelBwAvailable + i].Value, out cbwAsInt) && Enum.TryParse(cbwAsInt.ToString(CultureInfo.InvariantCulture), out cbwAsCbwAcsState))
				{
					if ((cbwAsCbwAcsState == GlobalConsts.eCBWACSStates.NotSelected) || (cbwAsCbwAcsState == GlobalConsts.eCBWACSStates.Selected))
					{
						var chBitStr = string.Empty;
						if ((channelMngr.CbwAdminStates.Count > 0) && channelMngr.CbwAdminStates.ContainsKey(i))
						{
							str = channelMngr.CbwAdminStates[i];
						}
						else if (Results.ContainsKey(MibAttributes.ChannelAdminState + i))
						{
							str = Results[MibAttributes.ChannelAdminState + i].Value;
						}
						else
						{
							continue;
						}
						if (!String.IsNullOrEmpty(str))
						{
							chBitStr = str;

							var cbw = new CBW
							          {
								          CbwIndex = i,
								          CbwValue = GlobalConsts.CbwIndexMapping[i],
								          CbwDisplayValue = GlobalConsts.CbwIndexMapping[i].ToString(CultureInfo.InvariantCulture),
								          CbwState = cbwAsCbwAcsState,
										  ConflictState = GetConflictState(i),
								          ChannelsList = ChannelManagerCommon.BuildChannelsList(chBitStr, defFreqStr, allowedCh, channelMngr.MinFrequency, channelMngr.Resolution)
							          };
							channelMngr.CbwList.Add(cbw);
						}
					}
				}
			}
			// Sorting by bandwidth value keeps display order independent of index order. The
			// current channel list is then taken from the CBW that matches ChannelBW and stays
			// unchanged when none matches.
			channelMngr.CbwList.Sort((cbw1, cbw2) => cbw1.CbwValue.CompareTo(cbw2.CbwValue));

			if (channelMngr.CbwList.Any(cbw => cbw.CbwValue == channelMngr.ChannelBW)) 
			{
				channelMngr.ChannelsList = channelMngr.CbwList.First(cbw => cbw.CbwValue == channelMngr.ChannelBW).ChannelsList;
			}
		}

		protected virtual EConflictStates GetConflictState(int i)
		{
			return EConflictStates.None;
		}

		/// <summary>
		/// Same filtering as UpdateCbwList, but the high-resolution channel list is built once from
		/// the frequency range and resolution, not per CBW.
		/// </summary>
		protected void UpdateCbwListHR(IChannelManagerHR channelMngr)
		{
			channelMngr.CbwList.Clear();

			for (int i = 1; i <= NumberOfSupportedCbw; i++)
			{
				int cbwAsInt;
				GlobalConsts.eCBWACSStates cbwAsCbwAcsState;
				if (Results.ContainsKey(MibAttributes.ChannelBwAvailable + i) && int.TryParse(Results[MibAttributes.ChannelBwAvailable + i].Value, out cbwAsInt) && Enum.TryParse(cbwAsInt.ToString(CultureInfo.InvariantCulture), out cbwAsCbwAcsState))
				{
					if ((cbwAsCbwAcsState == GlobalConsts.eCBWACSStates.NotSelected) || (cbwAsCbwAcsState == GlobalConsts.eCBWACSStates.Selected))
					{
						var cbw = new CBW
						{
							CbwIndex = i,
							CbwValue = GlobalConsts.CbwIndexMapping[i],
							CbwDisplayValue = GlobalConsts.CbwIndexMapping[i].ToString(CultureInfo.InvariantCulture),
							CbwState = cbwAsCbwAcsState,
							ConflictState = GetConflictState(i)
						};
						channelMngr.CbwList.Add(cbw);
					}
				}
			}
			channelMngr.CbwList.Sort((cbw1, cbw2) => cbw1.CbwValue.CompareTo(cbw2.CbwValue));
			(channelMngr as ChannelManagerHR).ChannelsList = ChannelManagerHR.BuildChannelsList(channelMngr.MinFrequency, channelMngr.MaxFrequency, channelMngr.Resolution);
		}

		/// <summary>
		/// The row count comes from the stage index list that UpdateIndexSwitch set from the band
		/// count.
		/// </summary>
		protected virtual void UpdateBandsValidationList()
		{
			try
			{
				if (m_bandsValidation == null)
				{
					m_bandsValidation = new List<string>();
				}
				else
				{
					m_bandsValidation.Clear();
				}

				var numFreqIdSubBands = _queries[QueryStages.ComboBandsValidation][MibAttributes.ComboBandId].Indices.Count;
				for (var i = 0; i < numFreqIdSubBands; i++)
				{
					string str;
					int iVal;
					if (TryExtractStringVal(Results, MibAttributes.ComboBandId + i, out str)
					    && TryExtractIntVal(Results, MibAttributes.ComboBandAdminState + i, out iVal)
					    && (iVal == 1))
					{
						m_bandsValidation.Add(str);
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Rebuilds the update-check models as the current band followed by the system holder,
		/// refreshing product identity and uptime on the way. Values are overwritten only when
		/// non-empty.
		/// </summary>
		protected virtual void UpdateCheckUpdatesData()
		{
			if (m_updatesModels == null)
			{
				m_updatesModels = new List<IModel>();
			}
			else
			{
				m_updatesModels.Clear();
			}

			if (Results.ContainsKey(MibAttributes.HwRevision + "0"))
			{
				var myStr = Results[MibAttributes.HwRevision + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.HwVersion = myStr;
				}
			}

			if (Results.ContainsKey(MibAttributes.SwRevision + "0"))
			{
				var myStr = Results[MibAttributes.SwRevision + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.SwVersion = myStr;
				}
			}
			if (Results.ContainsKey(MibAttributes.MacAddress + 1))
			{
				var myStr = Results[MibAttributes.MacAddress + 1].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					((ProductDataMp)m_productObj).EthMacAddress = myStr;
				}
			}

			if (Results.ContainsKey(MibAttributes.SerialNumber + "0"))
			{
				var myStr = Results[MibAttributes.SerialNumber + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.SerialNumber = myStr;
				}
			}
			if (Results.ContainsKey(MibAttributes.AggregateCapacity + "0"))
			{
				var myStr = Results[MibAttributes.AggregateCapacity + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_productObj.AggregateCapacity = myStr;
				}
			}
			if (Results.ContainsKey(MibAttributes.ComboSwitchBand + "0") &&
			    !string.IsNullOrEmpty(Results[MibAttributes.ComboSwitchBand + "0"].Value))
			{
				if (CurrentBand == null)
				{
					CurrentBand = new CBand();
				}
				var currBand = CurrentBand as CBand;
				if (currBand != null) currBand.BandId = Results[MibAttributes.ComboSwitchBand + "0"].Value;
			}
			m_updatesModels.Add(CurrentBand);

			if (Results.ContainsKey(MibAttributes.SysUpTime + "0"))
			{
				var myStr = Results[MibAttributes.SysUpTime + "0"].Value;
				if (!string.IsNullOrEmpty(myStr))
				{
					m_system.SysUpTime = myStr;
				}
			}
			m_updatesModels.Add(m_system);
		}

		private void UpdateRadiusAuthenticationData()
		{
			var iVal = 0;
			string str;

			if (TryExtractStringValEmptyAllowed(Results, MibAttributes.RadiusUserName + "0", out str))
			{
				_radiusAuthentication.UserName = str;
			}

			if (TryExtractIntVal(Results, MibAttributes.TelnetProtocol + "0", out iVal))
			{
				_radiusAuthentication.IsTelnetProtocolEnabled = (iVal == 1);
			}
			if (TryExtractIntVal(Results, MibAttributes.UserAuthenticationRadiusMode + "0", out iVal))
			{
				_radiusAuthentication.IsRadiusAuthenticationAllowed = (iVal == 2);
			}
			if (TryExtractIntVal(Results, MibAttributes.AccessControlListMode + "0", out iVal))
			{
				_radiusAuthentication.IsAclAllowed = (iVal == 2);
			}

			_radiusAuthentication.Servers.Clear();
			for (int i = 1; i <= 2; i++)
			{
				var server = new RadiusAuthenticationServer{ Index = i };

				if (TryExtractStringVal(Results, MibAttributes.UserAuthenticationRadiusServerIpAddr + i, out str))
				{
					server.Ip = str ?? "0.0.0.0";
				}
				if (TryExtractIntVal(Results, MibAttributes.UserAuthenticationRadiusServerPort + i, out iVal))
				{
					server.Port = iVal;
				}
				if (TryExtractIntVal(Results, MibAttributes.UserAuthenticationRadiusServerNumOfRetries + i, out iVal))
				{
					server.Retries = iVal;
				}
				if (TryExtractIntVal(Results, MibAttributes.UserAuthenticationRadiusServerTimeout + i, out iVal))
				{
					server.Timeout = iVal;
				}
				
				_radiusAuthentication.Servers.Add(server);
			}

			_radiusAuthentication.AclItems.Clear();
            _radiusAuthentication.WhiteListItems.Clear();
			for (int i = 1; i <= 10; i++)
			{
				var aclRow = new AclTableItem(i);
				var workListRow = new WhiteListTableItem(i);

				if (TryExtractStringVal(Results, MibAttributes.AccessControlListIpAddr + i, out str))
				{
					aclRow.IpAddress = str ?? "0.0.0.0";
				}
				if (TryExtractStringVal(Results, MibAttributes.AccessControlListSubnetMask + i, out str))
				{
					aclRow.SubnetMask = str ?? "0.0.0.0";
				}
				if (TryExtractStringVal(Results, MibAttributes.UserAuthenticationBypassIp + i, out str))
				{
					workListRow.IpAddress = str ?? "0.0.0.0";
				}
				if (TryExtractStringVal(Results, MibAttributes.UserAuthenticationBypassNetMask + i, out str))
				{
					workListRow.SubnetMask = str ?? "0.0.0.0";
				}

				_radiusAuthentication.WhiteListItems.Add(workListRow);
				_radiusAuthentication.AclItems.Add(aclRow);
			}
		}

		protected void UpdateLicenseKey()
		{
			string str;
			if (TryExtractStringVal(Results, MibAttributes.ActivationKey + "0", out str))
			{
				m_activationKey = str;
			}
		}

		/// <summary>
		/// Builds "1".."count", prefixed with "first." when first is non-zero. For example, (101,
		/// 3) gives "101.1", "101.2", "101.3", and (0, 2) gives "1", "2". A count of 0 gives an
		/// empty list.
		/// </summary>
		protected List<string> CreateIndexesList(int firstIndex, int secondIndex)
		{
			var indices = new List<string>();
			var idx = string.Empty;

			for (int i = 1; i <= secondIndex; i++)
			{
				idx = (firstIndex != 0) ? firstIndex + "." : string.Empty;
				indices.Add(idx + i);
			}

			return indices;
		}

		protected List<string> CreateIndexesList(int index)
		{
			return CreateIndexesList(0, index);
		}

		/// <summary>
		/// Resizes stage index lists once a count is known. Spectrum channels are 1-based; band
		/// rows are 0-based, so 3 bands give "0", "1", "2".
		/// </summary>
		protected override void UpdateIndexSwitch(BLConsts.eMPBLInterrupts type, int index)
		{
			switch (type)
			{
				case BLConsts.eMPBLInterrupts.iSpectrumViewData:
					if ((_queries != null) && _queries.ContainsKey(QueryStages.SpectrumView))
					{
						_queries[QueryStages.SpectrumView][MibAttributes.SpectrumChannelComp].Indices = CreateIndexesList(index);
					}
					break;
				case BLConsts.eMPBLInterrupts.eComboBandData:
					if ((_queries != null) && _queries.ContainsKey(QueryStages.ComboBands))
					{
						// One list instance is assigned to every attribute of both band stages, so
						// changing it later changes them all.
						var numberOfBands = new List<string>(index);
						for (var i = 0; i < index; i++)
						{
							numberOfBands.Add(i.ToString(CultureInfo.InvariantCulture));
						}
						foreach (var key in _queries[QueryStages.ComboBands].Keys)
						{
							_queries[QueryStages.ComboBands][key].Indices = numberOfBands;
						}
						if (_queries.ContainsKey(QueryStages.ComboBandsData))
						{
							foreach (var key in _queries[QueryStages.ComboBandsData].Keys)
							{
								_queries[QueryStages.ComboBandsData][key].Indices = numberOfBands;
							}
						}

					}
					break;
				case BLConsts.eMPBLInterrupts.eComboBandsValidationData:
					if ((_queries != null) && _queries.ContainsKey(QueryStages.ComboBandsValidation))
					{
						var numberOfBands = new List<string>(index);
						for (var i = 0; i < index; i++)
						{
							numberOfBands.Add(i.ToString(CultureInfo.InvariantCulture));
						}
						_queries[QueryStages.ComboBandsValidation][MibAttributes.ComboBandId].Indices = numberOfBands;
						_queries[QueryStages.ComboBandsValidation][MibAttributes.ComboBandAdminState].Indices = numberOfBands;
					}
					break;
				case BLConsts.eMPBLInterrupts.eComboFreqIdConversionData:
					if ((_queries != null) && _queries.ContainsKey(QueryStages.ComboFreqIdSubBandsData))
					{
						var numberOfBands = new List<string>(index);
						for (var i = 0; i < index; i++)
						{
							numberOfBands.Add(i.ToString(CultureInfo.InvariantCulture));
						}
						_queries[QueryStages.ComboFreqIdSubBandsData][MibAttributes.ComboBandId].Indices = numberOfBands;
						_queries[QueryStages.ComboFreqIdSubBandsData][MibAttributes.ComboBandDescription].Indices = numberOfBands;
						_queries[QueryStages.ComboFreqIdSubBandsData][MibAttributes.ComboFreqBandId].Indices = numberOfBands;
					}
					break;
				case BLConsts.eMPBLInterrupts.iGetLicenes:
					// Uses the stored licence count, so the count must be read before this runs.
					_queries[QueryStages.LicencesTable][MibAttributes.LicensesRowData].Indices = CreateIndexesList(_numOfLicenses);
					break;
			}
		}

		/// <summary>
		/// Sizes the per-port Ethernet attributes from the port count. Single-port units keep the
		/// default indices. The SNMP user attributes are polled only in SNMP v3 mode.
		/// </summary>
		protected virtual void UpdatePreSiteConfigValues()
		{
			if (m_ethernet.NumberOfPorts > 1)
			{
				var indices = CreateIndexesList(m_ethernet.NumberOfPorts); 
				var ethMibsToUpdateOidList = new List<string> { MibAttributes.PortOperationStatus, MibAttributes.PortAdminStatus, MibAttributes.IfInErrors };
				_queriesHelper.UpdateIndexes(QueryStages.SiteConfig, ethMibsToUpdateOidList, indices);
			}

			var snmpUsersMibs = new List<string>
			                    {
				                    MibAttributes.SnmpUserName,
				                    MibAttributes.SnmpProfile,
				                    MibAttributes.SnmpLastAccessTime
			                    };
			var isEnable = IoC.Get<IRuntimeSettings>().SnmpWorkingMode == GlobalConsts.SnmpMode.V3;
			_queriesHelper.UpdateActivation(QueryStages.SiteConfig, snmpUsersMibs, isEnable);
		}

		protected virtual void ActivateCommonChannelsAttributes() { }
		protected virtual bool IsOduPortRequired { get { return true; } }

		/// <summary>
		/// Turns the WiFi configuration attributes of the site stage on or off as a group.
		/// </summary>
		protected virtual void ActivateWiFiAttributes(bool isActive)
		{
			var res = new List<string>
			          {
				          MibAttributes.WiFiPowerMode,
				          MibAttributes.WifiChannel,
				          MibAttributes.WifiNetwork,
				          MibAttributes.WifiSSID,
				          MibAttributes.WifiSecurityType,
				          MibAttributes.WifiTxPower,
				          MibAttributes.ulcWifiMaxTxPower
			          };
			// As the monitor's activation below: only once the site stage is filled (the HSU's init
			// values arrive before its catalogue is).
			if (_queries.ContainsKey(QueryStages.SiteConfig))
				_queriesHelper.UpdateActivation(QueryStages.SiteConfig, res, isActive);

			GlobalMethods.Log("WiFi configuration is " + (isActive ? "Enabled" : "Disabled"));
		}

		/// <summary>
		/// The local and remote units use different monitor stages, so the attributes are toggled
		/// in the stage matching IsLocal, and only if that stage exists.
		/// </summary>
		protected virtual void ActivateWiFiMonitorAttributes(bool isActive)
		{
			var localQueryStage = IsLocal ? QueryStages.ConfigurationMonitor : QueryStages.RemoteConfigurationMonitor;
			if (_queries.ContainsKey(localQueryStage))
			{
				var res = new List<string> {MibAttributes.WifiApStatus, MibAttributes.WifiRSSI, MibAttributes.WifiMac};
				_queriesHelper.UpdateActivation(localQueryStage, res, isActive);

				GlobalMethods.Log("WiFi monitor is " + (isActive ? "Activated" : "Deactivated"));
			}
		}

		/// <summary>
		/// Collects admin states from index 1 upward, stopping at the first missing index, and
		/// caches them in a common channel manager. UpdateCbwList prefers this cache over Results.
		/// </summary>
		protected void UpdateChannelAdminState()
		{
			if (Results.ContainsKey(MibAttributes.ChannelAdminState + 1))
			{
				var adminStates = new List<string>();
				for (var i = 1; i <= NumberOfSupportedCbw; i++)
				{
					if (!Results.ContainsKey(MibAttributes.ChannelAdminState + i))
						break;
					adminStates.Add(Results[MibAttributes.ChannelAdminState + i].Value);
				}
				if (m_channelMngr is ChannelManagerCommon)
				{
					(m_channelMngr as ChannelManagerCommon).InitCbwAdminStates(adminStates);
				}
			}
		}

		/// <summary>
		/// Continues the init chain after the agent version: it goes to the software-capabilities
		/// stage when the unit supports it, otherwise straight to the PNM test. Each stage is
		/// filled just before it is queued.
		/// </summary>
		protected void RunNextQueryAfterAgent()
		{
			UpdateSupportedFeaturesObj();
			if (Support.SwCapabilitySupported)
			{
				_queriesHelper.FillQuery(_queries, QueryStages.SwCapabilitiesQuery, _mibDeviceType, m_support.SupportedMask);
				InsertQueryToQueue(QueryStages.SwCapabilitiesQuery, SessionId, GlobalConsts.eBusinessLogicTypes.Init);
			}
			else
			{
				_queriesHelper.FillQuery(_queries, QueryStages.PnmTestQuery, _mibDeviceType, m_support.SupportedMask);
				InsertQueryToQueue(QueryStages.PnmTestQuery, SessionId, GlobalConsts.eBusinessLogicTypes.Init);
			}
		}

		/// <summary>
		/// The capabilities answer can change which attributes apply, so the catalogue is rebuilt
		/// before the PNM test is queued.
		/// </summary>
		protected override void UpdateSwCapabilitiesQuery()
		{
			PrepareSwCapabilityAndQueries();
			_queriesHelper.FillQuery(_queries, QueryStages.PnmTestQuery, _mibDeviceType, m_support.SupportedMask);
			InsertQueryToQueue(QueryStages.PnmTestQuery, SessionId, GlobalConsts.eBusinessLogicTypes.Init);
		}

		/// <summary>
		/// _queries is cleared and refilled, so any index list set before this point is lost and
		/// recomputed by FillQueriesWithAttributes. IsUlcProduct is set first so the fill can see
		/// it.
		/// </summary>
		protected void PrepareSwCapabilityAndQueries()
		{
			string str;
			if (TryExtractStringVal(Results, MibAttributes.SoftwareCapabilities + "0", out str))
			{
				UpdateSoftwareCapabilitiesObj(str);
			}

			IsUlcProduct = IsDeviceTypeULC();
			_queries.Clear();
			FillQueriesWithAttributes();
		}

		protected virtual bool IsDeviceTypeULC() { return false; }

		/// <summary>
		/// Polls the RADIUS access answer once per tick. After MAX_RADIUS_ACCESS_RETRIES ticks, the
		/// poll is removed and the login is treated as failed. An answer that matches the sent
		/// message id stops polling and decides success.
		/// </summary>
		protected override void ServiceScheduleTimerFired(object data)
		{
			base.ServiceScheduleTimerFired(data);
			
			var scheduleData = data as SchedulerData;

			if (scheduleData != null)
			{
				var actionName = scheduleData.ActionName;
				switch (actionName)
				{
					case BLConsts.eMpScheduleActions.RadiusAuthenticationAccess:
						_radiusAccessRetryCount++;
						if (_radiusAccessRetryCount > MAX_RADIUS_ACCESS_RETRIES)
						{
							m_service.RemoveActionFromScheduler(scheduleData.ActionName);
							if (!ProcessRadiusAuthenticationAccessValidationResult(BLConsts.RadiusUserAccessValidationResults.Failed))
							{
								if (RadiusSnmpConnectionErrorHandler != null) RadiusSnmpConnectionErrorHandler();
							}
						}
						else
						{
							// A request error removes the poll. An answer that does not match the
							// sent message id leaves the poll running for the next tick.
							GetDataRequest(BLConsts.eMPBLInterrupts.iGetRadiusAthenticationAccessResponse, e =>
																										{
																											if (e == null || e.Error != null)
																											{
																												GlobalMethods.Log(String.Format("Response with error {0}", e.Error.Description));
																												m_service.RemoveActionFromScheduler(scheduleData.ActionName);
																												return;
																											}
																											var stringToProcess = e.Responce.DataObject.ToString();
																											var responseValues = new RadiusAccessResponse();
																											if (ParseRadiusAccessResponseString(stringToProcess, _snmpConnectionStateHelper.CurrentMsgId, responseValues))
																											{
																												m_service.RemoveActionFromScheduler(scheduleData.ActionName);
																												if (!ProcessRadiusAuthenticationAccessValidationResult(BLConsts.RadiusUserAccessValidationResults.Passed, responseValues))
																												{
																													if (RadiusSnmpConnectionErrorHandler != null) RadiusSnmpConnectionErrorHandler();
																												}
																												else
																												{
																													ContinueAfterRadiusAuthenticationPassed();
																												}
																											}
																										});
						}

						GlobalMethods.Log("RadiusAuthenticationAccess timer");
						break;
				}
			}
		}

		/// <summary>
		/// Maps the SNMP profile number to a user type: 2 is Installer, 3 Expert, 4 Operator and 5
		/// Administrator. Any other value is Guest, which
		/// ProcessRadiusAuthenticationAccessValidationResult rejects.
		/// </summary>
		protected GlobalConsts.eUserType UserProfileToManagerUserType(int snmpUserProfile)
		{
			switch (snmpUserProfile)
			{
				case 2: //installer
					return GlobalConsts.eUserType.Installer;
				case 3:
					return GlobalConsts.eUserType.Expert;
				case 4:
					return GlobalConsts.eUserType.Operator;
				case 5:
					return GlobalConsts.eUserType.Administrator;
				default: //guest or invalid
					return GlobalConsts.eUserType.Guest;
			}
		}

		/// <summary>
		/// Starts a RADIUS SNMP login. It saves the server credentials from settings and makes a
		/// new message id. It then loads the token line into settings and writes
		/// "msgId|user|password|" to the access attribute. Without an error handler set, failures
		/// fall back to restoring the saved credentials.
		/// </summary>
		public void HandleRadiusSnmpAuthentication()
		{
			if (RadiusSnmpConnectionErrorHandler == null)
			{
				RadiusSnmpConnectionErrorHandler = RestoreRadiusServerCredentials;
			}

			_snmpConnectionStateHelper = new RadiusSnmpConnectionStateHelper();
			// When the stored user name equals this exact marker value, the saved server
			// credentials are put back first, so the marker itself is never saved as the server
			// user.
			if (m_settings.SnmpUserName == "<RADIUS_SNMP_USER_PLACEHOLDER>")
			{
				_snmpConnectionStateHelper.RestoreRadiusServerCredentialsToSettings(m_settings);
			}
			_snmpConnectionStateHelper.SaveRadiusServerCredentialsFromSettings(m_settings);
			_snmpConnectionStateHelper.GenerateNewMsgId();

			var tokenFileHelper = new RadiusTokenFileHelper();
			_pwdFromToken = tokenFileHelper.GetTokenLineFromFile();

			_snmpConnectionStateHelper.SnmpCredentialsFromTokenFileToSettings(m_settings,_pwdFromToken);

			var stringToSend = String.Format("{0}|{1}|{2}|", _snmpConnectionStateHelper.CurrentMsgId, m_settings.SnmpUserNameStored, m_settings.SnmpPasswordStored);
			SetAttributeData(MibAttributes.OduServiceUserAuthenticationRadiusAccess, stringToSend, 0);
			SetDataRequest(BLConsts.eMPBLInterrupts.None, SetAuthenticationRadiusAccessCallback);
		}

        /// <summary>
        /// On a failed set, restores the server credentials and reports the error. On success, it
        /// re-applies the token credentials, resets the retry count and schedules the access-answer
        /// poll at RADIUS_SNMP_DETECTION_INTERVAL.
        /// </summary>
        protected void SetAuthenticationRadiusAccessCallback(AsyncResponceEventArgs<IUIResponse> ev)
        {
            GlobalMethods.Log("SetAuthenticationRadiusAccessCallback called");
            if ((ev == null) || ev.Error != null)
            {
                GlobalMethods.Log(String.Format("SetAuthenticationRadiusAccessCallback - error {0}", ev.Error.Description));
                _snmpConnectionStateHelper.RestoreRadiusServerCredentialsToSettings(m_settings);
                if (RadiusSnmpConnectionErrorHandler != null)
                    RadiusSnmpConnectionErrorHandler();
                return;
            }

            _snmpConnectionStateHelper.SnmpCredentialsFromTokenFileToSettings(m_settings,_pwdFromToken);

            _radiusAccessRetryCount = 0;
            //add scheduler job
            m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RadiusAuthenticationAccess), RADIUS_SNMP_DETECTION_INTERVAL, ServiceScheduleTimerFired);
        }

		/// <summary>
		/// Does nothing until a login has created the state helper.
		/// </summary>
		protected void RestoreRadiusServerCredentials()
		{
			if (_snmpConnectionStateHelper != null)
			{
				_snmpConnectionStateHelper.RestoreRadiusServerCredentialsToSettings(m_settings);
			}
		}

		/// <summary>
		/// Both outcomes restore the server credentials. A pass also stores the session timeout and
		/// the user type, and returns false for a Guest profile, after the timeout is already
		/// written. The one-second sleep blocks the calling thread before the RADIUS flag is set.
		/// </summary>
		private bool ProcessRadiusAuthenticationAccessValidationResult(BLConsts.RadiusUserAccessValidationResults validationResult, RadiusAccessResponse radiusAccessResponseValues = null)
		{
			var ret = false;
			switch (validationResult)
			{
				case BLConsts.RadiusUserAccessValidationResults.Passed:
					_snmpConnectionStateHelper.RestoreRadiusServerCredentialsToSettings(m_settings);

					if (radiusAccessResponseValues != null)
					{
						IoC.Get<IRuntimeSettings>().RadiusSessionTimeOut = radiusAccessResponseValues.Timeout;
						var userType = UserProfileToManagerUserType(radiusAccessResponseValues.UserProfile);
						if (userType == GlobalConsts.eUserType.Guest)
						{
							return false;
						}
						IoC.Get<IRuntimeSettings>().UserType = userType;
					}
					Thread.Sleep(1000);
					IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive = true;
					ret = true;
					break;
				case BLConsts.RadiusUserAccessValidationResults.Failed:
					_snmpConnectionStateHelper.RestoreRadiusServerCredentialsToSettings(m_settings);
					break;
			}

			return ret;
		}

		/// <summary>
		/// Expects four "msgId|profile|timeout" triples followed by a trailing '|', which gives 13
		/// parts. It returns the triple whose id matches. For example, "7|5|180|..." with id 7
		/// gives profile 5 and timeout 180, reduced by 60 to 120 and scaled to 120000.
		/// </summary>
		protected bool ParseRadiusAccessResponseString(string stringToProcess, int msgIdSent, RadiusAccessResponse responseValues)
		{
			var delimiters = new[] { '|' };
			GlobalMethods.Log("ParseRadiusAccessResponseString: stringToProcess= " + stringToProcess);

			var splitted = stringToProcess.Split(delimiters);
			if (splitted.Length == 4 * 3 + 1) //(*".*|".*|".*|*")
			{
				for (var i = 0; i < splitted.Length - 1; i += 3)
				{
					int msgId;
					// A non-numeric id in any triple checked rejects the whole answer, even if a
					// later triple would match.
					if (!int.TryParse(splitted[i], out msgId))
					{
						GlobalMethods.Log("ParseRadiusAccessResponseString: messageid parsing error");
						return false;
					}

					if (msgId != msgIdSent)
					{
						continue;
					}

					int timeout, userProfile;
					if (!(int.TryParse(splitted[i + 2], out timeout) && int.TryParse(splitted[i + 1], out userProfile)))
					{
						GlobalMethods.Log("ParseRadiusAccessResponseString: failed to parse user profile or timeout value");
						return false;
					}

					if ((timeout == 0) || (userProfile == 0))
					{
						GlobalMethods.Log("ParseRadiusAccessResponseString: timeout value or user profile value is illegal");
						return false;
					}

					var timeoutInMin = timeout >= 120 ? (timeout - 60) : timeout;

					responseValues.Timeout = timeoutInMin*RADIUS_SNMP_DETECTION_INTERVAL;
					responseValues.UserProfile = userProfile;

					return true;
				}
			}
			else
				GlobalMethods.Log("ParseRadiusAccessResponseString: response string is invalid");

			return false;
		}

		/// <summary>
		/// Writes 1 to the broadcast attribute and sends it without a callback.
		/// </summary>
		protected void SetBroadCast()
		{
			SetAttributeData(MibAttributes.Broadcast, 1);
			SetDataRequest(BLConsts.eMPBLInterrupts.None);
		}

		protected virtual void UpdateInitValues()
		{
		}

		public virtual void StartConfigMonitor(BLConsts.eConfigPages page)
		{
		}

		/// <summary>
		/// The ConfigurationMonitor stage must already be filled; names it does not hold are
		/// ignored.
		/// </summary>
		public virtual void StartConfigMonitor(string mib)
		{
			if (_queries[QueryStages.ConfigurationMonitor].ContainsKey(mib))
			{
				_queries[QueryStages.ConfigurationMonitor][mib].Activated = true;
			}
		}

		public virtual void StopConfigMonitor(string mib)
		{
			if (_queries[QueryStages.ConfigurationMonitor].ContainsKey(mib))
			{
				_queries[QueryStages.ConfigurationMonitor][mib].Activated = false;
			}
		}

		public virtual void StopConfigMonitor(BLConsts.eConfigPages page)
		{
		}

		/// <summary>
		/// Reads the cookie first, so the change is applied to the unit's current value. It then
		/// changes one key and writes the whole cookie string back. A failed read is logged, but
		/// the write still goes ahead with the cached cookie.
		/// </summary>
		public void UpdateCookieValue(GlobalConsts.eGeneralCookie5K key, object value)
		{
			GetDataRequest(BLConsts.eMPBLInterrupts.eCookieUpdate, resp =>
				{
					if ((resp == null) || (resp.Error != null))
					{
						var errorMessage = "ERROR: Cookie request callback received with an Error.";
						Trace.WriteLine(errorMessage);
						ErrorLogger.addToLog(errorMessage, "", LogLevel.Minor);
						GlobalMethods.Log(errorMessage, true);
					}
					m_generalCookie.ChangeValue(key, value);
					SetAttributeData(MibAttributes.GeneralCookie, m_generalCookie.ToString());
					SetDataRequest(BLConsts.eMPBLInterrupts.eCookieUpdate, e =>
						{
							// A null answer, or a read-only status, is logged as a failed cookie
							// write.
							if ((e == null) || ((e.Responce != null) && e.Responce.ErrorStatus == GlobalConsts.ErrorStatusSNMP.ReadOnlyValue))
							{
								var errorMessage = "ERROR: Cookie set data request callback returned an Error.";
								Trace.WriteLine(errorMessage);
								ErrorLogger.addToLog(errorMessage, "", LogLevel.Minor);
								GlobalMethods.Log(errorMessage, true);
							}
						});
				});
		}

		/// <summary>
		/// Moves result delivery from the address in settings to the new one, keeping the same
		/// Results dictionary and session id.
		/// </summary>
		public void ChangeTarget(string newIpAddress)
		{
			m_service.ResultsDeRegistration(m_settings.IpAddress, SessionId);
			m_service.ResultsRegistration(Results, newIpAddress, SessionId, DeviceDataUpdated);
		}
		
		/// <summary>
		/// Stores the raw uptime string, unchanged, when present.
		/// </summary>
		public void UpdateUpTimeValue()
		{
			string str;

			if (TryExtractStringVal(Results, MibAttributes.SysUpTime + "0", out str))
			{
				SystemParams.SysUpTime = str;
			}
		}
		#endregion
		
	}
}
