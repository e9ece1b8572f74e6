/*
 * Turns polled attribute values for each side of the link into the manager's state: sub-band
 * indices, license keys, hot standby, chat messages, ring, bridge mode and VLAN tagging.
 * COMM_MASTER selects the local hashtable and objects and COMM_SLAVE the remote ones, and the same
 * m_local/m_remote pairs are shared by every method here. Support methods create the per-side
 * objects and set Supported; data methods then fill them, and the Activate methods turn the
 * matching attribute wrappers on or off for each side. Other methods re-queue query stages through
 * SetRepairItem, build the remote monitor stage list, and release state at teardown; most methods
 * log exceptions rather than throw them.
 */
#region Usings

using System;
using System.Diagnostics;
using System.Collections;
using WmuxCommonCS;
using System.Collections.Generic;
using WmuxDALImpl;
using WmuxBusinessLogic;
using WmuxMVCInterfaces;

#endregion

namespace WmuxBusinessLogic
{
    #region ODUReflectionManager

    /// <summary>
    /// abstract class implements IDeviceReflectionManager interface
    /// it reflects the HUB ODU device
    /// </summary>
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager
    {
        #region Methods

        /// <summary>
        /// Rebuilds the combo sub-band index list for one side from the bands-number attribute and,
        /// for the local side only, may start a combo info retrieval. A non-numeric band count
        /// leaves the previous count and index list as they were.
        /// </summary>
        private void UpdateSubBandData(GlobalConsts.eCommunityType p_communityType)
        {
            try 
            {
                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    #region Local COMBO MIBs Attributes

                    #region Retrieve 

                    if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_ODU_COMBO_BANDS_NUMBER]) == true)
                    {
                        m_localSubBandNumber = Convert.ToInt32(m_localAttributesValues[ATTR_ODU_COMBO_BANDS_NUMBER]);
                        // The list is cleared before refilling so repeated polls do not add
                        // duplicate indices; a count of zero or less leaves it empty.
                        m_comboInfoLocalMIBAttrIndices.Clear();

                        if (m_localSubBandNumber > 0)
                        {
                            // Indices are the decimal strings "0" to count-1; for example a count
                            // of 3 gives "0", "1" and "2".
                            for (int i = 0; i < m_localSubBandNumber; ++i)
                            {
                                m_comboInfoLocalMIBAttrIndices.Add(i.ToString());
                            }
                        }
                    }                    

                    #endregion

                    #region Update BR-Sel

                    // Runs after the index rebuild so RetrieveComboInfoData sees the new count. It
                    // needs three things: a non-empty switch-band value, a change reported by
                    // IsValueChanged against m_localSwitchSubBand, and at least one sub-band. A
                    // missing switch-band key gives a null value whose ToString throws, and the
                    // catch below logs it.
                    if ((string.IsNullOrEmpty(m_localAttributesValues[ATTR_ODU_COMBO_SWITCH_BAND].ToString()) == false) && (BasicValueWrapper.IsValueChanged(m_localSwitchSubBand, m_localAttributesValues[ATTR_ODU_COMBO_SWITCH_BAND].ToString()) == true) && (m_localSubBandNumber > 0))
                    {                        
                            RetrieveComboInfoData(p_communityType);
                    }

                    #endregion

                    #endregion
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    #region Remote COMBO MIBs Attributes

                    #region Retrieve 

