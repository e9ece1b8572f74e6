/*
 * Turns device attribute values into per-side HSS RFP tables and TDM jitter-buffer data, decides
 * link reachability and link transition states, builds the MIB index lists, and handles
 * asynchronous network results. Most methods take a community type and pick between paired local
 * and remote fields, reading m_localAttributesValues or m_remoteAttributesValues and writing the
 * matching local or remote result field. Asynchronous responses go through
 * BLAsynchronizedResponse: errors that need reporting go to BLNoResponseHanlder, and all other
 * responses are analysed and may send state-machine events. Monitor attribute support is changed
 * by clearing the per-side flags first and then calling AjustMonitorToBase to re-enable the base
 * set.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxSnmpMng;

namespace WmuxBusinessLogic
{
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager, IDeviceReflectionManager
    {
        /// <summary>
        /// Implemented by derived classes; the protected two-argument overload below holds both
        /// parsing paths, chosen by its p_isNew flag.
        /// </summary>
        protected abstract void UpdateHSSRfpTableValues(GlobalConsts.eCommunityType p_communityType);
        
        #region BL Running Methods

        /// <summary>
        /// Builds a SortedList keyed by pulse-type name plus channel bandwidth (5, 10 or 20) and
        /// stores it as m_localRfpTable or m_remoteRfpTable. With p_isNew it parses one
        /// comma-separated string attribute; otherwise it reads separate numeric attributes for
        /// each pulse index 2..5. The stored table is replaced only when parsing finishes. On any
        /// early exit or exception, which is logged, the previous table stays in place.
        /// </summary>
        protected void UpdateHSSRfpTableValues(GlobalConsts.eCommunityType p_communityType, bool p_isNew)
        {
            try
            {
                // New format: the whole table arrives as one string attribute of single-digit
                // states separated by commas.
                if (p_isNew)
                {
                    Hashtable m_RatesTable = null;
                    RFPTableValue temp = new RFPTableValue();
                    SortedList<string, RFPTableValue> m_RatesRfpTable = new SortedList<string, RFPTableValue>();
                    string m_RFPRatesValuesStr = string.Empty;
                    string temp_Rate = string.Empty;
                    
                    // Any community other than local reads the remote attribute values here,
                    // unlike the legacy branch, which checks for remote explicitly.
                    if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeLocal)
                    {
                        m_RatesTable = m_localAttributesValues;
                    }
                    else
                    {
                        m_RatesTable = m_remoteAttributesValues;
                    }

                    // If the key is absent, the Hashtable indexer returns null, so ToString
                    // throws; the catch logs it and the stored table is left unchanged.
                    m_RFPRatesValuesStr = m_RatesTable[ATTR_HSS_RFP_TABLE_STR].ToString();
                    if (!string.IsNullOrEmpty(m_RFPRatesValuesStr))
                    {
                        int index = 0;
                        SortedList<int, GlobalConsts.eRFPState> rfpStates = new SortedList<int, GlobalConsts.eRFPState>();
                        // Each non-comma character is parsed on its own and stored under keys 1,
                        // 2, 3 and so on. A value such as "12" therefore becomes two entries. Any
                        // other non-digit character makes double.Parse throw, which aborts the
                        // update.
                        foreach (char c in m_RFPRatesValuesStr)
                        {
                            if (!c.Equals(','))
                            {
                                index++;
                                rfpStates.Add(index, (GlobalConsts.eRFPState)(int)double.Parse(c.ToString()));
                            }
                        }

                        // Exactly 30 states are required: 5 pulse types × 3 bandwidths × 2 states.
                        // Any other count leaves the stored table untouched without logging
                        // anything.
                        if (rfpStates.Count == 30)
                        {
                            // The positions are grouped by pulse type, six per group. Within each
                            // group the pairs are for 5, 10 and 20. The start offsets 1, 3 and 5
                            // select the bandwidth, and the +6 step moves to the next pulse type.
                            // For bandwidth 10 the pairs read are (3,4), (9,10), (15,16), (21,22)
                            // and (27,28).
                            int secToSkip = 0;
                            for (int i = 0; i < 3; i++)
                            {
                                switch (i)
                                {
                                    case 0:
                                        index = 1;
                                        secToSkip = 5;
                                        break;
                                    case 1:
                                        index = 3;
                                        secToSkip = 10;
                                        break;
                                    case 2:
                                        index = 5;
                                        secToSkip = 20;
                                        break;
                                }

                                for (int j = 0; j < 5; j++)
                                {
                                    // The even position becomes the first constructor argument and
                                    // the odd position the second. This matches the order the
                                    // legacy branch uses for its tdm_ and eth_ values.
                                    temp = new RFPTableValue(rfpStates[index + 1], rfpStates[index]);

                                    // j + 2 gives pulse-type values 2..5, the same range as the
                                    // legacy loop, so both formats produce identical keys. For
                                    // example, j = 0 in the 5 pass gives the name of value 2
                                    // followed by "5".
                                    temp_Rate = ((GlobalConsts.eHSSExtPulseTypes)(j + 2)).ToString() + secToSkip;

                                    m_RatesRfpTable.Add(temp_Rate, temp);
                                    // progress to next protocol
                                    index += 6;
                                }
                            }

                            // The whole list is swapped in at once, so readers never see a
                            // half-filled table.
                            if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeLocal)
                            {
                                m_localRfpTable = m_RatesRfpTable;
                            }
                            else
                            {
                                m_remoteRfpTable = m_RatesRfpTable;
                            }

                        }

                    }
                }
                else
                {
                    // Legacy format: six numeric attributes (Ethernet and TDM for each of 5, 10
                    // and 20) per pulse index. A value of -1 marks one that is missing or not
                    // numeric.
                    int eth_data_5 = 0;
                    int tdm_data_5 = 0;
                    int eth_data_10 = 0;
                    int tdm_data_10 = 0;
                    int eth_data_20 = 0;
                    int tdm_data_20 = 0;

                    RFPTableValue temp = new RFPTableValue();
                    SortedList<string, RFPTableValue> theRfpTable = new SortedList<string, RFPTableValue>();
                    string temp_Rate = null;

                    Hashtable testRatesTable = null;
                    if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeLocal)
                    {
                        // Products without HSSP2 support return here and keep their current table.
                        // A community that is neither local nor remote leaves testRatesTable null,
                        // so nothing is done.
                        if (m_localProductIDRef.HSSP2Supported == false)
                            return;
                        testRatesTable = (m_localAttributesValues);
                    }
                    else if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeRemote)
                    {
                        if (m_remoteProductIDRef.HSSP2Supported == false)
                            return;
                        testRatesTable = (m_remoteAttributesValues);
                    }

                    // The flag is never reset inside the loop. The first missing or non-numeric
                    // attribute causes a return after that index, and the partially built
                    // theRfpTable is discarded.
                    bool m_isRfpAttrInvalid = false;
                    if (testRatesTable != null)
                    {
                        for (int i = 2; i <= 5; i++)
                        {
                            // The key is the attribute name with the pulse index appended, for
                            // example index 3 gives the name followed by "3". Contains and the
                            // indexer build the same string whether or not i.ToString() is used.
                            if (testRatesTable.Contains(ATTR_HSS_RFP_ETH_CBW_5 + i) &&
                                GlobalMethods.IsNumeric(testRatesTable[(ATTR_HSS_RFP_ETH_CBW_5 + i.ToString())]))
                            {
                                eth_data_5 = Convert.ToInt32(testRatesTable[(ATTR_HSS_RFP_ETH_CBW_5 + i)]);
                            }
                            else
                            {
                                eth_data_5 = -1;
                                m_isRfpAttrInvalid = true;
                            }

                            if (testRatesTable.Contains(ATTR_HSS_RFP_TDM_CBW_5 + i) &&
                                GlobalMethods.IsNumeric(testRatesTable[(ATTR_HSS_RFP_TDM_CBW_5 + i.ToString())]))
                            {
                                tdm_data_5 = Convert.ToInt32(testRatesTable[(ATTR_HSS_RFP_TDM_CBW_5 + i)]);
                            }
                            else
                            {
                                tdm_data_5 = -1;
                                m_isRfpAttrInvalid = true;
                            }

                            if (testRatesTable.Contains(ATTR_HSS_RFP_ETH_CBW_10 + i) &&
                                GlobalMethods.IsNumeric(testRatesTable[(ATTR_HSS_RFP_ETH_CBW_10 + i.ToString())]))
                            {
                                eth_data_10 = Convert.ToInt32(testRatesTable[(ATTR_HSS_RFP_ETH_CBW_10 + i)]);
                            }
                            else
                            {
                                eth_data_10 = -1;
                                m_isRfpAttrInvalid = true;
                            }

                            if (testRatesTable.Contains(ATTR_HSS_RFP_TDM_CBW_10 + i) &&
                                GlobalMethods.IsNumeric(testRatesTable[(ATTR_HSS_RFP_TDM_CBW_10 + i.ToString())]))
                            {
                                tdm_data_10 = Convert.ToInt32(testRatesTable[(ATTR_HSS_RFP_TDM_CBW_10 + i)]);
                            }
                            else
                            {
                                tdm_data_10 = -1;
                                m_isRfpAttrInvalid = true;
                            }

                            if (testRatesTable.Contains(ATTR_HSS_RFP_ETH_CBW_20 + i) &&
                                GlobalMethods.IsNumeric(testRatesTable[(ATTR_HSS_RFP_ETH_CBW_20 + i.ToString())]))
                            {
                                eth_data_20 = Convert.ToInt32(testRatesTable[(ATTR_HSS_RFP_ETH_CBW_20 + i)]);
                            }
                            else
                            {
                                eth_data_20 = -1;
                                m_isRfpAttrInvalid = true;
                            }

                            if (testRatesTable.Contains(ATTR_HSS_RFP_TDM_CBW_20 + i) &&
                                GlobalMethods.IsNumeric(testRatesTable[(ATTR_HSS_RFP_TDM_CBW_20 + i.ToString())]))
                            {
                                tdm_data_20 = Convert.ToInt32(testRatesTable[(ATTR_HSS_RFP_TDM_CBW_20 + i)]);
                            }
                            else
                            {
                                tdm_data_20 = -1;
                                m_isRfpAttrInvalid = true;
                            }

                            // Each valid index adds three entries, one per bandwidth. Each value
                            // is built from (TDM, Ethernet) cast to eRFPState.
                            if (!m_isRfpAttrInvalid)
                            {
                                temp = new RFPTableValue((GlobalConsts.eRFPState)tdm_data_5,
                                    (GlobalConsts.eRFPState)(eth_data_5));
                                temp_Rate = ((GlobalConsts.eHSSExtPulseTypes)i).ToString() + 5;
                                theRfpTable.Add(temp_Rate, temp);

                                temp = new RFPTableValue((GlobalConsts.eRFPState)tdm_data_10,
                                    (GlobalConsts.eRFPState)(eth_data_10));
                                temp_Rate = ((GlobalConsts.eHSSExtPulseTypes)i).ToString() + 10;
                                theRfpTable.Add(temp_Rate, temp);

                                temp = new RFPTableValue((GlobalConsts.eRFPState)tdm_data_20,
                                    (GlobalConsts.eRFPState)(eth_data_20));
                                temp_Rate = ((GlobalConsts.eHSSExtPulseTypes)i).ToString() + 20;
                                theRfpTable.Add(temp_Rate, temp);
                            }
                            else
                            {
                                // This abandons the whole update, including entries already added
                                // for earlier indices.
                                return;
                            }
                        }

                        // Reached only after all four indices 2..5 were read successfully, so the
                        // stored table always has 12 entries from this branch.
                        if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeLocal)
                        {
                            m_localRfpTable = theRfpTable;
                        }
                        else
                        {
                            m_remoteRfpTable = theRfpTable;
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
        /// The remote side counts as reachable only while the local site's link status is one of
        /// the six radio or Ethernet link states, error states included. A missing local site
        /// object or any other status gives false. This uses the same state set as
        /// IsLinkEstablished but reads the site object, not m_currentLinkState.
        /// </summary>
        protected override bool IsRemoteTargetAccessible()
        {
            try
            {
                if (m_localBasicDataSiteObj == null)
                {
                    return false;
                }

                bool remoteMaybeOk = false;
                switch (m_localBasicDataSiteObj.LinkStatus)
                {
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.eRadioActive:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.eRadioHW:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.eEthLink:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.eQAM:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.eLinkError:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.eEthLinkError:
                        remoteMaybeOk = true;
                        break;
                    default:
                        remoteMaybeOk = false;
                        break;
                }
                return remoteMaybeOk;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Collects the query stages whose data must be fetched again: stage 2 while the air
        /// settings are being modified, and the license-key stage after a license change. If
        /// neither flag is set, the list is empty. ResetSpecialCases clears both flags.
        /// </summary>
        protected override List<GlobalConsts.eQueryStages> IsDataUpdateNeeded()
        {
            List<GlobalConsts.eQueryStages> needToUpdateQueryStages = new List<GlobalConsts.eQueryStages>();
            if (m_IsAirBeingModified)
            {
                needToUpdateQueryStages.Add(WmuxCommonCS.GlobalConsts.eQueryStages.eQueryStage2);
            }
            if (m_isLicenseKeyModified)
            {
                needToUpdateQueryStages.Add(WmuxCommonCS.GlobalConsts.eQueryStages.eQueryStageLicenseKey);
            }
            return needToUpdateQueryStages;
        }

        /// <summary>
        /// This function checks the link transition for the specific ODU  
        /// </summary>
        /// <param name="p_linkStatus"></param>
        /// <returns></returns>
        private eLinkTransitionsStates CheckLinkTransitionState(GlobalConsts.eLinkStatus p_linkStatus)
        {
            // Starts as NoLink, so every status without an explicit assignment below, and every
            // unknown value, maps to NoLink. eRadioHW, eQAM and eEthLinkError map to Install here,
            // although IsRemoteTargetAccessible and IsLinkEstablished count them as an established
            // link.
            eLinkTransitionsStates LinkTransitionState;
            try
            {
                LinkTransitionState = eLinkTransitionsStates.eLinkTransitionsNoLink;

                switch (p_linkStatus)
                {
                    case GlobalConsts.eLinkStatus.eNoMngStationsConnection:
                        LinkTransitionState = eLinkTransitionsStates.eLinkTransitionsNoConnection;
                        break;
                    case GlobalConsts.eLinkStatus.eNoLink:
                        break;
                    case GlobalConsts.eLinkStatus.eUnitDown:
                        break;
                    case GlobalConsts.eLinkStatus.eUnitUp:
                        break;
                    case GlobalConsts.eLinkStatus.eRadioActive:
                    case GlobalConsts.eLinkStatus.eEthLink:
                    case GlobalConsts.eLinkStatus.eLinkError:
                    // the older line's installation states (as the frequency manager counts them)
                    case GlobalConsts.eLinkStatus.TrunkConfigured:
                    case GlobalConsts.eLinkStatus.RemoteTrunkConfigured:
                    case GlobalConsts.eLinkStatus.Installed:
                    case GlobalConsts.eLinkStatus.RemoteInstalled:
                        LinkTransitionState = eLinkTransitionsStates.eLinkTransitionsActive; break;
                    case GlobalConsts.eLinkStatus.eRadioHW:
                    case GlobalConsts.eLinkStatus.eQAM:
                    case GlobalConsts.eLinkStatus.eEthLinkError:
                        LinkTransitionState = eLinkTransitionsStates.eLinkTransitionsInstall; break;
                    case GlobalConsts.eLinkStatus.eESN1:
                        break;
                    case GlobalConsts.eLinkStatus.eESN2:
                        break;
                    case GlobalConsts.eLinkStatus.eEthBridge:
                        break;
                    // Besides returning NoLink, this status has a side effect: it makes the local
                    // product ID check run.
                    case GlobalConsts.eLinkStatus.eProductIDReset:
                        IsProductIDUpdated(GlobalConsts.eCommunityType.eCommunityTypeLocal);
                        LinkTransitionState = eLinkTransitionsStates.eLinkTransitionsNoLink; break;
                    default:
                        LinkTransitionState = eLinkTransitionsStates.eLinkTransitionsNoLink; break;
                }
                return LinkTransitionState;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return eLinkTransitionsStates.eLinkTransitionsNoLink;
            }
        }

        #endregion

        protected override void InitMIBIndicesArrays()
        {
            try
            {
                // The base indices are set up first; the lists below are specific to this class.
                // An exception at any step is logged and stops the remaining lists from being
                // created.
                base.InitMIBIndicesArrays();//CDeviceManagerBase

                int i = 0;
                m_CbwLocalMIBAttrIndices = new List<string>();
                m_CbwRemoteMIBAttrIndices = new List<string>();

                // Index strings run from 1 to the mapping table's count, for example "1", "2", "3"
                // for three entries. An empty mapping table leaves both lists empty.
                for (i = 1; i <= m_CBWIndexValueMappingTable.Count; i++)
                {
                    m_CbwLocalMIBAttrIndices.Add(i.ToString());
                    m_CbwRemoteMIBAttrIndices.Add(i.ToString());
                }

                m_TDMBackupMIBAttrIndices = new List<string>();
                // This loop runs once, so the list holds only "1".
                for (i = 1; i <= 1; i++)
                {
                    m_TDMBackupMIBAttrIndices.Add(i.ToString());
                }


                // This list and the ones created empty below receive no indices here.
                m_TDMLineMIBAttrIndices = new List<string>();
                
                // "2".."5" match the pulse indices read by the legacy RFP branch.
                m_HSSRfpAttrIndices = new List<string>(4);// 2..5

                for (i = 2; i <= 5; i++)
                {
                    m_HSSRfpAttrIndices.Add(i.ToString());
                }

                m_ARAServicesMIBAttrIndices = new List<string>();
                m_ChannelsLocalMIBAttrIndices = new List<string>();
                m_ChannelsRemoteMIBAttrIndices = new List<string>();
                m_chatDataLocalMIBAttrIndices = new List<string>();
                m_chatDataRemoteMIBAttrIndices = new List<string>();

                m_TDMTxClockLoopbackMIBAttrIndices = new List<string>();


                m_comboInfoLocalMIBAttrIndices = new List<string>();
                m_comboInfoRemoteMIBAttrIndices = new List<string>();

                m_ethernetPortsLocalIndices = new List<string>();
                m_ethernetPortsRemoteIndices = new List<string>();

                // "1".."4": one entry for each of four rows, the same as the ring VLAN list below.
                m_externalAlarmTableMIBAttrIndices = new List<string>(4);
                for (i = 1; i <= 4; i++)
                {
                    m_externalAlarmTableMIBAttrIndices.Add(i.ToString());
                }

                m_RingVLANIDMIBAttrIndices = new List<string>(4);
                for (i = 1; i <= 4; i++)
                {
                    m_RingVLANIDMIBAttrIndices.Add(i.ToString());
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Clears the flags behind IsDataUpdateNeeded, so the next call returns an empty list, and
        /// also clears the TDM evaluation flag.
        /// </summary>
        protected void ResetSpecialCases()
        {
            m_IsAirBeingModified = false;
            m_TDMEvaluationBeingSet = false;
            m_isLicenseKeyModified = false;
        }

        #region Async BL Events Handlers

        /// <summary>
        /// Determines whether a failed query stage should be reported as a missing response
        /// </summary>
        /// <param name="p_queryStage">The query stage.</param>
        private bool IsUpdateNotificationNeeded(WmuxCommonCS.GlobalConsts.eQueryStages p_queryStage)
        {
            // Returns false only for stages 5 and 7. BLAsynchronizedResponse uses it so that
            // errors on those two stages are still analysed instead of going to the no-response
            // path.
            try
            {
                bool result;
                if (p_queryStage == GlobalConsts.eQueryStages.eQueryStage5 || // ARA Services Query
                    p_queryStage == GlobalConsts.eQueryStages.eQueryStage7)  // OAM Services Query
                {
                    result = false;
                }
                else
                {
                    result = true;
                }
                
                return result;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }
        /// <summary>
        /// Handle the async response from network. 
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="response">The response.</param>
        private void BLAsynchronizedResponse(object sender, ResponseEventArgs response)
        {
            // An error other than NO_SUCH_NAME on a stage that needs notification goes to
            // BLNoResponseHanlder, and the results are not analysed. Successful responses,
            // NO_SUCH_NAME errors and errors on stages 5 and 7 all reach AnalyzeQueryResults.
            try
            {
                GlobalMethods.Log(string.Format("Async Response ... {0}  {1}  {2}", response.QueryStage, response.ErrorStatus, response.Community), false);

                if (response.ErrorStatus != WmuxCommonCS.GlobalConsts.ErrorStatusSNMP.NO_ERROR)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(response.ErrorStatus + " occurred ",
                        string.Format("QueryStage: {0} Community: {1}",
                        response.QueryStage, response.Community));

                    if (response.ErrorStatus != WmuxCommonCS.GlobalConsts.ErrorStatusSNMP.NO_SUCH_NAME &&
                        this.IsUpdateNotificationNeeded(response.QueryStage))
                    {
                        // The error status, results and addressing data of the response are
                        // carried over. The last two arguments are passed as empty strings.
                        this.BLNoResponseHanlder(sender, new NoResponseEventArgs(response.ErrorStatus, response.Results, response.Community, response.BLType, response.QueryStage, response.RemoteIPEndPoint, response.CommunityString, response.Id, response.SessionID, string.Empty, string.Empty));
                        return;
                    }
                }

                // Packet index and total are passed on so that replies split over several packets
                // can be analysed piece by piece.
                this.AnalyzeQueryResults(response.Community, response.Results, response.QueryStage, response.BLType, response.PacketIndex, response.PacketsTotal);

                // Any analysed remote response while m_isRemoteOk is false sends the wake-up event
                // again, even one that carried NO_SUCH_NAME.
                if (response.Community == GlobalConsts.eCommunityType.eCommunityTypeRemote && !m_isRemoteOk)
                {
                    this.SendEvent(CBLStateMachine.EventID.EIDRemoteWakedUp);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Handles the BLMajorFailure event of the m_BLNetwork control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="WmuxCommonCS.MajorFailureEventArgs"/> instance containing the event data.</param>
        private void m_BLNetwork_BLMajorFailure(object sender, MajorFailureEventArgs e)
        {
            // A local major failure turns the connection off, and a remote one reports the remote
            // as not responding. Any other community value sends no event.
            try
            {
                if (e.Community == GlobalConsts.eCommunityType.eCommunityTypeLocal)
                {
                    this.SendEvent(CBLStateMachine.EventID.EIDConnectionOff);
                }
                else if (e.Community == GlobalConsts.eCommunityType.eCommunityTypeRemote)
                {
                    this.SendEvent(CBLStateMachine.EventID.EIDRemoteNotResponding);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Handle the null request for data
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The response.</param>
        private void BLNoResponseHanlder(object sender, NoResponseEventArgs e)
        {
            // The listed stages (idle, ARA, OAM, batch done, ring and the EX stages) return early
            // without failure handling. Even so, the finally block still raises the failed-data
            // notification for them.
            try
            {
                if (e.QueryStage == GlobalConsts.eQueryStages.eQueryStageIdle ||//IDLE
                    e.QueryStage == GlobalConsts.eQueryStages.eQueryStage5 ||// ara
                    e.QueryStage == GlobalConsts.eQueryStages.eQueryStage7 || // oam
                    e.QueryStage == GlobalConsts.eQueryStages.eQueryStageBATCH_SET_DONE||
                    e.QueryStage == GlobalConsts.eQueryStages.eQueryStageBATCH_GET_DONE||

                    e.QueryStage == GlobalConsts.eQueryStages.eQueryStageGeneveRing ||
                    e.QueryStage == GlobalConsts.eQueryStages.eQueryStageEX8 ||
                    e.QueryStage == GlobalConsts.eQueryStages.eQueryStageEX4
                    )
                {
                    return;
                }

                if (e.Community == GlobalConsts.eCommunityType.eCommunityTypeLocal)
                {
                    // A local failure on stage 8 turns the connection off directly and skips
                    // HandleQueryFailure.
                    if (e.QueryStage == GlobalConsts.eQueryStages.eQueryStage8)
                    {
                        SendConnectionOff();
                        return;
                    }
                    else
                    {
                        this.HandleQueryFailure(e.QueryStage, e.Community == GlobalConsts.eCommunityType.eCommunityTypeLocal);
                    }
                }
                else
                {
                    // The comparison is recomputed here, so this branch always passes false for
                    // the local flag, and the branch above always passes true.
                    this.HandleQueryFailure(e.QueryStage, e.Community == GlobalConsts.eCommunityType.eCommunityTypeLocal);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                // Runs on every path, including the early return and after a logged exception, so
                // listeners are notified of each failed stage exactly once per call.
                RaiseFailedGetData(e.QueryStage, e.Community);
            }
        }

        #endregion
        
        /// <summary>
        /// Determines whether the link is established, based on the current link state.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if the link is established; otherwise, <c>false</c>.
        /// </returns>
        protected bool IsLinkEstablished()
        {
            // True only for the same six radio or Ethernet link states that
            // IsRemoteTargetAccessible accepts, but this reads the cached m_currentLinkState.
            try
            {
                bool isLinkEstablished = false;
                switch (m_currentLinkState)
                {
                    case GlobalConsts.eLinkStatus.eRadioActive:
                    case GlobalConsts.eLinkStatus.eRadioHW:
                    case GlobalConsts.eLinkStatus.eEthLink:
                    case GlobalConsts.eLinkStatus.eQAM:
                    case GlobalConsts.eLinkStatus.eLinkError:
                    case GlobalConsts.eLinkStatus.eEthLinkError:
                        isLinkEstablished = true;
                        break;
                    default:
                        isLinkEstablished = false;
                        break;
                }
                return isLinkEstablished;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Updates the query stages array if necessary (based on enable disable attributes....)
        /// </summary>
        /// <param name="p_communityType">Type of the p_community.</param>
        protected override void UpdateQueryStages(WmuxCommonCS.GlobalConsts.eCommunityType p_communityType)
        {
            // The first call for each side replaces that side's query stage list with the status
            // stage alone, marks it through SetRepairItem, and sets the side's updated flag. Later
            // calls do nothing until that flag is cleared. Other community values are ignored.
            try
            {
                bool isLocal = true;
                if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeLocal)
                {
                    if (!m_bLocalQueryStagesUpdated)
                    {
                        m_localQueryStages.Clear();
                        m_localQueryStages.Add(GlobalConsts.eQueryStages.eQueryStageStatus);
                        foreach (GlobalConsts.eQueryStages stage in m_localQueryStages)
                        {
                            this.SetRepairItem(stage, isLocal, false);
                        }
                        m_bLocalQueryStagesUpdated = true;
                        GlobalMethods.Log("Local Query stages updated... ", false);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeRemote)
                {
                    if (!m_bRemoteQueryStagesUpdated)
                    {
                        m_remoteQueryStages.Clear();
                        m_remoteQueryStages.Add(GlobalConsts.eQueryStages.eQueryStageStatus);

                        foreach (GlobalConsts.eQueryStages stage in m_remoteQueryStages)
                        {
                            // !isLocal is false, so the remote list's repair items are registered
                            // for the remote side.
                            this.SetRepairItem(stage, !isLocal, false);
                        }
                        m_bRemoteQueryStagesUpdated = true;
                        GlobalMethods.Log("Remote Query stages updated... ", false);
                    }
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
     
        /// <summary>
        /// Runs the base adjustment first and then turns on support for a fixed set of fields for
        /// the given side. These are the fields that stay monitored after a reset. The last call
        /// casts the MAX_NUM_OF_ATTRIBUTES_COMBO constant to a field value.
        /// </summary>
        protected override void AjustMonitorToBase(WmuxCommonCS.GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                base.AjustMonitorToBase(p_communityType);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.LinkStatus, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.ProductID, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.ESN, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.Air, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.Ara, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.ProductType, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.TxRfFreq, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.LogicalLinkId, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.LATFreq, true);
                this.EnableAttributeSupport(p_communityType, BLConsts.eObjFields.RxRfFreq, true);
                this.EnableAttributeSupport(p_communityType, (BLConsts.eObjFields)MAX_NUM_OF_ATTRIBUTES_COMBO, true);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }


        /// <summary>
        /// Clears support on both sides for every monitored attribute, then re-enables the base set
        /// on each side. The clearing must come first, or it would undo the base set.
        /// </summary>
        protected void ResetAllMonitorAttributes()
        {
            try
            {
                foreach (AttributeWrapper OIDWrapper in m_OIDMonitorTable.Values)
                {
                    OIDWrapper.SupportedLocal = false;
                    OIDWrapper.SupportedRemote = false;
                }
                AjustMonitorToBase(GlobalConsts.eCommunityType.eCommunityTypeLocal);
                AjustMonitorToBase(GlobalConsts.eCommunityType.eCommunityTypeRemote);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// Same as the overload above, but only the chosen side's flags are cleared and rebuilt;
        /// the other side is untouched.
        /// </summary>
        protected void ResetAllMonitorAttributes(bool p_isLocal)
        {
            try
            {
                foreach (AttributeWrapper OIDWrapper in m_OIDMonitorTable.Values)
                {
                    if (p_isLocal)
                    {
                        OIDWrapper.SupportedLocal = false;
                    }
                    else
                    {
                        OIDWrapper.SupportedRemote = false;
                    }
                }

                if (p_isLocal)
                {
                    AjustMonitorToBase(GlobalConsts.eCommunityType.eCommunityTypeLocal);
                }
                else
                {
                    AjustMonitorToBase(GlobalConsts.eCommunityType.eCommunityTypeRemote);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }
        
        
        /// <summary>
        /// Reads the jitter-buffer size, default, minimum and maximum for one side into that side's
        /// CTDMJBObj. The object is created on first use even if the attributes later prove
        /// invalid. Other community values leave attributesTable null, and nothing happens.
        /// </summary>
        protected void updateTDMJitterBufferValues(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                int size;
                int defSize;
                int minSize;
                int maxSize;
                bool invalidAttr = false;
                CTDMJBObj tdmJB_Obj = null;
                System.Collections.Hashtable attributesTable = null;
                
                if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeLocal)
                {                                                                                                 
                    attributesTable = m_localAttributesValues;
                    if (m_localTDMJBObj == null)
                    {
                        m_localTDMJBObj = new CTDMJBObj();
                    }
                    tdmJB_Obj = m_localTDMJBObj ;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeRemote)
                {
                    attributesTable = m_remoteAttributesValues;
                    if (m_remoteTDMJBObj == null)
                    {
                        m_remoteTDMJBObj = new CTDMJBObj();
                    }
                    tdmJB_Obj = m_remoteTDMJBObj;
                }

                if (attributesTable != null)
                {
                    // A missing or non-numeric value is marked -1 and flags the set as invalid.
                    // The remaining values are still read, but none of them are applied.
                    if (attributesTable.Contains(ATTR_TDM_JB_SIZE) && 
                        GlobalMethods.IsNumeric(attributesTable[(ATTR_TDM_JB_SIZE)]))
                    {
                        size = Convert.ToInt32(attributesTable[(ATTR_TDM_JB_SIZE)]);
                    }
                    else
                    {
                        size = -1;
                        invalidAttr = true;
                    }

                    if (attributesTable.Contains(ATTR_TDM_JB_DEFAULT_SIZE) && GlobalMethods.IsNumeric(attributesTable[(ATTR_TDM_JB_DEFAULT_SIZE)]))
                    {
                        defSize = Convert.ToInt32(attributesTable[(ATTR_TDM_JB_DEFAULT_SIZE)]);
                    }
                    else
                    {
                        defSize = -1;
                        invalidAttr = true;
                    }

                    if (attributesTable.Contains(ATTR_TDM_JB_MIN_SIZE) && GlobalMethods.IsNumeric(attributesTable[(ATTR_TDM_JB_MIN_SIZE)]))
                    {
                        minSize = Convert.ToInt32(attributesTable[(ATTR_TDM_JB_MIN_SIZE)]);
                    }
                    else
                    {
                        minSize = -1;
                        invalidAttr = true;
                    }

                    if (attributesTable.Contains(ATTR_TDM_JB_MAX_SIZE) && GlobalMethods.IsNumeric(attributesTable[(ATTR_TDM_JB_MAX_SIZE)]))
                    {
                        maxSize = Convert.ToInt32(attributesTable[(ATTR_TDM_JB_MAX_SIZE)]);
                    }
                    else
                    {
                        maxSize = -1;
                        invalidAttr = true;
                    }
                    
                    // InitData runs only when all four values are numeric, so a partial set never
                    // overwrites earlier data.
                    if (!invalidAttr)
                    {
                        tdmJB_Obj.InitData(size, defSize, minSize, maxSize);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets the Activated flag on every monitor entry whose field is in the configuration list.
        /// Fields without a monitor entry are skipped. If the list has not been built yet, the
        /// resulting exception is logged and no flag changes.
        /// </summary>
        protected void ActivateMonitorConfigurationData(bool p_activate)
        {
            try
            {
                foreach (BLConsts.eObjFields Enum in m_monitorConfigAttributesArr)
                {
                    if (m_OIDMonitorTable.ContainsKey(Enum))
                    {
                        m_OIDMonitorTable[Enum].Activated = p_activate;
                    }
                }
                GlobalMethods.Log("Monitor Config Data Activated ............... " + p_activate.ToString(), false);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Each call replaces the list with these nine fields. ActivateMonitorConfigurationData
        /// needs it to be built first. Derived classes may override it to supply a different set.
        /// </summary>
        protected virtual void InitMonitorConfigurationAttributesList()
        {
            try
            {
                m_monitorConfigAttributesArr = new List<BLConsts.eObjFields>();
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.TDMInterfaceLoopback);
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.airsin);
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.androsin);
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.ARLDRadio);
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.LogicalLinkIdRemoteConfiguration);
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.TimingSource);
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.ProtectionSwitchingMode);
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.Planning);
                m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.RingVLANID);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }  

    }
}
