/*
 * Reads raw attribute values for the local and remote sides out of two hashtables,
 * m_localAttributesValues and m_remoteAttributesValues, and turns them into typed fields,
 * per-trunk tables, combo and channel lists, and events for listeners. The Retrieve methods only
 * queue query stages through SetRepairItem, with the bool argument true for the local side. The
 * Update methods read whatever the hashtables hold when they are called. Several of them act only
 * for the side stored in m_masterCommunityType. The Activate methods switch entries of
 * m_OIDMonitorTable on or off, which sets which attributes are monitored. Every method catches its
 * own exceptions and logs them, so a failure part way through leaves any fields already written in
 * their new state.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALImpl;
using WmuxDALIntefaces;



namespace WmuxBusinessLogic
{
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager
    {
        #region Virtual Methods

        /// <summary>
        /// Compares the current TX power, max EIRP and SFP properties of one side against their
        /// wrappers, then lets UpdateHSSValues add its own changes through the ref flag.
        /// MONITOR_CONFIG is raised once if any of them changed or the caller passed true. The
        /// parameter is passed by value, so setting it here never changes the caller's variable.
        /// </summary>
        protected virtual void UpdateMonitorConfigValues(GlobalConsts.eCommunityType p_communityType, bool p_bNeedToUpdate)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    if (m_localAttributesValues.Contains(ATTR_CURRENT_TX_POWER) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_CURRENT_TX_POWER]))
                    {
                        // The wrapper's IsChanged, read on the next line, decides whether the flag
                        // is set. A missing or non-numeric attribute leaves the wrapper as it was
                        // and does not count as a change.
                        BasicValueWrapper.IsValueChanged(m_localCurrentTxPowerValue, Convert.ToInt32(m_localAttributesValues[ATTR_CURRENT_TX_POWER]), false);

                        if (m_localCurrentTxPowerValue.IsChanged)
                        {
                            p_bNeedToUpdate = true;
                        }
                    }

                    if (m_localAttributesValues.Contains(ATTR_MAX_EIRP) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_MAX_EIRP]))
                    {
                        BasicValueWrapper.IsValueChanged(m_localMaxEIRP, Convert.ToInt32(m_localAttributesValues[ATTR_MAX_EIRP]));

                        if (m_localMaxEIRP.IsChanged)
                        {
                            p_bNeedToUpdate = true;
                        }
                    }

                    // SFP properties are compared as a string, so the only check needed is that
                    // the value is not null. The TX power and EIRP values must pass IsNumeric
                    // first, because Convert.ToInt32 would throw on other text.
                    if (m_localAttributesValues.Contains(ATTR_SFP_PROPERTIES) && m_localAttributesValues[ATTR_SFP_PROPERTIES] != null)
                    {
                        BasicValueWrapper.IsValueChanged(m_localSfpProperties, m_localAttributesValues[ATTR_SFP_PROPERTIES].ToString());

                        if (m_localSfpProperties.IsChanged)
                        {
                            p_bNeedToUpdate = true;
                        }
                    }
                }

                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                {
                    if (m_remoteAttributesValues.Contains(ATTR_CURRENT_TX_POWER) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_CURRENT_TX_POWER]))
                    {
                        BasicValueWrapper.IsValueChanged(m_remoteCurrentTxPowerValue, Convert.ToInt32(m_remoteAttributesValues[ATTR_CURRENT_TX_POWER]), false);

                        if (m_remoteCurrentTxPowerValue.IsChanged)
                        {
                            p_bNeedToUpdate = true;
                        }
                    }

                    if (m_remoteAttributesValues.Contains(ATTR_MAX_EIRP) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_MAX_EIRP]))
                    {
                        BasicValueWrapper.IsValueChanged(m_remoteMaxEIRP, Convert.ToInt32(m_remoteAttributesValues[ATTR_MAX_EIRP]));

                        if (m_remoteMaxEIRP.IsChanged)
                        {
                            p_bNeedToUpdate = true;
                        }
                    }

                    if (m_remoteAttributesValues.Contains(ATTR_SFP_PROPERTIES) && m_remoteAttributesValues[ATTR_SFP_PROPERTIES] != null)
                    {
                        BasicValueWrapper.IsValueChanged(m_remoteSfpProperties, m_remoteAttributesValues[ATTR_SFP_PROPERTIES].ToString());

                        if (m_remoteSfpProperties.IsChanged)
                        {
                            p_bNeedToUpdate = true;
                        }
                    }
                }

                // This call runs for any community type, including one that matched neither branch
                // above. It may raise the flag further before the single event check below.
                UpdateHSSValues(p_communityType, ref p_bNeedToUpdate);

                // One MONITOR_CONFIG notification covers all changed values. For example, if both
                // TX power and EIRP changed, listeners are still told only once.
                if (p_bNeedToUpdate)
                {
                    RaiseQueryStageUpdated(GlobalConsts.eQueryStages.MONITOR_CONFIG, p_communityType);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Returns every remote-side field to -1, an empty string, null or a cleared collection.
        /// The remote IDU and hot standby objects are dropped entirely. While m_remoteIDUObj is
        /// null, UpdateLoopbackTable skips the remote side.
        /// </summary>
        protected virtual void ResetRemoteData()
        {
            try
            {
                if (m_remoteBasicDataSiteObj != null)
                {
                    m_remoteBasicDataSiteObj.ResetData();
                }

                m_remoteProductID.AttrValue = string.Empty;
                m_remoteMajorAgentVersion.AttrValue = -1;
                m_remoteMinorAgentVersion.AttrValue = -1;
                m_remoteCurrentTxPowerValue.AttrValue = -1;
                m_remoteLinkWorkingMode.AttrValue = -1;
                m_remoteChangesCounter.AttrValue = -1;
                m_remoteTDMType.AttrValue = -1;
                m_remoteMaxEIRP.AttrValue = -1;
                m_remoteIDUObj = null;
                // m_TDMLineCoding and m_TXClockAvailableState carry no remote prefix, yet they are
                // cleared here too. They hold the master side's values, filled by
                // UpdateTDMLineCoding and UpdateTXClockTable.
                m_TDMLineCoding.AttrValue = -1;
                m_TXClockAvailableState.AttrValue = -1;
                m_remoteOduSetMode.AttrValue = -1;
                m_remoteIDUDetectionMode = -1;
                m_remoteHotStandbyObj = null;
                m_remoteSwitchSubBand.AttrValue = string.Empty;

                // The ring data object is kept and only marked as unsupported, while the VLAN
                // tagging on the next lines is set to null.
                if (m_remoteRingDataObj != null)
                {
                    m_remoteRingDataObj.Supported = false;
                }

                m_remoteVLANTagging = null;
                m_remoteRepairQueue.Clear();
                // Telnet and bridge mode are reset to true, not to -1 like the numeric fields
                // above.
                m_remoteTelnetOn = true;
                m_remoteBrigdeMode = true;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Records the TDM service index the user wants, and queues an ARA_SERVICES query for the
        /// master side so that the service's data is fetched.
        /// </summary>
        private void GetDesiredAvailbaleServiceData(int p_serviceIndex)
        {
            try
            {
                bool isLocal = false;

                // With no master side there is nowhere to send the query, so nothing is recorded.
                if (m_masterCommunityType == GlobalConsts.eCommunityType.NONE)
                    return;

                if (m_masterCommunityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    isLocal = true;
                }

                // The index is stored as a string and added only once. Repeated requests for the
                // same service do not grow m_ARAServicesMIBAttrIndices.
                if (!m_ARAServicesMIBAttrIndices.Contains(p_serviceIndex.ToString()))
                {
                    m_ARAServicesMIBAttrIndices.Add(p_serviceIndex.ToString());
                }

                m_userDesiredTDMServiceIndex = p_serviceIndex.ToString();
                // isLocal is true only when the master is LOCAL, so a REMOTE master queues the
                // query with false.
                SetRepairItem(GlobalConsts.eQueryStages.ARA_SERVICES, isLocal);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Copies the TDM line coding into the single shared m_TDMLineCoding. It does this only
        /// when called for the master side; calls for the other side change nothing.
        /// </summary>
        private void UpdateTDMLineCoding(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_ht = null;

                if (p_communityType == m_masterCommunityType)
                {
                    if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                    {
                        l_ht = m_localAttributesValues;
                    }

                    else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                    {
                        l_ht = m_remoteAttributesValues;
                    }

                    // A missing or non-numeric value keeps the previous line coding rather than
                    // resetting it.
                    if (l_ht.Contains(ATTR_TDM_LINE_CODING) && GlobalMethods.IsNumeric(l_ht[ATTR_TDM_LINE_CODING]))
                    {
                        m_TDMLineCoding.AttrValue = Convert.ToInt32(l_ht[ATTR_TDM_LINE_CODING]);
                    }
                }

            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Rebuilds m_TXClockTable from the master side's attributes. The table gets exactly one
        /// entry per trunk index, from 0 to MaximalMountedTrunks - 1.
        /// </summary>
        protected virtual void UpdateTXClockTable(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_ht = null;

                if (p_communityType == m_masterCommunityType)
                {
                    if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                    {
                        l_ht = m_localAttributesValues;
                    }

                    else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                    {
                        l_ht = m_remoteAttributesValues;
                    }

                    // The table is cleared before it is refilled, because Add would throw on a
                    // trunk key left over from an earlier call.
                    m_TXClockTable.Clear();

                    // Each trunk's key is the attribute name with its index appended. For example,
                    // with MaximalMountedTrunks 4 and numeric values only for trunks 0 and 2,
                    // trunks 1 and 3 get eTXClockStates.NONE.
                    for (int i = 0; i < MaximalMountedTrunks; i++)
                    {
                        if (l_ht.Contains(ATTR_TDM_CURRENT_TX_CLOCK + i) && GlobalMethods.IsNumeric(l_ht[ATTR_TDM_CURRENT_TX_CLOCK + i]))
                        {
                            m_TXClockTable.Add((WmuxCommonCS.GlobalConsts.eTrunkIndices)i, (WmuxCommonCS.GlobalConsts.eTXClockStates)Convert.ToInt32(l_ht[ATTR_TDM_CURRENT_TX_CLOCK + i]));
                        }

                        else
                        {
                            m_TXClockTable.Add((WmuxCommonCS.GlobalConsts.eTrunkIndices)i, WmuxCommonCS.GlobalConsts.eTXClockStates.NONE);
                        }
                    }

                    // The available state sits outside the loop and keeps its previous value when
                    // missing or not numeric.
                    if (l_ht.Contains(ATTR_TDM_TX_CLOCK_AVAILABLE_STATE) && GlobalMethods.IsNumeric(l_ht[ATTR_TDM_TX_CLOCK_AVAILABLE_STATE]))
                    {
                        m_TXClockAvailableState.AttrValue = Convert.ToInt32(l_ht[ATTR_TDM_TX_CLOCK_AVAILABLE_STATE]);
                    }
                }
            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Picks the first unavailable service below index 65537 as the unavailable E1 service, and
        /// the first unavailable one at or above 65537 as the T1 service. It takes them in the
        /// order in which m_ARAPossibleServices.Values yields them.
        /// </summary>
        protected void UpdateUnavailableServices()
        {
            try
            {
                bool l_isE1Found = false;
                bool l_isT1Found = false;

                // Both fields are nulled first, so they stay null when the collection is null,
                // empty or has no unavailable service in that range.
                m_unavailableE1Service = null;
                m_unavailableT1Service = null;

                if (m_ARAPossibleServices != null && m_ARAPossibleServices.Count > 0)
                {
                    foreach (CARAServiceWrapper l_raw in m_ARAPossibleServices.Values)
                    {
                        // The found flags keep the first match in each range; later unavailable
                        // services in the same range are ignored.
                        if (l_raw.ServiceIndex < 65537 && !l_isE1Found && !l_raw.IsAvailable)
                        {
                            m_unavailableE1Service = l_raw;
                            l_isE1Found = true;
                        }

                        if (l_raw.ServiceIndex >= 65537 && !l_isT1Found && !l_raw.IsAvailable)
                        {
                            m_unavailableT1Service = l_raw;
                            l_isT1Found = true;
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
        /// Rebuilds one side's loopback table with one entry per trunk that side's IDU object
        /// reports as mounted. A trunk whose value is missing or non-numeric gets eLoopback.NONE.
        /// </summary>
        protected virtual void UpdateLoopbackTable(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    // If the attributes or the IDU object are null, the table is not cleared and
                    // keeps its earlier rows. For example, after ResetRemoteData the remote table
                    // is left as it was.
                    if (m_localAttributesValues != null && m_localIDUObj != null)
                    {
                        m_localLoopbackTable.Clear();

                        // The row count comes from MountedTrunksNbr, whereas the TX clock table
                        // always uses MaximalMountedTrunks.
                        for (int i = 0; i < m_localIDUObj.MountedTrunksNbr; i++)
                        {
                            if (m_localAttributesValues.Contains(ATTR_TDM_LOOPBACK + i) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_TDM_LOOPBACK + i]))
                            {
                                m_localLoopbackTable.Add((WmuxCommonCS.GlobalConsts.eTrunkIndices)i, (WmuxCommonCS.GlobalConsts.eLoopback)Convert.ToInt32(m_localAttributesValues[ATTR_TDM_LOOPBACK + i]));
                            }

                            else
                            {
                                m_localLoopbackTable.Add((WmuxCommonCS.GlobalConsts.eTrunkIndices)i, WmuxCommonCS.GlobalConsts.eLoopback.NONE);
                            }
                        }
                    }
                }

                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                {
                    if (m_remoteAttributesValues != null && m_remoteIDUObj != null)
                    {
                        m_remoteLoopbackTable.Clear();

                        for (int i = 0; i < m_remoteIDUObj.MountedTrunksNbr; i++)
                        {
                            if (m_remoteAttributesValues.Contains(ATTR_TDM_LOOPBACK + i) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_TDM_LOOPBACK + i]))
                            {
                                m_remoteLoopbackTable.Add((WmuxCommonCS.GlobalConsts.eTrunkIndices)i, (WmuxCommonCS.GlobalConsts.eLoopback)Convert.ToInt32(m_remoteAttributesValues[ATTR_TDM_LOOPBACK + i]));
                            }

                            else
                            {
                                m_remoteLoopbackTable.Add((WmuxCommonCS.GlobalConsts.eTrunkIndices)i, WmuxCommonCS.GlobalConsts.eLoopback.NONE);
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
        #endregion

        #region Private Methods

        /// <summary>
        /// Copies the TDM type into the local or remote field. The old value is kept when the
        /// attribute is missing or non-numeric, and NONE changes nothing.
        /// </summary>
        private void UpdateTDMType(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    if (m_localAttributesValues.Contains(ATTR_TDM_TYPE) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_TDM_TYPE]))
                    {
                        m_localTDMType.AttrValue = Convert.ToInt32(m_localAttributesValues[ATTR_TDM_TYPE]);
                    }
                }

                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                {
                    if (m_remoteAttributesValues.Contains(ATTR_TDM_TYPE) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_TDM_TYPE]))
                    {
                        m_remoteTDMType.AttrValue = Convert.ToInt32(m_remoteAttributesValues[ATTR_TDM_TYPE]);
                    }
                }
            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Stores the number of SFP ports for the given side under the same keep-on-missing rule.
        /// The method is virtual, so derived managers can read more IDU values here.
        /// </summary>
        protected virtual void UpdateIduRelatedValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    if (m_localAttributesValues.Contains(ATTR_NUM_OF_SFP_PORTS) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_NUM_OF_SFP_PORTS]))
                    {
                        m_localNumOfSfpPorts = Convert.ToInt32(m_localAttributesValues[ATTR_NUM_OF_SFP_PORTS]);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                {
                    if (m_remoteAttributesValues.Contains(ATTR_NUM_OF_SFP_PORTS) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_NUM_OF_SFP_PORTS]))
                    {
                        m_remoteNumOfSfpPorts = Convert.ToInt32(m_remoteAttributesValues[ATTR_NUM_OF_SFP_PORTS]);
                    }
                }
            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// Blanks every value of one side's attribute table while keeping its keys. Contains checks
        /// therefore still succeed, and the string checks in UpdateComboInfoData see empty text. A
        /// null or empty table is left untouched.
        /// </summary>
        protected void ClearAttributeValues(bool p_isLocal)
        {
            try
            {
                Hashtable l_attrValuesClone = null;

                if (p_isLocal)
                {
                    if (m_localAttributesValues != null && m_localAttributesValues.Count > 0)
                    {
                        // A Hashtable cannot be changed while its Keys are being enumerated, so
                        // the blanks are written into a clone and the clone then replaces the
                        // field.
                        l_attrValuesClone = (Hashtable)m_localAttributesValues.Clone();

                        foreach (string l_key in m_localAttributesValues.Keys)
                        {
                            l_attrValuesClone[l_key] = string.Empty;
                        }

                        // This swaps the field to a new table object. Code that captured the old
                        // reference before this call keeps seeing the old values.
                        m_localAttributesValues = l_attrValuesClone;
                    }
                }
                else
                {
                    if (m_remoteAttributesValues != null && m_remoteAttributesValues.Count > 0)
                    {
                        l_attrValuesClone = (Hashtable)m_remoteAttributesValues.Clone();

                        foreach (string l_key in m_remoteAttributesValues.Keys)
                        {
                            l_attrValuesClone[l_key] = string.Empty;
                        }

                        m_remoteAttributesValues = l_attrValuesClone;
                    }
                }

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Queues the three channel query stages: operating state, availability and default.
        /// </summary>
        private void RetrieveChannelsData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // NONE means both sides. Each stage is queued once with true (local) and once with
                // false (remote).
                if (p_communityType == GlobalConsts.eCommunityType.NONE)
                {
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_STATE, true);
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_STATE, false);
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_AVAIL_STATE, true);
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_AVAIL_STATE, false);
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_DEFAULT, true);
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_DEFAULT, false);
                }
                else
                {
                    // For a specific side, the bool is true only for LOCAL, so REMOTE queues with
                    // false.
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_STATE, p_communityType == GlobalConsts.eCommunityType.LOCAL);
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_AVAIL_STATE, p_communityType == GlobalConsts.eCommunityType.LOCAL);
                    SetRepairItem(GlobalConsts.eQueryStages.CHANNELS_DEFAULT, p_communityType == GlobalConsts.eCommunityType.LOCAL);
                }
            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Builds a sorted list of channel data for one side from the per-channel attributes, keyed
        /// by channel index. It hands the list to ChannelsDataUpdated subscribers together with the
        /// side.
        /// </summary>
        private void UpdateChannelsData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                // This flag is reset for each channel inside the loop. A channel whose operating
                // state is not numeric is left out, while later channels are still listed.
                bool available = true;
                Hashtable l_ht = null;
                int channelsNumber = 0;
                SortedList<int, CChannelData> l_channelsDataArray = new SortedList<int, CChannelData>();
                int airMinFrequency = 0;
                int airFrequencyResolution = 0;

                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    l_ht = m_localAttributesValues;
                    channelsNumber = m_localChannelsNumber;
                    airMinFrequency = m_localAirMinFrequency;
                    airFrequencyResolution = m_localAirFrequencyResolution;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                {
                    l_ht = m_remoteAttributesValues;
                    channelsNumber = m_remoteChannelsNumber;
                    airMinFrequency = m_remoteAirMinFrequency;
                    airFrequencyResolution = m_remoteAirFrequencyResolution;
                }
                // Channels are numbered from 1 to channelsNumber inclusive. For NONE the count
                // stays 0, so the loop is skipped and no event is raised.
                for (int i = 1; i <= channelsNumber; i++)
                {
                    CChannelData channelData = new CChannelData();
                    available = true;

                    channelData.ChannelIndex = i;
                    // The frequency is derived from the base and the step. For example, a minimum
                    // of 5000 with resolution 10 gives channel 3 the value 5000 + 10 * 2 = 5020.
                    channelData.ChannelValue = airMinFrequency + airFrequencyResolution * (i - 1);

                    // Only the operating state decides whether a channel is kept. The availability
                    // and default values below merely fill in fields when they are numeric.
                    if (GlobalMethods.IsNumeric(l_ht[ATTR_CHANNELS_FREQ_OPER_STATE + i.ToString()]))
                    {
                        if (Convert.ToInt32(l_ht[ATTR_CHANNELS_FREQ_OPER_STATE + i.ToString()]) == 1)
                        {
                            channelData.IsChannelChecked = true;
                        }
                        else
                        {
                            channelData.IsChannelChecked = false;
                        }
                    }
                    else
                    {
                        available = false;
                    }

                    // The availability and default keys must exist for every channel. Hashtable's
                    // indexer returns null for a missing key, and calling ToString on it throws,
                    // which ends the whole update in the catch with no event. When the value is
                    // present but not numeric, Available stays at the new object's default.
                    if (!l_ht[ATTR_CHANNELS_FREQ_AVAIL_STATE + i.ToString()].ToString().Equals("") && GlobalMethods.IsNumeric(l_ht[ATTR_CHANNELS_FREQ_AVAIL_STATE + i.ToString()]))
                    {
                        if (Convert.ToInt32(l_ht[ATTR_CHANNELS_FREQ_AVAIL_STATE + i.ToString()]) == 1)
                        {
                            channelData.Available = true;
                        }
                        else
                        {
                            channelData.Available = false;
                        }
                    }

                    if (!l_ht[ATTR_CHANNELS_FREQ_DEFAULT + i.ToString()].ToString().Equals("") && GlobalMethods.IsNumeric(l_ht[ATTR_CHANNELS_FREQ_DEFAULT + i.ToString()]))
                    {
                        if (Convert.ToInt32(l_ht[ATTR_CHANNELS_FREQ_DEFAULT + i.ToString()]) == 1)
                        {
                            channelData.IsDefault = true;
                        }
                        else
                        {
                            channelData.IsDefault = false;
                        }
                    }

                    // Indices are unique within the loop, so Add never meets a duplicate key.
                    if (available == true)
                    {
                        l_channelsDataArray.Add(channelData.ChannelIndex, channelData);
                    }
                }

                // No event is raised for an empty result or when nobody has subscribed. Listeners
                // therefore never receive an empty channel list from here.
                if (l_channelsDataArray.Count > 0 && ChannelsDataUpdated != null)
                {
                    ChannelsDataUpdated(this, new ChannelsDataUpdatedEventArgs(l_channelsDataArray, p_communityType));
                }
            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Queues the IDU_CONFIG stage for the given side, or for both sides when NONE is passed.
        /// </summary>
        private void RetrieveIduConfigData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.NONE)
                {
                    SetRepairItem(GlobalConsts.eQueryStages.IDU_CONFIG, true);
                    SetRepairItem(GlobalConsts.eQueryStages.IDU_CONFIG, false);
                }
                else
                {
                    SetRepairItem(GlobalConsts.eQueryStages.IDU_CONFIG, p_communityType == GlobalConsts.eCommunityType.LOCAL);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Stores the IDU detection mode for one side. Unlike the neighbouring Update methods, this
        /// one also tolerates a null attribute table.
        /// </summary>
        private void UpdateIDUDetectionMode(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    if (m_localAttributesValues != null && m_localAttributesValues.Contains(ATTR_IDU_DETECTION_MODE) && GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_IDU_DETECTION_MODE]))
                    {
                        m_localIDUDetectionMode = Convert.ToInt32(m_localAttributesValues[ATTR_IDU_DETECTION_MODE]);
                    }
                }

                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                {
                    if (m_remoteAttributesValues != null && m_remoteAttributesValues.Contains(ATTR_IDU_DETECTION_MODE) && GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_IDU_DETECTION_MODE]))
                    {
                        m_remoteIDUDetectionMode = Convert.ToInt32(m_remoteAttributesValues[ATTR_IDU_DETECTION_MODE]);
                    }
                }
            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Chooses which IDU attributes are monitored. With Ethernet available, the full set is on.
        /// Otherwise only the init subset stays on.
        /// </summary>
        protected void UpdateIduInitData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (m_ethAvailable)
                {
                    ActivateIduMonitorAttributes(true);
                }

                else
                {
                    // Order matters here. ActivateIduMonitorAttributes(false) also switches the
                    // init attributes off through ActivateIduMonitorInitAttributes. Calling them
                    // the other way round would leave the init set inactive too.
                    ActivateIduMonitorAttributes(false);
                    ActivateIduMonitorInitAttributes(true);
                }
            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Switches the full IDU monitor set on or off: the init attributes first, then the SFP,
        /// TDM, band and ODU channel attributes.
        /// </summary>
        protected virtual void ActivateIduMonitorAttributes(bool p_activate)
        {
            try
            {
                ActivateIduMonitorInitAttributes(p_activate);

                // TDM line coding and band ID are also toggled by ActivateTDMMonitorAttributes.
                // Whichever of the two methods runs last decides their state.
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_NUM_OF_SFP_PORTS].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_SFP_PROPERTIES].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_TDM_TYPE].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_TDM_LINE_CODING].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_BAND_ID].Activated = p_activate;

                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_ODU_CHANNELS_FREQ_OPER_STATE].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_ODU_AIR_MIN_FREQ].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_ODU_AIR_FREQ_RESOLUTION].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_ODU_CHANNELS_NUMBER].Activated = p_activate;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Switches the smallest attribute set on or off: read community, CPU major and minor
        /// version, detection mode and product ID. UpdateIduInitData keeps this set on when
        /// Ethernet is not available.
        /// </summary>
        protected virtual void ActivateIduMonitorInitAttributes(bool p_activate)
        {
            try
            {
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_SNMP_COMMUNITY_READ].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_CPU_VER_MAJOR_VERSION].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_CPU_VER_MINOR_VERSION].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_IDU_DETECTION_MODE].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_PRODUCT_ID].Activated = p_activate;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Toggles only TDM line coding and band ID, leaving the rest of the IDU set unchanged.
        /// </summary>
        protected virtual void ActivateTDMMonitorAttributes(bool p_activate)
        {
            try
            {
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_TDM_LINE_CODING].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.ATTR_BAND_ID].Activated = p_activate;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Queues the COMBO_INFO stage for the given side, or for both sides when NONE is passed.
        /// </summary>
        private void RetrieveComboInfoData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.NONE)
                {
                    SetRepairItem(GlobalConsts.eQueryStages.COMBO_INFO, true);
                    SetRepairItem(GlobalConsts.eQueryStages.COMBO_INFO, false);
                }
                else
                {
                    SetRepairItem(GlobalConsts.eQueryStages.COMBO_INFO, p_communityType == GlobalConsts.eCommunityType.LOCAL);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Rebuilds one side's combo sub-band list from per-sub-band attributes, keyed by sub-band
        /// ID. The list object is reused, and only created if it is still null.
        /// </summary>
        private void UpdateComboInfoData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_ht = null;
                SortedList<string, BLConsts.SComboInfo> l_comboInfoList = null;
                int numOfSubBands = 0;
                // Like 'available' in UpdateChannelsData, this is reset per entry. A sub-band with
                // a missing id, description, install frequency, admin state or install-allowed
                // value is skipped, while later ones are still read.
                bool validate = false;

                // For NONE neither branch runs, so numOfSubBands stays 0 and the loop below reads
                // nothing.
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL)
                {
                    l_ht = m_localAttributesValues;
                    // With a null attribute table the method returns before the list is cleared,
                    // so the previous combo list is kept.
                    if (l_ht == null)
                    {
                        return;
                    }
                    if (m_localComboInfoList == null)
                    {
                        m_localComboInfoList = new SortedList<string, BLConsts.SComboInfo>();
                    }
                    else
                    {
                        m_localComboInfoList.Clear();
                    }
                    l_comboInfoList = m_localComboInfoList;
                    numOfSubBands = m_localSubBandNumber;
                }

                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE)
                {
                    l_ht = m_remoteAttributesValues;
                    if (l_ht == null)
                    {
                        return;
                    }
                    if (m_remoteComboInfoList == null)
                    {
                        m_remoteComboInfoList = new SortedList<string, BLConsts.SComboInfo>();
                    }
                    else
                    {
                        m_remoteComboInfoList.Clear();
                    }
                    l_comboInfoList = m_remoteComboInfoList;
                    numOfSubBands = m_remoteSubBandNumber;
                }

                // Sub-bands are indexed from 0, unlike channels, which start at 1. As in
                // UpdateChannelsData, a missing key makes ToString throw and ends the rebuild with
                // the list only partly filled.
                for (int i = 0; i < numOfSubBands;i++ )
                {
                    BLConsts.SComboInfo comboInfo;
                    comboInfo = new BLConsts.SComboInfo();
                    validate = false;
                    comboInfo.AdminState = false;
                    comboInfo.SwitchOperation = BLConsts.eComboSwitchOperations.INSTALL;

                    // ID, description and install frequency must be non-empty text. An empty
                    // value, for example after ClearAttributeValues, causes the sub-band to be
                    // skipped.
                    if (!string.IsNullOrEmpty(l_ht[ATTR_ODU_COMBO_BAND_ID + i].ToString()))
                    {
                        comboInfo.Id = l_ht[ATTR_ODU_COMBO_BAND_ID + i].ToString();
                    }
                    else
                    {
                        validate = true;
                    }

                    if (!string.IsNullOrEmpty(l_ht[ATTR_ODU_COMBO_BAND_DESCRIPTION + i].ToString()))
                    {
                        comboInfo.Description = l_ht[ATTR_ODU_COMBO_BAND_DESCRIPTION + i].ToString();
                    }
                    else
                    {
                        validate = true;
                    }

                    if (!string.IsNullOrEmpty(l_ht[ATTR_ODU_COMBO_BAND_INSTALL_FREQ + i].ToString()))
                    {
                        comboInfo.InstallFreq = l_ht[ATTR_ODU_COMBO_BAND_INSTALL_FREQ + i].ToString();
                    }
                    else
                    {
                        validate = true;
                    }

                    // AdminState is true only for the value 1. Any other number leaves it false,
                    // but a non-numeric value skips the sub-band.
                    if (GlobalMethods.IsNumeric(l_ht[ATTR_ODU_COMBO_BAND_ADMIN_STATE + i]))
                    {
                        if (Convert.ToInt32(l_ht[ATTR_ODU_COMBO_BAND_ADMIN_STATE + i]) == 1)
                        {
                            comboInfo.AdminState = true;
                        }
                    }
                    else
                    {
                        validate = true;
                    }

                    // Install-allowed values map as follows: 2 gives SWITCH, 3 gives CANCEL, and
                    // any other number keeps the INSTALL default set at the top of the loop.
                    if (GlobalMethods.IsNumeric(l_ht[ATTR_ODU_COMBO_BAND_INSTALL_ALLOWED + i]))
                    {
                        if (Convert.ToInt32(l_ht[ATTR_ODU_COMBO_BAND_INSTALL_ALLOWED + i]) == 2)
                        {
                            comboInfo.SwitchOperation = BLConsts.eComboSwitchOperations.SWITCH;
                        }
                        else if (Convert.ToInt32(l_ht[ATTR_ODU_COMBO_BAND_INSTALL_ALLOWED + i]) == 3)
                        {
                            comboInfo.SwitchOperation = BLConsts.eComboSwitchOperations.CANCEL;
                        }
                    }
                    else
                    {
                        validate = true;
                    }

                    // The frequency band ID is optional. An empty value becomes string.Empty and
                    // does not cause the sub-band to be skipped.
                    if (!string.IsNullOrEmpty(l_ht[ATTR_ODU_COMBO_FREQ_BAND_ID + i].ToString()))
                    {
                        comboInfo.FreqId = l_ht[ATTR_ODU_COMBO_FREQ_BAND_ID + i].ToString();
                    }
                    else
                    {
                        comboInfo.FreqId = string.Empty;
                    }

                    if (!validate)
                    {
                        // SortedList.Add throws on a duplicate key. Two sub-bands with the same ID
                        // would end the rebuild in the catch, leaving only the entries added
                        // before them.
                        l_comboInfoList.Add(comboInfo.Id, comboInfo);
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
