/*
 * Refreshes the per-side (local and remote) cached state of a link manager for one kind of
 * two-unit link from hashtables of attribute values read from each unit. Most methods take a
 * community type, use a switch or if-chain to pick the matching local or remote fields, parse
 * numeric attributes, and write results into antenna params, site configuration, HSS state,
 * spectrum analysis, CBW items or remaining-rate lists. Several overrides call the base
 * implementation first and then add their own handling. UpdateMonitorConfigValues instead gathers
 * a need-to-update flag and passes it to the base call at its end. Most methods catch exceptions
 * and write them to ErrorLogger instead of rethrowing.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using WmuxDALImpl;
using WmuxDALCommon;


using WmuxCommonCS;


namespace WmuxBusinessLogic
{
    /// <summary>
    /// represents link manager for 2000 ODU .
    /// </summary>
    public partial class CODULinkManager2000 : CODUReflectionManager
    {

        #region Protected Methods
        /// <summary>
        /// Updates antennas values in AntennaParams from local and remote hashtables.
        /// </summary>
        /// <param name="p_communityType">community enum to update</param>
        protected override void UpdateAntennaValues(GlobalConsts.eCommunityType p_communityType)
        {
            // Any exception while reading or converting values is logged, and UpdateData is the
            // last step, so a failure leaves the stored antenna values unchanged. The params
            // object may still have been created.
            try
            {
                CAntennaParamsObj l_antennaParamsObj = null;
                Hashtable l_attributesValues = null;
                // Collects every antenna field first. The whole set is handed to the params object
                // at once, and only if no blocking condition was hit.
                SAntennaParamsDetails l_values = new SAntennaParamsDetails();
                string l_SysObjectID = string.Empty;
                int l_AntennaType = -1;
                CProductID l_productId = null;
                // Set to true when a value the update depends on is missing or unusable. When it
                // is true, the collected values are discarded at the end instead of applied.
                bool l_bUpdateToLog = false;

                // Selects the local or remote sources. Any other community leaves
                // l_attributesValues null, so nothing is updated. The params object is created
                // lazily on the first call for each side, and later calls reuse it.
                switch (p_communityType)
                {
                    case GlobalConsts.eCommunityType.eLocal:
                        if (m_localAntennaParams == null)
                        {
                            m_localAntennaParams = new CAntennaParams2000();
                        }
                        l_antennaParamsObj = m_localAntennaParams;
                        l_attributesValues = m_localAttributesValues;
                        l_SysObjectID = this.m_localSysObejctId;
                        l_AntennaType = m_localAntennaType.AttrValue;
                        l_productId = Link.LocalProductId;
                        break;
                    case GlobalConsts.eCommunityType.eRemote:
                        if (m_remoteAntennaParams == null)
                        {
                            m_remoteAntennaParams = new CAntennaParams2000();
                        }
                        l_antennaParamsObj = m_remoteAntennaParams;
                        l_attributesValues = this.m_remoteAttributesValues;
                        l_SysObjectID = this.m_remoteSysObejctId;
                        l_AntennaType = this.m_remoteAntennaType.AttrValue;
                        l_productId = Link.RemoteProductId;

                        break;
                }

                // A null attribute table means no data has been read for this side yet, so the
                // method ends without touching the params object.
                if ( l_attributesValues != null)
                {
                    // Each of the five gain and loss attributes must be present and numeric.
                    // Otherwise the field gets INVALID_ATTRIBUTE_VALUE and the update is blocked.
                    // For example, if ATTR_FEEDER_LOSS is absent, FeederLoss becomes invalid,
                    // UpdateData is skipped, and the params object keeps its previous values.
                    if (l_attributesValues.Contains(ATTR_ANTENNA_GAIN) && GlobalMethods.IsNumeric(l_attributesValues[ATTR_ANTENNA_GAIN]))
                        l_values.AntennaGain = (Convert.ToInt32(l_attributesValues[ATTR_ANTENNA_GAIN]));
                    else 
                    {
                        l_values.AntennaGain = (INVALID_ATTRIBUTE_VALUE);
                        l_bUpdateToLog = true;
                    }
                    if (l_attributesValues.Contains(ATTR_FEEDER_LOSS) && GlobalMethods.IsNumeric(l_attributesValues[ATTR_FEEDER_LOSS]))
                        l_values.FeederLoss = (Convert.ToInt32(l_attributesValues[ATTR_FEEDER_LOSS]));
                    else
                    {
                        l_values.FeederLoss = (INVALID_ATTRIBUTE_VALUE);
                        l_bUpdateToLog = true;
                    }
                    if (l_attributesValues.Contains(ATTR_MAX_ANTENNA_GAIN) && GlobalMethods.IsNumeric(l_attributesValues[ATTR_MAX_ANTENNA_GAIN]))
                        l_values.MaxAntennaGain = (Convert.ToInt32(l_attributesValues[ATTR_MAX_ANTENNA_GAIN]));
                    else
                    {
                        l_values.MaxAntennaGain = (INVALID_ATTRIBUTE_VALUE);
                        l_bUpdateToLog = true;
                    }
                    if (l_attributesValues.Contains(ATTR_MIN_ANTENNA_GAIN) && GlobalMethods.IsNumeric(l_attributesValues[ATTR_MIN_ANTENNA_GAIN]))
                        l_values.MinAntennaGain = (Convert.ToInt32(l_attributesValues[ATTR_MIN_ANTENNA_GAIN]));
                    else
                    {
                        l_values.MinAntennaGain = (INVALID_ATTRIBUTE_VALUE);
                        l_bUpdateToLog = true;
                    }
                    if (l_attributesValues.Contains(ATTR_ANTENNA_GAIN_SUPPORTED) && GlobalMethods.IsNumeric(l_attributesValues[ATTR_ANTENNA_GAIN_SUPPORTED]))
                        l_values.AntennaGainSupported = (Convert.ToInt32(l_attributesValues[ATTR_ANTENNA_GAIN_SUPPORTED]));
                    else
                    {
                        l_values.AntennaGainSupported = (INVALID_ATTRIBUTE_VALUE);
                        l_bUpdateToLog = true;
                    }

                    // The antenna type comes from the antenna type wrapper, not the hashtable. A
                    // value outside the enum is stored as the invalid marker but does not block
                    // the update.
                    if (Enum.IsDefined(typeof(WmuxCommonCS.GlobalConsts.eAntennaType), l_AntennaType))
                    {
                        l_values.AntennaType = (GlobalConsts.eAntennaType)l_AntennaType;

                    }
                    else
                    {

                        l_values.AntennaType = (GlobalConsts.eAntennaType)(INVALID_ATTRIBUTE_VALUE);
                    }

                    // TX mode and status are looked up without a Contains check. A missing or
                    // non-numeric value blocks the update only when the product supports
                    // diversity. On other products the invalid marker is stored and the update
                    // still proceeds.
                    if (GlobalMethods.IsNumeric(l_attributesValues[ATTR_ODU_ANTENNA_TX_MODE]))
                    {
                        l_values.AntennaTxMode = Convert.ToInt32(l_attributesValues[ATTR_ODU_ANTENNA_TX_MODE]);
                    }
                    else
                    {
                        l_values.AntennaTxMode = INVALID_ATTRIBUTE_VALUE;
                        if(l_productId.DiversitySupported)
                            l_bUpdateToLog = true;
                    }

                    // Reads l_productId only in the non-numeric case. That object must be set for
                    // the chosen side, or the exception is caught and nothing is applied.
                    if (GlobalMethods.IsNumeric(l_attributesValues[ATTR_ODU_ANTENNA_STATUS]))
                    {
                        l_values.AntennaConfigStatus = Convert.ToInt32(l_attributesValues[ATTR_ODU_ANTENNA_STATUS]);
                    }
                    else
                    {
                        l_values.AntennaConfigStatus = INVALID_ATTRIBUTE_VALUE;
                        if (l_productId.DiversitySupported)
                            l_bUpdateToLog = true;
                    }

                    // Whether the antenna is external comes from the last character of the system
                    // object id. An id ending in "2" gives true and any other digit gives false. A
                    // non-digit last character makes Convert.ToInt32 throw, which the catch logs,
                    // skipping the update.
                    if(l_SysObjectID != null && l_SysObjectID.Length > 0)
                    {
                        int l_tmpLastNum = Convert.ToInt32(l_SysObjectID.Substring(l_SysObjectID.Length - 1, 1));

                        if(l_tmpLastNum == 2)
                        {
                            l_values.AntennaExternal = true;
                        }
                        else
                        {
                            l_values.AntennaExternal = false;
                        }
                    }
                    else
                    {
                        // With no system object id, external is set to false and the update is
                        // blocked.
                        l_values.AntennaExternal = false;
                        l_bUpdateToLog = true;
                    }
                    // An unknown connection type is stored as the invalid marker but, unlike the
                    // gain fields, does not block the update.
                    if (GlobalMethods.IsNumeric(l_attributesValues[ATTR_ODU_ANTENNA_CONNECTION_TYPE]))
                    {
                        l_values.AntennaConnectionType = (GlobalConsts.eAntennaConnectionType)Convert.ToInt32(l_attributesValues[ATTR_ODU_ANTENNA_CONNECTION_TYPE]);
                    }
                    else
                    {
                        l_values.AntennaConnectionType = (GlobalConsts.eAntennaConnectionType)INVALID_ATTRIBUTE_VALUE;
                    }

                    
                    // Applies the values only when no blocking condition was met, so the params
                    // object never holds a partly invalid set from a single pass.
                    if(!l_bUpdateToLog)
                        l_antennaParamsObj.UpdateData(l_values);
                   
                }
            }
            catch (Exception e)
            {
                // Logs the stack trace and message; the caller is not told that the update failed.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Updates monitor config values for the relevant community.
        /// </summary>
        /// <param name="p_communityType">community enum to update</param>
        /// <param name="p_bNeedToUpdate">flag if an actiove data update is needed</param>
        protected override void UpdateMonitorConfigValues(GlobalConsts.eCommunityType p_communityType,
                                                                            bool p_bNeedToUpdate)
        {
            // p_bNeedToUpdate is passed by value. Setting it here only changes what is forwarded
            // to the base call at the end; the caller's variable is unaffected.
            try
            {
                // Records whether the call is for the local side. It is used later to choose
                // between the local and remote HSS state.
                bool l_bLocalEnum = false;

                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                {
                    l_bLocalEnum = true;
                    if (m_localAttributesValues.Contains(ATTR_TOTAL_TX_POWER) &&
                        GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_TOTAL_TX_POWER]))
                    {
                        // IsValueChanged compares the new total TX power with the value held by
                        // the wrapper. The wrapper's IsChanged is then read to decide whether an
                        // update is required.
                        BasicValueWrapper.IsValueChanged(m_localTotalTxPowerValue, Convert.ToInt32(m_localAttributesValues[ATTR_TOTAL_TX_POWER]), false);
                        if(m_localTotalTxPowerValue.IsChanged)
                        {
                            p_bNeedToUpdate = true;
                        }
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.eRemote)
                {
                    if (m_remoteAttributesValues.Contains(ATTR_TOTAL_TX_POWER) &&
                        GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_TOTAL_TX_POWER]))
                    {
                        BasicValueWrapper.IsValueChanged(m_remoteTotalTxPowerValue, Convert.ToInt32(m_remoteAttributesValues[ATTR_TOTAL_TX_POWER]), false);
                        if (m_remoteTotalTxPowerValue.IsChanged)
                        {
                            p_bNeedToUpdate = true;
                        }
                    }
                }

                Hashtable l_attributsValues = null;
                CSiteConfiguration l_siteConfig = null;
                bool l_isOverTheEthHss;

                // Picks the attribute table, site configuration and HSS-over-Ethernet capability
                // for the side. A null table or an unknown community returns early, so the base
                // method is not called in those cases. The site configuration is created on first
                // use.
                switch (p_communityType)
                {
                    case GlobalConsts.eCommunityType.eLocal:
                        l_attributsValues = m_localAttributesValues;
                        if (l_attributsValues == null)
                            return;
                        if (m_localSiteConfig == null)
                            m_localSiteConfig = new CSiteConfiguration();
                        l_siteConfig = m_localSiteConfig;
                        l_isOverTheEthHss = m_localProductIDRef.HssOverTheEthernetSupported;
                        break;

                    case GlobalConsts.eCommunityType.eRemote:
                        l_attributsValues = m_remoteAttributesValues;
                        if (l_attributsValues == null)
                            return;
                        if (m_remoteSiteConfig == null)
                            m_remoteSiteConfig = new CSiteConfiguration();
                        l_siteConfig = m_remoteSiteConfig;
                        l_isOverTheEthHss = m_remoteProductIDRef.HssOverTheEthernetSupported;
                        break;
                    default:
                        return;
                }

                // Shared parse buffer, reused by each of the integer attributes below.
                int l_bufer;

                // Port VLAN Support
                if (int.TryParse(l_attributsValues[ATTR_ODU_PORT_VLANSUPPORTED].ToString(), out l_bufer))
                {
                    bool l_value = l_bufer == 3;
                    if (l_siteConfig.OduVlanSupported != l_value)
                    {
                        l_siteConfig.OduVlanSupported = l_value;
                        p_bNeedToUpdate = true;
                    }
                }

                // HSS fields are read only when a state object exists and the product supports HSS
                // over Ethernet. Otherwise the method goes straight to the base call.
                CHSSState l_HSSState = l_bLocalEnum ? m_localHSSState : m_remoteHSSState;

                if (l_HSSState != null && l_isOverTheEthHss)
                {
                    // HSS Desired Synchronization Protocol
                    if (RetrieveIntResult(l_attributsValues, ATTR_HSS_DESIRED_SYNC_PROTO, out l_bufer))
                    {
                        // The desired sync protocol is stored without asking for an update, so a
                        // change here alone does not trigger one.
                        l_HSSState.DesiredSyncProto = (GlobalConsts.HssSyncProtocols)l_bufer;
                    }

                    // HSS Domain Id
                    String l_bufer1;
                    if (RetrieveStringResult(l_attributsValues, ATTR_HSS_DOMAIN_ID, out l_bufer1))
                    {
                        // Domain id is replaced only when the stored value is non-null and
                        // differs. A null stored value stays null here.
                        if ((l_HSSState.HssDomainId != null) && (!l_HSSState.HssDomainId.Equals(l_bufer1)))
                        {
                            p_bNeedToUpdate = true;
                            l_HSSState.HssDomainId = l_bufer1;
                        }
                    }

                    // HSS EHSM Ip Address
                    if (RetrieveStringResult(l_attributsValues, ATTR_HSS_EHSM_IP_ADDRESS, out l_bufer1))
                    {
                        // Same rule as the domain id: a null stored EHSM address is never filled
                        // in by this step.
                        if ((l_HSSState.EhsmIpAddress != null) && (!l_HSSState.EhsmIpAddress.Equals(l_bufer1)))
                        {
                            p_bNeedToUpdate = true;
                            l_HSSState.EhsmIpAddress = l_bufer1;
                        }
                    }

                    // HSS Delay To EHSM
                    if (RetrieveIntResult(l_attributsValues, ATTR_HSS_DELAY_TO_EHSM, out l_bufer))
                    {
                        // Delay to EHSM and, below, sync acquisition seconds are replaced only on
                        // change, and each change asks for an update.
                        if (l_HSSState.DelayToEhsm != l_bufer)
                        {
                            p_bNeedToUpdate = true;
                            l_HSSState.DelayToEhsm = l_bufer;
                        }
                    }

                    // HSS Sync Acquisition
                    if (RetrieveIntResult(l_attributsValues, ATTR_HSS_SYNC_ACQUSITION_SEC, out l_bufer))
                    {
                        if (l_HSSState.SyncSeconds != l_bufer)
                        {
                            p_bNeedToUpdate = true;
                            l_HSSState.SyncSeconds = l_bufer;
                        }
                    }

                    // HSS Ethernet VLAN
                    if (RetrieveIntResult(l_attributsValues, ATTR_HSS_ETHERNET_VLAN, out l_bufer))
                    {
                        // The attribute packs the VLAN id and priority as id*10 + priority. For
                        // example, 1235 gives id 123 and priority 5. The update flag is raised if
                        // either part changed, and both are stored afterwards.
                        if (l_bufer >= 10)
                        {
                            int l_id = l_bufer / 10;
                            int l_priority = l_bufer - (l_id * 10);

                            if (l_HSSState.HssVlanPriority != l_priority)
                            {
                                p_bNeedToUpdate = true;
                            }

                            if (l_HSSState.HssVlanId != l_id)
                            {
                                p_bNeedToUpdate = true;
                            }

                            l_HSSState.HssVlanPriority = l_priority;
                            l_HSSState.HssVlanId = l_id;
                        }
                        else
                        {
                            // Values below 10 reset id and priority to 0 without asking for an
                            // update.
                            l_HSSState.HssVlanPriority = 0;
                            l_HSSState.HssVlanId = 0;
                        }
                    }
                }

                // Passes the accumulated flag to the base implementation, which runs only if
                // nothing above returned early or threw.
                base.UpdateMonitorConfigValues(p_communityType, p_bNeedToUpdate);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// calculates the remaining rates for local or remote community
        /// </summary>
        /// <param name="p_communityType">which community to run calculation on</param>
        protected override bool CalculateRemainingRates(GlobalConsts.eCommunityType p_communityType)
        {
            // Returns whether the caller may continue. The result is false when an index in the
            // range is missing or holds a -1 sentinel, when an entry has both zero cost and zero
            // remainder, or when an exception occurs. Otherwise it is true.
            try
            {
                List<double> l_remainingRates = null;
                Dictionary<int, SPossibleServices> l_possibleServices = null;
                double l_diff = 0;
                int l_bandwidthValue = 0;
                int l_localTrunkCost = 0;
                int l_maxRateIndex = 0;
                bool l_isValid = false;
                bool l_continue = true;

                // For any other community, l_possibleServices stays null. Nothing is computed or
                // stored, and the method returns true.
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                {
                    l_possibleServices = m_localPossibleServices;
                    l_maxRateIndex = m_localMaxAvailableRateIndex;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.eRemote)
                {
                    l_possibleServices = m_remotePossibleServices;
                    l_maxRateIndex = m_remoteMaxAvailableRateIndex;
                }

                if ( (l_possibleServices != null) && (l_possibleServices.Count > 0) && 
                     (m_activeServiceObj != null))
                {

                    // The list starts with a 0 entry. It is followed by one entry for each rate
                    // index from the active service's MinRateIndex up to and including the side's
                    // max available rate index.
                    l_remainingRates = new List<double>();
                    l_remainingRates.Add(0);
                    l_isValid = true;

                    for (int i = m_activeServiceObj.MinRateIndex; i <= l_maxRateIndex; i++)
                    {
                        // A missing index or a -1 remaining rate or trunk cost ends the loop at
                        // once. The result is marked invalid and false is returned, so partial
                        // results are never stored.
                        if (l_possibleServices.ContainsKey(i) && 
                            l_possibleServices[i].RemainingRate != -1 &&
                            l_possibleServices[i].TrunkCost != -1)
                        {
                            l_bandwidthValue = l_possibleServices[i].RemainingRate;
                            // When the master's table has entries, the trunk cost for the same
                            // index is taken from it instead of from this side. That table must
                            // then contain index i, or the lookup fails and the catch returns
                            // false.
                            if (m_possibleServicesMaster != null && m_possibleServicesMaster.Count > 0)
                            {
                                l_localTrunkCost = m_possibleServicesMaster[i].TrunkCost;
                            }
                            else
                            {
                                l_localTrunkCost = l_possibleServices[i].TrunkCost;
                            }

                            // The free rate is the remaining rate minus the trunk cost, divided by
                            // MEGA. For example, remaining 5000 and cost 3000 add 2000/MEGA to the
                            // list.
                            l_diff = l_bandwidthValue - l_localTrunkCost;
                            l_diff /= MEGA;

                            // Negative differences are logged and left out. The list then has
                            // fewer entries than the index range, so list positions stop matching
                            // rate indices.
                            if (l_diff >= 0)
                                l_remainingRates.Add(l_diff);
                            else
                                ErrorLogger.addToLog("min rate index for active service is wrong", m_activeServiceObj.MinRateIndex.ToString(), LogLevel.eERROR);

                            // A zero difference with zero cost marks the result invalid and
                            // returns false. The loop does not break here, so later indices are
                            // still processed.
                            if ((l_diff == 0) && (l_localTrunkCost == 0))
                            {
                                l_isValid = false;
                                l_continue = false;
                            }
                        }
                        else
                        {
                            l_isValid = false;
                            l_continue = false;
                            break;
                        }
                    }
                }

                // A valid result is stored for its side. It is also stored as the master list when
                // this side is the master community.
                if (l_isValid)
                {
                    if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                    {
                        m_localRemainingRates = l_remainingRates;
                        
                    }
                    else if (p_communityType == GlobalConsts.eCommunityType.eRemote)
                    {
                        m_remoteRemainingRates = l_remainingRates;                        
                    }

                    if(p_communityType == m_masterCommunityType)
                    {
                        m_remainingRatesMaster = l_remainingRates;
                    }
                }

                return l_continue;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
            // Reached only after an exception was logged.
            return false;
        }

        /// <summary>
        /// overrides SearchSpecialCases in base class. It handles special cases
        /// when user made changes that are not solved easily by turning on flags
        /// </summary>
        /// <param name="p_objData">ArrayList of attributes values</param>
        protected override void SearchSpecialCases(ref ArrayList p_objData)
        {
            try
            {
                BLConsts.eObjFields tempKey = BLConsts.eObjFields.eUnKnown;
                // Flags are cleared before scanning, so after the call they describe only the
                // items in this batch.
                ResetSpecialCases();
                if ((p_objData != null) && (p_objData.Count > 0))
                {
                    foreach (CObjItem obj in p_objData)
                    {
                        // Each item's Key is cast to an object-field enum. Keys absent from the
                        // mapping table are ignored even if they match a case below.
                        tempKey = (BLConsts.eObjFields)obj.Key;

                        if (m_OIDMappingTable.ContainsKey(tempKey))
                        {
                            switch (tempKey)
                            {
                                // Either the remote transmit direction frequency or the air
                                // frequency plan index marks the air settings as being modified.
                                case BLConsts.eObjFields.eRemoteTransmitDirectionFrequency:
                                case BLConsts.eObjFields.eAirFrequencyPlanIndex:
                                    m_IsAirBeingModified = true;
                                    break;
                                case BLConsts.eObjFields.eTDMEvaluationState:
                                    m_TDMEvaluationBeingSet = true;
                                    break;
                                case BLConsts.eObjFields.eLicenseKey:
                                    m_isLicenseKeyModified = true;
                                    break;
                                default:
                                    break;
                            }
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
        /// From scheduleTimer send us notification when time is up.
        /// action list can be found in CAction.
        /// </summary>
        /// <param name="sender">from scheduleTimer</param>
        /// <param name="e">Event arguments</param>
        protected override void m_scheduleTimer_OnFire(object sender, FireEventArgs e)
        {
            // The base handler runs first and outside the try block, so exceptions from it
            // propagate to the caller. Only the actions listed below get extra handling here; any
            // other action does nothing more.
            base.m_scheduleTimer_OnFire(sender, e);

            try
            {
                switch (e.ActionName)
                {
                    case CAction.eScheduleActions.eSendServiceUpdatedEvent:
                        ServiceUpdated();
                        break;
                    case CAction.eScheduleActions.eActivateMonitorConfigData:
                        ActivateMonitorConfigurationData(false);
                        break;
                    case CAction.eScheduleActions.eSetNSCellsData:
                        // this action is relevant only for units that has INC data.
                        // so this action is not relevant to 2x2 units - just run the diagnostics stage
                        SetRepairItem(GlobalConsts.eQueryStages.eDiagnostics, false);
                        break;
                    // A refresh timer action queues the pre-spectrum data stage of the repair and
                    // query sequence.
                    case CAction.eScheduleActions.eSetRefreshTimer:
                        SetRepairItem(GlobalConsts.eQueryStages.ePreSpectrumData, false);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// check for cases where attributes indices needs to be created or changed
        /// </summary>
        /// <param name="p_key">enum that represents the current attribute to handle</param>
        /// <returns>true if this is a special case to handle</returns>
        protected override bool IsSpecialAttributesIndicesCases(BLConsts.eObjFields p_key)
        {
            try
            {
                bool retVal = false;
                // Every listed field returns true and any other field returns false. An exception
                // also yields false after logging.
                switch (p_key)
                {
                    case BLConsts.eObjFields.eAirChannelPlanInUse:
                    case BLConsts.eObjFields.eTransmitDirectionIF:
                    case BLConsts.eObjFields.eTransmitDirectionTfi:
                    case BLConsts.eObjFields.eRemoteTransmitDirectionIF:
                    case BLConsts.eObjFields.eTransmitDirectionFrequency:
                    case BLConsts.eObjFields.eFrameLength:
                    case BLConsts.eObjFields.eAirLicensedCapacity:
                    case BLConsts.eObjFields.eTDMCurrentErrors:

                    case BLConsts.eObjFields.eHSSRSWHWMismatch:
                    case BLConsts.eObjFields.eHSSCommunicationEnabled:
                    case BLConsts.eObjFields.eHSSDistance:
                    case BLConsts.eObjFields.eHSSHubDelay:
                    case BLConsts.eObjFields.eHSSLock:
                    case BLConsts.eObjFields.eHSSNominalDistance:
                    case BLConsts.eObjFields.eHSSProtocolVersionSupported:
                    case BLConsts.eObjFields.eHSSRead:
                    case BLConsts.eObjFields.eHSSSiteHWVersion:
                    case BLConsts.eObjFields.eHSSSiteMinInt:
                    case BLConsts.eObjFields.eHSSSiteRSWVersion:
                    case BLConsts.eObjFields.eHSSSiteSWVersion:
                    case BLConsts.eObjFields.eHSSSyncAlgoType:
                    case BLConsts.eObjFields.eHSSSyncCoarseStatus:
                    case BLConsts.eObjFields.eHSSSyncLossRatio:
                    case BLConsts.eObjFields.eHSSSyncState:

                    case BLConsts.eObjFields.eHSSSyncProtoDesired:
                    case BLConsts.eObjFields.eHssDomainId:
                    case BLConsts.eObjFields.eHssEthernetVlanId:
                    case BLConsts.eObjFields.eHssEthernetVlanPriority:
                    case BLConsts.eObjFields.eHssOnTheEthernetMessageStatus:
                    case BLConsts.eObjFields.eHssOnTheEthernetMessageType:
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
        /// resets the remote link data to default
        /// </summary>
        protected override void ResetRemoteData()
        {
            // Base reset runs first. Then the remote antenna type is set to the invalid marker and
            // the existing remote spectrum analysis data is cleared, keeping the same object.
            base.ResetRemoteData();        

            m_remoteAntennaType.AttrValue = INVALID_ATTRIBUTE_VALUE;

            if (m_remoteSpectrumAnalysis != null)
            {
                m_remoteSpectrumAnalysis.Clear();
            }
        }




        /// <summary>
        /// Updates the initial query values. 
        /// </summary>
        /// <param name="p_communityType">community to update</param>
        protected override void UpdateInitialQueryValues(GlobalConsts.eCommunityType p_communityType)
        {
            // Runs the base initial query handling first. This method has no try block, so
            // exceptions here reach the caller.
            base.UpdateInitialQueryValues(p_communityType);

            if (p_communityType == GlobalConsts.eCommunityType.eLocal)
            {               
                // The bridge config attribute must be present, since ToString is called on it.
                // m_localBrigdeMode becomes true exactly when the value equals the router device
                // mode. Non-numeric or empty values leave it unchanged.
                if (!string.IsNullOrEmpty(m_localAttributesValues[ATTR_ODU_BRIDGE_CONFIG].ToString()) &&
                    GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ODU_BRIDGE_CONFIG]))
                {
                    m_localBrigdeMode = Convert.ToInt32(m_localAttributesValues[ATTR_ODU_BRIDGE_CONFIG]) == (int)GlobalConsts.eDeviceMode.eRouter ? true : false;
                }
                                
                // The spectrum analysis object is created on first use. Its oper state is only
                // overwritten when the attribute is numeric.
                if (m_localSpectrumAnalysis == null)
                    m_localSpectrumAnalysis = new CSpectrumAnalysis();
                              
                if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ODU_SPEC_OPER_STATE]))
                {
                    m_localSpectrumAnalysis.SpecOperState = (CSpectrumAnalysis.eSpectrumOperStates)Convert.ToInt32(m_localAttributesValues[ATTR_ODU_SPEC_OPER_STATE]);
                }
                             
                // Must follow the oper state update, because ActivateSpectrumAttributes decides
                // activation from SpecOperState.
                ActivateSpectrumAttributes(p_communityType);

                int l_bufer;
                // GetProductId(true) gives the local product. GBE support is true only when the
                // parsed value equals eEnabled.
                if (this.GetProductId(true) != null && int.TryParse(m_localAttributesValues[ATTR_ODU_ETH_GBESUPPORTED].ToString(), out l_bufer))
                {
                    this.GetProductId(true).OduGbeSupported = l_bufer == (int)GlobalConsts.eGBESupport.eEnabled;
                }
                
            }

            else if (p_communityType == GlobalConsts.eCommunityType.eRemote)
            {
                // Mirrors the local branch for the remote unit, using GetProductId(false) for the
                // product.
                if (!string.IsNullOrEmpty(m_remoteAttributesValues[ATTR_ODU_BRIDGE_CONFIG].ToString()) &&
                    GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_ODU_BRIDGE_CONFIG]))
                {
                    m_remoteBrigdeMode = Convert.ToInt32(m_remoteAttributesValues[ATTR_ODU_BRIDGE_CONFIG]) == (int)GlobalConsts.eDeviceMode.eRouter ? true : false;
                }
                
                if (m_remoteSpectrumAnalysis == null)
                    m_remoteSpectrumAnalysis = new CSpectrumAnalysis();

                if (GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_ODU_SPEC_OPER_STATE]))
                {
                    m_remoteSpectrumAnalysis.SpecOperState = (CSpectrumAnalysis.eSpectrumOperStates)Convert.ToInt32(m_remoteAttributesValues[ATTR_ODU_SPEC_OPER_STATE]);
                }
               
                ActivateSpectrumAttributes(p_communityType);

                int l_bufer;               
                if (this.GetProductId(false) != null && int.TryParse(m_remoteAttributesValues[ATTR_ODU_ETH_GBESUPPORTED].ToString(), out l_bufer))
                {
                    this.GetProductId(false).OduGbeSupported = l_bufer == (int)GlobalConsts.eGBESupport.eEnabled;
                }
            }   
        }

        /// <summary>
        /// Runs base HSS handling first, then returns early for a side whose product lacks HSS over
        /// Ethernet. Otherwise it reads the Ethernet sync status and the supported sync protocol,
        /// defaulting to OutOfSync and HsPTP when either cannot be read. It then hands both to the
        /// selected HSS state.
        /// </summary>
        protected override void UpdateHSSValues(GlobalConsts.eCommunityType communityType, ref bool needToUpdate)
        {
            base.UpdateHSSValues(communityType, ref needToUpdate);

            if (communityType == GlobalConsts.eCommunityType.eLocal && !m_localProductIDRef.HssOverTheEthernetSupported)
            {
                return;
            }
            if (communityType == GlobalConsts.eCommunityType.eRemote && !m_remoteProductIDRef.HssOverTheEthernetSupported)
            {
                return;
            }

            bool l_bLocal = false;
            GlobalConsts.HssEthernetSyncStatuses l_OTESyncStatus = GlobalConsts.HssEthernetSyncStatuses.OutOfSync;
            GlobalConsts.HssSyncProtocols l_OTASyncProto = GlobalConsts.HssSyncProtocols.HsPTP;
            Hashtable l_attributesValues = null;

            // The attribute table is chosen only when the side's product also reports HSS support;
            // otherwise it stays null.
            if (communityType == GlobalConsts.eCommunityType.eLocal && m_localProductIDRef.HSSSupported)
            {
                l_attributesValues = this.m_localAttributesValues;
                l_bLocal = true;
            }
            else if (communityType == GlobalConsts.eCommunityType.eRemote && m_remoteProductIDRef.HSSSupported)
            {
                l_attributesValues = this.m_remoteAttributesValues;
            }

            int l_bufer;
            
            CHSSState l_HSSState = l_bLocal ? m_localHSSState : m_remoteHSSState;

            // HSS Synchronization Status Ethernet
            if (RetrieveIntResult(l_attributesValues, ATTR_HSS_SYNC_STAT_ETH, out l_bufer))
            {
                l_OTESyncStatus = (GlobalConsts.HssEthernetSyncStatuses)l_bufer;
            }

            // HSS Supported Synchronization Protocol
            if (RetrieveIntResult(l_attributesValues, ATTR_HSS_SUPPORTED_SYNC_PROTO, out l_bufer))
            {
                l_OTASyncProto = (GlobalConsts.HssSyncProtocols)l_bufer;

            }

            // Update.
            l_HSSState.UpdateHssOverTheEthData(l_OTESyncStatus, l_OTASyncProto, ref needToUpdate);
        }                

        /// <summary>
        /// Turns polling of the three HSS-over-Ethernet monitor entries on or off for one side
        /// only. Any other community value changes nothing.
        /// </summary>
        protected void ActivateHssOverTheEthernetAttributes(GlobalConsts.eCommunityType communityType, bool isActive)
        {
            if (communityType == GlobalConsts.eCommunityType.eLocal)
            {
                m_OIDMonitorTable[BLConsts.eObjFields.eHSSSyncProtoOTE].ActivatedLocal = isActive;
                m_OIDMonitorTable[BLConsts.eObjFields.eHSSSyncStatusEth].ActivatedLocal = isActive;
                m_OIDMonitorTable[BLConsts.eObjFields.eHSSSyncProtoOTA].ActivatedLocal = isActive;
            }
            else if (communityType == GlobalConsts.eCommunityType.eRemote)
            {
                m_OIDMonitorTable[BLConsts.eObjFields.eHSSSyncProtoOTE].ActivatedRemote = isActive;
                m_OIDMonitorTable[BLConsts.eObjFields.eHSSSyncStatusEth].ActivatedRemote = isActive;
                m_OIDMonitorTable[BLConsts.eObjFields.eHSSSyncProtoOTA].ActivatedRemote = isActive;
            }

        }

        /// <summary>
        /// Activates\deactivates spectrum analyzer attributes according to the received data from the product.
        /// </summary>
        /// <param name="p_communityType">community to update</param>
        private void ActivateSpectrumAttributes(GlobalConsts.eCommunityType p_communityType)
        {
            // All five wrappers are fetched before any flag is set, so if a lookup throws, the
            // exception is logged and no activation state changes.
            try
            {
                AttributeWrapper l_snrIndex = m_OIDMappingTable[BLConsts.eObjFields.eSnrIndex];
                AttributeWrapper l_inbandResults = m_OIDMappingTable[BLConsts.eObjFields.eInbandResults];
                AttributeWrapper l_specAnalysisMaxAge = m_OIDMappingTable[BLConsts.eObjFields.eSpecAnalysisMaxAge];
                AttributeWrapper l_inbandSpecAnalysysControl = m_OIDMappingTable[BLConsts.eObjFields.eInbandSpecAnalysysControl];
                AttributeWrapper l_inbandSpecAnalyzerMaxAge = m_OIDMappingTable[BLConsts.eObjFields.eOduMaxAge];

                switch (p_communityType)
                {
                    case GlobalConsts.eCommunityType.eLocal:
                        // The spectrum attributes are polled only when analysis data exists and
                        // its oper state is not eNotSupported. Otherwise all five are switched off
                        // for that side.
                        if ((m_localSpectrumAnalysis != null) && (m_localSpectrumAnalysis.SpecOperState != CSpectrumAnalysis.eSpectrumOperStates.eNotSupported))
                        {
                            l_snrIndex.ActivatedLocal = true;
                            l_inbandResults.ActivatedLocal = true;
                            l_specAnalysisMaxAge.ActivatedLocal = true;
                            l_inbandSpecAnalysysControl.ActivatedLocal = true;
                            l_inbandSpecAnalyzerMaxAge.ActivatedLocal = true;
                        }
                        else
                        {
                            l_snrIndex.ActivatedLocal = false;
                            l_inbandResults.ActivatedLocal = false;
                            l_specAnalysisMaxAge.ActivatedLocal = false;
                            l_inbandSpecAnalysysControl.ActivatedLocal = false;
                            l_inbandSpecAnalyzerMaxAge.ActivatedLocal = false;
                        }
                        break;
                    case GlobalConsts.eCommunityType.eRemote:
                        // Same rule for the remote side, setting the remote activation flags.
                        if ((m_remoteSpectrumAnalysis != null) && (m_remoteSpectrumAnalysis.SpecOperState != CSpectrumAnalysis.eSpectrumOperStates.eNotSupported))
                        {
                            l_snrIndex.ActivatedRemote = true;
                            l_inbandResults.ActivatedRemote = true;
                            l_specAnalysisMaxAge.ActivatedRemote = true;
                            l_inbandSpecAnalysysControl.ActivatedRemote = true;
                            l_inbandSpecAnalyzerMaxAge.ActivatedRemote = true;
                        }
                        else
                        {
                            l_snrIndex.ActivatedRemote = false;
                            l_inbandResults.ActivatedRemote = false;
                            l_specAnalysisMaxAge.ActivatedRemote = false;
                            l_inbandSpecAnalysysControl.ActivatedRemote = false;
                            l_inbandSpecAnalyzerMaxAge.ActivatedRemote = false;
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
        /// Initializes the mapping tables for the CBW operations.
        /// </summary>
        protected override void InitCBWMappingTable()
        {
            // Base entries are added first. Index 4 is then mapped to MAX_RFP_VALUES_NUMBER.
            base.InitCBWMappingTable();
            m_CBWIndexValueMappingTable.Add(4, MAX_RFP_VALUES_NUMBER);
        }

        /// <summary>
        /// Creates new object of type CCBWItemWrapper.
        /// </summary>
        /// <param name="p_value">CBW value for the channel</param>
        /// <param name="p_state">state of the channel</param>
        /// <param name="p_cbwIndex">index of the channel</param>
        /// <param name="p_communityType">community type</param>
        /// <returns>the new created CCBWItemWrapper object</returns>
        protected override CCBWItemWrapper CreateCbwObject(int p_value
            , WmuxCommonCS.GlobalConsts.eCBWACSStates p_state, int p_cbwIndex
            , WmuxCommonCS.GlobalConsts.eCommunityType p_communityType)
        {
            CCBWItemWrapper2000 l_cbwItem = null;
            // A non-master side always gets conflict state eNone. Only the master side reads a
            // conflict value from its unit.
            if (p_communityType != m_masterCommunityType)
            {
                l_cbwItem = new CCBWItemWrapper2000(p_value, p_state
                    , CCBWItemWrapper2000.eConflictStates.eNone, p_cbwIndex);
            }
            else
            {
                // Starts from the local table and switches to the remote table when the master is
                // the remote side.
                Hashtable l_attrValues = m_localAttributesValues;
                if (p_communityType == GlobalConsts.eCommunityType.eRemote)
                {
                    l_attrValues = m_remoteAttributesValues;
                }

                int l_bufer;
                
                // The conflict attribute key is ATTR_ODU_CBW_ATDD_CONFLICT followed by the channel
                // index; for example, index 3 appends "3". A value that does not parse as an
                // integer falls back to eNone.
                if(int.TryParse(l_attrValues[String.Concat(ATTR_ODU_CBW_ATDD_CONFLICT, p_cbwIndex)].ToString(), out l_bufer))
                {
                    l_cbwItem = new CCBWItemWrapper2000(p_value, p_state, (CCBWItemWrapper2000.eConflictStates)l_bufer, p_cbwIndex);
                }
                else
                {
                    l_cbwItem = new CCBWItemWrapper2000(p_value, p_state, CCBWItemWrapper2000.eConflictStates.eNone, p_cbwIndex);
                }
            }
            return l_cbwItem;
        }
        #endregion
    }
}
