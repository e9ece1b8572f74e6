/*
 * Turns the raw attribute values read from a unit into typed fields, for either the local or the
 * remote site. Each Update method takes a community type, picks the local or the remote attribute
 * Hashtable, and checks each entry for presence, null and numeric form before converting it. It
 * then stores the result in the matching m_local or m_remote field and, in some methods, raises an
 * event or marks a repair item. Every method catches and logs its own exceptions, so a failure
 * partway through keeps the fields already written and skips the rest.
 * GetNumberOfMaxAttributesPerQuery sets how many attributes go into one query for each query
 * stage.
 */
using System;
using System.Collections;
using System.Net.Sockets;
using System.Windows.Forms;
using WmuxDALImpl;
using WmuxDALIntefaces;
using WmuxCommonCS;
using System.Linq;


namespace WmuxBusinessLogic
{
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager
    {
        #region calculate values according to mib values:
        /// <summary>
        /// Rebuilds the available ARA services list, but only when the update comes from the master
        /// community. It adds exactly one entry, chosen by Ethernet availability and IDU readiness.
        /// When Ethernet is available and both IDUs are ready, the entry gets key 0 and the local
        /// trunk type description, and a fetch of IDU config for both sites follows. While the IDUs
        /// are not ready, the key 0 entry has an empty description. When Ethernet is unavailable,
        /// the key is the Eth bitmask and the service index is -1.
        /// </summary>
        private void UpdateEthernetValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Updates from the non-master community leave the services list untouched; nothing
                // is cleared.
                if (p_communityType == m_masterCommunityType) // if eth values updated by the master ODU:
                {
                    // Clearing first means each branch below starts from an empty list, so its
                    // single Add leaves exactly one service entry.
                    this.ClearServicesData();
                    if (m_ethAvailable && this.BothIduReady)
                    {
                        m_ARAAvailableServices.Add(0, new CARAServiceWrapper(0, (int)GlobalConsts.eTDMAlarm.TDMServiceUp,
                            m_minAvailableRateIndex, m_maxAvailableRateIndex, m_localIDUObj.TrunksTypeDesc, 1));
                        this.RetrieveIduConfigData(GlobalConsts.eCommunityType.Both);
                        // The second argument is true only when the master community being
                        // processed is the local site.
                        this.SetRepairItem(GlobalConsts.eQueryStages.ARA_SERVICES_LIST_LABEL_STATE, 
                            p_communityType == GlobalConsts.eCommunityType.LocalSite);
                    }
                    else if (m_ethAvailable && !this.BothIduReady) // case till iduconfig information be arrived
                        m_ARAAvailableServices.Add(0, new CARAServiceWrapper(0, (int)GlobalConsts.eTDMAlarm.TDMServiceUp,
                            m_minAvailableRateIndex, m_maxAvailableRateIndex, string.Empty, 1));
                    else if (!m_ethAvailable)
                        m_ARAAvailableServices.Add(GlobalConsts.eTDMBitmask.Eth, new CARAServiceWrapper(-1, (int)GlobalConsts.eTDMAlarm.TDMServiceUp,
                            m_minAvailableRateIndex, m_maxAvailableRateIndex, string.Empty, 1));
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Resets all service state before a rebuild. The available list is cleared without a null
        /// check, so it must already exist. The possible list may be null.
        /// </summary>
        private void ClearServicesData()
        {
            this.m_ARAAvailableServices.Clear();
            if (this.m_ARAPossibleServices != null)
                this.m_ARAPossibleServices.Clear();

            // Dropping the unavailable E1 and T1 entries keeps services from an earlier rebuild
            // from surviving into the new one.
            this.m_unavailableE1Service = null;

            this.m_unavailableT1Service = null;
        }

        /// <summary>
        /// Reads the remote TDM evaluation quality for one site and runs CheckTDMEvaluationStatus
        /// on the new value. A value is stored only when the table exists, holds the key, and the
        /// entry is numeric. Otherwise the field keeps its old value and no event is raised.
        /// </summary>
        private void UpdateARATDMEvaluationValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool valueUpdated = false;
                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    if (this.m_localAttributesValues != null &&
                    this.m_localAttributesValues.Contains(ATTR_ARA_REMOTE_TDM_EVAL_QUALITY) &&
                    GlobalMethods.IsNumeric(this.m_localAttributesValues[ATTR_ARA_REMOTE_TDM_EVAL_QUALITY]))
                    {
                        this.m_localARARemoteTDMEvalQuality = Convert.ToInt32(this.m_localAttributesValues[ATTR_ARA_REMOTE_TDM_EVAL_QUALITY]);
                        // The status check runs before the event fires, so subscribers see the
                        // result of the check.
                        this.CheckTDMEvaluationStatus(this.m_localARARemoteTDMEvalQuality);
                        valueUpdated = true;
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite &&
                    this.m_remoteAttributesValues != null &&
                    this.m_remoteAttributesValues.Contains(ATTR_ARA_REMOTE_TDM_EVAL_QUALITY) &&
                    GlobalMethods.IsNumeric(this.m_remoteAttributesValues[ATTR_ARA_REMOTE_TDM_EVAL_QUALITY]))
                {
                    this.m_remoteARARemoteTDMEvalQuality = Convert.ToInt32(this.m_remoteAttributesValues[ATTR_ARA_REMOTE_TDM_EVAL_QUALITY]);
                    this.CheckTDMEvaluationStatus(this.m_remoteARARemoteTDMEvalQuality);
                    valueUpdated = true;
                }
                // The event fires whenever a value was stored, even if it equals the previous one.
                // The null check skips the call when nobody has subscribed.
                if (valueUpdated && this.TDMEvalQualityUpdated != null)
                    this.TDMEvalQualityUpdated(p_communityType);
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }


        /// <summary>
        /// Returns the largest number of attributes to send in one query for the given stage. For
        /// example, UPGRADE_DATA gets 10, and any stage not listed here gets 44.
        /// </summary>
        protected override int GetNumberOfMaxAttributesPerQuery(GlobalConsts.eQueryStages p_queryStage)
        {
            switch (p_queryStage)
            {
                case GlobalConsts.eQueryStages.UPDATE_OS:
                    {
                        return 50;
                    }
                case GlobalConsts.eQueryStages.UPGRADE_DATA:
                    {
                        return 10;
                    }
                case GlobalConsts.eQueryStages.PERF_ALARMS:
                    {
                        return MAX_NUM_OF_ATTRIBUTES_COMBO;
                    }
                case GlobalConsts.eQueryStages.ADVANCED_ALARMS:
                    {
                        return 20;
                    }
                default:
                    {
                        return 44;
                    }
            }
        }

        /// <summary>
        /// Reads the remote TDM quality and the Ethernet throughput for one site. Each value is
        /// taken on its own, so one can update while the other is absent or non-numeric. A
        /// throughput update reruns the remaining-rate calculation and raises EthThroughputUpdated.
        /// A TDM quality update raises TDMQualityUpdated.
        /// </summary>
        private void UpdateARATDMValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                bool tdmValueUpdated = false;
                bool ethThroughputValueUpdated = false;
                // In the local branch a null table just skips both reads. The remote branch folds
                // the same null check into its condition.
                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    if (this.m_localAttributesValues != null)
                    {
                        if (this.m_localAttributesValues.Contains(ATTR_ARA_REMOTE_TDM_QUALITY) &&
                            GlobalMethods.IsNumeric(this.m_localAttributesValues[ATTR_ARA_REMOTE_TDM_QUALITY]))
                        {
                            this.m_localARARemoteTDMQuality = Convert.ToInt32(this.m_localAttributesValues[ATTR_ARA_REMOTE_TDM_QUALITY]);
                            tdmValueUpdated = true;
                        }
                        if (this.m_localAttributesValues.Contains(ATTR_ARA_ETH_THROUGHPUT) &&
                            GlobalMethods.IsNumeric(this.m_localAttributesValues[ATTR_ARA_ETH_THROUGHPUT]))
                        {
                            this.m_localARAEthThroughput = Convert.ToInt32(this.m_localAttributesValues[ATTR_ARA_ETH_THROUGHPUT]);
                            ethThroughputValueUpdated = true;
                        }
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite && this.m_remoteAttributesValues != null)
                {
                    if (this.m_remoteAttributesValues.Contains(ATTR_ARA_REMOTE_TDM_QUALITY) &&
                        GlobalMethods.IsNumeric(this.m_remoteAttributesValues[ATTR_ARA_REMOTE_TDM_QUALITY]))
                    {
                        this.m_remoteARARemoteTDMQuality = Convert.ToInt32(this.m_remoteAttributesValues[ATTR_ARA_REMOTE_TDM_QUALITY]);
                        tdmValueUpdated = true;
                    }
                    if (this.m_remoteAttributesValues.Contains(ATTR_ARA_ETH_THROUGHPUT) &&
                        GlobalMethods.IsNumeric(this.m_remoteAttributesValues[ATTR_ARA_ETH_THROUGHPUT]))
                    {
                        this.m_remoteARAEthThroughput = Convert.ToInt32(this.m_remoteAttributesValues[ATTR_ARA_ETH_THROUGHPUT]);
                        ethThroughputValueUpdated = true;
                    }
                }
                // The throughput handling, and its event, come before the TDM quality event.
                if (ethThroughputValueUpdated)
                {
                    // When the remaining rates cannot be calculated, the initial ODU-specific
                    // attributes stage is marked for repair on the same site. The throughput event
                    // still fires afterwards.
                    if (!this.CalculateRemainingRates(p_communityType))
                        this.SetRepairItem(GlobalConsts.eQueryStages.ODU_SPECIFIC_ATTRIBUTES_INITIAL, 
                            p_communityType == GlobalConsts.eCommunityType.LocalSite);

                    if (this.EthThroughputUpdated != null)
                        this.EthThroughputUpdated(p_communityType);
                }
                if (tdmValueUpdated)
                {
                    if (this.TDMQualityUpdated != null)
                        this.TDMQualityUpdated(p_communityType);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        
        /// <summary>
        /// Copies the values from the initial query into the local or remote fields, in a fixed
        /// order of independent blocks. Some blocks check that the key exists. Others index the
        /// table directly and call ToString, which throws on a missing or null entry. Such a throw
        /// jumps to the catch, so every later block in the method is skipped for that pass.
        /// </summary>
        protected override void UpdateInitialQueryValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // Each TryParse below reuses valueToCheck, so each block reads it only inside its
                // own success branch.
                int valueToCheck;
                double dValue;

                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    // The state becomes -1 when the key is present but the value is null or not
                    // numeric. When the key is absent, the old state stays.
                    if (this.m_localAttributesValues.Contains(ATTR_INIT_BUZZER_ADMIN_STATE))
                    {
                        if (this.m_localAttributesValues[ATTR_INIT_BUZZER_ADMIN_STATE] != null && GlobalMethods.IsNumeric(this.m_localAttributesValues[ATTR_INIT_BUZZER_ADMIN_STATE]))
                            this.m_localBuzzerAdminState = Convert.ToInt32(this.m_localAttributesValues[ATTR_INIT_BUZZER_ADMIN_STATE]);
                        else
                            this.m_localBuzzerAdminState = -1;
                    }

                    // A parsed 1 turns telnet on, and any other integer turns it off. A
                    // non-integer value leaves the flag unchanged.
                    if (Int32.TryParse(this.m_localAttributesValues[ATTR_ODU_TELNET_ENABLE].ToString(), out valueToCheck))
                    {
                        if (valueToCheck == 1)
                            this.m_localTelnetOn = true;
                        else
                            this.m_localTelnetOn = false;
                    }

                    // Bridge mode follows the same rule as telnet: 1 means true, and any other
                    // integer means false.
                    if (Int32.TryParse(this.m_localAttributesValues[ATTR_ODU_BRIDGE_CONFIG].ToString(), out valueToCheck))
                    {
                        if (valueToCheck == 1)
                            this.m_localBrigdeMode = true;
                        else
                            this.m_localBrigdeMode = false;
                    }

                    // The reported port count goes through MaxNumberOfEthernetPorts before it is
                    // stored. Then the indices "1" to N are appended if missing. The list is never
                    // cleared here. For example, a count of 4 adds "1" to "4", and a later count
                    // of 2 leaves all four in place.
                    if (Int32.TryParse(this.m_localAttributesValues[ATTR_INIT_NUM_OF_ETH_PORTS].ToString(), out valueToCheck))
                    {
                        m_localSiteConfig.NumOfEthPorts = this.MaxNumberOfEthernetPorts(p_communityType,valueToCheck);
                        for (int i = 1; i <= m_localSiteConfig.NumOfEthPorts; i++)
                        {
                            if (!m_ethernetPortsLocalIndices.Contains(i.ToString()))
                                m_ethernetPortsLocalIndices.Add(i.ToString());
                        }
                    }

                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite)
                {
                    // The remote branch mirrors the local one, field for field, using the remote
                    // table, fields and Ethernet index list.
                    if (this.m_remoteAttributesValues.Contains(ATTR_INIT_BUZZER_ADMIN_STATE))
                    {
                        if (this.m_remoteAttributesValues[ATTR_INIT_BUZZER_ADMIN_STATE] != null && GlobalMethods.IsNumeric(this.m_remoteAttributesValues[ATTR_INIT_BUZZER_ADMIN_STATE]))
                            this.m_remoteBuzzerAdminState = Convert.ToInt32(this.m_remoteAttributesValues[ATTR_INIT_BUZZER_ADMIN_STATE]);
                        else
                            this.m_remoteBuzzerAdminState = -1;
                    }

                    if (Int32.TryParse(this.m_remoteAttributesValues[ATTR_ODU_TELNET_ENABLE].ToString(), out valueToCheck))
                    {
                        if (valueToCheck == 1)
                            this.m_remoteTelnetOn = true;
                        else
                            this.m_remoteTelnetOn = false;
                    }

                    if (Int32.TryParse(this.m_remoteAttributesValues[ATTR_ODU_BRIDGE_CONFIG].ToString(), out valueToCheck))
                    {
                        if (valueToCheck == 1)
                            this.m_remoteBrigdeMode = true;
                        else
                            this.m_remoteBrigdeMode = false;
                    }

                    if (Int32.TryParse(this.m_remoteAttributesValues[ATTR_INIT_NUM_OF_ETH_PORTS].ToString(), out valueToCheck))
                    {
                        m_remoteSiteConfig.NumOfEthPorts = this.MaxNumberOfEthernetPorts(p_communityType,valueToCheck);
                        for (int i = 1; i <= m_remoteSiteConfig.NumOfEthPorts; i++)
                        {
                            if (!m_ethernetPortsRemoteIndices.Contains(i.ToString()))
                                m_ethernetPortsRemoteIndices.Add(i.ToString());
                        }
                    }
                }

                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    // The else belongs to the inner if. So a present key with a null value gives
                    // an empty community string, while an absent key keeps the previous string.
                    if (this.m_localAttributesValues.Contains(ATTR_INIT_READ_COMMUNITY))
                        if (this.m_localAttributesValues[ATTR_INIT_READ_COMMUNITY] != null)
                            this.m_localReadCommunity = this.m_localAttributesValues[ATTR_INIT_READ_COMMUNITY].ToString();
                        else
                            this.m_localReadCommunity = string.Empty;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite)
                {
                    if (this.m_remoteAttributesValues.Contains(ATTR_INIT_READ_COMMUNITY))
                        if (this.m_remoteAttributesValues[ATTR_INIT_READ_COMMUNITY] != null)
                            this.m_remoteReadCommunity = this.m_remoteAttributesValues[ATTR_INIT_READ_COMMUNITY].ToString();
                        else
                            this.m_remoteReadCommunity = string.Empty;
                }

