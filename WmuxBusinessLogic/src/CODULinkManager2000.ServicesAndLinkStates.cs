/*
 * Turns raw attribute values, held per site in the m_localAttributesValues and
 * m_remoteAttributesValues hashtables, into typed state for the link manager: a distance table,
 * IDU GbE and CRC values, ARA service lists, monitor snapshots, antenna type, port connections,
 * sync loss threshold and preferred channels. It also handles the link on, link off, connection
 * off and operation mode transitions. Each Update method picks the local or remote table from an
 * eCommunityType and checks that the attribute is present and, for most attributes, numeric; when
 * a check fails, the previous value is kept. UpdateSevicesIndices builds the suffix list that
 * UpdateARAServices walks, and UpdateActiveService reads what UpdateARAServices put in
 * m_ARAAvailableServices, so these three must run in that order to see fresh data. The transition
 * handlers forward to CBLStateMachine first, then reset data and enable or disable attribute
 * groups according to m_formerState and m_isFirstTime.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALImpl;
using System.Windows;
using WmuxDALCommon;
using LogoFX.Core;

namespace WmuxBusinessLogic
{
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        #region METHODS

        /// <summary>
        /// Builds the distance table for one site from a string attribute of '1' and '0'
        /// characters. The characters become booleans, which are cut into five groups of six, and
        /// each group is keyed by a pulse type. Any community other than LOCALONTWO_S reads the
        /// remote table. Every failure is caught and logged at the end, so an exception leaves the
        /// stored table unchanged.
        /// </summary>
        private void UpdateDistanceTableValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable p_AttributesValues = null;
                Dictionary<GlobalConsts.eHSSExtPulseTypes, Dictionary<int, bool>> l_distDictionary = new Dictionary<GlobalConsts.eHSSExtPulseTypes, Dictionary<int, bool>>(5);
                string l_distanceKeysString = string.Empty;
                string l_distanceValuesBits = string.Empty;
                if (p_communityType == GlobalConsts.eCommunityType.LOCALONTWO_S)
                {
                    p_AttributesValues = m_localAttributesValues;
                }
                else
                {
                    p_AttributesValues = m_remoteAttributesValues;
                }

                // The Hashtable indexer returns null for a missing key, so a missing attribute
                // throws here on ToString. The catch below logs it, and nothing is stored.
                l_distanceKeysString = p_AttributesValues[ATTR_ODU_DISTANCE_STR].ToString();
                if (!String.IsNullOrEmpty(l_distanceKeysString))
                {
                    //Gets the distance keys string from the attributes
                    var l_distanceKeys = l_distanceKeysString.GetEnumerator();
                    List<bool> l_distanceValues = new List<bool>();
                    // Only '1' and '0' are kept, and every other character is skipped. For
                    // example, "10 1" yields true, false, true, and the space does not count
                    // toward the length check below.
                    while (l_distanceKeys.MoveNext())
                    {
                        if (l_distanceKeys.Current.Equals('1'))
                        {
                            l_distanceValues.Add(true);
                        }
                        else if (l_distanceKeys.Current.Equals('0'))
                        {
                            l_distanceValues.Add(false);
                        }
                    }
                    // The nested loops read 5 × 6 = 30 values in order. l_currentKey runs from 0
                    // to 29 across the groups and is never reset between them.
                    if (l_distanceValues.Count == MAX_DISTANCE_VALUES_NUMBER)
                    {
                        //Disassemble the attribute values to Dictionary, for enable displaying the information in the GUI
                        int l_currentKey = 0;
                        int l_currentValue;
                        Dictionary<int, bool> l_currentDictionary = new Dictionary<int, bool>(6);
                        GlobalConsts.eHSSExtPulseTypes l_currentExtTag = GlobalConsts.eHSSExtPulseTypes.EXT_DISTANCE_5TO10_MHZ;
                        // Outer group i takes entries i*6 to i*6+5; for example, group 1 reads
                        // entries 6 to 11.
                        for (int i = 0; i < 5; i++)
                        {
                            l_currentValue = 0;
                            for (int j = 0; j < 6; j++)
                            {
                                // Column j selects the inner key in the order 5, 10, 20,
                                // MAX_RFP_VALUES_NUMBER, 7, 14. Dictionary.Add throws on a
                                // duplicate key, so MAX_RFP_VALUES_NUMBER must differ from the
                                // other five keys or the whole table is dropped by the catch.
                                switch (j)
                                {
                                    case 0:
                                        l_currentValue = 5;
                                        break;
                                    case 1:
                                        l_currentValue = 10;
                                        break;
                                    case 2:
                                        l_currentValue = 20;
                                        break;
                                    case 3:
                                        l_currentValue = MAX_RFP_VALUES_NUMBER;
                                        break;
                                    case 4:
                                        l_currentValue = 7;
                                        break;
                                    case 5:
                                        l_currentValue = 14;
                                        break;
                                }

                                // The value used is entry i*6 + j. For example, group 2, column 4
                                // (key 7) reads entry 16.
                                l_currentDictionary.Add(l_currentValue, l_distanceValues[l_currentKey]);
                                l_currentKey++;
                            }

                            l_distDictionary.Add(l_currentExtTag, l_currentDictionary);
                            // A fresh inner dictionary is needed for each group, because the
                            // previous instance is now held by l_distDictionary.
                            l_currentDictionary = new Dictionary<int, bool>(6);
                            // Adding 1 to the enum moves to the next underlying value. The five
                            // groups are therefore keyed by EXT_DISTANCE_5TO10_MHZ and the four
                            // values that follow it numerically.
                            l_currentExtTag = l_currentExtTag + 1;
                        }
                        // The result is stored in the site's HSS state. Read before that state
                        // exists (it comes with the monitor's answer), the stage is read again.
                        if (m_localHSSState != null && p_communityType == GlobalConsts.eCommunityType.LOCALONTWO_S)
                        {
                            m_localHSSState.DistDictionary = l_distDictionary;
                        }
                        else if (m_remoteHSSState != null && p_communityType == GlobalConsts.eCommunityType.REMOTE_A)
                        {
                            m_remoteHSSState.DistDictionary = l_distDictionary;
                        }
                        else
                        {
                            // This branch is also reached for a REMOTE_A call whose remote state
                            // is null. The flag passed tells HandleQueryFailure whether the
                            // failure belongs to the local site.
                            HandleQueryFailure(GlobalConsts.eQueryStages.GET_PRE_ASSOCIATED_DATA, p_communityType == GlobalConsts.eCommunityType.LOCALONTWO_S);
                        }
                    }
                    else
                    {
                        // On a length mismatch the string is only logged, and any DistDictionary
                        // stored earlier stays in place.
                        ErrorLogger.addToLog("Invalid distance string received", "UpdateDistanceTableValues()", LogLevel.Error);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Runs the base update first, then reads the GbE-supported flag and the cable CRC error
        /// count for the chosen site. Each value is written only when its attribute exists and is
        /// numeric, so a missing value keeps the previous field. Any other community type does
        /// nothing beyond the base call.
        /// </summary>
        protected override void UpdateIduRelatedValues(GlobalConsts.eCommunityType p_communityType)
        {
            base.UpdateIduRelatedValues(p_communityType);

            try
            {
                switch (p_communityType)
                {
                    case GlobalConsts.eCommunityType.LOCALONTWO_S:
                        if (m_localAttributesValues.Contains(ATTR_IDU_ETH_GBESUPPORTED)
                            && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_IDU_ETH_GBESUPPORTED]))
                        {
                            // The stored flag is the negation of "equals 1": an attribute of 1
                            // gives false, and 0 or any other number gives true.
                            int l_iduEthGbeSupported = Convert.ToInt32(m_localAttributesValues[ATTR_IDU_ETH_GBESUPPORTED]);
                            m_localIduGbeSupported = !(l_iduEthGbeSupported == 1);
                        }

                        if (m_localAttributesValues.Contains(ATTR_IDU_CABLE_CRC_ERRORS) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_IDU_CABLE_CRC_ERRORS]))
                        {
                            // The count is written into the site's CRC holder. If that holder is
                            // null, the resulting exception is caught and logged.
                            _localCrcDataHolder.IduCableCrcErrors = Convert.ToInt32(m_localAttributesValues[ATTR_IDU_CABLE_CRC_ERRORS]);
                        }

                        break;
                    case GlobalConsts.eCommunityType.REMOTE_A:
                        if (m_remoteAttributesValues.Contains(ATTR_IDU_ETH_GBESUPPORTED) &&
                            GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_IDU_ETH_GBESUPPORTED]))
                        {
                            int l_iduEthGbeSupported = Convert.ToInt32(m_remoteAttributesValues[ATTR_IDU_ETH_GBESUPPORTED]);
                            m_remoteIduGbeSupported = !(l_iduEthGbeSupported == 1);
                        }

                        if (m_remoteAttributesValues.Contains(ATTR_IDU_CABLE_CRC_ERRORS) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_IDU_CABLE_CRC_ERRORS]))
                        {
                            _remoteCrcDataHolder.IduCableCrcErrors = Convert.ToInt32(m_remoteAttributesValues[ATTR_IDU_CABLE_CRC_ERRORS]);
                        }

                        break;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Forwards the transition to the state machine, then prepares attribute groups in one of
        /// three ways: the very first call, a return from SIDConnectionOff, or any other link-up.
        /// Every path that does not throw then reloads the repair queries, activates monitor
        /// configuration data and queues ACTION_GET_LINKID.
        /// </summary>
        internal override void LinkOn(object[] args)
        {
            try
            {
                GlobalMethods.Log("State - Link turned on action.");
                ((CBLStateMachine)m_stateMachine).LinkOn(args);
                m_bRemoteMonitorIgnore = false;
                // On the first call only the three remote groups are enabled, and the local site
                // is released from read-only. InitQueryStages receives false here, unlike the
                // parameterless call in the next branch.
                if (m_isFirstTime)
                {
                    InitQueryStages(false);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_monitor);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_configuration);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_initial_configuration);
                    ReleaseReadonly(GlobalConsts.eCommunityType.LOCALONTWO_S);
                }
                else if (m_formerState == CBLStateMachine.StateID.SIDConnectionOff)
                {
                    InitQueryStages();
                    EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_monitor);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_configuration);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_initial_configuration);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_monitor);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_configuration);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_initial_configuration);
                }
                else
                {
                    // For any other link-up, the remote groups are enabled and monitor attributes
                    // are reset with false. Remote configuration is activated, the local site is
                    // released from read-only, and the IDU monitor init attributes are activated.
                    InitQueryStages(false);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_monitor);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_configuration);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.REMOTE_A, eObjFields.type_initial_configuration);
                    ResetAllMonitorAttributes(false);
                    ActivateConfigurationAttributes(GlobalConsts.eCommunityType.REMOTE_A);
                    ReleaseReadonly(GlobalConsts.eCommunityType.LOCALONTWO_S);
                    ActivateIduMonitorInitAttributes(true);
                }
                // These three calls form the common tail and are skipped only when an earlier step
                // throws.
                LoadAllQueriesForRepair();
                ActivateMonitorConfigurationData(true);
                m_scheduleTimer.addAction(CAction.eScheduleActions.ACTION_GET_LINKID);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
            finally
            {
                // Running this in finally clears the flag even after an exception, so the first
                // branch above is taken at most once. LinkOff also clears the flag, so if LinkOff
                // runs before any LinkOn, the first LinkOn takes one of the other two branches.
                m_isFirstTime = false;
            }
        }

        /// <summary>
        /// Forwards the transition, then stops monitoring, resets monitor attributes and remote
        /// data, and clears attribute values with false. The remaining setup depends on the state
        /// the link came from.
        /// </summary>
        internal override void LinkOff(object[] args)
        {
            try
            {
                GlobalMethods.Log("State - Link turned off action.");
                ((CBLStateMachine)m_stateMachine).LinkOff(args);
                StopMonitoring();
                ResetAllMonitorAttributes(false);
                ResetRemoteData();
                ClearAttributeValues(false);
                // Coming from SIDConnectionOff, the local groups disabled by ConnectionOff are
                // re-enabled. The same load, activate and ACTION_GET_LINKID sequence that ends
                // LinkOn is then run, so querying restarts for the local site.
                if (m_formerState == CBLStateMachine.StateID.SIDConnectionOff)
                {
                    EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_monitor);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_configuration);
                    EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_initial_configuration);
                    LoadAllQueriesForRepair();
                    ActivateMonitorConfigurationData(true);
                    ActivateIduMonitorInitAttributes(true);
                    m_scheduleTimer.addAction(CAction.eScheduleActions.ACTION_GET_LINKID);
                }
                else
                {
                    // Otherwise the local basic data is reset, if it exists, and the query stages
                    // are re-initialised with false. Nothing is scheduled in this case.
                    if (m_localBasicDataSiteObj != null)
                    {
                        m_localBasicDataSiteObj.ResetData();
                    }
                    InitQueryStages(false);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
            finally
            {
                m_isFirstTime = false;
            }
        }

        /// <summary>
        /// Forwards the transition, then tears down all activity: monitoring stops, monitor
        /// attributes reset, every scheduled action is removed and both sites' basic data is reset.
        /// Attribute values are cleared with both flag values, the query stages are re-initialised,
        /// and the three local attribute groups are disabled with false. LinkOn and LinkOff
        /// re-enable those groups when m_formerState is SIDConnectionOff.
        /// </summary>
        internal override void ConnectionOff(object[] args)
        {
            try
            {
                GlobalMethods.Log("State - Connection is off action.");
                ((CBLStateMachine)m_stateMachine).ConnectionOff(args);
                StopMonitoring();
                ResetAllMonitorAttributes();
                // The null checks let this handler run when the timer or a site object has never
                // been created.
                if (m_scheduleTimer != null)
                {
                    m_scheduleTimer.removeAllActions();
                }
                if (m_localBasicDataSiteObj != null)
                {
                    m_localBasicDataSiteObj.ResetData();
                }
                if (m_remoteBasicDataSiteObj != null)
                {
                    m_remoteBasicDataSiteObj.ResetData();
                }
                // Both flag values are passed, so stored values of either kind are cleared.
                // LinkOff passes only false.
                ClearAttributeValues(true);
                ClearAttributeValues(false);
                InitQueryStages();
                EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_monitor, false);
                EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_initial_configuration, false);
                EnableAttributeSupport(GlobalConsts.eCommunityType.LOCALONTWO_S, eObjFields.type_configuration, false);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Runs the base handling, then releases the remote site from read-only when the change
        /// concerns REMOTE_A. args[0] must be a boxed eCommunityType, or the unboxing cast throws.
        /// There is no try/catch here, so that exception reaches the caller.
        /// </summary>
        internal override void OperationModeChanged(object[] args)
        {
            base.OperationModeChanged(args);
            if ((GlobalConsts.eCommunityType)args[0] == GlobalConsts.eCommunityType.REMOTE_A)
            {
                ReleaseReadonly(GlobalConsts.eCommunityType.REMOTE_A);
            }
        }

        /// <summary>
        /// Rebuilds m_ARAPossibleServices from the master site's attributes, for each index suffix
        /// in m_ARAServicesMIBAttrIndices. A suffix is used only when all five of its attributes
        /// (index, state, min rate, max rate, reason) exist and are numeric. Services reported
        /// available are put into m_ARAAvailableServices, and UpdateUnavailableServices runs after
        /// the loop.
        /// </summary>
        protected override void UpdateARAServices(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                int l_servicesIndex = 0;
                int l_servicesState = 0; // ODU 1000+ 0-free 1-occupid 2-unavail   
                int l_minRate = 0;
                int l_maxRate = 0;
                int l_reason = -1;
                CARAServiceWrapper l_service = null;
                bool l_abortAtt = false;
                Hashtable p_attributesValues = null;

                // Both branches require p_communityType to equal m_masterCommunityType. For the
                // non-master site the table stays null, and nothing below runs, not even the
                // clear.
                if (p_communityType == GlobalConsts.eCommunityType.LOCALONTWO_S &&
                p_communityType == m_masterCommunityType)
                {
                    p_attributesValues = m_localAttributesValues;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE_A &&
                    p_communityType == m_masterCommunityType)
                {
                    p_attributesValues = m_remoteAttributesValues;
                }

                if (p_attributesValues != null)
                {
                    // The list is created lazily and emptied on each pass, so it holds only
                    // suffixes from this call. If Ethernet is unavailable or either IDU is not
                    // ready, it stays empty and UpdateUnavailableServices is not called.
                    if (m_ARAPossibleServices == null)
                    {
                        m_ARAPossibleServices = new SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper>();
                    }
                    else
                    {
                        m_ARAPossibleServices.Clear();
                    }                    

                    if (m_ethAvailable && BothIduReady)
                    {
                        foreach (string l_servicesIndexSTR in m_ARAServicesMIBAttrIndices)
                        {
                            l_abortAtt = false;
                            // Each attribute key is a constant followed by the suffix string; for
                            // suffix "3", the key is ATTR_ARA_POS_SERVICES_INDEX + "3".
                            if (p_attributesValues.Contains(ATTR_ARA_POS_SERVICES_INDEX + l_servicesIndexSTR) &&
                                GlobalMethods.IsNumeric(p_attributesValues[ATTR_ARA_POS_SERVICES_INDEX + l_servicesIndexSTR]))
                            {
                                l_servicesIndex = Convert.ToInt32(p_attributesValues[ATTR_ARA_POS_SERVICES_INDEX + l_servicesIndexSTR]);
                            }
                            else
                            {
                                // The -1 placeholders are never passed on. The abort flag skips
                                // construction whenever any of the five values is missing.
                                l_servicesIndex = -1;
                                l_abortAtt = true;
                            }

                            if (p_attributesValues.Contains(ATTR_ARA_POS_SERVICES_STATE + l_servicesIndexSTR) &&
                                GlobalMethods.IsNumeric(p_attributesValues[ATTR_ARA_POS_SERVICES_STATE + l_servicesIndexSTR]))
                            {
                                l_servicesState = Convert.ToInt32(p_attributesValues[ATTR_ARA_POS_SERVICES_STATE + l_servicesIndexSTR]);
                            }
                            else
                            {
                                l_servicesState = -1;
                                l_abortAtt = true;
                            }

                            if (p_attributesValues.Contains(ATTR_ARA_POS_SERVICES_MIN_RATE_INDEX + l_servicesIndexSTR) &&
                                GlobalMethods.IsNumeric(p_attributesValues[ATTR_ARA_POS_SERVICES_MIN_RATE_INDEX + l_servicesIndexSTR]))
                            {
                                l_minRate = Convert.ToInt32(p_attributesValues[ATTR_ARA_POS_SERVICES_MIN_RATE_INDEX + l_servicesIndexSTR]);
                            }
                            else
                            {
                                l_minRate = -1;
                                l_abortAtt = true;
                            }

                            if (p_attributesValues.Contains(ATTR_ARA_POS_SERVICES_MAX_RATE_INDEX + l_servicesIndexSTR) &&
                                GlobalMethods.IsNumeric(p_attributesValues[ATTR_ARA_POS_SERVICES_MAX_RATE_INDEX + l_servicesIndexSTR]))
                            {
                                l_maxRate = Convert.ToInt32(p_attributesValues[ATTR_ARA_POS_SERVICES_MAX_RATE_INDEX + l_servicesIndexSTR]);
                            }
                            else
                            {
                                l_maxRate = -1;
                                l_abortAtt = true;
                            }

                            if (p_attributesValues.Contains(ATTR_ARA_POS_SERVICES_REASON + l_servicesIndexSTR) &&
                                GlobalMethods.IsNumeric(p_attributesValues[ATTR_ARA_POS_SERVICES_REASON + l_servicesIndexSTR]))
                            {
                                l_reason = Convert.ToInt32(p_attributesValues[ATTR_ARA_POS_SERVICES_REASON + l_servicesIndexSTR]);
                            }
                            else
                            {
                                l_reason = -1;
                                l_abortAtt = true;
                            }

                            if (!l_abortAtt)
                            {
                                // The trunk type description always comes from the local IDU
                                // object, even when the remote site is master.
                                l_service = new CARAServiceWrapper(l_servicesIndex, l_servicesState, l_minRate, l_maxRate, m_localIDUObj.TrunksTypeDesc, l_reason);

                                // The dictionary key is the suffix itself converted to a number,
                                // not the index read from the attribute. A non-numeric suffix
                                // throws, and the catch ends the whole loop.
                                GlobalConsts.eTDMBitmask l_TDMBitmask = (GlobalConsts.eTDMBitmask)Convert.ToInt32(l_servicesIndexSTR);
                               

                                // If a suffix appears twice in the index list, the first service
                                // built for it is kept.
                                if (!m_ARAPossibleServices.ContainsKey(l_TDMBitmask))
                                {
                                    m_ARAPossibleServices.Add(l_TDMBitmask, l_service);
                                }

                                

                                /* check if the service is available */
                                if (l_service.IsAvailable)
                                {
                                    
                                    // SortedList.Add throws on an existing key, so an older entry
                                    // is removed first and the newly built object replaces it.
                                    if (m_ARAAvailableServices.ContainsKey(l_TDMBitmask))
                                    {
                                        m_ARAAvailableServices.Remove(l_TDMBitmask);
                                    }
                                    m_ARAAvailableServices.Add(l_TDMBitmask, l_service);
                                    
                                }
                            }
                        }

                        // Runs once, after every suffix has been processed.
                        UpdateUnavailableServices();
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Builds one monitor snapshot for the chosen site and passes it to that site's
        /// CMonitorData2000, creating that object on first use. The flag is true for local and
        /// false for remote. Each field starts at a default and is overwritten only when its
        /// attribute exists and, apart from the line status, is numeric.
        /// </summary>
        protected override void UpdateMonitorDataValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable p_attributesValues = null;
                CMonitorDataObj p_monitorDataObj = null;
                SMonitor2000Details p_monitor2000Details = new SMonitor2000Details();




                // These defaults reach UpdateData for every attribute that is missing or
                // non-numeric: -1 or "-1" for counters, an empty string for the two text fields,
                // and -3 for RSSBalance.
                p_monitor2000Details.RXPower = -1;
                p_monitor2000Details.TotalFrames = (-1).ToString();
                p_monitor2000Details.BadFrames = (-1).ToString();
                p_monitor2000Details.PortInBytes = (-1).ToString();
                p_monitor2000Details.PortOutBytes = (-1).ToString();
                p_monitor2000Details.PortInFrames = (-1).ToString();
                p_monitor2000Details.PortOutFrames = (-1).ToString();
                p_monitor2000Details.TDMLineStatuses = string.Empty;
                p_monitor2000Details.TDMCurrentDrops = (-1).ToString();


                p_monitor2000Details.TDMCurrentBlocks = (-1).ToString();
                p_monitor2000Details.TDMCurrentBlocksHigh = string.Empty;




                p_monitor2000Details.RSSBalance = -3;

                // For a community other than these two, p_attributesValues stays null. The first
                // Contains below then throws, the catch logs it and no snapshot is passed on.
                if (p_communityType == GlobalConsts.eCommunityType.LOCALONTWO_S)
                {
                    p_attributesValues = m_localAttributesValues;

                    if (p_attributesValues == null)
                    {
                        // A null table returns before the monitor object is created, so no
                        // snapshot is delivered for that site.
                        return;
                    }

                    if (m_localMonitorDataObj == null)
                    {
                        m_localMonitorDataObj = new CMonitorData2000(true);
                    }

                    p_monitorDataObj = m_localMonitorDataObj;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE_A)
                {
                    p_attributesValues = m_remoteAttributesValues;

                    if (p_attributesValues == null)
                    {
                        return;
                    }

                    if (m_remoteMonitorDataObj == null)
                    {
                        m_remoteMonitorDataObj = new CMonitorData2000(false);
                    }

                    p_monitorDataObj = m_remoteMonitorDataObj;
                }

                if (p_attributesValues.Contains(ATTR_BASIC_RX_POWER) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_BASIC_RX_POWER]))
                {
                    p_monitor2000Details.RXPower = Convert.ToInt32(p_attributesValues[ATTR_BASIC_RX_POWER]);
                }

                if (p_attributesValues.Contains(ATTR_BASIC_TOTAL_FRAMES) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_BASIC_TOTAL_FRAMES]))
                {
                    // Counters keep the attribute's string form. Only RXPower and RSSBalance are
                    // converted to int.
                    p_monitor2000Details.TotalFrames = p_attributesValues[ATTR_BASIC_TOTAL_FRAMES].ToString();
                }

                if (p_attributesValues.Contains(ATTR_BASIC_BAD_FRAMES) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_BASIC_BAD_FRAMES]))
                {
                    p_monitor2000Details.BadFrames = p_attributesValues[ATTR_BASIC_BAD_FRAMES].ToString();
                }

                if (p_attributesValues.Contains(ATTR_BASIC_PORT_IN_BYTES) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_BASIC_PORT_IN_BYTES]))
                {
                    p_monitor2000Details.PortInBytes = p_attributesValues[ATTR_BASIC_PORT_IN_BYTES].ToString();
                }

                if (p_attributesValues.Contains(ATTR_BASIC_PORT_OUT_BYTES) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_BASIC_PORT_OUT_BYTES]))
                {
                    p_monitor2000Details.PortOutBytes = p_attributesValues[ATTR_BASIC_PORT_OUT_BYTES].ToString();
                }

                if (p_attributesValues.Contains(ATTR_BASIC_PORT_IN_FRAMES) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_BASIC_PORT_IN_FRAMES]))
                {
                    p_monitor2000Details.PortInFrames = p_attributesValues[ATTR_BASIC_PORT_IN_FRAMES].ToString();
                }

                if (p_attributesValues.Contains(ATTR_BASIC_PORT_OUT_FRAMES) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_BASIC_PORT_OUT_FRAMES]))
                {
                    p_monitor2000Details.PortOutFrames = p_attributesValues[ATTR_BASIC_PORT_OUT_FRAMES].ToString();
                }

                // The line status string is copied as is, with only a presence check.
                if (p_attributesValues.Contains(ATTR_TDM_LINE_STATUS_STR))
                {
                    p_monitor2000Details.TDMLineStatuses = p_attributesValues[ATTR_TDM_LINE_STATUS_STR].ToString();
                }

                if (p_attributesValues.Contains(ATTR_BASIC_TDM_CURRENT_DROPS) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_BASIC_TDM_CURRENT_DROPS]))
                {
                    p_monitor2000Details.TDMCurrentDrops = p_attributesValues[ATTR_BASIC_TDM_CURRENT_DROPS].ToString();
                }

                if (p_attributesValues.Contains(ATTR_TDM_CURRENT_BLOCKS) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_TDM_CURRENT_BLOCKS]))
                {
                    p_monitor2000Details.TDMCurrentBlocks = p_attributesValues[ATTR_TDM_CURRENT_BLOCKS].ToString();
                }

                if (p_attributesValues.Contains(ATTR_TDM_CURRENT_BLOCKS_HIGH) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_TDM_CURRENT_BLOCKS_HIGH]))
                {
                    p_monitor2000Details.TDMCurrentBlocksHigh = p_attributesValues[ATTR_TDM_CURRENT_BLOCKS_HIGH].ToString();
                }




                if (p_attributesValues.Contains(ATTR_RSS_BALANCE) && GlobalMethods.IsNumeric(p_attributesValues[ATTR_RSS_BALANCE]))
                {
                    p_monitor2000Details.RSSBalance = Convert.ToInt32(p_attributesValues[ATTR_RSS_BALANCE]);
                }

                p_monitorDataObj.UpdateData(p_monitor2000Details);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Rebuilds m_ARAServicesMIBAttrIndices, the suffix list that UpdateARAServices walks. It
        /// can add: the index for the current active trunk count, a user-desired index, and the
        /// next E1 and T1 service indices beyond what the available trunks give.
        /// </summary>
        protected override void UpdateSevicesIndices(int p_activeTrunks)
        {
            try
            {
                int l_servicesIndex = 0;
                m_ARAServicesMIBAttrIndices.Clear();


                // When p_activeTrunks is 0 or negative, l_servicesIndex stays 0. Any positive
                // user-desired index then passes the inequality check below.
                if (p_activeTrunks > 0)
                {
                    l_servicesIndex = CARAServiceWrapper.getServicesIndex(GlobalMethods.bitmaskToTrueCount(p_activeTrunks), m_localIDUObj.TrunksType);
                    if (!m_ARAServicesMIBAttrIndices.Contains(l_servicesIndex.ToString()))
                    {
                        m_ARAServicesMIBAttrIndices.Add(l_servicesIndex.ToString());
                    }
                }

                int l_userDesiredTDMServiceIndex;
                // The stored string is added, not the parsed number. That string becomes the
                // attribute key suffix in UpdateARAServices.
                if (int.TryParse(m_userDesiredTDMServiceIndex, out l_userDesiredTDMServiceIndex) && l_userDesiredTDMServiceIndex > 0 && l_userDesiredTDMServiceIndex != l_servicesIndex && (!m_ARAServicesMIBAttrIndices.Contains(m_userDesiredTDMServiceIndex)))
                {
                    m_ARAServicesMIBAttrIndices.Add(m_userDesiredTDMServiceIndex);
                }

                int l_numOfServices = CARAServiceWrapper.GetServicesNumByIndex((GlobalConsts.eTDMBitmask)m_availableTrunks, GlobalConsts.eTrunksType.E1);
                // The T1 count is computed with the T1 trunk type from the
                // T1 trunk mask.
                int l_numOfT1Services = CARAServiceWrapper.GetServicesNumByIndex((GlobalConsts.eTDMBitmask)m_availableTrunksT1, GlobalConsts.eTrunksType.T1);
               // The next E1 service index is added only while MaximalService exceeds the service
               // count from the available trunks, so UpdateARAServices also reads the step above
               // current availability. The two additions below have no Contains check. A duplicate
               // suffix is handled by the ContainsKey guard in UpdateARAServices, which keeps the
               // first entry.
               if (MaximalService > l_numOfServices)
			   {
				    m_ARAServicesMIBAttrIndices.Add(CARAServiceWrapper.getServicesIndex(l_numOfServices + 1, GlobalConsts.eTrunksType.E1).ToString());
			   }

				if (MaximalService > l_numOfT1Services)
				{
				    m_ARAServicesMIBAttrIndices.Add(CARAServiceWrapper.getServicesIndex(l_numOfT1Services + 1, GlobalConsts.eTrunksType.T1).ToString());
				}
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Picks the active service object from the active trunk bitmask. The bit count from
        /// bitmaskToTrueCount gives a service index, and a matching available service is reused;
        /// otherwise a fallback wrapper is built. Nothing changes unless available services exist
        /// and the local IDU object is set. A mask of 0 is accepted.
        /// </summary>
        protected override void UpdateActiveService(int p_activeTrunks)
        {
            try
            {
                if (p_activeTrunks >= 0 && m_ARAAvailableServices != null && m_ARAAvailableServices.Count > 0 && m_localIDUObj != null)
                {
                        var l_numOfOccupiedServices = GlobalMethods.bitmaskToTrueCount(p_activeTrunks);
                        int l_activeService = CARAServiceWrapper.getServicesIndex(l_numOfOccupiedServices, m_localIDUObj.TrunksType);
                        
                        if (m_ARAAvailableServices.ContainsKey((GlobalConsts.eTDMBitmask) l_activeService))
                        {
                            // The wrapper is a reference type, so the instance updated below is
                            // the same one stored in m_ARAAvailableServices.
                            m_activeServiceObj = m_ARAAvailableServices[(GlobalConsts.eTDMBitmask) l_activeService];

                            m_activeServiceObj.setServicesData(l_numOfOccupiedServices, m_localIDUObj.TrunksType);
                            m_activeServiceObj.UpdateServiceValue(p_activeTrunks);
                        }
                        else
                        {
                            // The fallback uses state 1, the occupied value in the state comment
                            // in UpdateARAServices, together with the available rate index bounds
                            // and a reason of 2. It then gets the same data and value updates as
                            // the reused object.
                            m_activeServiceObj = new CARAServiceWrapper(l_activeService, 1, m_minAvailableRateIndex, m_maxAvailableRateIndex, m_localIDUObj.TrunksTypeDesc, 2);
                            m_activeServiceObj.setServicesData(l_numOfOccupiedServices, m_localIDUObj.TrunksType);
                            m_activeServiceObj.UpdateServiceValue(p_activeTrunks);
                        }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Stores the numeric antenna type attribute, then pushes it to the site's antenna
        /// parameters as an eAntennaType. The push happens even when the attribute is missing, in
        /// which case the previously stored AttrValue is sent again.
        /// </summary>
        private void UpdateAnntenaType(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LOCALONTWO_S)
                {
                    if (m_localAttributesValues.Contains(ATTR_ANTENNA_TYPE) &&
                        GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ANTENNA_TYPE]))
                    {
                        m_localAntennaType.AttrValue = Convert.ToInt32(m_localAttributesValues[ATTR_ANTENNA_TYPE]);
                    }

                    if (m_localAntennaParams != null)
                    {
                        m_localAntennaParams.UpdateAntennaType((GlobalConsts.eAntennaType)m_localAntennaType.AttrValue);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE_A)
                {
                    
                    if (m_remoteAttributesValues.Contains(ATTR_ANTENNA_TYPE) &&
                        GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_ANTENNA_TYPE]))
                    {
                        m_remoteAntennaType.AttrValue = Convert.ToInt32(m_remoteAttributesValues[ATTR_ANTENNA_TYPE]);
                    }

                    if (m_remoteAntennaParams != null)
                    {
                        m_remoteAntennaParams.UpdateAntennaType((GlobalConsts.eAntennaType)m_remoteAntennaType.AttrValue);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Enum.Parse accepts a member name or a numeric string. An unparsable value throws, the
        /// catch logs it and the previous connection type stays.
        /// </summary>
        private void UpdatePortConnections(GlobalConsts.eCommunityType communityType)
        {
            try
            {
                if (communityType == GlobalConsts.eCommunityType.LOCALONTWO_S)
                {
                    if (m_localAttributesValues.Contains(ATTR_IDU_PORT_CONNECTIONS))
                    {
                        _portConnctionTypeLocal =
                            (ePortConnectionType)
                                Enum.Parse(typeof(ePortConnectionType),
                                    m_localAttributesValues[ATTR_IDU_PORT_CONNECTIONS].ToString());
                    }
                }
                else if (communityType == GlobalConsts.eCommunityType.REMOTE_A)
                {
                    if (m_remoteAttributesValues.Contains(ATTR_IDU_PORT_CONNECTIONS))
                    {
                        _portConnctionTypeRemote =
                            (ePortConnectionType)
                                Enum.Parse(typeof(ePortConnectionType),
                                    m_remoteAttributesValues[ATTR_IDU_PORT_CONNECTIONS].ToString());
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// int.TryParse writes 0 to its out argument on failure, so a non-integer attribute sets
        /// the threshold to 0. A missing attribute leaves the field unchanged.
        /// </summary>
        private void UpdateSyncLossThreshold(GlobalConsts.eCommunityType communityType)
        {
            try
            {
                if (communityType == GlobalConsts.eCommunityType.LOCALONTWO_S)
                {
                    if (m_localAttributesValues.Contains(ATTR_ODU_SYNCLOSS_THRESHOLD))
                    {
                        int.TryParse(m_localAttributesValues[ATTR_ODU_SYNCLOSS_THRESHOLD].ToString(), out _localSyncLossThreshold);
                    }
                }
                else if (communityType == GlobalConsts.eCommunityType.REMOTE_A)
                {
                    if (m_remoteAttributesValues.Contains(ATTR_ODU_SYNCLOSS_THRESHOLD))
                    {
                        int.TryParse(m_remoteAttributesValues[ATTR_ODU_SYNCLOSS_THRESHOLD].ToString(), out _remoteSyncLossThreshold);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Clears the site's preferred channel list, then adds one digit per character of the
        /// attribute. For example, "136" gives 1, 3, 6. The list is cleared first, so a missing
        /// attribute leaves it empty.
        /// </summary>
        private void UpdatePreferedChannels(GlobalConsts.eCommunityType communityType)
        {
            try
            {
                if (communityType == GlobalConsts.eCommunityType.LOCALONTWO_S)
                {
                    _localPreferedChannelsList.Clear();
                    if (m_localAttributesValues.Contains(ATTR_ODU_PREFERED_CHALNNELS))
                    {
                        char[] prefChannelChars = m_localAttributesValues[ATTR_ODU_PREFERED_CHALNNELS].ToString().ToCharArray();
                        foreach (char prefChannelChar in prefChannelChars)
                        {
                            // A non-digit character makes int.Parse throw. The catch then leaves
                            // the list holding only the digits before it; for example, "1a3" gives
                            // just 1.
                            _localPreferedChannelsList.Add(int.Parse(prefChannelChar.ToString()));
                        }
                    }
                }
                else if (communityType == GlobalConsts.eCommunityType.REMOTE_A)
                {
                    _remotePreferedChannelsList.Clear();
                    if (m_remoteAttributesValues.Contains(ATTR_ODU_PREFERED_CHALNNELS))
                    {
                        char[] prefChannelChars = m_remoteAttributesValues[ATTR_ODU_PREFERED_CHALNNELS].ToString().ToCharArray();
                        foreach (char prefChannelChar in prefChannelChars)
                        {
                            // Same parsing as the local branch, so "1a3" again stops after 1.
                            _remotePreferedChannelsList.Add(int.Parse(prefChannelChar.ToString()));
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        #endregion
    }
}