                    if (GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_ODU_COMBO_BANDS_NUMBER]) == true)
                    {
                        m_remoteSubBandNumber = Convert.ToInt32(m_remoteAttributesValues[ATTR_ODU_COMBO_BANDS_NUMBER]);
                        m_comboInfoRemoteMIBAttrIndices.Clear();
                       
                        if (m_remoteSubBandNumber > 0)
                        {
                            for (int i = 0; i < m_remoteSubBandNumber; ++i)
                            {
                                m_comboInfoRemoteMIBAttrIndices.Add(i.ToString());
                            }
                        }
                    }                    
                    
                    #endregion                  

                    #region Update BR-Sel                   

                    // The remote side only passes the switch-band value to IsValueChanged with
                    // m_remoteSwitchSubBand; unlike the local side, no retrieval follows here.
                    if (string.IsNullOrEmpty(m_remoteAttributesValues[ATTR_ODU_COMBO_SWITCH_BAND].ToString()) == false)
                    {
                        BasicValueWrapper.IsValueChanged(m_remoteSwitchSubBand, m_remoteAttributesValues[ATTR_ODU_COMBO_SWITCH_BAND].ToString());
                    }

                    #endregion

                    #endregion
                } 
            }                               
            catch (Exception e)
            {
                // Any exception, including a null attribute value hitting ToString, is logged and
                // the method returns with whatever state was already updated.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }           
        }

        /// <summary>
        /// Copies the license key string for one side. An empty value keeps the previously stored
        /// key.
        /// </summary>
        private void UpdateLicenseKey(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {                
                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    if (string.IsNullOrEmpty(m_localAttributesValues[ATTR_ODU_LICENSE_KEY].ToString()) == false)
                    {
                        #region Update Local License Key

                        m_localLicenseKey = m_localAttributesValues[ATTR_ODU_LICENSE_KEY].ToString();

                        #endregion
                   }
                }                   
                else
                {
                    // Every community type other than COMM_MASTER lands here, so a COMM_NA call
                    // also reads the remote hashtable.
                    if (string.IsNullOrEmpty(m_remoteAttributesValues[ATTR_ODU_LICENSE_KEY].ToString()) == false)
                    {
                        #region Update Remote License Key

                        m_remoteLicenseKey = m_remoteAttributesValues[ATTR_ODU_LICENSE_KEY].ToString();                       

                        #endregion
                    } 
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Creates the per-side CHotStandby object on first use and sets its Supported flag from
        /// the support attribute. This must run before UpdateHotStandbyData, which does nothing for
        /// a side that is not marked Supported.
        /// </summary>
        private void UpdateHotStandbySupport(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CHotStandby hotStandbyObj = null;
                Hashtable attributeValues = null;

                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    if (m_localHotStandbyObj == null)
                    {
                        m_localHotStandbyObj = new CHotStandby();
                    }

                    hotStandbyObj = m_localHotStandbyObj;
                    attributeValues = m_localAttributesValues;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    if (m_remoteHotStandbyObj == null)
                    {
                        m_remoteHotStandbyObj = new CHotStandby();
                    }

                    hotStandbyObj = m_remoteHotStandbyObj;
                    attributeValues = m_remoteAttributesValues;
                }

                // Supported changes only when the key is present and numeric; otherwise the
                // earlier value stays. For a community type that is neither master nor slave,
                // attributeValues stays null and nothing is changed.
                if ((attributeValues != null) && (attributeValues.Contains(ATTR_IDU_OPO_SUPPORT)) && (GlobalMethods.IsNumeric(attributeValues[ATTR_IDU_OPO_SUPPORT])))
                {
                    // Only the value 1 sets Supported; any other number, such as 0 or 2, clears
                    // it.
                    if (Convert.ToInt32(attributeValues[ATTR_IDU_OPO_SUPPORT]) == 1)
                    {
                        hotStandbyObj.Supported = true;
                    }
                    else
                    {
                        hotStandbyObj.Supported = false;
                    }                   
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Sets the local and remote activation flags of the switch-reason and switch-indication
        /// monitor attributes from both sides' hot standby support and the link state.
        /// </summary>
        private void ActivateHotStandbyAttributes()
        {
            try
            {
                AttributeWrapper HSBSwitchReasonWrapper = m_OIDMonitorTable[BLConsts.eObjFields.HSBSwitchReason];
                AttributeWrapper HSBSwitchIndicationWrapper = m_OIDMonitorTable[BLConsts.eObjFields.HSBSwitchIndication];

                // With the link up, both objects must exist. The reason attributes are active only
                // when both sides are supported. For example, local supported and remote not gives
                // reason false/false and indication local true, remote false.
                if (LinkAvailable == true)
                {
                    if ((m_localHotStandbyObj != null) && (m_remoteHotStandbyObj != null))
                    {
                        if ((m_localHotStandbyObj.Supported == false) && (m_remoteHotStandbyObj.Supported == false))
                        {
                            HSBSwitchReasonWrapper.ActivatedLocal = false;
                            HSBSwitchReasonWrapper.ActivatedRemote = false;
                            HSBSwitchIndicationWrapper.ActivatedLocal = false;
                            HSBSwitchIndicationWrapper.ActivatedRemote = false;
                        }
                        else if (m_localHotStandbyObj.Supported == false)
                        {
                            HSBSwitchReasonWrapper.ActivatedLocal = false;
                            HSBSwitchReasonWrapper.ActivatedRemote = false;
                            HSBSwitchIndicationWrapper.ActivatedLocal = false;
                            HSBSwitchIndicationWrapper.ActivatedRemote = true;
                        }
                        else if (m_remoteHotStandbyObj.Supported == false)
                        {
                            HSBSwitchReasonWrapper.ActivatedLocal = false;
                            HSBSwitchReasonWrapper.ActivatedRemote = false;
                            HSBSwitchIndicationWrapper.ActivatedRemote = false;
                            HSBSwitchIndicationWrapper.ActivatedLocal = true;
                        }
                        else
                        {
                            HSBSwitchReasonWrapper.ActivatedLocal = true;
                            HSBSwitchReasonWrapper.ActivatedRemote = true;
                            HSBSwitchIndicationWrapper.ActivatedLocal = true;
                            HSBSwitchIndicationWrapper.ActivatedRemote = true;
                        }
                    }
                    else
                    {
                        HSBSwitchReasonWrapper.ActivatedLocal = false;
                        HSBSwitchReasonWrapper.ActivatedRemote = false;
                        HSBSwitchIndicationWrapper.ActivatedLocal = false;
                        HSBSwitchIndicationWrapper.ActivatedRemote = false;
                    }
                }
                else
                {
                    // With the link down only the local flags are written; the remote reason and
                    // indication flags keep their last values.
                    if (m_localHotStandbyObj != null)
                    {
                        HSBSwitchReasonWrapper.ActivatedLocal = false;

                        if (m_localHotStandbyObj.Supported == false)
                        {
                            HSBSwitchIndicationWrapper.ActivatedLocal = false;
                        }
                        else
                        {
                            HSBSwitchIndicationWrapper.ActivatedLocal = true;
                        }
                    }
                    else
                    {
                        HSBSwitchReasonWrapper.ActivatedLocal = false;
                        HSBSwitchIndicationWrapper.ActivatedLocal = false;
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Copies hot standby mode and operation status for one side, then refreshes the activation
        /// flags. Nothing happens for a side whose object is missing or not Supported, so
        /// UpdateHotStandbySupport has to run first.
        /// </summary>
        private void UpdateHotStandbyData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CHotStandby hotStandbyObj = null;
                Hashtable attributeValues = null;

                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    if ((m_localHotStandbyObj != null) && (m_localHotStandbyObj.Supported))
                    {
                        hotStandbyObj = m_localHotStandbyObj;
                        attributeValues = m_localAttributesValues;
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    if ((m_remoteHotStandbyObj != null) && (m_remoteHotStandbyObj.Supported))
                    {
                        hotStandbyObj = m_remoteHotStandbyObj;
                        attributeValues = m_remoteAttributesValues;
                    }
                }
                
                if ((attributeValues != null) && (hotStandbyObj != null))
                {
                    if ((attributeValues.Contains(ATTR_IDU_OPO_MODE)) && (GlobalMethods.IsNumeric(attributeValues[ATTR_IDU_OPO_MODE])))
                    {
                        // The numeric value is cast straight to the enum, so a number the enum
                        // does not name is stored unchanged.
                        hotStandbyObj.Mode = (CHotStandby.eHotStandbyModes)Convert.ToInt32(attributeValues[ATTR_IDU_OPO_MODE]);
                    }

                    if ((attributeValues.Contains(ATTR_IDU_OPO_OPERATION_STATUS)) && (GlobalMethods.IsNumeric(attributeValues[ATTR_IDU_OPO_OPERATION_STATUS])))
                    {
                        hotStandbyObj.Status = (CHotStandby.eHotStandbyStatuses)Convert.ToInt32(attributeValues[ATTR_IDU_OPO_OPERATION_STATUS]);
                    }  
                    
                    // Called after each side's update, and it recomputes the flags for both sides
                    // from both objects.
                    ActivateHotStandbyAttributes();
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Stores the chat row indices for one side and schedules a repeat ChatData query for that
        /// side (the rows that the ChatData stage reads). Any type other than COMM_MASTER is treated as remote.
        /// </summary>
        private void RetrieveChatData(GlobalConsts.eCommunityType p_communityType, List<string> p_indicesList)
        {
            // The caller's list is copied into the stored list, so later changes to p_indicesList
            // do not affect the stored indices.
            if(p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
            {
                m_chatDataLocalMIBAttrIndices.Clear();
                m_chatDataLocalMIBAttrIndices.AddRange(p_indicesList);
            }
            else
            {
                m_chatDataRemoteMIBAttrIndices.Clear();
                m_chatDataRemoteMIBAttrIndices.AddRange(p_indicesList);
            }

            SetRepairItem(GlobalConsts.eQueryStages.ChatData, (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER));
        }

        /// <summary>
        /// Rebuilds one side's chat message list from the chat output rows named by that side's
        /// stored indices, stamping each message with a time from the sys-up-time attribute. It
        /// reports failures to m_chatDataModel.
        /// </summary>
        private void UpdateChatData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable attributeValues = null;
                List<CChatMessage> chatMessages = null;
                List<string> chatDataMIBAttrIndices = null;
                bool incompleteData = false;
                double sysTime;
                string chatDataValue = string.Empty;
                
                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    attributeValues = m_localAttributesValues;
                    if (attributeValues == null)
                    {
                        return;
                    }
                
                    // The list is created on first use and cleared on every later call, so it
                    // holds only this poll's messages; it is cleared even when the rest of the
                    // method fails.
                    if (m_localChatMessages == null)
                    {
                        m_localChatMessages = new List<CChatMessage>();
                    }
                    else
                    {
                        m_localChatMessages.Clear();
                    }
                    chatMessages = m_localChatMessages;
                    chatDataMIBAttrIndices = m_chatDataLocalMIBAttrIndices;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    attributeValues = m_remoteAttributesValues;
                    if (attributeValues == null)
                    {
                        return;
                    }

                    if (m_remoteChatMessages == null)
                    {
                        m_remoteChatMessages = new List<CChatMessage>();
                    }
                    else
                    {
                        m_remoteChatMessages.Clear();
                    }
                    chatMessages = m_remoteChatMessages;
                    chatDataMIBAttrIndices = m_chatDataRemoteMIBAttrIndices;
                }

                // try parse "sys up time"
                if (!double.TryParse(attributeValues[ATTR_SYS_UP_TIME].ToString(), out sysTime))
                {
                    // A sys-up-time value that does not parse marks the data incomplete before any
                    // row is read, so every row then goes to the failure branch.
                    incompleteData = true;
                }

                // Rows are read in stored index order, using the key made of
                // ATTR_ODU_CHAT_OUTPUT_DATA followed by the index string.
                for (int i = 0; i < chatDataMIBAttrIndices.Count; ++i)
                {
                    if (attributeValues.ContainsKey(ATTR_ODU_CHAT_OUTPUT_DATA + chatDataMIBAttrIndices[i]) &&
                        !string.IsNullOrEmpty(attributeValues[ATTR_ODU_CHAT_OUTPUT_DATA + chatDataMIBAttrIndices[i]].ToString()))
                    {
                        chatDataValue = attributeValues[ATTR_ODU_CHAT_OUTPUT_DATA + chatDataMIBAttrIndices[i]].ToString();
                    }
                    else
                    {
                        // incompleteData is never reset inside the loop. For example, with indices
                        // "0", "1" and "2" and row "1" missing, row 0 is added, and failure is
                        // reported for rows 1 and 2.
                        incompleteData = true;
                    }

                    if (!incompleteData)
                    {
                        // Each message gets the time produced by CalcSysUpTime from the single
                        // sysTime parsed above, so all messages from one poll share the same
                        // stamp.
                        chatMessages.Add(new CChatMessage(chatDataValue,
                                                            GlobalMethods.CalcSysUpTime(sysTime)));
                    }
                    else
                    {
                        m_chatDataModel.RequestDataFaulire();
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Re-queues query stages after the stage p_queryStage has completed, always for the same
        /// side. The boolean passed to SetRepairItem is true for COMM_MASTER and false for every
        /// other type. Stages not listed in the switch trigger nothing.
        /// </summary>
        private void CheckForMultipleQueries(WmuxCommonCS.GlobalConsts.eQueryStages p_queryStage, WmuxCommonCS.GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                switch (p_queryStage)
                {
                    case GlobalConsts.eQueryStages.MIB_GENERAL:
                        {
                            // A completed MIB_GENERAL stage schedules six follow-up stages for
                            // that side, in this order.
                            SetRepairItem(GlobalConsts.eQueryStages.MAX_TX_POWER, p_communityType == GlobalConsts.eCommunityType.COMM_MASTER);
                            SetRepairItem(GlobalConsts.eQueryStages.TDM_BACKUP, p_communityType == GlobalConsts.eCommunityType.COMM_MASTER);
                            SetRepairItem(GlobalConsts.eQueryStages.LAN_INFO, p_communityType == GlobalConsts.eCommunityType.COMM_MASTER);
                            SetRepairItem(GlobalConsts.eQueryStages.SFP_INFO, p_communityType == GlobalConsts.eCommunityType.COMM_MASTER);
                            
                            SetRepairItem(GlobalConsts.eQueryStages.MIB_SEMI_COMPLEX_1, p_communityType == GlobalConsts.eCommunityType.COMM_MASTER);
                            SetRepairItem(GlobalConsts.eQueryStages.TDM_LINES, p_communityType == GlobalConsts.eCommunityType.COMM_MASTER);                            
                        } break;

                    case GlobalConsts.eQueryStages.MILLIWATT_MIB:
                        {
                            // verify that product ID has been retrieved successfully 
                            // (be sure no data should have been retrieved a second time)
                            SetRepairItem(GlobalConsts.eQueryStages.MIB_GENERAL, p_communityType == GlobalConsts.eCommunityType.COMM_MASTER, false);                               
                        } break;                    

                    case GlobalConsts.eQueryStages.MIB_SEMI_COMPLEX_1:
                        {
                            // This stage is re-queued using p_communityType, so the choice of
                            // side follows the side that answered.
                            SetRepairItem(GlobalConsts.eQueryStages.MIB_SEMI_COMPLEX_1, (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER));
                        } break;
                } 
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// frees reflection's resources
        /// </summary>
        protected override void freeResources()
        {
            try
            {
                // The base class releases its resources first, and then the state kept by this
                // class is reset.
                base.freeResources();

                // free ODU Reflection Manager Attributes   
                m_localProductIDRef = null;
                m_remoteProductIDRef = null;
                // Resets the master side to COMM_NA and the link to DOWN, so the manager starts
                // from a disconnected state.
                m_masterCommunityType = GlobalConsts.eCommunityType.COMM_NA;
                m_currentLinkState = GlobalConsts.eLinkStatus.DOWN;               

                // Each collection is cleared and then set to null. Code that runs after this must
                // re-create them, and the null checks stop a second call from failing.
                if (m_CBWIndexValueMappingTable != null)
                {
                    m_CBWIndexValueMappingTable.Clear();
                    m_CBWIndexValueMappingTable = null;
                }

                if (m_CBWStateMappingTable != null)
                {
                    m_CBWStateMappingTable.Clear();
                    m_CBWStateMappingTable = null;
                }

                if (m_localAvailableRates != null)
                {
                    m_localAvailableRates.Clear();
                    m_localAvailableRates = null;
                }

                if (m_localMaxTXPowerValues != null)
                {
                    m_localMaxTXPowerValues.Clear();
                    m_localMaxTXPowerValues = null;
                }

                if (m_remoteAvailableRates != null)
                {
                    m_remoteAvailableRates.Clear();
                    m_remoteAvailableRates = null;
                }

                if (m_remoteAvailableChannelBandwidths != null)
                {
                    m_remoteAvailableChannelBandwidths.Clear();
                    m_remoteAvailableChannelBandwidths = null;
                }

                if (m_remoteMaxTXPowerValues != null)
                {
                    m_remoteMaxTXPowerValues.Clear();
                    m_remoteMaxTXPowerValues = null;
                }

                if (m_ARAAvailableServices != null)
                {
                    m_ARAAvailableServices.Clear();
                    m_ARAAvailableServices = null;
                }

                if (m_ARAPossibleServices != null)
                {
                    m_ARAPossibleServices.Clear();
                    m_ARAPossibleServices = null;
                }

                if (m_RateMIBAttrIndices != null)
                {
                    m_RateMIBAttrIndices.Clear();
                    m_RateMIBAttrIndices = null;
                }

                if (m_TDMBackupMIBAttrIndices != null)
                {
                    m_TDMBackupMIBAttrIndices.Clear();
                    m_TDMBackupMIBAttrIndices = null;
                }

                if (m_TDMLineMIBAttrIndices != null)
                {
                    m_TDMLineMIBAttrIndices.Clear();
                    m_TDMLineMIBAttrIndices = null;
                }                

                // m_BRSObj is disposed rather than just cleared, then dropped.
                if (m_BRSObj != null)
                {
                    m_BRSObj.Dispose();
                    m_BRSObj = null;
                }              

                if (m_HSSRfpAttrIndices != null)
                {
                    m_HSSRfpAttrIndices.Clear();
                    m_HSSRfpAttrIndices = null;
                }                
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Inner method that force send connection off event to SM
        /// - only called internally (not outside object)
        /// </summary>
        protected override void SendConnectionOff()
        {
            // Only raises EIDConnectionOff on the state machine; handling that event is left to
            // the state machine.
            SendEvent(CBLStateMachine.EventID.EIDConnectionOff);
        }

        /// <summary>
        /// initializes the monitor communication state machine query stages list
        /// </summary>
        protected override void InitMonitorQueryStages()
        {
            // The base runs first. The remote list below copies m_localMonitorQueryStages as it
            // stands after this call.
            base.InitMonitorQueryStages();

            if (m_remoteMonitorQueryStages == null)
            {
                // The capacity of 2 only sizes the first allocation; the list grows as stages are
                // added. Reusing and clearing an existing list means repeated calls do not add
                // duplicate stages.
                m_remoteMonitorQueryStages = new List<GlobalConsts.eQueryStages>(2);
            }
            else
            {
                m_remoteMonitorQueryStages.Clear();
            }

            m_remoteMonitorQueryStages.Add(GlobalConsts.eQueryStages.SNMP_GET_PROD_ID);
            // The remote site reads the other stages of the monitor table too, as the local site does (the 2000 site
            // monitor: its HSS state, which the HSM monitor reads when the remote site is the master).
            m_remoteMonitorQueryStages.AddRange(m_localMonitorQueryStages.FindAll(s => s != GlobalConsts.eQueryStages.MonitorQuery));
        }

        /// <summary>
        /// Creates the per-side ring object on first use and sets Supported from the ring support
        /// attribute, then refreshes ring activation for both sides.
        /// </summary>
        private void UpdateRingSupport(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    if (m_localRingDataObj == null)
                    {
                        m_localRingDataObj = new CRingDataObj();
                    }

                    if (GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_RING_SUPPORT]))
                    {
                        // Only the value 2 marks ring as supported; any other number, or a
                        // non-numeric or missing value, clears Supported, so the flag is always
                        // rewritten.
                        if (Convert.ToInt32(m_localAttributesValues[ATTR_RING_SUPPORT]) == 2)
                        {
                            m_localRingDataObj.Supported = true;
                        }
                        else
                        {
                            m_localRingDataObj.Supported = false;
                        }
                    }
                    else
                    {
                        m_localRingDataObj.Supported = false;
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    if (m_remoteRingDataObj == null)
                    {
                        m_remoteRingDataObj = new CRingDataObj();
                    }

                    if (GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_RING_SUPPORT]))
                    {
                        if (Convert.ToInt32(m_remoteAttributesValues[ATTR_RING_SUPPORT]) == 2)
                        {
                            m_remoteRingDataObj.Supported = true;
                        }
                        else
                        {
                            m_remoteRingDataObj.Supported = false;
                        }
                    }
                    else
                    {
                        m_remoteRingDataObj.Supported = false;
                    }
                }

                ActivateRingAttributes();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Sets local and remote activation for five ring attributes: two from the monitor table
        /// and three from the mapping table.
        /// </summary>
        private void ActivateRingAttributes()
        {
            try
            {
                AttributeWrapper RPLStatusWrapper = m_OIDMonitorTable[BLConsts.eObjFields.RingRPLMinLinkState];
                AttributeWrapper LinkModeWrapper = m_OIDMonitorTable[BLConsts.eObjFields.RingRPLLinkMode];
                AttributeWrapper RingIDsWrapper = m_OIDMappingTable[BLConsts.eObjFields.RingIDs];
                AttributeWrapper MaxAllowedTimeWrapper = m_OIDMappingTable[BLConsts.eObjFields.RingMaxAllowedTimeFromLastRPM];
                AttributeWrapper MinReqTimeForRecoveryWrapper = m_OIDMappingTable[BLConsts.eObjFields.RingMinTimeRequiredForRecovery];

                // With the link up, each side's flags follow that side's Supported flag, and a
                // side with no ring object counts as unsupported.
                if (LinkAvailable == true)
                {
                    bool localRingSupport = false;
                    bool remoteRingSupport = false;

                    if (m_localRingDataObj != null)
                    {
                        localRingSupport = m_localRingDataObj.Supported;
                    }

                    if (m_remoteRingDataObj != null)
                    {
                        remoteRingSupport = m_remoteRingDataObj.Supported;
                    }

                    RPLStatusWrapper.ActivatedLocal = localRingSupport;
                    RPLStatusWrapper.ActivatedRemote = remoteRingSupport;
                    LinkModeWrapper.ActivatedLocal = localRingSupport;
                    LinkModeWrapper.ActivatedRemote = remoteRingSupport;
                    RingIDsWrapper.ActivatedLocal = localRingSupport;
                    RingIDsWrapper.ActivatedRemote = remoteRingSupport;
                    MaxAllowedTimeWrapper.ActivatedLocal = localRingSupport;
                    MaxAllowedTimeWrapper.ActivatedRemote = remoteRingSupport;
                    MinReqTimeForRecoveryWrapper.ActivatedLocal = localRingSupport;
                    MinReqTimeForRecoveryWrapper.ActivatedRemote = remoteRingSupport;
                }
                else
                {
                    // With the link down, both sides are deactivated. Hot standby differs here: it
                    // leaves the remote flags untouched.
                    RPLStatusWrapper.ActivatedLocal = false;
                    RPLStatusWrapper.ActivatedRemote = false;
                    LinkModeWrapper.ActivatedLocal = false;
                    LinkModeWrapper.ActivatedRemote = false;
                    RingIDsWrapper.ActivatedLocal = false;
                    RingIDsWrapper.ActivatedRemote = false;
                    MaxAllowedTimeWrapper.ActivatedLocal = false;
                    MaxAllowedTimeWrapper.ActivatedRemote = false;
                    MinReqTimeForRecoveryWrapper.ActivatedLocal = false;
                    MinReqTimeForRecoveryWrapper.ActivatedRemote = false;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Fills one side's ring object with link mode, four ring IDs and two timing values. Fields
        /// whose attribute is not numeric keep their old value.
        /// </summary>
        private void UpdateRingData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable attributeValues = null;
                CRingDataObj ringDataObj = null;

                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    ringDataObj = m_localRingDataObj;
                    attributeValues = m_localAttributesValues;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    ringDataObj = m_remoteRingDataObj;
                    attributeValues = m_remoteAttributesValues;
                }

                // A missing ring object means UpdateRingSupport has not run for that side. This
                // check also covers community types other than master and slave, where both
                // variables stay null.
                if (ringDataObj == null)
                {
                    return;
                }

                if (GlobalMethods.IsNumeric(attributeValues[ATTR_RING_LINK_MODE]))
                {
                    ringDataObj.LinkMode = (CRingDataObj.eRingLinkMode)Convert.ToInt32(attributeValues[ATTR_RING_LINK_MODE]);
                }

                // Attribute suffixes 1 to 4 map to RingIds slots 0 to 3; for example suffix 3
                // writes RingIds[2].
                for (int i = 1; i <= 4; ++i)
                {
                    if (GlobalMethods.IsNumeric(attributeValues[ATTR_RING_VLAN_IDS + i]))
                    {
                        ringDataObj.RingIds[i - 1] = Convert.ToInt32(attributeValues[ATTR_RING_VLAN_IDS + i]);
                    }
                }

                if (GlobalMethods.IsNumeric(attributeValues[ATTR_RING_MAX_ALLOWED_TIME]))
                {
                    ringDataObj.MaxAllowedTimeFromLastRPM = Convert.ToInt32(attributeValues[ATTR_RING_MAX_ALLOWED_TIME]);
                }

                if (GlobalMethods.IsNumeric(attributeValues[ATTR_RING_MIN_TIME_FOR_RECOVERY]))
                {
                    ringDataObj.MinTimeRequiredForRecovery = Convert.ToInt32(attributeValues[ATTR_RING_MIN_TIME_FOR_RECOVERY]);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// A lighter poll than UpdateRingData: it refreshes only the RPL state and link mode of an
        /// existing ring object.
        /// </summary>
        private void UpdateRPLMonitorData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable attributeValues = null;
                CRingDataObj ringDataObj = null;

                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    ringDataObj = m_localRingDataObj;
                    attributeValues = m_localAttributesValues;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    ringDataObj = m_remoteRingDataObj;
                    attributeValues = m_remoteAttributesValues;
                }

                if (ringDataObj == null)
                {
                    return;
                }

                if (GlobalMethods.IsNumeric(attributeValues[ATTR_RING_RPL_STATE]))
                {
                    ringDataObj.RPLStatus = (CRingDataObj.eRPLStatuses)Convert.ToInt32(attributeValues[ATTR_RING_RPL_STATE]);
                }

                if (GlobalMethods.IsNumeric(attributeValues[ATTR_RING_LINK_MODE]))
                {
                    ringDataObj.LinkMode = (CRingDataObj.eRingLinkMode)Convert.ToInt32(attributeValues[ATTR_RING_LINK_MODE]);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Stores one side's bridge mode by casting the numeric attribute to eOduBridgeMode. A
        /// non-numeric value returns early and keeps the previous mode.
        /// </summary>
        private void UpdateHUBBridgeMode(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    if (false == GlobalMethods.IsNumeric(m_localAttributesValues[ATTR_HUB_MODE]))
                        return;

                    m_localHUBBridgeMode = (GlobalConsts.eOduBridgeMode)Convert.ToInt32(m_localAttributesValues[ATTR_HUB_MODE]);
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    if (false == GlobalMethods.IsNumeric(m_remoteAttributesValues[ATTR_HUB_MODE]))
                        return;

                    m_remoteHUBBridgeMode = (GlobalConsts.eOduBridgeMode)Convert.ToInt32(m_remoteAttributesValues[ATTR_HUB_MODE]);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Updates VLAN tagging data object
        /// </summary>
        /// <param name="p_communityType">eCommunityType</param>
        protected void UpdateVLANTaggingSupport(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CVLANTaggingData vlanTaggingData = null;
                Hashtable attributeValues = null;
                
                if (p_communityType == GlobalConsts.eCommunityType.COMM_MASTER)
                {
                    if (m_localVLANTagging == null)
                    {
                        // RingSupported is read from the product ID only when the object is first
                        // created; later calls reuse the object and do not pass the value again.
                        m_localVLANTagging = new CVLANTaggingData(Link.LocalProductId.RingSupported);
                    }

                    vlanTaggingData = m_localVLANTagging;
                    attributeValues = m_localAttributesValues;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.COMM_SLAVE)
                {
                    if (m_remoteVLANTagging == null)
                    {
                        m_remoteVLANTagging = new CVLANTaggingData(Link.RemoteProductId.RingSupported);
                    }

                    vlanTaggingData = m_remoteVLANTagging;
                    attributeValues = m_remoteAttributesValues;
                }

                if (attributeValues != null)
                {
                    // A missing or non-numeric support value turns support off; IsGbeLimited is
                    // then left as it was.
                    if ((attributeValues.Contains(ATTR_VLAN_TAGGING_SUPPORT) == true) && (GlobalMethods.IsNumeric(attributeValues[ATTR_VLAN_TAGGING_SUPPORT])))
                    {
                        eVLANTaggingSupport support = (eVLANTaggingSupport)Convert.ToInt32(attributeValues[ATTR_VLAN_TAGGING_SUPPORT]);
                        // NONE turns support off. Any other value turns it on, and IsGbeLimited is
                        // true only for LIMITED.
                        if (support == eVLANTaggingSupport.NONE)
                        {
                            vlanTaggingData.Supported = false;
                        }
                        else
                        {
                            vlanTaggingData.Supported = true;
                            vlanTaggingData.IsGbeLimited = (support == eVLANTaggingSupport.LIMITED);
                        }
                    }
                    else
                    {
                        vlanTaggingData.Supported = false;
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Activates / deactivates VLAN tagging attributes
        /// </summary>
        /// <param name="p_communityType">eCommunityType</param>
        private void ActivateVLANTaggingAttributes(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                AttributeWrapper vlanTaggingSupport = m_OIDMappingTable[BLConsts.eObjFields.VLANTagging];
                AttributeWrapper switchVlanTagging = m_OIDMappingTable[BLConsts.eObjFields.SwitchVlanTagging];
                AttributeWrapper switchTagNativeVLAN = m_OIDMappingTable[BLConsts.eObjFields.SwitchTaggingNativeVLAN];
                AttributeWrapper switchTagModeLanPortA = m_OIDMappingTable[BLConsts.eObjFields.SwitchTaggingModeLANPortA];
                AttributeWrapper switchTagModeLanPortB = m_OIDMappingTable[BLConsts.eObjFields.SwitchTaggingModeLANPortB];
                AttributeWrapper switchTagModeSfpPort = m_OIDMappingTable[BLConsts.eObjFields.SwitchTaggingModeSFPPort];
                
                // Only the flags of the requested side are written; the other side's flags keep
                // their values, and other community types change nothing.
                switch (p_communityType)
                {
                    case GlobalConsts.eCommunityType.COMM_MASTER:
                    {
                        if (m_localVLANTagging != null && m_localVLANTagging.Supported)
                        {
                            vlanTaggingSupport.ActivatedLocal = true; 
                            switchVlanTagging.ActivatedLocal = true;
                            switchTagNativeVLAN.ActivatedLocal = true;
                            // Port flags follow the site's port counts. For example, one LAN port
                            // and no SFP ports gives port A active and both port B and SFP
                            // inactive.
                            switchTagModeLanPortA.ActivatedLocal = (m_localSiteConfig.NumOfLanPorts > 0);
                            switchTagModeLanPortB.ActivatedLocal = (m_localSiteConfig.NumOfLanPorts > 1);
                            switchTagModeSfpPort.ActivatedLocal = (m_localNumOfSfpPorts > 0);
                        }
                        else
                        {
                            vlanTaggingSupport.ActivatedLocal = false;
                            switchVlanTagging.ActivatedLocal = false;
                            switchTagNativeVLAN.ActivatedLocal = false;
                            switchTagModeLanPortA.ActivatedLocal = false;
                            switchTagModeLanPortB.ActivatedLocal = false;
                            switchTagModeSfpPort.ActivatedLocal = false;
                        }
                    } break;

                    case GlobalConsts.eCommunityType.COMM_SLAVE:
                    {
                        if (m_remoteVLANTagging != null && m_remoteVLANTagging.Supported)
                        {
                            vlanTaggingSupport.ActivatedRemote = true;
                            switchVlanTagging.ActivatedRemote = true;
                            switchTagNativeVLAN.ActivatedRemote = true;
                            switchTagModeLanPortA.ActivatedRemote = (m_remoteSiteConfig.NumOfLanPorts > 0);
                            switchTagModeLanPortB.ActivatedRemote = (m_remoteSiteConfig.NumOfLanPorts > 1);
                            switchTagModeSfpPort.ActivatedRemote = (m_remoteNumOfSfpPorts > 0);
                        }
                        else
                        {
                            vlanTaggingSupport.ActivatedRemote = false;
                            switchVlanTagging.ActivatedRemote = false;
                            switchTagNativeVLAN.ActivatedRemote = false;
                            switchTagModeLanPortA.ActivatedRemote = false;
                            switchTagModeLanPortB.ActivatedRemote = false;
                            switchTagModeSfpPort.ActivatedRemote = false;
                        }
                    } break;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }            
        }
        #endregion
    }
    #endregion
}
