/*
 * Turns SNMP query answers into the manager's per-side state for the local and the remote unit.
 * AnalyzeQueryResults writes each returned variable into m_localAttributesValues or
 * m_remoteAttributesValues, but only under keys those tables already hold. When the last packet of
 * an answer arrives, it calls UpdateInternalData, which picks the Update* methods for that query
 * stage. Those methods read the filled table and parse its text values into typed fields such as
 * frequencies, bandwidth lists, TX power and site configuration. The order matters: a stage's
 * table must be complete before its Update* methods run, and UpdateCBWValues also needs basic data
 * that an earlier monitor answer set.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

using WmuxCommonCS;
using WmuxMVCInterfaces;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxDALImpl;
using WmuxSnmpMng;

namespace WmuxBusinessLogic
{
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager
    {
        /// <summary>
        /// Handles one packet of a possibly multi-packet answer. Every packet only stores values in
        /// the table; the packet whose index equals the total, for example 3 of 3, also parses the
        /// stage, runs follow-up checks and may notify listeners. The same method serves both
        /// sides, which p_communityType selects.
        /// </summary>
        private void AnalyzeQueryResults(
                                GlobalConsts.eCommunityType p_communityType,
                                SNMPVariables p_queryResults,
                                GlobalConsts.eQueryStages p_queryStage,
                                GlobalConsts.eBusinessLogicTypes p_BLType,
                                int p_packetIndex,
                                int p_packetsTotal)
        {
            try
            {
                string sAttrname = "";
                string sAttrValue = "";
                string sTempId = "";
                string sIndex = "";

                // A null or empty packet returns at once, so if the last packet is empty the stage
                // is never parsed for this answer and no trace line is logged.
                if (p_queryResults == null || p_queryResults.Count <= 0)
                    return;

                foreach (SNMPVariable item in p_queryResults)
                {
                    sAttrname = item.Name;
                    sAttrValue = item.Value;

                    sTempId = item.ID;
                    // The row index is the text after the last dot of the variable's ID, for
                    // example "7" from an ID ending in ".7". With no dot, LastIndexOf gives -1 and
                    // the whole ID is taken.
                    sIndex = sTempId.Substring(sTempId.LastIndexOf(".") + 1);

                    // An item whose community type is neither local nor remote is skipped, but the
                    // completion step below still runs on the last packet.
                    if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                    {
                        // Only keys already present are written, and unknown names are dropped, so
                        // the table's existing keys decide what is kept. A null or empty table
                        // drops every value of the packet.
                        if (m_localAttributesValues != null && m_localAttributesValues.Count > 0)
                        {
                            // Scalars match by bare name, and table columns match by name plus row
                            // index: name "X" with index "2" goes to key "X2". The bare name is
                            // tried first, so if both "X" and "X2" are keys, a row-2 value lands
                            // in "X".
                            if (m_localAttributesValues.Contains(sAttrname))
                            {
                                m_localAttributesValues[sAttrname] = sAttrValue;
                            }
                            else if (m_localAttributesValues.Contains(sAttrname + sIndex))
                            {
                                m_localAttributesValues[sAttrname + sIndex] = sAttrValue;

                                // For the compressed spectrum-channel attribute, item.ValueBytes
                                // overwrites the text stored one line above. That key then holds
                                // the raw value rather than a string, and its readers must not
                                // treat it as text.
                                if (sAttrname.Equals("winlink1000OduAirSpectrumChannelCompressed"))
                                {
                                    m_localAttributesValues[sAttrname + sIndex] = item.ValueBytes;
                                }
                            }
                        }

                    }
                    else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                    {
                        // Remote answers follow the same rules against the remote table: only
                        // existing keys are written, and the bare name is tried before name plus
                        // index.
                        if (m_remoteAttributesValues != null && m_remoteAttributesValues.Count > 0)
                        {
                            if (m_remoteAttributesValues.Contains(sAttrname))
                            {
                                m_remoteAttributesValues[sAttrname] = sAttrValue;
                            }
                            else if (m_remoteAttributesValues.Contains(sAttrname + sIndex))
                            {
                                m_remoteAttributesValues[sAttrname + sIndex] = sAttrValue;

                                if (sAttrname.Equals("winlink1000OduAirSpectrumChannelCompressed"))
                                {
                                    m_remoteAttributesValues[sAttrname + sIndex] = item.ValueBytes;
                                }
                            }
                        }
                    }
                }

                // The completion steps run once per answer, after every packet has been stored, so
                // the Update* methods see all rows together.
                if (p_packetIndex == p_packetsTotal)
                {
                    // Parsing comes first so that the multiple-query check, the stage notification
                    // and the event check all work on the freshly parsed fields.
                    UpdateInternalData(p_queryStage, p_communityType, p_BLType);

                    // CheckForMultipleQueries runs only for the BL_auto_manual business logic
                    // type; other types skip it.
                    if (p_BLType == GlobalConsts.eBusinessLogicTypes.BL_auto_manual)
                        CheckForMultipleQueries(p_queryStage, p_communityType);

                    // IsUpdateNotificationNeeded decides per stage whether listeners hear of this
                    // stage. CheckIfSendEventsIsNeeded below runs whatever it answers.
                    if (IsUpdateNotificationNeeded(p_queryStage))
                        RaiseQueryStageUpdated(p_queryStage, p_communityType);
         
                    CheckIfSendEventsIsNeeded(p_queryStage, p_communityType);
                }

                // This trace is written for every stored packet, not only the last. It is skipped
                // after the early return for an empty packet or when an exception is thrown.
                ErrorLogger.addToLog("[BL Manager][analyzeQueryResults]: ", "Query stage(in): " + p_queryStage.ToString() + " " + p_communityType.ToString(), LogLevel.logTRACE);
            }
            catch (Exception ex)
            {
                // Any exception, including one from the parsing or notification steps, is logged
                // here and not rethrown, so the caller always returns normally.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Dispatches a completed answer to the parsers for its stage, for one side at a time.
        /// Within a stage the calls run in the listed order, and a call can rely on fields set by
        /// the calls before it. Stages with no case, and the stages with empty cases near the end,
        /// only leave their raw values in the attribute table.
        /// </summary>
        protected override void UpdateInternalData(GlobalConsts.eQueryStages p_queryStage, GlobalConsts.eCommunityType p_communityType, GlobalConsts.eBusinessLogicTypes p_BLType)
        {
            try
            {
                switch (p_queryStage)
                {
                    case GlobalConsts.eQueryStages.Connected:
                        // The Connected stage reads only the agent version values.
                        UpdateAgentVersionValues(p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.AirQuery:
                        // UpdateCBWValues can call HandleQueryFailure and return early. It still
                        // returns normally, so the rest of the air-stage parsers below run on
                        // whatever values are present.
                        UpdateCBWValues(p_communityType);
                        // The channel lists are cut per bandwidth from the admin states and frequency range read here.
                        UpdateChannelsData(p_communityType);
                        // TX power runs after the bandwidth and channel data of the same answer,
                        // and it clears and refills the max-power map of the side.
                        UpdateTxPowerValues(p_communityType);//tx power min a,b max a,b
                        UpdateMIRValues(p_communityType);
                        updateTDMJitterBufferValues(p_communityType);
                        GlobalMethods.Log("Air query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.AdvancedAirQuery:
                        UpdateHSSRfpTableValues(p_communityType);
                        UpdateVLANValues(p_communityType);
                        UpdateAntennaValues(p_communityType);
                        UpdateIDUDetectionMode(p_communityType);
                        GlobalMethods.Log("Air 2 query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.ServicesQuery:
                        // The services stage reads link distance first, then rates, possible
                        // services, Ethernet values, and the desired trunks that only the master
                        // side's call writes.
                        UpdateLinkDistance(p_communityType);
                        UpdateRatesValues(p_communityType);
                        UpdatePossibleServicesValues(p_communityType);
                        UpdateEthernetValues(p_communityType);
                        UpdateDesiredTrunks(p_communityType);
                        GlobalMethods.Log("Services query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.AvailableSerivcesQuery:
                        UpdateARAServices(p_communityType);
                        UpdateTDMLineCoding(p_communityType);
                        UpdateTXClockTable(p_communityType);
                        GlobalMethods.Log("Available Services query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.MonitorQuery:
                        // The monitor stage parses hot standby, TDM type and IDU values before
                        // basic and monitor data. After the switch, the finally block raises the
                        // monitor update for this stage whatever happened here.
                        UpdateHotStandbyData(p_communityType);
                        UpdateTDMType(p_communityType);
                        UpdateIDUValues(p_communityType);
                        UpdateBasicDataValues(p_communityType);
                        UpdateMonitorDataValues(p_communityType);
                        UpdateIpParams(p_communityType);
                        UpdateARATDMValues(p_communityType);
                        UpdateARATDMEvaluationValues(p_communityType);
                        UpdateRPLMonitorData(p_communityType);
                        GlobalMethods.Log("Monitor query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.InitialQuery: // Device Model Name, IDU model version, IDU Type(Outdoor DSNT), ODU type(Win 20/10 LT ...)
                        // Initial-query values come first, followed by the ODU, sub-band,
                        // bridge-mode and ring-support parsers that read from the same answer.
                        UpdateInitialQueryValues(p_communityType);
                        UpdateODUValues(p_communityType);
                        UpdateSubBandData(p_communityType);
                        UpdateHUBBridgeMode(p_communityType);
                        UpdateRingSupport(p_communityType);
                        GlobalMethods.Log("Init query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.MonitorConfigQuery://Monitor Alarm configuration
                        UpdateMonitorConfigValues(p_communityType, false);
                        break;
                    case GlobalConsts.eQueryStages.ChannelQuery:
                        // The channel query re-runs only the channel step, without rebuilding the
                        // bandwidth list that UpdateCBWValues produces in the air stage.
                        UpdateChannelsData(p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.IDUConfigQuery:
                        UpdateHotStandbySupport(p_communityType);
                        UpdateLoopbackTable(p_communityType);
                        UpdateIduRelatedValues(p_communityType);
                        UpdateVLANTaggingSupport(p_communityType);
                        GlobalMethods.Log("IDU config query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.HistoryEventsQuery:
                        UpdateHistoryEvents(p_communityType);
                        GlobalMethods.Log("Recent Events query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.HistoryEventsCounterQuery:
                        UpdateHistoryEventsCounter(p_communityType);
                        GlobalMethods.Log("Recent Events Counter query updated..." + p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.InstallationWizardQuery:
                        // The installation wizard stage refreshes only the combo info data.
                        UpdateComboInfoData(p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.LicenseKey:
                        UpdateLicenseKey(p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.ChatData:
                        UpdateChatData(p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.SiteConfigData:
                        // The site-config stage runs the override below, which fills a
                        // CSiteConfiguration object for the side.
                        UpdateSiteConfigData(p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.VLANTaggingData:
                        UpdateVLANTaggingData(p_communityType);
                        break;
                    case GlobalConsts.eQueryStages.RingData:
                        UpdateRingData(p_communityType);
                        break;

                    // These stages have no typed fields to derive here; their values stay in the
                    // attribute table only.
                    case GlobalConsts.eQueryStages.SetData:
                        break;
                    case GlobalConsts.eQueryStages.QueryAndSetData:
                        break;
                    case GlobalConsts.eQueryStages.AlarmQuery:
                        break;
                    case GlobalConsts.eQueryStages.AlarmHistoryQuery:
                        break;
                    case GlobalConsts.eQueryStages.RouterQuery:
                        break;
                    case GlobalConsts.eQueryStages.RSTEvaluationTestData:
                        break;
                    case GlobalConsts.eQueryStages.ETSIEvaluationTestData:
                        break;
                }
                // Returning from the try block still runs the finally block below.
                return;
            }
            catch (Exception ex)
            {
                // An exception stops the remaining parsers of this stage, so their fields keep the
                // values from the previous answer.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return;
            }
            finally
            {
                // MonitorQuery raises the device monitor update on every completion, including one
                // where a parser threw. This keeps listeners informed once per monitor answer.
                if (p_queryStage == GlobalConsts.eQueryStages.MonitorQuery)
                {
                    RaiseDeviceMonitorDataUpdated(p_communityType);
                }
            }
        }

        /// <summary>
        /// Calls the base version first, then fills the side's CSiteConfiguration from its
        /// attribute table. The object is created on first use and refilled on later calls rather
        /// than replaced, so a reference taken earlier sees the new values. A null attribute table
        /// returns before anything is touched.
        /// </summary>
        protected override void UpdateSiteConfigData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                base.UpdateSiteConfigData(p_communityType);
                Hashtable local_HT = null;
                CSiteConfiguration siteCfg = null;
                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    local_HT = m_localAttributesValues;
                    if (local_HT == null)
                        return;

                    if (m_localSiteConfig == null)
                        m_localSiteConfig = new CSiteConfiguration();
                    siteCfg = m_localSiteConfig;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                {
                    local_HT = m_remoteAttributesValues;
                    if (local_HT == null)
                        return;

                    if (m_remoteSiteConfig == null)
                        m_remoteSiteConfig = new CSiteConfiguration();
                    siteCfg = m_remoteSiteConfig;
                }

                // The system group and the time server of the side, as the configuration dialogs show them.
                siteCfg.SysName = Convert.ToString(local_HT[ATTR_SYS_NAME]);
                // Convert.ToString gives an empty string for a missing key, so these text fields
                // get "" rather than null when the device did not send them.
                siteCfg.SysContact = Convert.ToString(local_HT[ATTR_SYS_CONTACT]);
                siteCfg.SysDescription = Convert.ToString(local_HT[ATTR_SYS_DESCR]);
                siteCfg.NtpServerDt = Convert.ToString(local_HT[ATTR_NTP_SERVER_IP]);
                siteCfg.OffsetDt = Convert.ToString(local_HT[ATTR_NTP_OFFSET]);

                int agingTime;
                // An aging time that does not parse leaves the previous AgingTime in place; it is
                // not reset to -1 like the port states below.
                if (int.TryParse(local_HT[ATTR_IDU_AGING_TIME].ToString(), out agingTime))
                    siteCfg.AgingTime = agingTime;

                int numOfLanPorts;
                if (int.TryParse(local_HT[ATTR_INIT_NUM_OF_LAN_PORTS].ToString(), out numOfLanPorts))
                    siteCfg.NumOfLanPorts = numOfLanPorts;

                // The capacity of 4 is only an initial size; the loop adds one entry per port,
                // however many there are.
                Dictionary<int, SEthPortStates> ep_states = new Dictionary<int, SEthPortStates>(4);
                int ep_operState;
                int ep_adminState;
                int ep_failureAction;
                // Ports are numbered from 1, and each port's keys are the base name plus the port
                // number, such as ATTR_ETH_PORT_OPER_STATUS + 1. The count comes from
                // siteCfg.NumOfEthPorts, not from numOfLanPorts parsed above.
                for (int i = 1; i <= siteCfg.NumOfEthPorts; i++)
                {
                    SEthPortStates ep_state = new SEthPortStates();
                    // Each of the three states becomes -1 when its value does not parse, for
                    // example an empty string. Every port therefore gets an entry, with -1 marking
                    // any unknown field.
                    if (!int.TryParse(local_HT[ATTR_ETH_PORT_OPER_STATUS + i].ToString(), out ep_operState))
                        ep_operState = -1;

                    if (!int.TryParse(local_HT[ATTR_ETH_PORT_ADMIN_STATUS + i].ToString(), out ep_adminState))
                        ep_adminState = -1;

                    if (!int.TryParse(local_HT[ATTR_ETH_PORT_FAIL_ACTION + i].ToString(), out ep_failureAction))
                        ep_failureAction = -1;

                    ep_state.OperState = ep_operState;
                    ep_state.AdminState = ep_adminState;
                    ep_state.FailureAction = ep_failureAction;

                    ep_states.Add(i, ep_state);
                }

                // With no ports the new map stays empty and the previous EthPortStates is kept;
                // otherwise the whole map is replaced.
                if (ep_states.Count > 0)
                    siteCfg.EthPortStates = ep_states;

                int numOfExtAlarms;
                if (int.TryParse(local_HT[ATTR_EXT_ALARM_COUNT].ToString(), out numOfExtAlarms))
                    siteCfg.NumOfExtAlarms = numOfExtAlarms;

                // Exactly four external alarm inputs are read, numbered 1 to 4, whatever
                // NumOfExtAlarms holds.
                Dictionary<int, SExtAlarmsInStates> otherAlarms_States = new Dictionary<int, SExtAlarmsInStates>(4);
                SExtAlarmsInStates oa_state;
                for (int i = 1; i <= 4; i++)
                {
                    oa_state = new SExtAlarmsInStates();
                    // An empty alarm text leaves InpuText at its default value.
                    if (!String.IsNullOrEmpty(local_HT[ATTR_EXT_ALARM_TEXT + i].ToString()))
                        oa_state.InpuText = local_HT[ATTR_EXT_ALARM_TEXT + i].ToString();

                    // TryParse writes straight into the entry's field; a value that does not parse
                    // is replaced with -1, and the same holds for Status below.
                    if (!int.TryParse(local_HT[ATTR_EXT_ALARM_ADMIN_STATE + i].ToString(), out oa_state.AdminState))
                        oa_state.AdminState = -1;

                    if (!int.TryParse(local_HT[ATTR_EXT_ALARM_STATUS + i].ToString(), out oa_state.Status))
                        oa_state.Status = -1;

                    otherAlarms_States.Add(i, oa_state);
                }

                // The loop always adds four entries, so the alarm map is replaced on every run
                // that gets this far.
                if (otherAlarms_States.Count > 0)
                    siteCfg.ExtAlarmsInStates = otherAlarms_States;

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Rebuilds the side's list of enabled channel bandwidths. It also records the air
        /// frequency, resolution, minimum and maximum, the ACS flag for the current bandwidth and
        /// the general cookie. Each list item then gets either channel admin-state data or an
        /// occupied range, depending on the resolution. An empty list on a product that supports
        /// CBW calls HandleQueryFailure for the air stage.
        /// </summary>
        protected override void UpdateCBWValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CCBWItemWrapper cbwItemW = null;

                // Each bandwidth is checked against the site's current one, from its basic data (the
                // monitor's answer); read before an answer that carried it, the stage is read again, and
                // once more when that answer comes (BasicDataUpdated).
                bool l_isLocal = p_communityType == GlobalConsts.eCommunityType.LocalCommunity;
                CBasicDataObj l_basicData = l_isLocal ? m_localBasicDataSiteObj : m_remoteBasicDataSiteObj;
                // Missing basic data always blocks. An INIT_VALUE bandwidth blocks only when the
                // product supports CBW; for other products the parse goes on with that value.
                if (l_basicData == null || (l_basicData.CBWObj.AttrValue == GlobalConsts.INIT_VALUE && (l_isLocal ? m_localProductIDRef : m_remoteProductIDRef).CBWSupported))
                {
                    HandleQueryFailure(GlobalConsts.eQueryStages.AirQuery, l_isLocal);
                    return;
                }

                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)//Local eCommunityType
                {
                    if (m_localAttributesValues != null)
                    {
                        // Each frequency field changes only when its key exists and holds a
                        // number; otherwise the value from the previous answer stays.
                        if (m_localAttributesValues.Contains(ATTR_AIR_FREQUENCY) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_AIR_FREQUENCY]))
                            m_localAirFrequency = Convert.ToInt32(m_localAttributesValues[ATTR_AIR_FREQUENCY]);

                        if (m_localAttributesValues.Contains(ATTR_AIR_FREQUENCY_RESOLUTION) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_AIR_FREQUENCY_RESOLUTION]))
                            m_localAirFrequencyResolution = Convert.ToInt32(m_localAttributesValues[ATTR_AIR_FREQUENCY_RESOLUTION]);

                        if (m_localAttributesValues.Contains(ATTR_AIR_MIN_FREQUENCY) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_AIR_MIN_FREQUENCY]))
                            m_localAirMinFrequency = Convert.ToInt32(m_localAttributesValues[ATTR_AIR_MIN_FREQUENCY]);

                        if (m_localAttributesValues.Contains(ATTR_AIR_MAX_FREQUENCY) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_AIR_MAX_FREQUENCY]))
                            m_localAirMaxFrequency = Convert.ToInt32(m_localAttributesValues[ATTR_AIR_MAX_FREQUENCY]);


                        // The same list object is cleared and refilled rather than replaced, so
                        // anyone holding it sees it emptied and then rebuilt.
                        if (m_localAvailableChannelBandwidths == null)
                            m_localAvailableChannelBandwidths = new List<CCBWItemWrapper>();
                        else
                            m_localAvailableChannelBandwidths.Clear();

                        // Bandwidth indices run from 1 to the size of m_CBWIndexValueMappingTable,
                        // and the key for each is ATTR_AVAILABLE_CHANNEL_BANDWIDTH + i. A
                        // non-numeric value, such as an empty string, skips that index.
                        for (int i = 1; i <= m_CBWIndexValueMappingTable.Count; i++)
                        {
                            if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_AVAILABLE_CHANNEL_BANDWIDTH + i]))
                            {
                                // The device's numeric state is turned into an eCBWACSStates value
                                // through m_CBWStateMappingTable. Only the two enabled states add
                                // a bandwidth to the list.
                                GlobalConsts.eCBWACSStates local_cbwState = m_CBWStateMappingTable[Convert.ToInt32(m_localAttributesValues[ATTR_AVAILABLE_CHANNEL_BANDWIDTH + i])];
                                if (local_cbwState == GlobalConsts.eCBWACSStates.ENABLED_NO_ACS || local_cbwState == GlobalConsts.eCBWACSStates.ENABLED_ACS_SUPPORTED)
                                {

                                    // The index is turned into a bandwidth value through
                                    // m_CBWIndexValueMappingTable. The index itself is kept as
                                    // well, because the admin-state key below is built from it.
                                    int local_cbwValue = m_CBWIndexValueMappingTable[i];
                                    int local_cbwIndex = i;

                                    cbwItemW = CreateCbwObject(local_cbwValue, local_cbwState, local_cbwIndex,
                                                                                    GlobalConsts.eCommunityType.LocalCommunity);

                                    m_localAvailableChannelBandwidths.Add(cbwItemW);

                                    // The current bandwidth in basic data is stored scaled by
                                    // CBW_FORMAT_MULT, so the table value is scaled before
                                    // comparing. The ACS flag follows the state of the bandwidth
                                    // that matches; if none matches, the flag keeps its old value.
                                    if (m_localBasicDataSiteObj.CBWObj.AttrValue == local_cbwValue * CBW_FORMAT_MULT)//*1000
                                    {
                                        if (local_cbwState == GlobalConsts.eCBWACSStates.ENABLED_ACS_SUPPORTED)
                                            m_localACSEnabled = true;
                                        else
                                            m_localACSEnabled = false;
                                    }

                                    // A non-empty admin-state string with a resolution of 100 or
                                    // less builds per-channel admin data from that string, the
                                    // minimum frequency and the resolution. An empty string, or
                                    // for example a resolution of 250, builds an occupied range
                                    // from the minimum and maximum instead.
                                    if (cbwItemW != null && !m_localAttributesValues[ATTR_CHANNELS_FREQ_ADMIN_STATE + local_cbwIndex].ToString().Equals("")
                                        && m_localAirFrequencyResolution <= 100)
                                        cbwItemW.InitChannelsAdminStateData(m_localAttributesValues[ATTR_CHANNELS_FREQ_ADMIN_STATE + local_cbwIndex].ToString(),
                                                                            m_localAirMinFrequency,
                                                                            m_localAirFrequencyResolution);

                                    else if (cbwItemW != null)
                                        cbwItemW.BuildOccupiedBwRangeForHR(m_localAirMinFrequency, m_localAirMaxFrequency);
                                }
                            }
                        }

                        // The cookie is stored as text only when its key is present and not null;
                        // otherwise the previous cookie stays.
                        if (m_localAttributesValues.Contains(ATTR_GENERAL_COOKIE) && m_localAttributesValues[ATTR_GENERAL_COOKIE] != null)
                            m_localGeneralCookie = m_localAttributesValues[ATTR_GENERAL_COOKIE].ToString();
                    }

                    // An empty list on a product that supports CBW calls failure handling for the
                    // air stage. If the attribute table and the list are both null, this check is
                    // skipped.
                    if (m_localProductIDRef.CBWSupported && m_localAvailableChannelBandwidths != null && m_localAvailableChannelBandwidths.Count == 0)
                    {
                        GlobalMethods.Log("[updateCBWValues][Local] found problem with the Available Channels Bandwidth, going to fix it...");
                        HandleQueryFailure(GlobalConsts.eQueryStages.AirQuery, true);
                    }
                    GlobalMethods.Log("CBW values updated... " + p_communityType);


                    // A resolution above 100 also passes the minimum, maximum and resolution to
                    // BRSObj. This runs even with a null attribute table, using the frequency
                    // fields from an earlier answer.
                    if (m_localAirFrequencyResolution > 100)
                        BRSObj.UpdateObjData(m_localAirMinFrequency, m_localAirMaxFrequency, m_localAirFrequencyResolution);
                }

                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)//Remote eCommunityType
                {
                    // The remote side follows the local steps, with one addition below for a
                    // remote list that ends up empty.
                    if (m_remoteAttributesValues != null)
                    {
                        if (m_remoteAttributesValues.Contains(ATTR_AIR_FREQUENCY) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_AIR_FREQUENCY]))
                            m_remoteAirFrequency = Convert.ToInt32(m_remoteAttributesValues[ATTR_AIR_FREQUENCY]);

                        if (m_remoteAttributesValues.Contains(ATTR_AIR_FREQUENCY_RESOLUTION) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_AIR_FREQUENCY_RESOLUTION]))
                            m_remoteAirFrequencyResolution = Convert.ToInt32(m_remoteAttributesValues[ATTR_AIR_FREQUENCY_RESOLUTION]);

                        if (m_remoteAttributesValues.Contains(ATTR_AIR_MIN_FREQUENCY) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_AIR_MIN_FREQUENCY]))
                            m_remoteAirMinFrequency = Convert.ToInt32(m_remoteAttributesValues[ATTR_AIR_MIN_FREQUENCY]);

                        if (m_remoteAttributesValues.Contains(ATTR_AIR_MAX_FREQUENCY) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_AIR_MAX_FREQUENCY]))
                            m_remoteAirMaxFrequency = Convert.ToInt32(m_remoteAttributesValues[ATTR_AIR_MAX_FREQUENCY]);


                        if (m_remoteAvailableChannelBandwidths == null)
                            m_remoteAvailableChannelBandwidths = new List<CCBWItemWrapper>();
                        else
                            m_remoteAvailableChannelBandwidths.Clear();

                        for (int i = 1; i <= m_CBWIndexValueMappingTable.Count; i++)
                        {
                            if (GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_AVAILABLE_CHANNEL_BANDWIDTH + i]))
                            {
                                GlobalConsts.eCBWACSStates cbw_state = m_CBWStateMappingTable[Convert.ToInt32(m_remoteAttributesValues[ATTR_AVAILABLE_CHANNEL_BANDWIDTH + i])];
                                if (cbw_state == GlobalConsts.eCBWACSStates.ENABLED_NO_ACS || cbw_state == GlobalConsts.eCBWACSStates.ENABLED_ACS_SUPPORTED)
                                {

                                    int cbw_value = m_CBWIndexValueMappingTable[i];
                                    int cbw_index = i;

                                    cbwItemW = CreateCbwObject(cbw_value, cbw_state, cbw_index,
                                                                                    GlobalConsts.eCommunityType.RemoteCommunity);

                                    m_remoteAvailableChannelBandwidths.Add(cbwItemW);

                                    // The remote ACS flag follows the state of the bandwidth that
                                    // equals the remote current bandwidth once both are scaled
                                    // alike.
                                    if (m_remoteBasicDataSiteObj.CBWObj.AttrValue == cbw_value * CBW_FORMAT_MULT)//*1000
                                    {
                                        if (cbw_state == GlobalConsts.eCBWACSStates.ENABLED_ACS_SUPPORTED)
                                            m_remoteACSEnabled = true;
                                        else
                                            m_remoteACSEnabled = false;
                                    }

                                    if (cbwItemW != null && !m_remoteAttributesValues[ATTR_CHANNELS_FREQ_ADMIN_STATE + cbw_index].ToString().Equals("")
                                        && m_remoteAirFrequencyResolution <= 100)
                                        cbwItemW.InitChannelsAdminStateData(m_remoteAttributesValues[ATTR_CHANNELS_FREQ_ADMIN_STATE + cbw_index].ToString(),
                                                                            m_remoteAirMinFrequency,
                                                                            m_remoteAirFrequencyResolution);
                                    else if (cbwItemW != null)
                                        cbwItemW.BuildOccupiedBwRangeForHR(m_remoteAirMinFrequency, m_remoteAirMaxFrequency);
                                }
                            }

                        }

                        if (m_remoteAttributesValues.Contains(ATTR_GENERAL_COOKIE) && m_remoteAttributesValues[ATTR_GENERAL_COOKIE] != null)
                            m_remoteGeneralCookie = m_remoteAttributesValues[ATTR_GENERAL_COOKIE].ToString();

                        // Only on the remote side: when no bandwidth is enabled, the ACS flag
                        // comes from ATTR_ACS_STATE instead. A value of 1 sets it and any other
                        // number clears it; a missing or non-numeric value leaves it as it was.
                        if (m_remoteAvailableChannelBandwidths.Count == 0 && !m_remoteAttributesValues[ATTR_ACS_STATE].ToString().Equals("")
                            && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_ACS_STATE]))
                        {
                            if (Convert.ToInt32(m_remoteAttributesValues[ATTR_ACS_STATE]) == 1)
                                m_remoteACSEnabled = true;
                            else
                                m_remoteACSEnabled = false;
                        }
                    }

                    // As on the local side, a remote product that supports CBW but has an empty
                    // list calls failure handling for the air stage, here with false for the
                    // remote side.
                    if (m_remoteProductIDRef.CBWSupported && m_remoteAvailableChannelBandwidths != null && m_remoteAvailableChannelBandwidths.Count == 0)
                    {
                        GlobalMethods.Log("[updateCBWValues][Remote] found problem with the Available Channels Bandwidth, going to fix it...");

                        HandleQueryFailure(GlobalConsts.eQueryStages.AirQuery, false);
                    }
                    GlobalMethods.Log("CBW values updated... " + p_communityType);
                    
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Refreshes a side's TX power limits and settings. The max-power map is emptied or
        /// created, then SetMaxTxPowerValues runs for the same side, and after that the minimum,
        /// current value and enabled flag are read.
        /// </summary>
        protected void UpdateTxPowerValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {

                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    if (m_localAttributesValues != null)
                    {
                        // The map is emptied or created right before SetMaxTxPowerValues, so each
                        // read starts from an empty map; the same object is reused when it already
                        // exists.
                        if (m_localMaxTXPowerValues == null)
                            m_localMaxTXPowerValues = new Dictionary<int, int>();
                        else
                            m_localMaxTXPowerValues.Clear();

                        SetMaxTxPowerValues(p_communityType);

                        // The minimum power changes only when its value is numeric; otherwise the
                        // earlier minimum stays.
                        if (m_localAttributesValues.Contains(ATTR_MIN_TX_POWER) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_MIN_TX_POWER]))
                            m_localMinTxPowerValue = Convert.ToInt32(m_localAttributesValues[ATTR_MIN_TX_POWER]);

                        if (m_localAttributesValues.Contains(ATTR_TX_POWER_VALUE))
                        {
                            // A present but non-numeric power value, such as an empty string, sets
                            // -50; a missing key leaves the previous value.
                            if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_TX_POWER_VALUE]))
                                m_localTxPowerValue = Convert.ToInt32(m_localAttributesValues[ATTR_TX_POWER_VALUE]);
                            else
                                m_localTxPowerValue = -50;
                        }

                        if (m_localAttributesValues.Contains(ATTR_TX_POWER_ENABLED) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_TX_POWER_ENABLED]))
                        {
                            // Only "1" and "2" change the flag, to true and false; any other
                            // numeric text, such as "3", leaves it unchanged.
                            if (Convert.ToString(m_localAttributesValues[ATTR_TX_POWER_ENABLED]) == "1")
                                m_localTxPowerEnabled = true;
                            else if (Convert.ToString(m_localAttributesValues[ATTR_TX_POWER_ENABLED]) == "2")
                                m_localTxPowerEnabled = false;
                        }
                    }
                }

                // This is a separate check rather than an else branch, but one call still matches
                // at most one side.
                if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                {
                    if (m_remoteAttributesValues != null)
                    {
                        if (m_remoteMaxTXPowerValues == null)
                            m_remoteMaxTXPowerValues = new Dictionary<int, int>();
                        else
                            m_remoteMaxTXPowerValues.Clear();

                        SetMaxTxPowerValues(p_communityType);

                        if (m_remoteAttributesValues.Contains(ATTR_MIN_TX_POWER) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_MIN_TX_POWER]))
                            m_remoteMinTxPowerValue = Convert.ToInt32(m_remoteAttributesValues[ATTR_MIN_TX_POWER]);

                        if (m_remoteAttributesValues.Contains(ATTR_TX_POWER_VALUE))
                        {
                            if (GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_TX_POWER_VALUE]))
                                m_remoteTxPowerValue = Convert.ToInt32(m_remoteAttributesValues[ATTR_TX_POWER_VALUE]);
                            else
                                m_remoteTxPowerValue = -50;
                        }

                        if (m_remoteAttributesValues.Contains(ATTR_TX_POWER_ENABLED) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_TX_POWER_ENABLED]))
                        {
                            if (Convert.ToString(m_remoteAttributesValues[ATTR_TX_POWER_ENABLED]) == "1")
                                m_remoteTxPowerEnabled = true;
                            else if (Convert.ToString(m_remoteAttributesValues[ATTR_TX_POWER_ENABLED]) == "2")
                                m_remoteTxPowerEnabled = false;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads the side's link distance as an integer; a missing or non-numeric value leaves the
        /// previous distance in place.
        /// </summary>
        private void UpdateLinkDistance(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    if (m_localAttributesValues != null
                        && m_localAttributesValues.Contains(ATTR_LINK_DISTANCE)
                        && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_LINK_DISTANCE]))
                    {
                        m_localLinkDistance = Convert.ToInt32(m_localAttributesValues[ATTR_LINK_DISTANCE]);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                {
                    if (m_remoteAttributesValues != null
                        && m_remoteAttributesValues.Contains(ATTR_LINK_DISTANCE)
                        && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_LINK_DISTANCE]))
                    {
                        m_remoteLinkDistance = Convert.ToInt32(m_remoteAttributesValues[ATTR_LINK_DISTANCE]);
                    }
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Both sides share the single m_desiredTrunks field, and only the master side may write
        /// it. For example, with m_masterCommunityType set to remote, a local call changes nothing.
        /// </summary>
        private void UpdateDesiredTrunks(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity 
                    && p_communityType == m_masterCommunityType)
                {
                    // The value is taken only when present and numeric; otherwise m_desiredTrunks
                    // keeps its previous value.
                    if (m_localAttributesValues.Contains(ATTR_IDU_DESIRED_TRUNKS)
                        && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_IDU_DESIRED_TRUNKS]))
                    {
                        m_desiredTrunks = Convert.ToInt32(m_localAttributesValues[ATTR_IDU_DESIRED_TRUNKS]);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity 
                    && p_communityType == m_masterCommunityType)
                {
                    if (m_remoteAttributesValues.Contains(ATTR_IDU_DESIRED_TRUNKS)
                        && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_IDU_DESIRED_TRUNKS]))
                    {
                        m_desiredTrunks = Convert.ToInt32(m_remoteAttributesValues[ATTR_IDU_DESIRED_TRUNKS]);
                    }
                }

            }
            catch (Exception ex)
            {
                // Any exception while reading the trunks is logged, and the trunk count stays as
                // it was.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

    }

}