                // Runs only on the remote pass, and only when the remote working mode is numeric.
                // On that pass, the local working mode from the local table is also passed to
                // IsValueChanged, and the return values are not used.
                if (p_communityType == GlobalConsts.eCommunityType.RemoteSite  && this.m_remoteAttributesValues.Contains(ATTR_AIR_LINK_WORKING_MODE) &&
                    this.m_remoteAttributesValues[ATTR_AIR_LINK_WORKING_MODE] != null && GlobalMethods.IsNumeric(this.m_remoteAttributesValues[ATTR_AIR_LINK_WORKING_MODE]))
                {
                    BasicValueWrapper.IsValueChanged(this.m_remoteLinkWorkingMode, Convert.ToInt32(this.m_remoteAttributesValues[ATTR_AIR_LINK_WORKING_MODE]));
                    // The local table is indexed here without a Contains check, so only the
                    // numeric test guards this read.
                    if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_AIR_LINK_WORKING_MODE]))
                        BasicValueWrapper.IsValueChanged(m_localLinkWorkingMode, System.Convert.ToInt32(m_localAttributesValues[ATTR_AIR_LINK_WORKING_MODE]));
                }

                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    // The major and minor agent versions each change only when the entry is
                    // present, non-null and numeric. Otherwise the previous number stays.
                    if (m_localAttributesValues.Contains(ATTR_COMMON_MAJOR_AGENT_VERSION) &&
                        m_localAttributesValues[ATTR_COMMON_MAJOR_AGENT_VERSION] != null && 
                        GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_COMMON_MAJOR_AGENT_VERSION]))
                    {
                        m_localCommonMajorLinkVersion = Convert.ToInt32(m_localAttributesValues[ATTR_COMMON_MAJOR_AGENT_VERSION]);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite && m_remoteAttributesValues.Contains(ATTR_COMMON_MAJOR_AGENT_VERSION) &&
                        m_remoteAttributesValues[ATTR_COMMON_MAJOR_AGENT_VERSION] != null && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_COMMON_MAJOR_AGENT_VERSION]))
                {
                    m_remoteCommonMajorLinkVersion = Convert.ToInt32(m_remoteAttributesValues[ATTR_COMMON_MAJOR_AGENT_VERSION]);
                }

                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    if (m_localAttributesValues.Contains(ATTR_COMMON_MINOR_AGENT_VERSION) &&
                        m_localAttributesValues[ATTR_COMMON_MINOR_AGENT_VERSION] != null && 
                        GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_COMMON_MINOR_AGENT_VERSION]))
                    {
                        m_localCommonMinorLinkVersion = Convert.ToInt32(m_localAttributesValues[ATTR_COMMON_MINOR_AGENT_VERSION]);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite && m_remoteAttributesValues.Contains(ATTR_COMMON_MINOR_AGENT_VERSION) &&
                        m_remoteAttributesValues[ATTR_COMMON_MINOR_AGENT_VERSION] != null && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_COMMON_MINOR_AGENT_VERSION]))
                {
                    m_remoteCommonMinorLinkVersion = Convert.ToInt32(m_remoteAttributesValues[ATTR_COMMON_MINOR_AGENT_VERSION]);
                }

                // Uses the same dangling-else rule as the read community: a null value gives an
                // empty string, and an absent key leaves the field unchanged.
                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    if (this.m_localAttributesValues.Contains(ATTR_SYS_OBJECT))
                        if (this.m_localAttributesValues[ATTR_SYS_OBJECT] != null)
                            this.m_localSysObejctId = this.m_localAttributesValues[ATTR_SYS_OBJECT].ToString();
                        else
                            this.m_localSysObejctId = string.Empty;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite)
                {
                    if (this.m_remoteAttributesValues.Contains(ATTR_SYS_OBJECT))
                        if (this.m_remoteAttributesValues[ATTR_SYS_OBJECT] != null)
                            this.m_remoteSysObejctId = this.m_remoteAttributesValues[ATTR_SYS_OBJECT].ToString();
                        else
                            this.m_remoteSysObejctId = string.Empty;
                }


                if (p_communityType == GlobalConsts.eCommunityType.LocalSite) //then were working on ODU
                {
                    // An empty product name is logged as an error and the previous name is kept. A
                    // null entry throws on ToString and ends the pass.
                    if (m_localAttributesValues[ATTR_PRODUCT_NAME].ToString().Equals(string.Empty))
                        ErrorLogger.addToLog("Empty ODU product name ", "Local ODU product name", LogLevel.Error);
                    else
                    {
                        m_localProductName = m_localAttributesValues[ATTR_PRODUCT_NAME].ToString();
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite)//then were working on ODU
                {
                    if (m_remoteAttributesValues[ATTR_PRODUCT_NAME].ToString().Equals(string.Empty))
                        ErrorLogger.addToLog("Empty ODU product name ", "Remote ODU product name", LogLevel.Error);
                    else
                    {
                        m_remoteProductName = m_remoteAttributesValues[ATTR_PRODUCT_NAME].ToString();
                    }
                }

                if (p_communityType == GlobalConsts.eCommunityType.LocalSite) //then were working on ODU
                {
                    // The DFS type becomes -1 when the entry is empty or not numeric, so -1 marks
                    // it as unknown.
                    if (!this.m_localAttributesValues[ATTR_DFS_TYPE].ToString().Equals(string.Empty) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_DFS_TYPE]))
                        this.m_localDFSType = Convert.ToInt32(m_localAttributesValues[ATTR_DFS_TYPE]);
                    else
                        this.m_localDFSType = -1;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite)//then were working on ODU
                {
                    if (!this.m_remoteAttributesValues[ATTR_DFS_TYPE].ToString().Equals(string.Empty) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_DFS_TYPE]))
                        this.m_remoteDFSType = Convert.ToInt32(m_remoteAttributesValues[ATTR_DFS_TYPE]);
                    else
                        this.m_remoteDFSType = -1;
                }
                
                if (p_communityType == GlobalConsts.eCommunityType.LocalSite) //then were working on ODU
                {
                    // The channel index list is cleared and rebuilt as "1" to N. It always matches
                    // the latest count: for a count of 3 it holds "1", "2" and "3". A non-numeric
                    // count keeps the old list.
                    if (m_localAttributesValues[ATTR_CHANNELS_NUMBER] != null && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_CHANNELS_NUMBER]))
                    {
                        m_localChannelsNumber = Convert.ToInt32(m_localAttributesValues[ATTR_CHANNELS_NUMBER]);
                        m_ChannelsLocalMIBAttrIndices.Clear();  // for initialization
                        for (int i = 1; i <= m_localChannelsNumber; i++)
                        {
                            m_ChannelsLocalMIBAttrIndices.Add(i.ToString());
                        }
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite && m_remoteAttributesValues[ATTR_CHANNELS_NUMBER] != null && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_CHANNELS_NUMBER]))
                {
                    // The remote branch also assigns the rebuilt remote index list to three OID
                    // mapping entries. The local branch does not touch the mapping table.
                    m_remoteChannelsNumber = Convert.ToInt32(m_remoteAttributesValues[ATTR_CHANNELS_NUMBER]);
                    m_ChannelsRemoteMIBAttrIndices.Clear();// for initialization
                    for (int i = 1; i <= m_remoteChannelsNumber; i++)
                    {
                        m_ChannelsRemoteMIBAttrIndices.Add(i.ToString());
                    }
                    // update modems OID attributes indices:

                    m_OIDMappingTable[BLConsts.eObjFields.rfpIsOnDemandSupporting].AttrIndicesRemote = m_ChannelsRemoteMIBAttrIndices;
                    m_OIDMappingTable[BLConsts.eObjFields.rfpCfmLower].AttrIndicesRemote = m_ChannelsRemoteMIBAttrIndices;
                    m_OIDMappingTable[BLConsts.eObjFields.rfpFreqRange].AttrIndicesRemote = m_ChannelsRemoteMIBAttrIndices;

                }

                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    // Unlike the DFS type, an empty or non-numeric DFS state leaves the flag
                    // unchanged instead of setting a default.
                    if (!this.m_localAttributesValues[ATTR_DFS_STATE].ToString().Equals(string.Empty) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_DFS_STATE]))
                        this.m_localDFSEnabled = Convert.ToInt32(m_localAttributesValues[ATTR_DFS_STATE]) == 1;// *** 1 - enable;  2 - disable
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite && !this.m_remoteAttributesValues[ATTR_DFS_STATE].ToString().Equals(string.Empty) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_DFS_STATE]))
                    this.m_remoteDFSEnabled = Convert.ToInt32(m_remoteAttributesValues[ATTR_DFS_STATE]) == 1;// *** 1 - enable;  2 - disable

                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    // A numeric uptime goes to CalcSysUpTime to get the reboot time, and a
                    // non-numeric one sets it to the current time. An absent key, or a numeric
                    // string that fails to parse as a double, leaves the reboot time unchanged.
                    if (this.m_localAttributesValues.Contains(ATTR_SYS_UP_TIME))
                    {
                        if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_SYS_UP_TIME]))
                        {
                            if (double.TryParse(   this.m_localAttributesValues[ATTR_SYS_UP_TIME].ToString(), out dValue))
                                m_localRebootTime = GlobalMethods.CalcSysUpTime(dValue);
                        }
                        else
                            m_localRebootTime = DateTime.Now; 
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite && this.m_remoteAttributesValues.Contains(ATTR_SYS_UP_TIME))
                {
                    // The remote uptime follows the same three cases as the local one.
                    if (GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_SYS_UP_TIME]))
                    {
                        if (double.TryParse(   this.m_remoteAttributesValues[ATTR_SYS_UP_TIME].ToString(),out dValue))
                            m_remoteRebootTime = GlobalMethods.CalcSysUpTime(dValue);                        
                    }
                    else
                        m_remoteRebootTime = DateTime.Now;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }


        /// <summary>
        /// Refreshes the HSS state of one site from its attribute table, provided that site's
        /// product supports HSS. It reads six integers, each defaulting to -1 when unread. An
        /// existing state object is updated in place, and only that path can set p_bNeedToUpdate.
        /// Otherwise a new state object is created. Afterwards the state is given the site's RFP
        /// table, and the HSS monitor entries are switched on or off from the current operating
        /// state.
        /// </summary>
        protected virtual void UpdateHSSValues(GlobalConsts.eCommunityType p_communityType, ref bool p_bNeedToUpdate)
        {
            try
            {
                bool bIsLocal = false, bIsMasterODUInBothQuery = false;
                // -1 marks a value that was not read, and UpdateData and the CHSSState constructor
                // receive it as is.
                int currentOperState = -1, desiredOperState = -1, status = -1, statusOfPulse = -1,
                    typeOfPulse = -1, desiredPulse = -1;

                Hashtable dataTable = null;
                CHSSState hssState = null;
                if (p_communityType == GlobalConsts.eCommunityType.LocalSite &&
                    this.m_localProductIDRef.HSSSupported) // local odu
                {
                    // Only a local pass with HSS support selects the local table and state. Every
                    // other pass that selects anything uses the remote objects.
                    bIsLocal = true;
                    dataTable = this.m_localAttributesValues;
                    hssState = this.m_localHSSState;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite &&
                    this.m_remoteProductIDRef.HSSSupported) // remote odu
                {
                    dataTable = this.m_remoteAttributesValues;
                    hssState = this.m_remoteHSSState;
                }
                // When neither branch above matched, dataTable stays null and all six values
                // remain -1.
                if (dataTable != null)
                {
                    int outVal;
                    if (RetrieveIntResult(dataTable, ATTR_HSS_CURRENT_OPER_STATE, out outVal))
                        currentOperState = outVal;
                    if (RetrieveIntResult(dataTable, ATTR_HSS_DESIRED_OPER_STATE, out outVal))
                        desiredOperState = outVal;
                    if (RetrieveIntResult(dataTable, ATTR_HSS_SYNCH_STATUS, out outVal))
                        status = outVal;
                    if (RetrieveIntResult(dataTable, ATTR_HSS_EXT_PULSES_STATUS, out outVal))
                        statusOfPulse = outVal;
                    if (RetrieveIntResult(dataTable, ATTR_HSS_EXT_PULSE_TYPE, out outVal))
                        typeOfPulse = outVal;
                    if (RetrieveIntResult(dataTable, ATTR_HSS_DESIRED_EXT_PULSE_TYPE, out outVal))
                        desiredPulse = outVal;
                }
                // A remote pass whose product lacks HSS support has a null hssState. It falls
                // through to the else and gets a new remote state with all values at -1, replacing
                // any earlier one.
                if (hssState != null)
                    hssState.UpdateData(currentOperState, desiredOperState, status, statusOfPulse,
                        typeOfPulse, desiredPulse, ref p_bNeedToUpdate);
                else if (p_communityType == GlobalConsts.eCommunityType.LocalSite && !bIsLocal)
                    return; // local product has no HSS support
                else
                {
                    // bIsLocal is true only on a local pass with HSS support. A local pass without
                    // it returns above, and every other case creates or uses the remote state.
                    if (bIsLocal)
                    {
                        m_localHSSState = new CHSSState(currentOperState, desiredOperState, status, statusOfPulse,
                            typeOfPulse, desiredPulse);                        
                        hssState = m_localHSSState;
                    }
                    else
                    {
                        m_remoteHSSState = new CHSSState(currentOperState, desiredOperState, status, statusOfPulse,
                            typeOfPulse, desiredPulse);
                        hssState = m_remoteHSSState;
                    }
                }
                // Both the update and the creation paths end here with a non-null hssState. That
                // holds because the only path that leaves it null returns early above.
                hssState.UpdateRFPTableList(bIsLocal ? this.m_localRfpTable : this.m_remoteRfpTable);
                // Monitoring is switched only when an operating state was actually read. A state
                // of 1 deactivates the four HSS entries, and any other read value activates them.
                if (currentOperState != -1)
                    ActivateHssAttributes(p_communityType,currentOperState != 1);              
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets the activation flag for the local or the remote site on the same four monitor
        /// entries. Any community type other than LocalSite or RemoteSite changes nothing.
        /// </summary>
        private void ActivateHssAttributes(GlobalConsts.eCommunityType communityType,bool isActive)
        {
            if (communityType == GlobalConsts.eCommunityType.LocalSite)
            {
                this.m_OIDMonitorTable[BLConsts.eObjFields.hssExtSync].ActivatedLocal = isActive;
                this.m_OIDMonitorTable[BLConsts.eObjFields.hssExtPulsesStatus].ActivatedLocal = isActive;
                this.m_OIDMonitorTable[BLConsts.eObjFields.hssExtPulseType].ActivatedLocal = isActive;
                this.m_OIDMonitorTable[BLConsts.eObjFields.associatedModemsTxPowerConfig].ActivatedLocal = isActive;
            }
            else if (communityType == GlobalConsts.eCommunityType.RemoteSite)
            {
                this.m_OIDMonitorTable[BLConsts.eObjFields.hssExtSync].ActivatedRemote = isActive;
                this.m_OIDMonitorTable[BLConsts.eObjFields.hssExtPulsesStatus].ActivatedRemote = isActive;
                this.m_OIDMonitorTable[BLConsts.eObjFields.hssExtPulseType].ActivatedRemote = isActive;
                this.m_OIDMonitorTable[BLConsts.eObjFields.associatedModemsTxPowerConfig].ActivatedRemote = isActive;
            }
        }

        #endregion

        /// <summary>
        /// Reads the maximum Ethernet information rate and the maximum MIR for one site. Each field
        /// changes only when its value is numeric. There is no Contains check, so the numeric test
        /// must reject a missing, null entry; otherwise the catch logs the error.
        /// </summary>
        private void UpdateMIRValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LocalSite)
                {
                    if (GlobalMethods.IsNumeric(this.m_localAttributesValues[ATTR_MAX_ETH_INFO_RATE]))
                    {
                        this.m_localMaxEthernetInfoRate = Convert.ToInt32(this.m_localAttributesValues[ATTR_MAX_ETH_INFO_RATE]);
                    }

                    if (GlobalMethods.IsNumeric(this.m_localAttributesValues[ATTR_MAX_MIR]))
                    {
                        this.m_localMaxMir = Convert.ToInt32(this.m_localAttributesValues[ATTR_MAX_MIR]);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteSite)
                {
                    if (GlobalMethods.IsNumeric(this.m_remoteAttributesValues[ATTR_MAX_ETH_INFO_RATE]))
                    {
                        this.m_remoteMaxEthernetInfoRate = Convert.ToInt32(this.m_remoteAttributesValues[ATTR_MAX_ETH_INFO_RATE]);
                    }
                    if (GlobalMethods.IsNumeric(this.m_remoteAttributesValues[ATTR_MAX_MIR]))
                    {
                        this.m_remoteMaxMir = Convert.ToInt32(this.m_remoteAttributesValues[ATTR_MAX_MIR]);
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
