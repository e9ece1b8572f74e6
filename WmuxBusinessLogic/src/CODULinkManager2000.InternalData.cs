/*
 * Turns the per-side attribute tables from the latest poll (m_localAttributesValues and
 * m_remoteAttributesValues) into the link manager's internal model objects. UpdateInternalData
 * sends each query stage to its handler and then to the base class. The other methods each fill
 * one area for the local or remote side: basic link data, the maximum TX power table, IDU
 * inventory, the available-rate list with its min/max indices, and the possible-services table.
 * UpdateBasicDataValues also decides which side is master (m_masterCommunityType), and
 * UpdateBasicDataValues and UpdatePossibleServicesValues read that value. UpdateRatesValues has to
 * rebuild a side's rate list before the min/max search runs on it, and it makes that call itself.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        /// <summary>
        /// Dispatches one finished query stage to the stage-specific updater(s) and then always to
        /// the base implementation, so the base logic runs after this class has refreshed its own
        /// objects. Stages with no case here reach only the base. Any exception, including one from
        /// the base call, is logged and swallowed, so the caller never sees a failure.
        /// </summary>
        protected override void UpdateInternalData(GlobalConsts.eQueryStages p_queryStage, GlobalConsts.eCommunityType p_communityType, GlobalConsts.eBusinessLogicTypes p_BLType)
        {
            try
            {
                // A value cast from an integer that matches no named stage is logged and dropped
                // here, and the base implementation is skipped for it as well.
                if (!Enum.IsDefined(typeof(GlobalConsts.eQueryStages), p_queryStage))
                {
                    ErrorLogger.addToLog("Not defined query stage", p_queryStage.ToString(), LogLevel.Error);
                    return;
                }
                switch (p_queryStage)
                {
                    case GlobalConsts.eQueryStages.GET_ANTENNA:
                        UpdateAnntenaType(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_PRE_SPECTRUM_DATA:
                        UpdatePreSpectrumData(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_SPECTRUM_DATA:
                        UpdateSpectrumData(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_PRE_ASSOCIATED_DATA:
                        // The pre-associated stage refreshes three areas in this fixed order from
                        // the same polled data: ATDD, distance table, then line parameters.
                        UpdateAtddData(p_communityType);
                        UpdateDistanceTableValues(p_communityType);
                        UpdateLineParams(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_QOS_DATA:
                        UpdateQoSData(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.PortConfig:
                        UpdatePortConnections(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.EhssConfig:
                        UpdateOduVlanConfigurations(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.EhssMembershipConfig:
                        UpdateIduVlanMembershipConfig(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_SYNC_LOSS_THRESHOLD:
                        UpdateSyncLossThreshold(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_PREFERED_CHANNELS:
                        UpdatePreferedChannels(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GetCrcError:
                        UpdateIduCrcData(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GetSpectrumTimeout:
                        UpdateSpectrumTimeout(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_PRE_ASSOCIATED_HSS_DATA:
                        UpdatePreHssAssociatedData(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_ASSOCIATED_HSS_DATA:
                        UpdateHssAssociatedData(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_PRE_HSS_DISCOVERY:
                        UpdateHssPreDiscovery(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GET_HSS_DISCOVERY:
                        UpdateHssDiscoveryData(p_communityType);
                        break;

                    case GlobalConsts.eQueryStages.GetVlanTaggingConfig:
                        // The VLAN tagging stage updates two areas: tagging support first, then
                        // the VLAN data for the HSS side.
                        UpdateVLANTaggingSupport(p_communityType);
                        UpdateVLANForEHssData(p_communityType);
                        break;

                }
                // Reached only for defined stages and only after the switch, so the base class
                // sees values that the derived handlers have already updated.
                base.UpdateInternalData(p_queryStage, p_communityType, p_BLType);

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Builds one SBasicDataDetails snapshot for a side from its attribute table, then hands it
        /// to that side's site object. It also updates the shared master/slave decision, pushes
        /// ATDD values, schedules HSS and configuration fetches, raises state-machine events when
        /// the changes counter or set mode changes, and forwards the chat index. A field is set
        /// only when its attribute is present and, for numeric fields, when it passes IsNumeric.
        /// Otherwise the -1 or empty default stays.
        /// </summary>
        protected override void UpdateBasicDataValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_attributesValues = null;
                CBasicDataObj l_basicDataSiteObj = null;
                GlobalConsts.eCommunityType oppositeCommunityType = GlobalConsts.eCommunityType.UNDEFINE;
                WmuxDALImpl.ValueWrapperInt l_changesCounter = null;
                WmuxDALImpl.ValueWrapperInt l_setMode = null;
                CHSSState l_HssState = null;
                WmuxDALImpl.ValueWrapperInt l_frameFillMode = null;

                GlobalConsts.eLinkStatus l_linkStatus = GlobalConsts.eLinkStatus.Down;
                // The -1 values and empty strings mean "not reported". EthernetActive defaults to
                // false, and the master-only fields keep these defaults whenever this side is not
                // the master.
                SBasicDataDetails l_basicDataDetails = new SBasicDataDetails
                {
                    EthernetActive = false,
                    LinkName = string.Empty,
                    SSID = string.Empty,
                    SiteName = string.Empty,
                    CurrentFrequency = -1,
                    RFD = -1,
                    AvailableTrunks = -1,
                    ActiveTrunks = -1,
                    CurrentRateIndex = -1,
                    LinkLock = -1,
                    AvailableTrunksT1 = -1,
                    CBW = -1,
                    OperationMode = -1,
                    EthernetAvailable = -1
                };
                // Chooses the per-side table and state wrappers. For a community other than
                // LocalInfo or RemoteInfo the table stays null, so the first Contains call below
                // throws and the catch block logs it.
                if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                {
                    l_attributesValues = m_localAttributesValues;
                    // With no poll data yet for this side, the method returns before creating the
                    // site object or touching any state.
                    if (l_attributesValues == null)
                        return;
                    // The site object is created lazily once per side. The constructor gets true
                    // for local and false for remote.
                    if (m_localBasicDataSiteObj == null)
                        m_localBasicDataSiteObj = new CBasicDataSite2000(true);
                    l_basicDataSiteObj = m_localBasicDataSiteObj;
                    // This is the side that becomes master when this side reports that it is not
                    // master.
                    oppositeCommunityType = GlobalConsts.eCommunityType.RemoteInfo;
                    l_changesCounter = m_localChangesCounter;
                    l_setMode = m_localOduSetMode;
                    l_HssState = m_localHSSState;
                    l_frameFillMode = m_localFrameFillModeMode;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteInfo)
                {
                    l_attributesValues = m_remoteAttributesValues;
                    if (l_attributesValues == null)
                        return;
                    if (m_remoteBasicDataSiteObj == null)
                        m_remoteBasicDataSiteObj = new CBasicDataSite2000(false);
                    l_basicDataSiteObj = m_remoteBasicDataSiteObj;
                    oppositeCommunityType = GlobalConsts.eCommunityType.LocalInfo;
                    l_changesCounter = m_remoteChangesCounter;
                    l_setMode = m_remoteOduSetMode;
                    l_HssState = m_remoteHSSState;
                    l_frameFillMode = m_remoteFrameFillModeMode;
                }

                //get air params
                if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_LINK_STATUS) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_BASIC_LINK_STATUS]))
                {
                    // The raw number is cast directly to eLinkStatus with no range check. When the
                    // attribute is missing or not numeric, the status stays Down.
                    l_linkStatus = (GlobalConsts.eLinkStatus)Convert.ToInt32(l_attributesValues[InformationModel.ATTR_BASIC_LINK_STATUS]);

                }
                if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_LINK_NAME))
                {
                    l_basicDataDetails.LinkName = l_attributesValues[InformationModel.ATTR_BASIC_LINK_NAME].ToString();

                }
                if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_SSID))
                {
                    l_basicDataDetails.SSID = l_attributesValues[InformationModel.ATTR_BASIC_SSID].ToString();

                }
                if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_CURRENT_FREQUENCY) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_BASIC_CURRENT_FREQUENCY]))
                {
                    l_basicDataDetails.CurrentFrequency = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_BASIC_CURRENT_FREQUENCY]);

                }
                // The master side is chosen while it is still unknown (-1) and re-checked each
                // poll while the link is established. Otherwise the last decision is kept. For
                // example, if the local side reports 1, master becomes LocalInfo. If it reports
                // any other number, master becomes RemoteInfo.
                if ((int)m_masterCommunityType == -1 || IsLinkEstablished())
                {
                    if (l_attributesValues.Contains(InformationModel.ATTR_AIR_MASTER_SLAVE) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_AIR_MASTER_SLAVE]))
                    {
                        m_masterCommunityType = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_AIR_MASTER_SLAVE]) == 1 ? p_communityType : oppositeCommunityType;
                    }
                }
                if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_SITE_NAME))
                {
                    l_basicDataDetails.SiteName = l_attributesValues[InformationModel.ATTR_BASIC_SITE_NAME].ToString();

                }
                // Trunks, RFD, Ethernet and ATDD values are taken only from the master side. Until
                // a master is known, neither side matches, so these fields stay at their defaults.
                if (p_communityType == m_masterCommunityType) //if the community is master set master's values
                {
                    if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_RFD) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_BASIC_RFD]))
                    {
                        l_basicDataDetails.RFD = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_BASIC_RFD]);

                    }

                    if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_AVAILABLE_TRUNKS) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_BASIC_AVAILABLE_TRUNKS]))
                    {
                        l_basicDataDetails.AvailableTrunks = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_BASIC_AVAILABLE_TRUNKS]);

                    }
                    if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_ACTIVE_TRUNKS) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_BASIC_ACTIVE_TRUNKS]))
                    {
                        l_basicDataDetails.ActiveTrunks = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_BASIC_ACTIVE_TRUNKS]);

                    }
                    if (l_attributesValues.Contains(InformationModel.ATTR_ARA_ETH_ACTIVE) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_ARA_ETH_ACTIVE]))
                    {
                        // EthernetActive is true only for a raw value of exactly 2. Any other
                        // number, including 1, gives false.
                        l_basicDataDetails.EthernetActive = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_ARA_ETH_ACTIVE]) == 2;

                    }
                    if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_AVAILABLE_TRUNKS_T1) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_BASIC_AVAILABLE_TRUNKS_T1]))
                    {
                        l_basicDataDetails.AvailableTrunksT1 = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_BASIC_AVAILABLE_TRUNKS_T1]);

                    }
                    if (l_attributesValues.Contains(InformationModel.ATTR_ARA_ETH_AVAILABLE) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_ARA_ETH_AVAILABLE]))
                    {
                        l_basicDataDetails.EthernetAvailable = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_ARA_ETH_AVAILABLE]);

                    }
                    // Unlike the fields above, this reads the ATDD attribute without a Contains
                    // check and passes false as the third IsValueChanged argument. The value
                    // handed to the ATDD object is read back from the m_atddCurrentMaster wrapper.
                    if (GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_ODU_ATDD_CURRENT]) && m_attdMasterObj != null &&
                        WmuxDALImpl.BasicValueWrapper.IsValueChanged(m_atddCurrentMaster, Convert.ToInt32(l_attributesValues[InformationModel.ATTR_ODU_ATDD_CURRENT]), false))
                    {
                        m_attdMasterObj.SetCurrent = m_atddCurrentMaster.AttrValue;
                        // An HSS data fetch is queued only when ATDD is supported, the HSS state
                        // is known, no pre-scan or scan is in progress, and the timer exists.
                        if (l_HssState != null && m_attdMasterObj.Supported &&
                            l_HssState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.ePreScan &&
                            l_HssState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.eScan && m_scheduleTimer != null)
                        {
                            m_scheduleTimer.addAction(WmuxDALCommon.CAction.eScheduleActions.GetHssData);
                        }
                    }
                    if (GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_ODU_ATDD_DESIRED]) && m_attdMasterObj != null &&
                        WmuxDALImpl.BasicValueWrapper.IsValueChanged(m_atddDesiredMaster, Convert.ToInt32(l_attributesValues[InformationModel.ATTR_ODU_ATDD_DESIRED]), false))
                    {
                        // The desired ATDD value is handled the same way as the current one, but a
                        // change here queues no HSS fetch.
                        m_attdMasterObj.SetDesired = m_atddDesiredMaster.AttrValue;
                    }
                }
                if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_CURRENT_RATE_INDEX) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_BASIC_CURRENT_RATE_INDEX]))
                {
                    l_basicDataDetails.CurrentRateIndex = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_BASIC_CURRENT_RATE_INDEX]);

                }
                if (l_attributesValues.Contains(InformationModel.ATTR_BASIC_LINK_LOCK) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_BASIC_LINK_LOCK]))
                {
                    l_basicDataDetails.LinkLock = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_BASIC_LINK_LOCK]);

                }
                // A change in the device's changes counter means its configuration changed.
                // Configuration monitoring is switched on, a configuration fetch is queued, and
                // EIDEcCounterChanged is raised with the side that changed.
                if (l_attributesValues.Contains(InformationModel.ATTR_CHANGES_COUNTER) &&
                    GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_CHANGES_COUNTER]) &&
                    WmuxDALImpl.BasicValueWrapper.IsValueChanged(l_changesCounter, Convert.ToInt32(l_attributesValues[InformationModel.ATTR_CHANGES_COUNTER])))
                {
                    ActivateMonitorConfigurationData(true);

                    m_scheduleTimer.addAction(WmuxDALCommon.CAction.eScheduleActions.GetConfigurationData);
                    SendEvent(CBLStateMachine.EventID.EIDEcCounterChanged, new object[] { p_communityType });
                }

                if (l_attributesValues.Contains(InformationModel.ATTR_CURRENT_CBW) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_CURRENT_CBW]))
                {
                    l_basicDataDetails.CBW = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_CURRENT_CBW]);

                }
                if (l_attributesValues.Contains(InformationModel.ATTR_SRV_MODE) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_SRV_MODE]))
                {
                    l_basicDataDetails.OperationMode = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_SRV_MODE]);

                }
                // The trunk type is always taken from the local TDM type wrapper, even when the
                // remote side is being updated.
                l_basicDataDetails.TrunksType = (GlobalConsts.eTrunksType)m_localTDMType.AttrValue;

                if (l_attributesValues.Contains(InformationModel.ATTR_ODU_SET_MODE) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_ODU_SET_MODE]))
                {
                    int valueChanged = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_ODU_SET_MODE]);
                    // EIDReadOnlyStateChanged is raised only when the set-mode value differs from
                    // the side's stored wrapper, not on every poll.
                    if (WmuxDALImpl.BasicValueWrapper.IsValueChanged(l_setMode, valueChanged))
                        SendEvent(CBLStateMachine.EventID.EIDReadOnlyStateChanged, new object[] { p_communityType });
                }

                if (l_attributesValues.Contains(InformationModel.ATTR_FRAME_FILL_MODE) && GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_FRAME_FILL_MODE]))
                {
                    int valueChanged = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_FRAME_FILL_MODE]);
                    // The return value is not used. The call is made only for its effect on the
                    // side's frame-fill wrapper.
                    WmuxDALImpl.BasicValueWrapper.IsValueChanged(l_frameFillMode, valueChanged);
                }

                //chat
                if (GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_ODU_CHAT_CURRENT_INDEX]) && m_chatDataModel != null)
                {
                    // The two sides are treated differently. The local side updates the chat model
                    // only when its index changed, then refreshes the remote-is-typing monitor.
                    // The remote side passes its index to the chat model on every poll.
                    if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                    {
                        if (WmuxDALImpl.BasicValueWrapper.IsValueChanged(m_localChatCurrentIndex, Convert.ToInt32(l_attributesValues[InformationModel.ATTR_ODU_CHAT_CURRENT_INDEX])))
                        {
                            m_chatDataModel.UpdateCurrentIndex(m_localChatCurrentIndex.AttrValue, p_communityType);
                        }
                        // Local polling of the remote-is-typing field is turned on or off to
                        // follow whether the chat model currently requests typing status.
                        m_OIDMappingTable[BLConsts.eObjFields.ObjFieldChatRemoteIsTyping].ActivatedLocal = m_chatDataModel.IsRequestTyping;
                    }
                    else
                    {
                        WmuxDALImpl.BasicValueWrapper.IsValueChanged(m_remoteChatCurrentIndex, Convert.ToInt32(l_attributesValues[InformationModel.ATTR_ODU_CHAT_CURRENT_INDEX]));
                        m_chatDataModel.UpdateCurrentIndex(m_remoteChatCurrentIndex.AttrValue, p_communityType);
                    }
                }

                // The site object gets the finished snapshot first, then listeners are told that
                // basic data changed. Link status is reported only from the local side's view.
                l_basicDataSiteObj.UpdateData(l_linkStatus, l_basicDataDetails, p_communityType);
                BasicDataUpdated(p_communityType);
                if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                    LinkStatusUpdated(l_linkStatus);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Copies each configured maximum TX power entry that is present in the side's table into
        /// that side's map, keyed by the index converted to int. Any community other than LocalInfo
        /// uses the remote tables. The maps are not cleared here, and there is no try/catch, so an
        /// exception from Add or Convert goes to the caller.
        /// </summary>
        protected override void SetMaxTxPowerValues(GlobalConsts.eCommunityType p_communityType)
        {
            if (m_MaxTXPowerMIBAttrIndices != null)
            {
                if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                {
                    for (int i = 0; i < m_MaxTXPowerMIBAttrIndices.Count; ++i)
                    {

                        // The attribute key is formed by appending the configured index to
                        // ATTR_MAX_TX_POWER, the same pattern used for rates and services below.
                        if (m_localAttributesValues.Contains(InformationModel.ATTR_MAX_TX_POWER + m_MaxTXPowerMIBAttrIndices[i]))
                        {
                            m_localMaxTXPowerValues.Add(Convert.ToInt32(m_MaxTXPowerMIBAttrIndices[i]), Convert.ToInt32(m_localAttributesValues[InformationModel.ATTR_MAX_TX_POWER + m_MaxTXPowerMIBAttrIndices[i]]));
                        }
                    }

                }
                else
                {
                    for (int i = 0; i < m_MaxTXPowerMIBAttrIndices.Count; ++i)
                    {
                        if (m_remoteAttributesValues.Contains(InformationModel.ATTR_MAX_TX_POWER + m_MaxTXPowerMIBAttrIndices[i]))
                        {
                            m_remoteMaxTXPowerValues.Add(Convert.ToInt32(m_MaxTXPowerMIBAttrIndices[i]), Convert.ToInt32(m_remoteAttributesValues[InformationModel.ATTR_MAX_TX_POWER + m_MaxTXPowerMIBAttrIndices[i]]));
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Fills one side's IDU object from its inventory attributes, but only while product-type
        /// monitoring is active and the side's table exists. Otherwise l_iduObj stays null and
        /// nothing happens. isErrorOccured starts true and is cleared when a revision is empty or
        /// when the software revision is Unknown for a known product. InitData runs only while it
        /// is still true.
        /// </summary>
        protected override void UpdateIDUValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_attributesValues = null;
                CIDU l_iduObj = null;
                GlobalConsts.eTrunksType l_trunkstype = GlobalConsts.eTrunksType.Undefine;
                bool isErrorOccured = true;
                SIDUInventoryData l_iduData = new SIDUInventoryData
                {
                    ProductType = string.Empty,
                    IDUHWRevision = string.Empty,
                    IDUSWRevision = string.Empty,
                    IDUSerialNumber = string.Empty,
                    MountedTrunksNumber = -1,
                    LicensedTrunksNumber = -1
                };
                if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                {
                    if (m_OIDMonitorTable[BLConsts.eObjFields.basic_link_idu_product_type].Activated && (m_localAttributesValues != null))
                    {
                        l_attributesValues = m_localAttributesValues;
                        if (m_localIDUObj == null)
                            m_localIDUObj = new CIDU2000();
                        l_iduObj = m_localIDUObj;
                        l_trunkstype = (GlobalConsts.eTrunksType)m_localTDMType.AttrValue;
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteInfo)
                {
                    if (m_OIDMonitorTable[BLConsts.eObjFields.basic_link_idu_product_type].Activated && (m_remoteAttributesValues != null))
                    {
                        l_attributesValues = m_remoteAttributesValues;
                        if (m_remoteIDUObj == null)
                            m_remoteIDUObj = new CIDU2000();
                        l_iduObj = m_remoteIDUObj;
                        l_trunkstype = (GlobalConsts.eTrunksType)m_remoteTDMType.AttrValue;
                    }
                }
                else
                {
                    // Only LocalInfo and RemoteInfo are handled. Any other value is logged and
                    // returns before any object is created.
                    ErrorLogger.addToLog("Wrong Community received", p_communityType.ToString(), LogLevel.Error);
                    return;
                }
                if (l_iduObj != null)
                {
                    // The product type, hardware revision and software revision are read without a
                    // Contains check. An empty product type is stored as GlobalConsts.Unknown,
                    // while empty revisions become "--" and block InitData.
                    if (!string.IsNullOrEmpty(l_attributesValues[InformationModel.ATTR_BASIC_IDU_PRODUCT_TYPE].ToString()))
                    {
                        l_iduData.ProductType = l_attributesValues[InformationModel.ATTR_BASIC_IDU_PRODUCT_TYPE].ToString();
                    }
                    else
                    {
                        l_iduData.ProductType = GlobalConsts.Unknown;
                    }
                    if (!string.IsNullOrEmpty(l_attributesValues[InformationModel.ATTR_IDU_HW_REV].ToString()))
                    {
                        l_iduData.IDUHWRevision = l_attributesValues[InformationModel.ATTR_IDU_HW_REV].ToString();
                    }
                    else
                    {
                        l_iduData.IDUHWRevision = "--";
                        isErrorOccured = false;
                    }
                    if (!string.IsNullOrEmpty(l_attributesValues[InformationModel.ATTR_IDU_SW_REV].ToString()))
                    {
                        l_iduData.IDUSWRevision = l_attributesValues[InformationModel.ATTR_IDU_SW_REV].ToString();
                        // If the software revision reads Unknown but the product type is known,
                        // the IDU is marked as existing without being initialised with this
                        // inventory.
                        if (l_iduData.IDUSWRevision.Equals(GlobalConsts.Unknown) && !l_iduData.ProductType.Equals(GlobalConsts.Unknown))
                        {
                            l_iduObj.IsExist = true;
                            isErrorOccured = false;
                        }
                    }
                    else
                    {
                        l_iduData.IDUSWRevision = "--";
                        isErrorOccured = false;
                    }


                    if (l_attributesValues.Contains(InformationModel.ATTR_IDU_SERIAL_NUMBER))
                    {
                        l_iduData.IDUSerialNumber = l_attributesValues[InformationModel.ATTR_IDU_SERIAL_NUMBER].ToString();
                        // A serial number that is empty or only whitespace is replaced with
                        // GlobalConsts.SerialNumberEmpty. If the attribute is absent, the field
                        // stays an empty string.
                        if (l_iduData.IDUSerialNumber.Trim().Equals(string.Empty))
                            l_iduData.IDUSerialNumber = GlobalConsts.SerialNumberEmpty;
                    }
                    // The TDM type comes from the same side's wrapper, which was chosen above.
                    l_iduData.TDMType = l_trunkstype;
                    if (l_attributesValues.Contains(InformationModel.ATTR_IDU_MOUNTED_TRUNKS) &&
                        GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_IDU_MOUNTED_TRUNKS]))
                    {
                        l_iduData.MountedTrunksNumber = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_IDU_MOUNTED_TRUNKS]);
                    }
                    if (l_attributesValues.Contains(InformationModel.ATTR_IDU_LICENSED_TRUNKS) &&
                        GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_IDU_LICENSED_TRUNKS]))
                    {
                        l_iduData.LicensedTrunksNumber = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_IDU_LICENSED_TRUNKS]);
                    }

                    if (isErrorOccured)
                        l_iduObj.InitData(l_iduData);
                    // ServiceUpdated runs when Ethernet is available and both IDUs are ready, even
                    // if InitData was skipped on this call.
                    if (m_ethAvailable && BothIduReady)
                    {
                        ServiceUpdated();
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Rebuilds a side's available-rate list from scratch on each call. Position 0 always holds
        /// the disabled rate marked available. Then one CCBWRateWrapper2000 is added per rate index
        /// from MIN_RATE_INDEX to MAX_RATE_INDEX whose attribute is present and numeric, marked
        /// available only when the raw text is "2". A missing index is skipped, which shifts later
        /// entries toward the front.
        /// </summary>
        protected override void UpdateRatesValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CCBWRateWrapper l_ccbwRate = null;
                string l_valueStr = "";
                int l_rateIndex = 0;
                bool l_availability = false;
                if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                {
                    if (m_localAttributesValues != null)
                    {
                        // The list is reused and cleared when it already exists, so code holding a
                        // reference to it sees the new contents.
                        if (m_localAvailableRates == null)
                            m_localAvailableRates = new ArrayList();
                        else
                            m_localAvailableRates.Clear();

                        //Index 0 will always be the disabled rate
                        l_availability = true;
                        l_rateIndex = 0;
                        // The last argument repeats the rate index, so for this entry both index
                        // arguments are 0.
                        l_ccbwRate = new CCBWRateWrapper2000(m_localCurrentChannelBandwidthValue, l_rateIndex, l_availability, l_rateIndex);
                        m_localAvailableRates.Add(l_ccbwRate);

                        for (int i = MIN_RATE_INDEX; i <= MAX_RATE_INDEX; ++i)
                        {
                            if (m_localAttributesValues.Contains(InformationModel.ATTR_AVAILABLE_RATE_INDEX + i))
                            {
                                l_valueStr = Convert.ToString(m_localAttributesValues[InformationModel.ATTR_AVAILABLE_RATE_INDEX + i]);

                                if (GlobalMethods.IsNumeric(l_valueStr))
                                {
                                    // A comparison on the string value: "2" is available, and any
                                    // other number, such as "1", is unavailable.
                                    l_availability = (l_valueStr.Equals("2"));
                                    l_ccbwRate = new CCBWRateWrapper2000(m_localCurrentChannelBandwidthValue, i, l_availability, i);
                                    m_localAvailableRates.Add(l_ccbwRate);
                                }
                            }
                        }

                    }

                    // This runs even when the table was null, so the search uses whatever list
                    // this side kept from an earlier call.
                    SearchForAvailableRateMinMaxIndices(p_communityType);
                }
                if (p_communityType == GlobalConsts.eCommunityType.RemoteInfo)
                {
                    if (m_remoteAttributesValues != null)
                    {
                        if (m_remoteAvailableRates == null)
                            m_remoteAvailableRates = new ArrayList();
                        else
                            m_remoteAvailableRates.Clear();

                        //Index 0 will always be the disabled rate
                        l_availability = true;
                        l_rateIndex = 0;
                        // The remote side is built the same way, using the remote channel
                        // bandwidth value.
                        l_ccbwRate = new CCBWRateWrapper2000(m_remoteCurrentChannelBandwidthValue, l_rateIndex, l_availability, l_rateIndex);
                        m_remoteAvailableRates.Add(l_ccbwRate);

                        for (int i = MIN_RATE_INDEX; i <= MAX_RATE_INDEX; ++i)
                        {
                            if (m_remoteAttributesValues.Contains(InformationModel.ATTR_AVAILABLE_RATE_INDEX + i))
                            {
                                l_valueStr = Convert.ToString(m_remoteAttributesValues[InformationModel.ATTR_AVAILABLE_RATE_INDEX + i]);

                                if (GlobalMethods.IsNumeric(l_valueStr))
                                {
                                    l_availability = (l_valueStr.Equals("2"));
                                    l_ccbwRate = new CCBWRateWrapper2000(m_remoteCurrentChannelBandwidthValue, i, l_availability, i);
                                    m_remoteAvailableRates.Add(l_ccbwRate);
                                }
                            }
                        }
                    }

                    SearchForAvailableRateMinMaxIndices(p_communityType);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Finds the lowest and highest available rate index in a side's list, decides
        /// m_isSingleStream from the lowest one, and then combines both sides into the shared
        /// range. It reads list positions 2 through 16 by position, and it does nothing unless the
        /// list has at least 16 entries.
        /// </summary>
        protected override void SearchForAvailableRateMinMaxIndices(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CCBWRateWrapper l_rate;
                ArrayList l_availableRates = null;
                // These start at the extremes, so a side with no available rate stores
                // Int32.MaxValue as its minimum and Int32.MinValue as its maximum.
                int l_minAvailableRateIndex = Int32.MaxValue;
                int l_maxAvailableRateIndex = Int32.MinValue;
                if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                {
                    l_availableRates = m_localAvailableRates;
                }
                else
                {
                    l_availableRates = m_remoteAvailableRates;
                }
                //l_availableRates[0] is the rate associated to "disabled", so when REAL rates are searched, it is skipped
                if (l_availableRates == null || l_availableRates.Count < 16)
                {
                    return;
                }
                // Position 0 (disabled) and position 1 are never examined. Only the RateIndex
                // stored in each entry matters, not its position.
                for (int i = 2; i <= 16; ++i)
                {
                    l_rate = (CCBWRateWrapper)l_availableRates[i];
                    if (l_rate != null)
                    {
                        if (l_rate.IsAvailable && l_minAvailableRateIndex > l_rate.RateIndex)
                        {
                            l_minAvailableRateIndex = l_rate.RateIndex;
                        }
                        if (l_rate.IsAvailable && l_maxAvailableRateIndex < l_rate.RateIndex)
                        {
                            l_maxAvailableRateIndex = l_rate.RateIndex;
                        }
                    }
                }

                //setting the "singlestream" by the subset of rates
                if (l_minAvailableRateIndex < (MIN_RATE_INDEX + (MAX_RATE_INDEX - MIN_RATE_INDEX + 1) / 2) && l_minAvailableRateIndex >= MIN_RATE_INDEX)
                {
                    m_isSingleStream = true;
                }
                else if (l_minAvailableRateIndex >= (MIN_RATE_INDEX + (MAX_RATE_INDEX - MIN_RATE_INDEX + 1) / 2) && l_minAvailableRateIndex <= MAX_RATE_INDEX)
                {
                    m_isSingleStream = false;
                }

                if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                {
                    m_localMinAvailableRateIndex = l_minAvailableRateIndex;
                    m_localMaxAvailableRateIndex = l_maxAvailableRateIndex;
                }
                else
                {
                    m_remoteMinAvailableRateIndex = l_minAvailableRateIndex;
                    m_remoteMaxAvailableRateIndex = l_maxAvailableRateIndex;
                }
                // The shared range is the overlap of the two sides: the larger minimum and the
                // smaller maximum. For example, local 3..12 and remote 5..14 give 5..12. The side
                // not being updated adds whatever it stored on its last run.
                m_minAvailableRateIndex = Math.Max(m_localMinAvailableRateIndex, m_remoteMinAvailableRateIndex);
                m_maxAvailableRateIndex = Math.Min(m_localMaxAvailableRateIndex, m_remoteMaxAvailableRateIndex);

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Rebuilds a side's possible-services table with one SPossibleServices entry for each
        /// index from MIN_RATE_INDEX + 1 to MAX_RATE_INDEX. Remaining rate and trunk cost are set
        /// to -1 when missing or not numeric. The master side's table is also published as
        /// m_possibleServicesMaster.
        /// </summary>
        protected override void UpdatePossibleServicesValues(WmuxCommonCS.GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_attributesValues = null;
                Dictionary<int, SPossibleServices> l_possibleServices = null;
                if (p_communityType == GlobalConsts.eCommunityType.LocalInfo)
                {
                    l_attributesValues = m_localAttributesValues;
                    // The dictionary is created or cleared before the Ethernet check. When
                    // Ethernet is unavailable, the side ends up with an empty table instead of
                    // keeping old entries.
                    if (m_localPossibleServices == null)
                        m_localPossibleServices = new Dictionary<int, SPossibleServices>();
                    else
                        m_localPossibleServices.Clear();
                    l_possibleServices = m_localPossibleServices;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteInfo)
                {
                    l_attributesValues = m_remoteAttributesValues;
                    if (m_remotePossibleServices == null)
                        m_remotePossibleServices = new Dictionary<int, SPossibleServices>();
                    else
                        m_remotePossibleServices.Clear();
                    l_possibleServices = m_remotePossibleServices;
                }
                // A community other than LocalInfo or RemoteInfo leaves the table null and also
                // returns here.
                if (!m_ethAvailable || l_attributesValues == null)
                {
                    return;
                }
                SPossibleServices l_servicesProvided;
                for (int i = MIN_RATE_INDEX + 1; i <= MAX_RATE_INDEX; ++i)
                {
                    l_servicesProvided = new SPossibleServices();
                    l_servicesProvided.Index = i;
                    if (l_attributesValues.Contains(InformationModel.ATTR_POS_SERVICES_REMAINING_RATE + i) &&
                        GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_POS_SERVICES_REMAINING_RATE + i]))
                    {
                        l_servicesProvided.RemainingRate = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_POS_SERVICES_REMAINING_RATE + i]);
                    }
                    else
                    {
                        l_servicesProvided.RemainingRate = -1;
                    }

                    if (l_attributesValues.Contains(InformationModel.ATTR_POS_SERVICES_TRUNK_COST + i) &&
                        GlobalMethods.IsNumeric(l_attributesValues[InformationModel.ATTR_POS_SERVICES_TRUNK_COST + i]))
                    {
                        l_servicesProvided.TrunkCost = Convert.ToInt32(l_attributesValues[InformationModel.ATTR_POS_SERVICES_TRUNK_COST + i]);
                    }
                    else
                    {
                        l_servicesProvided.TrunkCost = -1;
                    }
                    // Each index is added once to a just-cleared dictionary, so Add cannot meet a
                    // duplicate key.
                    l_possibleServices.Add(i, l_servicesProvided);
                }
                if (p_communityType == m_masterCommunityType)
                {
                    // A reference, not a copy, is stored, so a later call for this side that
                    // clears the dictionary also empties what m_possibleServicesMaster shows.
                    m_possibleServicesMaster = l_possibleServices;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
    }
}
