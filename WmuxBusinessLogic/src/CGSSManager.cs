/*
 * Manages one locally reachable timing/GPS unit over SNMP-style queries, turning replies into GPS
 * time, position, satellite count, TX phase, HSS pulse status, ATDD ratios and link status. The
 * constructor builds the state machine and the mapping, monitor and attribute tables, then
 * subscribes to the adapter's response events. A reply flows through BLAsynchronizedResponse into
 * AnalyzeQueryResults, which writes each value into m_localAttributesValues by attribute name. On
 * the last packet of a stage, UpdateInternalData runs the stage's Update methods to parse that
 * table into fields and shared objects. Status changes go to CGSSStateMachine through SendEvent.
 * Remote-community paths mostly return early or report false.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using WmuxDALImpl;
using WmuxDALIntefaces;
using WmuxCommonCS;

using System.Collections;
using WmuxDALCommon;
using System.Globalization;


namespace WmuxBusinessLogic
{
    public class CGSSManager : CDeviceManagerBase
    {		
        #region Protected Consts

        /// <summary>
        /// Attribute names used as keys in m_localAttributesValues and in the monitor OID table;
        /// UpdateBasicDataValues reads all six after each monitor query.
        /// </summary>
        protected const string ATTR_GSS_TIME = "winlink1000OduAirHssTime";
        protected const string ATTR_GSS_LATITUDE = "winlink1000OduAirHssLatitude";
        protected const string ATTR_GSS_LONGITUDE = "winlink1000OduAirHssLongitude";
        protected const string ATTR_GSS_ALTITUDE = "winlink1000OduAirHssAltitude";
        protected const string ATTR_GSS_NUM_OF_SATELLITES = "winlink1000OduAirHssNumSatellites";
        protected const string ATTR_GSS_RFP_PHASE = "winlink1000OduAirHssRfpPhase";
        
        #endregion

        #region Private Consts

        /// <summary>
        /// Code point 176 is the degree sign, placed after the whole degrees by ConvertGSSLocation.
        /// </summary>
        private const Char DEGREES_CHAR = (Char)176;

        #endregion

        #region Private Fields

        /// <summary>
        /// Set once Dispose has run, so a second Dispose call returns at once.
        /// </summary>
        private bool m_disposed;

        /// <summary>
        /// Stays NotInitialized until a numeric external-pulses status arrives in
        /// UpdateBasicDataValues; it then picks the link status reported for the site.
        /// </summary>
        private GlobalConsts.eHSSExtPulsesDetectionStatus m_GSS_Status = GlobalConsts.eHSSExtPulsesDetectionStatus.NotInitialized;
        
        public GlobalConsts.eHSSExtPulsesDetectionStatus GSS_Status { get { return m_GSS_Status; } }

        /// <summary>
        /// Last link status fed to BasicValueWrapper.IsValueChanged in UpdateBasicDataValues; it
        /// starts at -1 and drives the LinkStatusChanged event.
        /// </summary>
        private ValueWrapperInt m_linkStatus = new ValueWrapperInt(-1, true);

        /// <summary>
        /// Time of day taken from the HHmmss part of the GPS time attribute, e.g. "12:34:56"; null
        /// until the first monitor update.
        /// </summary>
        private string m_gpsTime;
        public string GPSTime { get { return m_gpsTime; } }

        /// <summary>
        /// Raw latitude text, replaced by ConvertGSSLocation output whenever the text parses as a
        /// double.
        /// </summary>
        private string m_Latitude;
        public string Latitude { get { return m_Latitude; } }

        /// <summary>
        /// Raw longitude text, converted in the same way as the latitude, with E or W as its
        /// direction.
        /// </summary>
        private string m_Longitude;
        public string Longitude { get { return m_Longitude; } }

        private string m_Altitude;
        public string Altitude { get { return m_Altitude; } }

        /// <summary>
        /// Keeps its previous value whenever the satellites attribute is missing or not numeric.
        /// </summary>
        private int m_numOfSatellites;
        public int NumOfSatellites { get { return m_numOfSatellites; } }

       /// <summary>
       /// Set by casting the numeric RFP phase attribute; a non-numeric value leaves the previous
       /// phase.
       /// </summary>
       private GlobalConsts.eTxPhase m_txPhase;
        public GlobalConsts.eTxPhase TxPhase { get { return m_txPhase; } }

        #endregion

        #region Constructor

        /// <summary>
        /// The init calls run in a fixed order: the CBW mapping table must exist before
        /// UpdateCBWValues reads it, and the CBW index list from InitMIBIndicesArrays must exist
        /// before InitOIDMappingTable passes it into the CBW wrappers.
        /// </summary>
        public CGSSManager(ICommunicationAdapter p_BLNetwork)
            : base(p_BLNetwork)
        {
            // Any exception in construction is logged and swallowed, so the object is still
            // returned with whatever steps finished before the failure.
            try
            {
                m_stateMachine = new CGSSStateMachine(this);

                InitCBWMappingTable();
                InitMIBIndicesArrays();
                InitOIDMappingTable();
                InitOIDMonitorTable();
                InitAttributesValuesTable();

                // Fills the channel bandwidth list from the mapping table built a few lines above;
                // only the local community is handled.
                UpdateCBWValues(GlobalConsts.eCommunityType.LOCAL);

                EnableFirstAttributesSupport();

                // Subscribes to the adapter events; nothing is subscribed if the adapter reference
                // is null.
                AddHandlers();

                //for repair;
                m_localRepairQueue = new BLQueue<CBLQueryObj>();
                // Runs after the repair queue exists, because the queries loaded here are
                // presumably queued for later retries.
                LoadAllQueriesForRepair();
            }
			catch (Exception e)
            {
				ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        #endregion

        #region Protected Methods

        /// <summary>
        /// Four channel bandwidth indexes, 1 to 4, mapped by InitCBWMappingTable to 5, 10, 20 and
        /// 40; it also bounds the per-index ATDD attribute keys.
        /// </summary>
        private const int MAX_CBW_TABLE_INDEX = 4;
        /// <summary>
        /// The RFP table string must give exactly this many digits; any other count leaves the
        /// stored RFP table unchanged.
        /// </summary>
        private const int MAX_RFP_VALUES_NUMBER = 40;

        /// <summary>
        /// Returns true only for the three history event fields and IfIndex, the fields that
        /// InitOIDMappingTable maps with the history event index lists, not the basic index list.
        /// </summary>
        protected override bool IsSpecialAttributesIndicesCases(BLConsts.eObjFields p_key)
        {
            try
            {
                bool retVal = false;
                switch (p_key)
                {
                    case BLConsts.eObjFields.HistorySeverity:
                    case BLConsts.eObjFields.HistoryInterval:
                    case BLConsts.eObjFields.HistoryText:
                    case BLConsts.eObjFields.IfIndex:
                        retVal = true;
                        break;
                }
                return retVal;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        /// <summary>
        /// Nothing in the object data needs special handling for this device.
        /// </summary>
        protected override void SearchSpecialCases(ref ArrayList p_objData) { }

        #endregion

        #region CDeviceManagerBase Implementation

        /// <summary>
        /// Only the local site object exists; it is null until the first UpdateBasicDataValues call
        /// creates it.
        /// </summary>
        public override CBasicDataObj BasicDataObj
        {
            get
            {
                return m_localBasicDataSiteObj;
            }
        }

        /// <summary>
        /// Event that occurs when a BL Interrupt was initiated 	
        /// </summary>        
        /// <param name="p_BLInterruptType">BLInterrupt Type</param>
        /// <param name="p_data">data</param>
        /// <param name="p_communityType">Community type</param>
        public override void RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes p_BLInterruptType, object p_data, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Only history and details-update requests are acted on; every other interrupt
                // type is ignored with no log.
                switch (p_BLInterruptType)
                {
                    case GlobalConsts.eBLInterruptTypes.HISTORY_REQ:
                        RetrieveHistoryEventsCounter(p_communityType);
                        break;
                    case GlobalConsts.eBLInterruptTypes.UPDATE_DETAILS_PARAM_REQ:
                        RetrieveSiteConfigData(p_communityType);
                        break;


                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        private void RetrieveSiteConfigData(GlobalConsts.eCommunityType p_communityType)
        {
            // Schedules the AccessSiteParametersState query, whose reply later reaches
            // UpdateInternalData; the flag is true only for the local community.
            SetRepairItem(GlobalConsts.eQueryStages.AccessSiteParametersState, p_communityType == GlobalConsts.eCommunityType.LOCAL);

        }

        /// <summary>
        /// Schedules every stage in the local monitor stage list for the local community; remote
        /// monitoring is never requested here.
        /// </summary>
        protected override void RunMonitor()
        {
            try
            {

                foreach (GlobalConsts.eQueryStages queryStage in m_localMonitorQueryStages)
                {
                    SetRepairItem(queryStage, true);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        #endregion

        #region Protected Methods / Overriden

        /// <summary>
        /// No per-community MIB index refresh is needed; the CBW indices are fixed at 1 to 4 in
        /// InitMIBIndicesArrays.
        /// </summary>
        protected override void UpdateMIBIndicesArrays(GlobalConsts.eCommunityType p_communityType) { }

        /// <summary>
        /// No feature-activation check is done for this device.
        /// </summary>
        protected override void CheckFeatureActivationStatus(GlobalConsts.eCommunityType p_communityType) { }

        /// <summary>
        /// Rebuilds the local query stages only once, guarded by m_bLocalQueryStagesUpdated; later
        /// calls and remote calls do nothing.
        /// </summary>
        protected override void UpdateQueryStages(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool bRepair = true;
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    if (!m_bLocalQueryStagesUpdated)
                    {
                        // The list is cleared and holds only InitialConfiguration, so that stage
                        // alone is scheduled here.
                        m_localQueryStages.Clear();
                        m_localQueryStages.Add(GlobalConsts.eQueryStages.InitialConfiguration); 

                        foreach (GlobalConsts.eQueryStages queryStage in m_localQueryStages)
                        {
                            SetRepairItem(queryStage, bRepair, false);
                        }

                        m_bLocalQueryStagesUpdated = true;
                        GlobalMethods.Log("Local Query stages updated... ");
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Remote returns false without calling the base; local creates the GSS features object on
        /// first use and then defers to the base. If the base throws, the error is logged and true
        /// is returned.
        /// </summary>
        protected override bool UpdateSupportedFeaturesObj(GlobalConsts.eCommunityType p_communityType)
        {
            bool bRet = true;
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    if (m_localSupportedFeaturesObj == null)
                    {
                        m_localSupportedFeaturesObj = new CSupportedFeaturesGSS();
                    }
                }
                else
                {
                    return false;
                }

                bRet = base.UpdateSupportedFeaturesObj(p_communityType);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return bRet;
        }

        /// <summary>
        /// Returning null means no query stage is ever flagged as needing a data refresh.
        /// </summary>
        protected override List<GlobalConsts.eQueryStages> IsDataUpdateNeeded()
        {
            return null;
        }

        /// <summary>
        /// Clears the monitor data object if one was created; a null object is skipped.
        /// </summary>
        protected override void StopMonitoring()
        {
            try
            {
                if (m_localMonitorDataObj != null)
                {
                    m_localMonitorDataObj.ResetData();
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Chooses the parse steps for a finished query stage; stages not listed are ignored. Each
        /// step reads values that AnalyzeQueryResults has already written into the attribute table.
        /// </summary>
        protected override void UpdateInternalData(GlobalConsts.eQueryStages p_queryStage, GlobalConsts.eCommunityType p_communityType, GlobalConsts.eBusinessLogicTypes p_BLType)
        {
            try
            {
                switch (p_queryStage)
                {
                    case GlobalConsts.eQueryStages.AgentVersionQuery:
                        {
                            UpdateAgentVersionValues(p_communityType);

                            // Copies the product ID into the shared Link object once the agent
                            // version values are parsed.
                            Link.LocalProductId.ProductId = m_localProductID.AttrValue;

                            break;
                        }
                    case GlobalConsts.eQueryStages.MonitorQuery:
                        {
                            // Basic data runs first so the ATDD current value, GPS fields and link
                            // status are refreshed before the IP parameters.
                            UpdateBasicDataValues(p_communityType);

                            UpdateMonitorDataValues(p_communityType);
                            
                            UpdateIpParams(p_communityType);

                            GlobalMethods.Log("Monitor query updated..." + p_communityType);


                            break;
                        }
                    case GlobalConsts.eQueryStages.InitialConfiguration:
                        {
                            // Initial configuration parses community, system object ID, product
                            // name and reboot time, then the ODU values.
                            UpdateInitialQueryValues(p_communityType);

                            UpdateODUValues(p_communityType);									

                            GlobalMethods.Log("Init query updated..." + p_communityType);
                            break;
                        }
                    case GlobalConsts.eQueryStages.RecentEventsState:
                        {
                            UpdateHistoryEvents(p_communityType);
                            GlobalMethods.Log("Recent Events query updated..." + p_communityType);
                            break;
                        }
                    case GlobalConsts.eQueryStages.HistoryEventsCounter:
                        {
                            UpdateHistoryEventsCounter(p_communityType);
                            GlobalMethods.Log("Recent Events Counter query updated..." + p_communityType);
                            break;
                        }
                    case GlobalConsts.eQueryStages.AccessSiteParametersState:
                        {
                            // RFP table parsing runs before UpdateHSSValues, because
                            // UpdateHSSValues hands m_localRfpTable to the HSS state object; ATDD
                            // data follows.
                            UpdateVLANValues(p_communityType);									

                            UpdateSiteConfigData(p_communityType);

                            UpdateHSSRfpTableValues();

                            UpdateHSSValues();

                            UpdateAtddData();

                            UpdateTelnetProtocol();
                            break;
                        }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
            finally
            {
                if (p_queryStage == GlobalConsts.eQueryStages.MonitorQuery)
                {
                    RaiseDeviceMonitorDataUpdated(p_communityType);
                }
            }
        }
        /// <summary>
        /// Sets the local telnet flag: 1 turns it on, any other integer turns it off, and text that
        /// is not an integer leaves the flag unchanged.
        /// </summary>
        private void UpdateTelnetProtocol()
        {
            int temp;
            if (int.TryParse(m_localAttributesValues[ATTR_ODU_TELNET_ENABLE].ToString(), out temp))
            {
                if (temp == 1)
                {
                    m_localTelnetOn = true;
                }
                else
                {
                    m_localTelnetOn = false;
                }
            }
        }
        /// <summary>
        /// Reads values from the initial configuration query; a missing key leaves the stored
        /// value, while a null value becomes an empty string.
        /// </summary>
        protected override void UpdateInitialQueryValues(GlobalConsts.eCommunityType p_communityType)
        {
            double sysUpTimeInTics;   

            try
            {
                if (m_localAttributesValues.Contains(ATTR_INIT_READ_COMMUNITY))
                {
                    if (m_localAttributesValues[ATTR_INIT_READ_COMMUNITY] != null)
                    {
                        m_localReadCommunity = m_localAttributesValues[ATTR_INIT_READ_COMMUNITY].ToString();
                    }
                    else
                    {
                        m_localReadCommunity = "";
                    }
                }

                if (m_localAttributesValues.Contains(ATTR_SYS_OBJECT))
                {
                    if (m_localAttributesValues[ATTR_SYS_OBJECT] != null)
                    {
                        m_localSysObejctId = m_localAttributesValues[ATTR_SYS_OBJECT].ToString();
                    }
                    else
                    {
                        m_localSysObejctId = "";
                    }
                }

                // An empty product name is logged as an error and the previous name is kept; that
                // previous name is still written to Link below.
                if (!(m_localAttributesValues[ATTR_PRODUCT_NAME].ToString().Equals(string.Empty)))
                {
                    m_localProductName = m_localAttributesValues[ATTR_PRODUCT_NAME].ToString();
                }
                else
                {
                    ErrorLogger.addToLog("Empty ODU product name ", "Local ODU product name", LogLevel.LOG_LEVEL_ERROR);
                }

                Link.LocalProductId.ProductName = m_localProductName;

                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    // A numeric up-time is turned into a reboot time by
                    // GlobalMethods.CalcSysUpTime; a non-numeric value sets the reboot time to
                    // now.
                    if (m_localAttributesValues.Contains(ATTR_SYS_UP_TIME))
                    {
                        if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_SYS_UP_TIME]))
                        {
                            if (double.TryParse(m_localAttributesValues[ATTR_SYS_UP_TIME].ToString(), out sysUpTimeInTics))
                            {
                                m_localRebootTime = GlobalMethods.CalcSysUpTime(sysUpTimeInTics);
                            }
                        }
                        else
                        {
                            m_localRebootTime = System.DateTime.Now;
                        }
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                {
                    // The remote branch does the same work but reads the remote attribute table
                    // and sets m_remoteRebootTime.
                    if (m_remoteAttributesValues.Contains(ATTR_SYS_UP_TIME))
                    {
                        if (GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_SYS_UP_TIME]))
                        {
                            if (double.TryParse(m_remoteAttributesValues[ATTR_SYS_UP_TIME].ToString(), out sysUpTimeInTics))
                            {
                                m_remoteRebootTime = GlobalMethods.CalcSysUpTime(sysUpTimeInTics);
                            }
                        }
                        else
                        {
                            m_remoteRebootTime = System.DateTime.Now;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
				
		 /// <summary>
		 /// The remote target is always reported as not reachable, which keeps remote queries off
		 /// for this device.
		 /// </summary>
		 protected override bool IsRemoteTargetAccessible()
        {
            return false;
        }

        /// <summary>
        /// Every key added here starts as an empty string; AnalyzeQueryResults only overwrites keys
        /// that already exist, so an attribute not added here is dropped.
        /// </summary>
        protected override void InitAttributesValuesTable()
        {
            try
            {
                base.InitAttributesValuesTable();

                m_localAttributesValues.Add(ATTR_GSS_TIME, string.Empty);
                m_localAttributesValues.Add(ATTR_GSS_LATITUDE, string.Empty);
                m_localAttributesValues.Add(ATTR_GSS_LONGITUDE, string.Empty);
                m_localAttributesValues.Add(ATTR_GSS_ALTITUDE, string.Empty);
                m_localAttributesValues.Add(ATTR_GSS_RFP_PHASE, string.Empty);
                m_localAttributesValues.Add(ATTR_GSS_NUM_OF_SATELLITES, string.Empty);
                m_localAttributesValues.Add(ATTR_ODU_ATDD_DESIRED, string.Empty);
                m_localAttributesValues.Add(ATTR_ODU_ATDD_CURRENT, string.Empty);
                m_localAttributesValues.Add(ATTR_ODU_ATDD_MIN, string.Empty);
                m_localAttributesValues.Add(ATTR_ODU_ATDD_MAX, string.Empty);

                // Adds per-index keys by appending the index to the name, e.g.
                // ATTR_ODU_CBW_ATDD_MIN + 3 gives the key read back by UpdateAtddData for index 3.
                for (int i = 1; i <= MAX_CBW_TABLE_INDEX; i++)
                {
                    m_localAttributesValues.Add(ATTR_ODU_CBW_ATDD_MIN + i, string.Empty);
                    m_localAttributesValues.Add(ATTR_ODU_CBW_ATDD_MAX + i, string.Empty);
                }

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Empty hook; UpdateBasicDataValues calls it after the site object is updated.
        /// </summary>
        protected override void BasicDataUpdated(GlobalConsts.eCommunityType p_communityType)
        {
        }

        /// <summary>
        /// Monitor values are parsed in UpdateBasicDataValues instead, so this override does
        /// nothing.
        /// </summary>
        protected override void UpdateMonitorDataValues(GlobalConsts.eCommunityType p_communityType) { }

        /// <summary>
        /// Parses the monitor reply into the site object, the GSS fields, the ATDD current value
        /// and the link status, then sends state machine events.
        /// </summary>
        protected override void UpdateBasicDataValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Defaults are set before the community check; RFD stays -1 and the names stay
                // empty when their attributes are missing or not numeric.
                SBasicDataDetails basicDataDetails = default(SBasicDataDetails);
                basicDataDetails.LinkName = String.Empty;
                basicDataDetails.SSID = String.Empty;
                basicDataDetails.RFD = -1;
                basicDataDetails.SiteName = String.Empty;

                if (p_communityType != GlobalConsts.eCommunityType.LOCAL)
                {
                    return;
                }

                if (m_localAttributesValues == null)
                {
                    return;
                }

                if (m_localBasicDataSiteObj == null)
                {
                    m_localBasicDataSiteObj = new CBasicDataSite1000(true);
                }

                if (m_localAttributesValues.Contains(ATTR_BASIC_SITE_NAME))
                {
                    basicDataDetails.SiteName = m_localAttributesValues[ATTR_BASIC_SITE_NAME].ToString();
                }

                if (m_localAttributesValues.Contains(ATTR_BASIC_RFD) &&
                    GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_BASIC_RFD]))
                {
                    basicDataDetails.RFD = Convert.ToInt32(m_localAttributesValues[ATTR_BASIC_RFD]);
                }

                // There is no Contains check here; it relies on InitAttributesValuesTable having
                // added the ATDD current key.
                if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ODU_ATDD_CURRENT]))
                {
                    if (m_attdMasterObj == null)
                    {
                        m_attdMasterObj = new CAtddMasterObj();
                    }
                    m_attdMasterObj.SetCurrent = Convert.ToInt32(m_localAttributesValues[ATTR_ODU_ATDD_CURRENT]);
                }

                // Short-circuit evaluation means the set mode is only converted once the key
                // exists and is numeric; a changed value sends ReadOnlyStateChanged with the
                // community as its argument.
                if (m_localAttributesValues.Contains(ATTR_ODU_SET_MODE) &&
                    GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ODU_SET_MODE]) &&
                    BasicValueWrapper.IsValueChanged(m_localOduSetMode, Convert.ToInt32(m_localAttributesValues[ATTR_ODU_SET_MODE]))
                    )
                {
                    SendEvent(CGSSStateMachine.EventID.ReadOnlyStateChanged, p_communityType);
                }

                if (m_localAttributesValues.Contains(ATTR_HSS_EXT_PULSES_STATUS) && 
                    GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_HSS_EXT_PULSES_STATUS]))
                {
                    m_GSS_Status = (GlobalConsts.eHSSExtPulsesDetectionStatus)Convert.ToInt32(m_localAttributesValues[ATTR_HSS_EXT_PULSES_STATUS]);
                }


                // Maps pulse detection status to a link status: Armed, Detected and Acquired give
                // PartialUp, HoldOver1 and HoldOver2 give InSync, and any other status gives Down.
                GlobalConsts.eLinkStatus lStatus = GlobalConsts.eLinkStatus.Down;

                switch (m_GSS_Status)
                {                    
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.Armed:
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.Detected:
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.Acquired:
                        lStatus = GlobalConsts.eLinkStatus.PartialUp;
                        break;
						
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.HoldOver1:
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.HoldOver2:
                        lStatus = GlobalConsts.eLinkStatus.InSync;
                        break;                        
                }

                GlobalConsts.eLinkStatus oduStatus = GlobalConsts.eLinkStatus.Down;
                if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_BASIC_LINK_STATUS]))
                {
                    oduStatus = (GlobalConsts.eLinkStatus)Convert.ToInt32(m_localAttributesValues[ATTR_BASIC_LINK_STATUS]);
                }

                // An ODU link status of Up overrides the mapping from pulse status; any other ODU
                // status leaves the mapped value in place.
                if (oduStatus == GlobalConsts.eLinkStatus.Up)
                {
                    lStatus = GlobalConsts.eLinkStatus.Up;
                }

                if (m_localAttributesValues.Contains(ATTR_GSS_TIME))
                {
                    // Only the text before the first dot is parsed as HHmmss, e.g. "123456.00"
                    // gives "12:34:56". Text that fails to parse leaves newTime at its default,
                    // which shows "00:00:00".
                    string[] s = ((string)m_localAttributesValues[ATTR_GSS_TIME]).Split('.');
                    if (s.Length > 0)
                    {
                        DateTime newTime;
                        // AssumeUniversal with AdjustToUniversal keeps the parsed clock value in
                        // UTC with no shift to local time.
                        DateTime.TryParseExact(s[0], "HHmmss", null, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out newTime);
                        m_gpsTime = newTime.TimeOfDay.ToString();
                    }
                    else
                    {
                        m_gpsTime = (string)m_localAttributesValues[ATTR_GSS_TIME];
                    }
                }

                if (m_localAttributesValues.Contains(ATTR_GSS_LATITUDE))
                {
                    m_Latitude = (string)m_localAttributesValues[ATTR_GSS_LATITUDE];
                }

                if (m_localAttributesValues.Contains(ATTR_GSS_LONGITUDE))
                {
                    m_Longitude = (string)m_localAttributesValues[ATTR_GSS_LONGITUDE];                    
                }

                double temp;
                // Conversion needs the text to parse as a double in the current culture; otherwise
                // the raw text is kept as it is.
                if (double.TryParse(m_Latitude, out temp))
                {
                    m_Latitude = ConvertGSSLocation(temp, GlobalConsts.GSSLocationFormat, true);
                }

                if (double.TryParse(m_Longitude, out temp))
                {
                    m_Longitude = ConvertGSSLocation(temp, GlobalConsts.GSSLocationFormat, false);
                }

                if (m_localAttributesValues.Contains(ATTR_GSS_ALTITUDE))
                {
                    m_Altitude = (string)m_localAttributesValues[ATTR_GSS_ALTITUDE];
                }

                if (m_localAttributesValues.Contains(ATTR_GSS_NUM_OF_SATELLITES) &&
                    GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_GSS_NUM_OF_SATELLITES]))
                {
                    m_numOfSatellites = Convert.ToInt32(m_localAttributesValues[ATTR_GSS_NUM_OF_SATELLITES]);
                }

                if (m_localAttributesValues.Contains(ATTR_GSS_RFP_PHASE) &&
                    GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_GSS_RFP_PHASE]))
                {
                    m_txPhase = (GlobalConsts.eTxPhase)Convert.ToInt32(m_localAttributesValues[ATTR_GSS_RFP_PHASE]);
                }

                // The site object gets the derived link status with the details gathered above.
                m_localBasicDataSiteObj.UpdateData(lStatus, basicDataDetails, p_communityType);

            	BasicDataUpdated(p_communityType);

                // ConnectionOn is sent after every basic-data update; LinkStatusChanged is sent
                // only when the status differs from the stored one.
                SendEvent(CGSSStateMachine.EventID.ConnectionOn);
                if (BasicValueWrapper.IsValueChanged(m_linkStatus, (int)lStatus))
                {
                    GlobalMethods.Log("Status   " + m_linkStatus.AttrValue.ToString(), true);
                    SendEvent(CGSSStateMachine.EventID.LinkStatusChanged, p_communityType);
                }
                
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// The enum names are appended as the direction letter in degree-minute-second output.
        /// </summary>
        private enum eDirection { N, S, W, E }

        /// <summary>
        /// Formats a signed decimal-degree value for display. Degrees format returns the value with
        /// a degree sign; any other format gives degrees, minutes and seconds plus a direction.
        /// Errors are logged and yield an empty string.
        /// </summary>
        private string ConvertGSSLocation(double p_decimalDegrees, GlobalConsts.eGSSLocationFormat p_GSSLocationFormat, bool p_latitude)
        {
            try
            {
                string retValue = String.Empty;

                if (p_GSSLocationFormat == GlobalConsts.eGSSLocationFormat.Degrees)
                {
                    return p_decimalDegrees.ToString() + DEGREES_CHAR;
                }

                int iDeg, iMinutes;
                double dDeg, dSeconds;
                eDirection eDir;

                // Sign picks the direction: latitude 0 or above is N, below is S; longitude 0 or
                // above is E, below is W.
                if (p_latitude)
                {
                    if (p_decimalDegrees >= 0)
                    {
                        eDir = eDirection.N;
                    }
                    else
                    {
                        eDir = eDirection.S;
                    }
                }
                else
                {
                    if (p_decimalDegrees >= 0)
                    {
                        eDir = eDirection.E;
                    }
                    else
                    {
                        eDir = eDirection.W;
                    }
                }

                // The value is made positive once the direction is chosen, so the numbers below
                // carry no sign.
                if (p_decimalDegrees < 0) {p_decimalDegrees *= -1;}

                // Worked example for latitude 32.5125: iDeg is 32 and the fraction 0.5125 times 60
                // is 30.75, so iMinutes is 30. Then 0.75 times 60 is 45.00 seconds, giving
                // 32°30'45.00"N.
                iDeg = (int)p_decimalDegrees;
                dSeconds = p_decimalDegrees - iDeg;

                dSeconds *= 60;
                iMinutes = (int)dSeconds;
                dSeconds -= iMinutes;

                // dDeg holds seconds rounded to two places; the "00.00" format below pads them to
                // two integer digits.
                dDeg = Math.Round(dSeconds * 60, 2);

                return iDeg.ToString() + DEGREES_CHAR + iMinutes.ToString() + '\'' + dDeg.ToString("00.00") + '\"' + eDir.ToString();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return string.Empty;
            }
        }

        /// <summary>
        /// Refreshes the shared ATDD object from the site-parameters reply: overall minimum,
        /// maximum and desired ratio, then the per-bandwidth limits.
        /// </summary>
        private void UpdateAtddData()
        {
            try
            {
                int Min = 0;
                int Max = 0;
                int Current = 0;
                bool error = false;

                // The object is created before the null-table check, so AtddMasterObj is not null
                // after this runs.
                if (m_attdMasterObj == null)
                {
                    m_attdMasterObj = new CAtddMasterObj();
                }

                if (m_localAttributesValues == null)
                {
                    return;
                }

                if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ODU_ATDD_MIN]))
                {
                    Min = Convert.ToInt32(m_localAttributesValues[ATTR_ODU_ATDD_MIN]);
                }
                else { error = true; }

                if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ODU_ATDD_MAX]))
                {
                    Max = Convert.ToInt32(m_localAttributesValues[ATTR_ODU_ATDD_MAX]);
                }
                else { error = true; }

                if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ODU_ATDD_DESIRED]))
                {
                    Current = Convert.ToInt32(m_localAttributesValues[ATTR_ODU_ATDD_DESIRED]);
                }
                else { error = true; }

                // The overall values are applied only when minimum, maximum and desired are all
                // numeric and a current value has already come from a monitor update, i.e. Current
                // is not -1.
                if ((!error) && (m_attdMasterObj.Current != -1))
                {
                    m_attdMasterObj.UpdateData(m_attdMasterObj.Current, Current, Min, Max);
                }

                // The per-bandwidth list is cleared first, so an index whose minimum or maximum
                // fails to parse is simply missing afterwards.
                m_attdMasterObj.CbwTxRatioList.Clear();
                for (int i = 1; i <= MAX_CBW_TABLE_INDEX; i++)
                {
                    Min = 0;
                    Max = 0;

                    if (Int32.TryParse(m_localAttributesValues[ATTR_ODU_CBW_ATDD_MIN + i].ToString(), out Min))
                    {
                        if (Int32.TryParse(m_localAttributesValues[ATTR_ODU_CBW_ATDD_MAX + i].ToString(), out Max))
                        {
                            // The index is mapped to its bandwidth value, e.g. index 3 sets the
                            // limits for bandwidth 20.
                            m_attdMasterObj.SetMinMaxTxRatioForCbw(m_CBWIndexValueMappingTable[i], Min, Max);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Returns the shared ATDD object, which stays null until UpdateBasicDataValues or
        /// UpdateAtddData creates it.
        /// </summary>
        internal override WmuxDALCommon.CAtddMasterObj AtddMasterObj
        {
            get { return m_attdMasterObj; }
        }


        /// <summary>
        /// Updates or creates the local HSS state, but only when operating state, pulse status,
        /// pulse type and desired pulse type are all present and numeric; otherwise nothing
        /// changes, not even the RFP list.
        /// </summary>
        private void UpdateHSSValues()
        {
            try
            {
                int OperState = -1;
                int ExtPulsesStatus = -1;
                int PulseType = -1;
                int DesiredPulseType = -1;
                // These two values are never read from the device here and are always passed as
                // -1.
                int OscPwmWidthFinal = -1;
                int HwCapabilities = -1;

                bool isChanged = false;
                bool bError = false;

                if (m_localAttributesValues.Contains(ATTR_HSS_CURRENT_OPER_STATE) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_HSS_CURRENT_OPER_STATE]))
                {
                    OperState = Convert.ToInt32(m_localAttributesValues[ATTR_HSS_CURRENT_OPER_STATE]);
                }
                else
                {
                    bError = true;
                }

                if (m_localAttributesValues.Contains(ATTR_HSS_EXT_PULSES_STATUS) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_HSS_EXT_PULSES_STATUS]))
                {
                    ExtPulsesStatus = Convert.ToInt32(m_localAttributesValues[ATTR_HSS_EXT_PULSES_STATUS]);
                }
                else
                {
                    ExtPulsesStatus = -1;
                    bError = true;
                }

                if (m_localAttributesValues.Contains(ATTR_HSS_EXT_PULSE_TYPE) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_HSS_EXT_PULSE_TYPE]))
                {
                    PulseType = Convert.ToInt32(m_localAttributesValues[ATTR_HSS_EXT_PULSE_TYPE]);
                }
                else
                {
                    PulseType = -1;
                    bError = true;
                }

                if (m_localAttributesValues.Contains(ATTR_HSS_DESIRED_EXT_PULSE_TYPE) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_HSS_DESIRED_EXT_PULSE_TYPE]))
                {
                    DesiredPulseType = Convert.ToInt32(m_localAttributesValues[ATTR_HSS_DESIRED_EXT_PULSE_TYPE]);
                }
                else
                {
                    DesiredPulseType = -1;
                    bError = true;
                }

                if (!bError)
                {
                    // The first complete reply builds the HSS state object; later replies update
                    // it in place.
                    if (m_localHSSState != null)
                    {
                        m_localHSSState.UpdateData(OperState, OscPwmWidthFinal, HwCapabilities, ExtPulsesStatus, PulseType, DesiredPulseType, ref isChanged);
                    }
                    else
                    {
                        m_localHSSState = new CHSSState(OperState, OscPwmWidthFinal, HwCapabilities, ExtPulsesStatus, PulseType, DesiredPulseType);
                    }
                    // Passes whatever RFP table was last parsed in full, which may be from an
                    // earlier reply if the latest string was rejected.
                    m_localHSSState.UpdateRFPTableList(m_localRfpTable);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Parses the RFP table string into entries keyed by pulse type and bandwidth. The stored
        /// table is replaced only after all 40 values have been read.
        /// </summary>
        private void UpdateHSSRfpTableValues()
        {
            try
            {
                RFPTableValue readSettings = new RFPTableValue();
                SortedList<string, RFPTableValue> m_localRfpTableTemp = new SortedList<string, RFPTableValue>();
                string rfpSettings = string.Empty;
                string key = string.Empty;
                rfpSettings = m_localAttributesValues[ATTR_HSS_RFP_TABLE_STR].ToString();
                if (!string.IsNullOrEmpty(rfpSettings))
                {
                    int Index = 0;
                    IEnumerator<char> stateEnum = rfpSettings.GetEnumerator();
                    SortedList<int,GlobalConsts.eRFPStateGSS> one2Forty = new SortedList<int,GlobalConsts.eRFPStateGSS>();
                    // Every character other than a comma is read as one digit, e.g. "1,0,2" gives
                    // entries 1, 0 and 2 at positions 1, 2 and 3; a non-digit character throws and
                    // the old table is kept.
                    while (stateEnum.MoveNext())
                    {
                        if (!stateEnum.Current.Equals(','))
                        {
                            Index++;
                            one2Forty.Add(Index, (GlobalConsts.eRFPStateGSS)(int)(Double.Parse(stateEnum.Current.ToString())));
                        }
                    }
                    if (one2Forty.Count == MAX_RFP_VALUES_NUMBER)
                    {
                        int step = 0;
                        // The 40 values form five rows of eight, and each row holds four pairs.
                        // Group i starts at position 1, 3, 5 or 7 and is labelled with bandwidth
                        // 5, 10, 20 or 40.
                        for (int i = 0; i < 4; i++)
                        {
                            switch (i)
                            {
                                case 0:
                                    Index = 1;
                                    step = 5;
                                    break;
                                case 1:
                                    Index = 3;
                                    step = 10;
                                    break;
                                case 2:
                                    Index = 5;
                                    step = 20;
                                    break;
                                case 3:
                                    Index = 7;
                                    // The last group uses MAX_RFP_VALUES_NUMBER as its label,
                                    // which is 40, the same as the fourth CBW value.
                                    step = MAX_RFP_VALUES_NUMBER;
                                    break;
                                default:
                                    break;
                            }
                            for (int j = 0; j < 5; j++)
                            {
                                // Each entry takes the second value of its pair first, e.g. group
                                // 0 row 0 reads positions 2 and 1; the last read, group 3 row 4,
                                // reads positions 40 and 39.
                                readSettings = new RFPTableValue(one2Forty[Index+1],one2Forty[Index]);
                                // The key is the name of pulse type j + 2 followed by the
                                // bandwidth label, so the five rows use pulse type values 2 to 6.
                                key = ((GlobalConsts.eHSSExtPulseTypes)(j + 2)).ToString() + step.ToString();
                                m_localRfpTableTemp.Add(key, readSettings);
                                Index += 8;
                            }
                        }
                        // The table is swapped in as a whole, so readers never see a half-filled
                        // table.
                        m_localRfpTable = m_localRfpTableTemp;
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        protected override void InitQueryStages()
        {
            // Defers to the base overload with true; ConnectionOn calls this each time a
            // connection comes up.
            base.InitQueryStages(true);
        }    
       
        /// <summary>
        /// Rebuilds the local bandwidth list from the mapping table, e.g. four items with values 5,
        /// 10, 20 and 40 at indexes 1 to 4, all ENABLED.
        /// </summary>
        protected override void UpdateCBWValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CCBWItemWrapper temp = null;
                int val = 0;

                if (p_communityType != GlobalConsts.eCommunityType.LOCAL)
                {
                    return;
                }

                if (m_localAttributesValues == null)
                {
                    return;
                }

                // The list is reused when it exists, so each call fully replaces its contents
                // rather than adding to them.
                if (m_localAvailableChannelBandwidths == null)
                {
                    m_localAvailableChannelBandwidths = new List<CCBWItemWrapper>();
                }
                else
                {
                    m_localAvailableChannelBandwidths.Clear();
                }

                for (int i = 1; i <= m_CBWIndexValueMappingTable.Count; i++)
                {
                    val = m_CBWIndexValueMappingTable[i];
                    temp = CreateCbwObject(val, GlobalConsts.eCBWACSStates.ENABLED, i, p_communityType);
                    m_localAvailableChannelBandwidths.Add(temp);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// The community argument is ignored; every item is a CCBWItemWrapper1000.
        /// </summary>
        protected override CCBWItemWrapper CreateCbwObject(int p_value, GlobalConsts.eCBWACSStates p_state, int p_cbwIndex, GlobalConsts.eCommunityType p_communityType)
        {
            return new CCBWItemWrapper1000(p_value, p_state, p_cbwIndex);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Each handler added here has a matching removal in RemoveHandlers; removal with a new
        /// delegate works because delegates with the same target and method compare equal.
        /// </summary>
        private void AddHandlers()
        {
            try
            {
                if (m_BL_CLAdapterRef != null)
                {
                    m_BL_CLAdapterRef.BLAsynchronizedResponse += new EventHandler<ResponseEventArgs>(BLAsynchronizedResponse);
                    m_BL_CLAdapterRef.BLMajorFailure += new EventHandler<MajorFailureEventArgs>(m_BLNetwork_BLMajorFailure);
                    m_BL_CLAdapterRef.BLNoResponse += new EventHandler<NoResponseEventArgs>(BLNoResponseHanlder);
                    m_BL_CLAdapterRef.TableAsynchResponse += new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(TableAsynchResponse);
                }
            }
			catch (Exception e)
            {
				ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Only interface table replies are handled; after the interface table is stored, the
        /// recent events stage is scheduled, so events are fetched after interfaces.
        /// </summary>
        void TableAsynchResponse(object sender, ResponseTableEventArgs<Dictionary<int, SNMPVariables>> e)
        {
            if (e.QueryStage == GlobalConsts.eQueryStages.InterfaceTableQuery)
            {
                UpdateInterfacesTable(e.Community, e.MessageData);
                SetRepairItem(GlobalConsts.eQueryStages.RecentEventsState, e.Community == GlobalConsts.eCommunityType.LOCAL);
                
      
            }
        }

        /// <summary>
        /// Calls the base first, then detaches the four handlers added in AddHandlers; skipped when
        /// the adapter is null.
        /// </summary>
        protected override void RemoveHandlers()
        {
            try
            {
                base.RemoveHandlers();
                if (m_BL_CLAdapterRef != null)
                {
                    m_BL_CLAdapterRef.BLAsynchronizedResponse -= new EventHandler<ResponseEventArgs>(BLAsynchronizedResponse);
                    m_BL_CLAdapterRef.BLMajorFailure -= new EventHandler<MajorFailureEventArgs>(m_BLNetwork_BLMajorFailure);
                    m_BL_CLAdapterRef.BLNoResponse -= new EventHandler<NoResponseEventArgs>(BLNoResponseHanlder);
                    m_BL_CLAdapterRef.TableAsynchResponse -= new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(TableAsynchResponse);
                   
                }
            }
			catch (Exception e)
            {
				ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Links object fields to the query stage that fetches them and the attribute name the
        /// reply uses. The loop sets Mask to 1 only on the entries added by the base.
        /// </summary>
        protected override void InitOIDMappingTable()
        {
            try
            {
                base.InitOIDMappingTable();

                foreach (BLConsts.eObjFields field in m_OIDMappingTable.Keys)
                {
                    m_OIDMappingTable[field].Mask = 1;
                }

                // These three fields are fetched during InitialConfiguration using the basic index
                // list.
                m_OIDMappingTable.Add(BLConsts.eObjFields.LinkStatusAttr, new AttributeWrapper(GlobalConsts.eQueryStages.InitialConfiguration, ATTR_BASIC_LINK_STATUS, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.SerialNumber, new AttributeWrapper(GlobalConsts.eQueryStages.InitialConfiguration, ATTR_ODU_SERIAL_NUMBER, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.ODUProductName, new AttributeWrapper(GlobalConsts.eQueryStages.InitialConfiguration, ATTR_PRODUCT_NAME, m_BasicMIBAttrIndices, null, 1));


                m_OIDMappingTable.Add(BLConsts.eObjFields.HistoryEventsCounter, new AttributeWrapper(GlobalConsts.eQueryStages.HistoryEventsCounter, ATTR_HISTORY_EVENTS_COUNTER, m_BasicMIBAttrIndices, null, 1));

                // History fields use separate local and remote index lists; these are the fields
                // for which IsSpecialAttributesIndicesCases returns true.
                m_OIDMappingTable.Add(BLConsts.eObjFields.HistorySeverity, new AttributeWrapper(GlobalConsts.eQueryStages.RecentEventsState, ATTR_HISTORY_EVENTS_SEVERITY, m_HistoryEventsAttrIndicesLocal, m_HistoryEventsAttrIndicesRemote, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.HistoryText, new AttributeWrapper(GlobalConsts.eQueryStages.RecentEventsState, ATTR_HISTORY_EVENTS_TEXT, m_HistoryEventsAttrIndicesLocal, m_HistoryEventsAttrIndicesRemote, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.HistoryInterval, new AttributeWrapper(GlobalConsts.eQueryStages.RecentEventsState, ATTR_HISTORY_EVENTS_TIME, m_HistoryEventsAttrIndicesLocal, m_HistoryEventsAttrIndicesRemote, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.IfIndex, new AttributeWrapper(GlobalConsts.eQueryStages.RecentEventsState, ATTR_HISTORY_EVENTS_IFINDEX, m_HistoryEventsAttrIndicesLocal, m_HistoryEventsAttrIndicesRemote, 1));

                // HSS and RFP fields are fetched in AccessSiteParametersState and parsed by
                // UpdateHSSRfpTableValues and UpdateHSSValues.
                m_OIDMappingTable.Add(BLConsts.eObjFields.HSSOperState, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_HSS_CURRENT_OPER_STATE, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.HSSExtPulseType, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_HSS_EXT_PULSE_TYPE, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.HSSDesiredExtPulseType, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_HSS_DESIRED_EXT_PULSE_TYPE, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.RfpTable, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_HSS_RFP_TABLE_STR, m_BasicMIBAttrIndices, null, 1));

                m_OIDMappingTable.Add(BLConsts.eObjFields.ODU_ATDDMinimum, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_ODU_ATDD_MIN, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.ODU_ATDDMaximum, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_ODU_ATDD_MAX, m_BasicMIBAttrIndices, null, 1));

                // The CBW limits use the index list "1" to "4", so each reply carries an index and
                // lands in a key made of the name plus that index.
                m_OIDMappingTable.Add(BLConsts.eObjFields.ODU_CBWATDDMinimum, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_ODU_CBW_ATDD_MIN, m_CbwLocalMIBAttrIndices, m_CbwRemoteMIBAttrIndices, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.ODU_CBWATDDMaximum, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_ODU_CBW_ATDD_MAX, m_CbwLocalMIBAttrIndices, m_CbwRemoteMIBAttrIndices, 1));

                m_OIDMappingTable.Add(BLConsts.eObjFields.ODU_ATDDDesired, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_ODU_ATDD_DESIRED, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.CPUID, new AttributeWrapper(GlobalConsts.eQueryStages.InitialConfiguration, ATTR_CPU_ID, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.TelnetEnable, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_ODU_TELNET_ENABLE, m_BasicMIBAttrIndices, null, 1));

                m_OIDMappingTable.Add(BLConsts.eObjFields.ManagementVlanId, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_VLAN_ID, m_BasicMIBAttrIndices, null, 1));
                m_OIDMappingTable.Add(BLConsts.eObjFields.ManagementVlanPriority, new AttributeWrapper(GlobalConsts.eQueryStages.AccessSiteParametersState, ATTR_VLAN_PRIORITY, m_BasicMIBAttrIndices, null, 1));
            }
			catch (Exception e)
            {
				ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Adds the attributes read on each monitor query; all but ATDD current are marked as fast
        /// monitor attributes.
        /// </summary>
        protected override void InitOIDMonitorTable()
        {
            base.InitOIDMonitorTable();
            try
            {
                m_OIDMonitorTable.Add(BLConsts.eObjFields.ODUSetMode, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_ODU_SET_MODE, m_BasicMIBAttrIndices, null, 1, eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.HSSExtPulseStatus, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_HSS_EXT_PULSES_STATUS, m_BasicMIBAttrIndices, null, 1, eMonitorAttrType.eMonitorAttrTypeFast));

                m_OIDMonitorTable.Add(BLConsts.eObjFields.GSS_GPSTime, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_GSS_TIME, m_BasicMIBAttrIndices, null, 1, eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.GSS_Lat, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_GSS_LATITUDE, m_BasicMIBAttrIndices, null, 1, eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.GSS_Long, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_GSS_LONGITUDE, m_BasicMIBAttrIndices, null, 1, eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.GSS_Altitude, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_GSS_ALTITUDE, m_BasicMIBAttrIndices, null, 1, eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.GSS_NumOfSatellites, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_GSS_NUM_OF_SATELLITES, m_BasicMIBAttrIndices, null, 1, eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.GSS_TxPhase, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_GSS_RFP_PHASE, m_BasicMIBAttrIndices, null, 1, eMonitorAttrType.eMonitorAttrTypeFast));

                m_OIDMonitorTable.Add(BLConsts.eObjFields.ODU_ATDDCurrent, new AttributeWrapper(GlobalConsts.eQueryStages.MonitorQuery, ATTR_ODU_ATDD_CURRENT, m_BasicMIBAttrIndices, null, 1));
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Builds the CBW index list "1" to "4"; it has to exist before InitOIDMappingTable passes
        /// it to the CBW wrappers.
        /// </summary>
        protected override void InitMIBIndicesArrays()
        {
            base.InitMIBIndicesArrays();
            try
            {
                int i = 0;

                m_CbwLocalMIBAttrIndices = new List<string>(MAX_CBW_TABLE_INDEX);
                for (i = 1; i <= MAX_CBW_TABLE_INDEX; i++)
                {
                    m_CbwLocalMIBAttrIndices.Add(i.ToString());
                }

            }
            catch (Exception e)
            {
				ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

        }

        /// <summary>
        /// CBW index to bandwidth value, read by UpdateCBWValues, UpdateAtddData and the CBW ATDD
        /// keys.
        /// </summary>
        protected override void InitCBWMappingTable()
        {
            m_CBWIndexValueMappingTable = new Dictionary<int, int>();

            m_CBWIndexValueMappingTable.Add(1, 5);
            m_CBWIndexValueMappingTable.Add(2, 10);
            m_CBWIndexValueMappingTable.Add(3, 20);
            m_CBWIndexValueMappingTable.Add(4, 40);
        }
	
        /// <summary>
        /// An error reply is logged. Unless it is NoSuchName or comes from the monitor or
        /// set-command stages, it is passed to the no-response handler and not parsed. Other error
        /// replies are still analysed.
        /// </summary>
        private void BLAsynchronizedResponse(object sender, ResponseEventArgs p_response)
        {
            try
            {
                GlobalMethods.Log("Async Response ... " + p_response.QueryStage + "  " + p_response.ErrorStatus + "  " + p_response.Community);

                if (p_response.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NoError)
                {
                    ErrorLogger.addToLog(p_response.ErrorStatus.ToString() + " occured ", "QueryStage: " + p_response.QueryStage.ToString() + " Community: " + p_response.Community.ToString());

                    if ((p_response.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NoSuchNameError) &&
                        (p_response.QueryStage != GlobalConsts.eQueryStages.MonitorQuery) &&
                        (p_response.QueryStage != GlobalConsts.eQueryStages.SetCommand))
                    {
                        BLNoResponseHanlder(sender, new NoResponseEventArgs(
                                              p_response.ErrorStatus,
                                              p_response.Results,
                                              p_response.Community,
                                              p_response.BLType,
                                              p_response.QueryStage,
                                              p_response.RemoteIPEndPoint,
                                              p_response.CommunityString,
                                              p_response.Id,
                                              p_response.SessionID,
                                              string.Empty,
                                              string.Empty));

                        return;
                    }
                }

                //Analyze query results
                AnalyzeQueryResults(p_response.Community, p_response.Results, p_response.QueryStage, p_response.BLType, p_response.PacketIndex, p_response.PacketsTotal);

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Writes each returned variable into the attribute table of its community. After the last
        /// packet of a stage, it runs the stage parse step. Null or empty results return before
        /// anything is written or parsed.
        /// </summary>
        private void AnalyzeQueryResults(GlobalConsts.eCommunityType p_communityType, SNMPVariables p_queryResults, GlobalConsts.eQueryStages p_queryStage, GlobalConsts.eBusinessLogicTypes p_BLType, int p_packetIndex, int p_packetsTotal)
        {
            try
            {
                string sItemName = "";
                string strValue = "";
                string sOID;
                string strIndex;

                if (p_queryResults == null)
                {
                    return;
                }

                if (p_queryResults.Count <= 0)
                {
                    return;
                }

                //Retrieve data from snmp results
                foreach (SNMPVariable newVar in p_queryResults)
                {
                    sItemName = newVar.Name;
                    strValue = newVar.Value;

                    //name.Index
                    //occur for tables
                    sOID = newVar.ID;
                    // The index is the text after the last dot of the OID, e.g. an OID ending in
                    // ".3" gives "3"; an OID with no dot yields the whole OID.
                    strIndex = sOID.Substring(sOID.LastIndexOf(".") + 1);

                    if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                    {
                        if (m_localAttributesValues != null)
                        {
                            if (m_localAttributesValues.Count > 0)
                        {
                            // An exact name match is tried first, then the name plus index for
                            // table columns; names that match neither key are dropped.
                            if (m_localAttributesValues.Contains(sItemName))
                            {
                                m_localAttributesValues[sItemName] = strValue;
                            }
                            else
                            {
                                if (m_localAttributesValues.Contains(sItemName + strIndex))
                                {
                                    m_localAttributesValues[sItemName + strIndex] = strValue;
                                }
                            }
                        }
                    }
                }
                    else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                    {
                        if (m_remoteAttributesValues != null)
                        {
                            if (m_remoteAttributesValues.Count > 0)
                        {
                            if (m_remoteAttributesValues.Contains(sItemName))
                            {
                                m_remoteAttributesValues[sItemName] = strValue;
                            }
                            else
                            {
                                if (m_remoteAttributesValues.Contains(sItemName + strIndex))
                                {
                                    m_remoteAttributesValues[sItemName + strIndex] = strValue;
                                }
                            }
                        }
                    }
                }
                }

                // Parsing waits for the last packet of a multi-packet reply, when the packet index
                // equals the total.
                if (p_packetIndex == p_packetsTotal)
                {
                    UpdateInternalData(p_queryStage, p_communityType, p_BLType);

                    // Monitor replies are left out here because UpdateInternalData already raises
                    // the monitor-updated event for them.
                    if (p_queryStage != GlobalConsts.eQueryStages.MonitorQuery)
                    {
                        RaiseQueryStageUpdated(p_queryStage, p_communityType);
                    }
                }

                ErrorLogger.addToLog("AnalyzeQueryResults: ", "Query stage(in): " + p_queryStage + " " + p_communityType, LogLevel.LOG_LEVEL_INFO);

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        void m_BLNetwork_BLMajorFailure(object sender, MajorFailureEventArgs e)
        {
            try
            {
                // Only a local failure sends ConnectionOff; remote failures are ignored.
                if (e.Community == GlobalConsts.eCommunityType.LOCAL)
                {
                    SendEvent(CGSSStateMachine.EventID.ConnectionOff);                  
                }
            }
            catch (Exception error)
            {
                ErrorLogger.addToLog(error.StackTrace, error.Message);
            }
        }



        /// <summary>
        /// Sorts failed queries: the listed stages return with no action, an agent version failure
        /// turns the connection off, and any other stage goes to HandleQueryFailure. The finally
        /// block raises RaiseFailedGetData in every case, the early returns included.
        /// </summary>
        private void BLNoResponseHanlder(object sender, NoResponseEventArgs e)
        {
            try
            {
                if ((e.QueryStage == GlobalConsts.eQueryStages.General) ||
                    (e.QueryStage == GlobalConsts.eQueryStages.MonitorQuery) ||
                    (e.QueryStage == GlobalConsts.eQueryStages.RecentEventsState) ||
                    (e.QueryStage == GlobalConsts.eQueryStages.AccessSiteParametersState) ||
                    (e.QueryStage == GlobalConsts.eQueryStages.SetCommandAsync)
                    )
                {
                    return;
                }

                if (e.QueryStage == GlobalConsts.eQueryStages.AgentVersionQuery)
                {
                    SendConnectionOff();
                    return;
                }

                HandleQueryFailure(e.QueryStage, e.Community == GlobalConsts.eCommunityType.LOCAL);
            }
            catch (Exception error)
            {
                ErrorLogger.addToLog(error.StackTrace, error.Message);
            }
            finally
            {
                RaiseFailedGetData(e.QueryStage, e.Community);
            }
        }

        #endregion

        #region Inner FSM Methods

        /// <summary>
        /// Actions the state machine calls back into, each logging and then passing the args on to
        /// CGSSStateMachine.
        /// </summary>
        internal void ConnectionOff(object[] args)
        {
            GlobalMethods.Log("State - Connection Off action.");
            ((CGSSStateMachine)m_stateMachine).ConnectionOff(args);
        }

        internal void ConnectionOn(object[] args)
        {
            // On connection, the query stages are rebuilt and the three local system attributes
            // are switched on before the state machine is told.
            InitQueryStages();
            EnableAttributeSupport(GlobalConsts.eCommunityType.LOCAL, BLConsts.eObjFields.LOCAL_SysDescr, true);
            EnableAttributeSupport(GlobalConsts.eCommunityType.LOCAL, BLConsts.eObjFields.LOCAL_SysName, true);
            EnableAttributeSupport(GlobalConsts.eCommunityType.LOCAL, BLConsts.eObjFields.LOCAL_SysObjectID, true);
            GlobalMethods.Log("State - Connection On action.");
            ((CGSSStateMachine)m_stateMachine).ConnectionOn(args);
        }

        internal void ReadOnlyStateChanged(object[] args)
        {
            // args[0] is the community passed by SendEvent from UpdateBasicDataValues.
            GlobalMethods.Log("Event - ReadOnly state Changed action" + args[0].ToString());
            ((CGSSStateMachine)m_stateMachine).ReadOnlyStateChanged(args);
        }

        internal void LinkStatusChanged(object[] args)
        {
            GlobalMethods.Log("Event - Link status Changed action" + args[0].ToString());
            ((CGSSStateMachine)m_stateMachine).LinkStatusChanged(args);
        }
        #endregion


        #region Protected Methods

        /// <summary>
        /// Passing null to the params overload passes a null args array, so ConnectionOn and
        /// ConnectionOff events carry no arguments.
        /// </summary>
        protected void SendEvent(CGSSStateMachine.EventID p_event)
        {
            SendEvent(p_event, null);
        }

        /// <summary>
        /// Sends the event ID to the state machine and calls Execute right away; with no state
        /// machine the event is dropped, and exceptions are logged.
        /// </summary>
        protected void SendEvent(CGSSStateMachine.EventID p_event, params object[] args)
        {
            try
            {
                if (m_stateMachine != null)
                {
                    GlobalMethods.Log("Event - " + p_event.ToString() + "  Sent to state machine");
                    m_stateMachine.Send((int)p_event, args);
                    m_stateMachine.Execute();
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        protected override void SendConnectionOff()
        {
            SendEvent(CGSSStateMachine.EventID.ConnectionOff);
        }

        /// <summary>
        /// Runs once; when disposing it detaches handlers and frees resources, always calls the
        /// base, and only then sets the flag.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (m_disposed) return;
            if (disposing)
            {
                RemoveHandlers();
                freeResources();
            }
            base.Dispose(disposing);
            m_disposed = true;
        }

        /// <summary>
        /// Adds nothing to the base cleanup; Dispose calls it when disposing is true.
        /// </summary>
        protected override void freeResources()
        {
            base.freeResources();
        }
        #endregion
    }
}
