/*
 * Supplies QueriesHelper with a large map of query objects, each registered under one eQueryStages
 * key. The constructor only fills the protected _queries field. All filling and updating goes
 * through the inherited FillQueries, FillQuery, AddAttributeToQuery, UpdateIndexes and
 * UpdateActivation, which find query objects by these keys. A stage missing from this map is never
 * filled by FillQueries, and single-stage calls for it are logged or ignored.
 */
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// New query instances are created by each MpQueriesHelper, so none of these objects is shared
    /// with a SyncQueriesHelper or with another MpQueriesHelper.
    /// </summary>
    public class MpQueriesHelper : QueriesHelper
    {
        /// <summary>
        /// The map is built with a collection initializer, which calls Dictionary.Add for each
        /// pair. Listing the same eQueryStages key twice therefore throws ArgumentException when
        /// the helper is constructed, not later when a stage is filled.
        /// </summary>
        public MpQueriesHelper()
        {
            // The key is what QueriesHelper.FillQuery and the update methods look up, while the
            // stage a query writes into the result dictionary is chosen inside its own FillQuery.
            // For the classes shown these match; for example, the BridgeTableRead key maps to
            // BridgeTableQuery, which writes under BridgeTableRead. Class names need not echo the
            // key: SpectrumViewData maps to NumberOfSpectrumChannelsQuery. FillQueries walks
            // Values, whose order Dictionary does not define, so the listing order here is not the
            // order in which stages get filled.
            _queries = new System.Collections.Generic.Dictionary<GlobalConsts.eQueryStages, ITypeQueryBase>
                         {
                             {GlobalConsts.eQueryStages.Monitor, new MonitorQuery()},
                             {GlobalConsts.eQueryStages.Init_Bts, new InitBtsQuery()},
                             {GlobalConsts.eQueryStages.Init_Cpe, new InitCpeQuery()},                             
                             {GlobalConsts.eQueryStages.Agent, new AgentQuery()},
                             {GlobalConsts.eQueryStages.PostAgent, new PostAgentQuery()},
                             {GlobalConsts.eQueryStages.Site, new BtsWizardQuery()},
                             {GlobalConsts.eQueryStages.Links, new LinksConfigQuery()},
                             {GlobalConsts.eQueryStages.ChangesCounter_Bts, new ChangesCounterBtsQuery()},
                             {GlobalConsts.eQueryStages.ChangesCounter_Cpe, new ChangesCounterCpesQuery()},
                             {GlobalConsts.eQueryStages.CpeRegister, new CpeRegisterQuery()},
                             {GlobalConsts.eQueryStages.PortConnections, new PortConnectionsQuery()},
                             {GlobalConsts.eQueryStages.CpeRegisterConfig, new CpeRegisterConfigQuery()},
                             {GlobalConsts.eQueryStages.PerfMonThresholdsRemote_Bts, new PerfMonThresholdsRemoteBtsQuery()},
                             {GlobalConsts.eQueryStages.VlanConfigData, new VlanConfigDataQuery()},
                             {GlobalConsts.eQueryStages.GeoInformationAgent, new GeoInformationCpeInHbsQuery()},
                             {GlobalConsts.eQueryStages.RegistrationTableView, new RegisteredIndiciesQuery()},
                             {GlobalConsts.eQueryStages.QosConfigData_Sector, new QosConfigDataSectorQuery()},
                             {GlobalConsts.eQueryStages.QosConfigData_Ptp, new QosConfigDataPtpQuery()},
                             {GlobalConsts.eQueryStages.MobilityLevelsStructure, new MobilityLevelsStructureQuery()},
                             {GlobalConsts.eQueryStages.HSS_PreAssociated, new HssPreAssociatedQuery()},
                             {GlobalConsts.eQueryStages.HSS_Associated, new HssAssociatedQuery()},
                             {GlobalConsts.eQueryStages.HSS_PreDiscovery, new HssPreDiscoveryQuery()},
                             {GlobalConsts.eQueryStages.HSS_Discovery, new HssDiscoveryQuery()},
                             {GlobalConsts.eQueryStages.PtpServiceConfiguration, new PtpServiceConfigurationQuery()},
                             {GlobalConsts.eQueryStages.BtsWizardConfiguration, new ConfigSiteQuery()},
                             {GlobalConsts.eQueryStages.cOMMON_Configuration, new ConfigMonitorQuery()},
                             {GlobalConsts.eQueryStages.Service_RemoteBts, new ServiceChangedRemoteBtsQuery()},
                             {GlobalConsts.eQueryStages.Monitor_ChangesCounter, new MonitorChangesCounterQuery()},
                             {GlobalConsts.eQueryStages.Init_DeviceRemote, new InitDeviceRemoteQuery()},
                             {GlobalConsts.eQueryStages.PreConfiguration, new PreComboQuery()},
                             {GlobalConsts.eQueryStages.Interface_Relations, new InterfaceQuery()},
                             {GlobalConsts.eQueryStages.ActiveAlarm_Summary, new ActiveAlarmsRootQuery()},
                             {GlobalConsts.eQueryStages.ActiveAlarms_Details, new ActiveAlarmsQuery()},
                             {GlobalConsts.eQueryStages.HistoryCounter, new HistoryCounterQuery()},
                             {GlobalConsts.eQueryStages.HistoryEvents, new HistoryEventsQuery()},
                             {GlobalConsts.eQueryStages.ComboInfo, new ComboInfoQuery()},
                             {GlobalConsts.eQueryStages.cOMMON_RestoreValidation, new RestoreValidationQuery()},
                             {GlobalConsts.eQueryStages.CheckUpdates, new CheckUpdatesQuery()},                             
                             {GlobalConsts.eQueryStages.License, new LicenseQuery()},
                             {GlobalConsts.eQueryStages.LicensesTablePre, new LicensesTablePreQuery()},
                             {GlobalConsts.eQueryStages.LicensesTable, new LicensesTableQuery()},
                             {GlobalConsts.eQueryStages.PerfMon_CurrentData, new PerfMonCurrentDataQuery()},
                             {GlobalConsts.eQueryStages.PerfMon_IntervalData, new PerfMonIntervalDataQuery()},
                             {GlobalConsts.eQueryStages.PerfMon_DayData, new PerfMonDayDataQuery()},
                             {GlobalConsts.eQueryStages.PerfMonThreshold, new PerfMonThresholdsQuery()},
                             {GlobalConsts.eQueryStages.SpectrumViewData, new NumberOfSpectrumChannelsQuery()},
                             {GlobalConsts.eQueryStages.PreSpectrumViewData, new PreSpectrumViewDataQuery()},
                             {GlobalConsts.eQueryStages.SpectrumFrequencyData, new SpectrumViewQuery()},
                             {GlobalConsts.eQueryStages.BandPlanConfigData, new MinMaxSpectrumFreqQuery()},
                             {GlobalConsts.eQueryStages.PreSiteConfig, new PreSiteConfigQuery()},
                             {GlobalConsts.eQueryStages.cookieData, new CookieQuery()},
                             {GlobalConsts.eQueryStages.MonitorRestricted, new RestrictedMonitorQuery()},
                             {GlobalConsts.eQueryStages.GeoInformation, new GeoInformationQuery()},
                             {GlobalConsts.eQueryStages.GPSData, new GpsDataQuery()},
                             {GlobalConsts.eQueryStages.BandMismatch, new BandMismatchQuery()},
                             {GlobalConsts.eQueryStages.Alignment_AngleData, new AlignmentAngleQuery()},
                             {GlobalConsts.eQueryStages.Alignment_LastReportStateData, new AlignmentLastReportStateQuery()},
                             {GlobalConsts.eQueryStages.Alignment_FinalData, new AlignmentFinalDataQuery()},
                             {GlobalConsts.eQueryStages.MobilityCpeIds, new MobilityCpeIdsQuery()},
                             {GlobalConsts.eQueryStages.DetectionData, new DetectionQuery()},
                             {GlobalConsts.eQueryStages.ChangesCounter, new ChangesCounterQuery()},
                             {GlobalConsts.eQueryStages.CbwInitData, new CbwInitDataQuery()},
                             { GlobalConsts.eQueryStages.PtpRemoteData, new PtPRemoteDataQuery()},
                             { GlobalConsts.eQueryStages.FreqIdSubBands, new FreqIdSubBandDataQuery()},
                             { GlobalConsts.eQueryStages.SC_Get, new ServiceCategoryDataQuery()},
                             { GlobalConsts.eQueryStages.SC_Init, new ServiceCategoryInitDataQuery()}, 
                             {GlobalConsts.eQueryStages.ATPC_Init, new AtpcInitQuery()},    
                             {GlobalConsts.eQueryStages.AutomaticAlignment, new AutomaticAlignmentQuery()},    
                             {GlobalConsts.eQueryStages.ChangesCounter_BtsRemote, new BtsChangesCounterRemoteQuery()},
                             {GlobalConsts.eQueryStages.LocalChannelSetting, new ChannelAdminState()},  
                             {GlobalConsts.eQueryStages.ComboChannelSettings, new ComboChannelAdminState()},    
                             {GlobalConsts.eQueryStages.SoftwareUpgrade_Status, new UlcSwuStatusQuery()},
                             {GlobalConsts.eQueryStages.SoftwareUpgrade_Error, new UlcSwuErrorQuery()},
                             {GlobalConsts.eQueryStages.SoftwareUpgrade_Metadata, new UlcSwuMetadataQuery()},
                             {GlobalConsts.eQueryStages.COMMON_RadiusAuthentication, new RadiusAuthenticationQuery() },
                             {GlobalConsts.eQueryStages.PerfMon_ModulationData, new CompressedBandQuery()},
                             {GlobalConsts.eQueryStages.BandDetails, new BandDetailsQuery()},
                             {GlobalConsts.eQueryStages.BandConfig, new BandConfigQuery()},
                             {GlobalConsts.eQueryStages.SwCapability, new SwCapabilityQuery()},
                             {GlobalConsts.eQueryStages.SoftwareUpgrade_UpTimeForSwuBackupRestore, new UpdateUpTimeForSwuBackupRestoreQuery()},         
                             {GlobalConsts.eQueryStages.LQD, new LqdDataQuery()},
                             {GlobalConsts.eQueryStages.SecuredSwuOtp, new SecuredSwuOtpQuery()},                        
                             {GlobalConsts.eQueryStages.BridgeTableCounter, new BridgeTableCounterQuery()},                        
                             {GlobalConsts.eQueryStages.BridgeTableRead, new BridgeTableQuery()},                        
                             {GlobalConsts.eQueryStages.COMMON_RadiusAuthenticationAccess, new RadiusAuthenticationAccessQuery()}, 
                             {GlobalConsts.eQueryStages.COMMON_UserManagement, new UserManagementQuery()}, 
                             {GlobalConsts.eQueryStages.COMMON_InitialHandshaking, new InitialHandshakingQuery()},
                             {GlobalConsts.eQueryStages.LocalConnectionModes, new LocalConnectionModesQuery()},
                         };
        }
    }
}
