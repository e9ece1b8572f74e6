/*
 * Supplies QueriesHelper with a smaller stage map than MpQueriesHelper. It reuses many of the same
 * query classes, such as MonitorQuery, AgentQuery and the history and alarm queries, and adds
 * InitSyncQuery under Init_Sync. Stages not listed here are unknown to this helper: FillQuery logs
 * them and the update methods ignore them.
 */
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Creates its own query instances, so none of them is shared with an MpQueriesHelper.
    /// </summary>
    public class SyncQueriesHelper : QueriesHelper
    {
        public SyncQueriesHelper()
        {
            // Keys must be distinct, because the collection initializer calls Dictionary.Add and a
            // repeated key throws ArgumentException on construction. FillQueries over this map
            // fills only these stages.
            _queries = new System.Collections.Generic.Dictionary<GlobalConsts.eQueryStages, ITypeQueryBase>
                         {
                             {GlobalConsts.eQueryStages.Init_Sync, new InitSyncQuery()},
                             {GlobalConsts.eQueryStages.Monitor, new MonitorQuery()},
                             {GlobalConsts.eQueryStages.Agent, new AgentQuery()},
                             {GlobalConsts.eQueryStages.PostAgent, new PostAgentQuery()},
                             {GlobalConsts.eQueryStages.Interface_Relations, new InterfaceQuery()},
                             {GlobalConsts.eQueryStages.ChangesCounter_Bts, new ChangesCounterBtsQuery()},
                             {GlobalConsts.eQueryStages.HistoryCounter, new HistoryCounterQuery()},
                             {GlobalConsts.eQueryStages.HistoryEvents, new HistoryEventsQuery()},
                             {GlobalConsts.eQueryStages.BtsWizardConfiguration, new ConfigSiteQuery()},
                             {GlobalConsts.eQueryStages.CheckUpdates, new CheckUpdatesQuery()},
                             {GlobalConsts.eQueryStages.License, new LicenseQuery()},                           
                             {GlobalConsts.eQueryStages.ActiveAlarm_Summary, new ActiveAlarmsRootQuery()},
                             {GlobalConsts.eQueryStages.ActiveAlarms_Details, new ActiveAlarmsQuery()},
                             {GlobalConsts.eQueryStages.PreSiteConfig, new PreSiteConfigQuery()},
                             {GlobalConsts.eQueryStages.GeoInformation, new GeoInformationQuery()},
                             {GlobalConsts.eQueryStages.HSS_Associated, new HssAssociatedQuery()},
                             {GlobalConsts.eQueryStages.HSS_PreDiscovery, new HssPreDiscoveryQuery()},
                             {GlobalConsts.eQueryStages.HSS_Discovery, new HssDiscoveryQuery()},
                             {GlobalConsts.eQueryStages.cookieData, new CookieQuery()},
                             {GlobalConsts.eQueryStages.SwCapability, new SwCapabilityQuery()},
                         };
        }
    }
}
