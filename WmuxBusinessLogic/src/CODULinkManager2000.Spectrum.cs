/*
 * Turns raw attribute values, read from the local and remote units of a link and held in the
 * m_localAttributesValues and m_remoteAttributesValues hashtables, into this link manager's VLAN,
 * RFP, spectrum, ATDD and feature-activation state. Each method takes a community type, picks that
 * side's hashtable and target object, checks every value with IsNumeric or TryParse, and writes
 * the result into per-side fields. Several of these methods catch every exception and log it to
 * ErrorLogger instead of rethrowing. Spectrum reading runs in two stages. UpdatePreSpectrumData
 * fills the channel index list and decides whether the full table must be fetched, and
 * UpdateSpectrumData later parses one entry per index, either from separate attributes or from a
 * packed byte array. Flags from CSupportedFeatures2000 choose between parsing paths and switch
 * mapping-table fields off.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using WmuxCommonCS;
using WmuxDALCommon;

namespace WmuxBusinessLogic
{
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        /// <summary>
        /// Builds a new COduPortVlanConfig from one side's attributes and replaces that side's
        /// stored config with it. Any field whose attribute is absent or not an integer therefore
        /// ends up at the new object's default, not at the value it had before. Any community other
        /// than eLocal reads the remote hashtable, but only eLocal and eRemote store the result.
        /// For any other value the config is built and then dropped.
        /// </summary>
        private void UpdateOduVlanConfigurations(GlobalConsts.eCommunityType communityType)
        {
            try
            {
                System.Collections.Hashtable attrValuesHashTable = communityType.Equals(GlobalConsts.eCommunityType.eLocal) ? m_localAttributesValues : m_remoteAttributesValues;
                COduPortVlanConfig config = new COduPortVlanConfig();

                // val is shared by all four integer fields. A failed TryParse skips only that
                // field's assignment, and the remaining fields are still tried.
                int val;
                if (attrValuesHashTable.Contains(ATTR_ODU_PORT_VLAN_EGRESS_MODE) &&
                    int.TryParse(attrValuesHashTable[ATTR_ODU_PORT_VLAN_EGRESS_MODE].ToString(), out val))
                {
                    // The raw integer is cast straight to the enum without a range check, and C#
                    // accepts values that match no declared member.
                    config.EgressModeConfig = (GlobalConsts.eOduVlanEgressMode)val;
                }

                if (attrValuesHashTable.Contains(ATTR_ODU_PORT_VLAN_INGRESS_MODE) &&
                    int.TryParse(attrValuesHashTable[ATTR_ODU_PORT_VLAN_INGRESS_MODE].ToString(), out val))
                {
                    config.IngressModeConfig = (GlobalConsts.eOduVlanIngressMode)val;
                }

                if (attrValuesHashTable.Contains(ATTR_ODU_PORT_VLAN_EGRESS_TAG) &&
                    int.TryParse(attrValuesHashTable[ATTR_ODU_PORT_VLAN_EGRESS_TAG].ToString(), out val))
                {
                    config.SetEgressTag(val);
                }

                if (attrValuesHashTable.Contains(ATTR_ODU_PORT_VLAN_PROVIDER_TAG) &&
                    int.TryParse(attrValuesHashTable[ATTR_ODU_PORT_VLAN_PROVIDER_TAG].ToString(), out val))
                {
                    config.SetEgressProviderTag(val);
                }

                // Only the presence of the filter attribute is checked. Its text, even an empty
                // one, is passed to SetIngressFilter unparsed.
                if (attrValuesHashTable.Contains(ATTR_ODU_PORT_VLAN_FILTER))
                {
                    config.SetIngressFilter(attrValuesHashTable[ATTR_ODU_PORT_VLAN_FILTER].ToString());
                }

                // The store happens only after every field has been read, so an exception thrown
                // above leaves the previous config in place.
                if (communityType.Equals(GlobalConsts.eCommunityType.eLocal))
                {
                    _oduVlanConfigLocal = config;
                }
                else if (communityType.Equals(GlobalConsts.eCommunityType.eRemote))
                {
                    _oduVlanConfigRemote = config;
                }
            }
            catch (Exception errExp)
            {
                // Errors are logged and swallowed, so the caller cannot tell a failed update from
                // a successful one.
                ErrorLogger.addToLog(errExp.StackTrace, errExp.Message);

            }
        }

        /// <summary>
        /// Unlike the ODU config, this updates the long-lived per-side membership objects in place.
        /// An attribute that is missing or fails its length guard leaves that part of the earlier
        /// configuration unchanged. Both objects are created on the first call, whichever side is
        /// asked for.
        /// </summary>
        private void UpdateIduVlanMembershipConfig(GlobalConsts.eCommunityType communityType)
        {
            try
            {

                if (_vlanMembershipConfigLocal == null)
                {
                    _vlanMembershipConfigLocal = new CVlanMembershipConfig();
                }

                if (_vlanMembershipConfigRemote == null)
                {
                    _vlanMembershipConfigRemote = new CVlanMembershipConfig();
                }

                System.Collections.Hashtable attrValuesHashTable = communityType.Equals(GlobalConsts.eCommunityType.eLocal) ? m_localAttributesValues : m_remoteAttributesValues;
                CVlanMembershipConfig config = communityType.Equals(GlobalConsts.eCommunityType.eLocal) ? _vlanMembershipConfigLocal : _vlanMembershipConfigRemote;

                //vlan ids per 12 configurations
                if (attrValuesHashTable.Contains(ATTR_IDU_ADM_VLAN_MEMBER_VIDS))
                {
                    string portsCodeConfigurations = attrValuesHashTable[ATTR_IDU_ADM_VLAN_MEMBER_VIDS].ToString();
                    // Length guard of at least three characters per configuration. For example, 4
                    // configurations need 12 or more characters, and a shorter string is ignored
                    // without an error.
                    if (!string.IsNullOrEmpty(portsCodeConfigurations) &&
                        portsCodeConfigurations.Length >= config.NumOfConfigurations * 3)
                    {
                        config.FillVlanIds(portsCodeConfigurations);
                    }
                }

                //ports codes per 12 configurations
                if (attrValuesHashTable.Contains(ATTR_IDU_ADM_VLAN_MEMBER_PORTS_CODE))
                {
                    string portsCodeConfigurations = attrValuesHashTable[ATTR_IDU_ADM_VLAN_MEMBER_PORTS_CODE].ToString();
                    // The port-code string needs at least one character per configuration, so 4
                    // configurations need 4 or more characters.
                    if (!string.IsNullOrEmpty(portsCodeConfigurations) &&
                        portsCodeConfigurations.Length >= config.NumOfConfigurations)
                    {
                        config.FillPortCodes(portsCodeConfigurations);
                    }
                }

                //untagged handle per 12 configurations
                if (attrValuesHashTable.Contains(ATTR_IDU_ADM_VLAN_MEMBER_UNTAG_HANDELED))
                {
                    string untaggedHandleConfigurations = attrValuesHashTable[ATTR_IDU_ADM_VLAN_MEMBER_UNTAG_HANDELED].ToString();
                    if (!string.IsNullOrEmpty(untaggedHandleConfigurations) &&
                        untaggedHandleConfigurations.Length < config.NumOfConfigurations * 3)
                    {
                        config.FillUntagedHandle(untaggedHandleConfigurations);
                    }
                }

                // untagged Vid + priority
                if (attrValuesHashTable.Contains(ATTR_IDU_ADM_VLAN_MEMBER_TAG))
                {
                    string attrUntagged = attrValuesHashTable[ATTR_IDU_ADM_VLAN_MEMBER_TAG].ToString();
                    // Only emptiness is checked here; the string goes to FillUntaggedParams as it
                    // is.
                    if (!string.IsNullOrEmpty(attrUntagged))
                    {
                        config.FillUntaggedParams(attrUntagged);
                    }
                }
            }
            catch (Exception errExp)
            {
                ErrorLogger.addToLog(errExp.StackTrace, errExp.Message);
            }
        }

        /// <summary>
        /// Switches OID mapping fields off according to what the given side reports in its feature
        /// object. The "?. == true" pattern treats a null feature object, or one that is not a
        /// CSupportedFeatures2000, as reporting nothing, so no field is touched. This method only
        /// ever sets flags to false and never turns any back on.
        /// </summary>
        protected override void CheckFeatureActivationStatus(GlobalConsts.eCommunityType p_communityType)
        {
            if (p_communityType == GlobalConsts.eCommunityType.eLocal)
            {
                //chat
                bool chatIsNotSupported = (m_localSupportedFeaturesObj as CSupportedFeatures2000)?.IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eNotSupported) == true;
                // The chat check exists only on the local branch. When it hits, the chat model is
                // replaced with a new empty one and the chat field is switched off for both the
                // local and the remote side.
                if (chatIsNotSupported)
                {
                    m_chatDataModel = new CChatDataModel();
                    m_OIDMappingTable[BLConsts.eObjFields.eClient24GHZChatting].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eClient24GHZChatting].ActivatedRemote = false;
                }

                //DAA
                bool syncActivate = (m_localSupportedFeaturesObj as CSupportedFeatures2000)?.IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eSyncLossThreshold) == true;
                // When eSyncLossThreshold is reported, thirteen fields are marked inactive for the
                // local side only. Their remote flags are left to the remote branch below.
                if (syncActivate)
                {
                    m_OIDMappingTable[BLConsts.eObjFields.eSyncLossActivation].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eDesyncThreshold].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eLowRelativeBW].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eLowTTLThreshold].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eLowRelativeRelTimeframe].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eLowTTLRelTimeFrame].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eNormalRelativeBW].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eNormalTTLThreshold].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eNormalRelativeRelTimeFrame].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eNormalTTLRelTimeFrame].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eRssiPowerThreshold].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eMeasurementInterval].ActivatedLocal = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eApproveRelBWIntervals].ActivatedLocal = false;
                }
            }
            else
            {
                //DAA
                bool syncActivate = (m_remoteSupportedFeaturesObj as CSupportedFeatures2000)?.IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eSyncLossThreshold) == true;
                // Mirrors the local branch: the same thirteen fields, but their ActivatedRemote
                // flags.
                if (syncActivate)
                {
                    m_OIDMappingTable[BLConsts.eObjFields.eSyncLossActivation].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eDesyncThreshold].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eLowRelativeBW].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eLowTTLThreshold].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eLowRelativeRelTimeframe].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eLowTTLRelTimeFrame].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eNormalRelativeBW].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eNormalTTLThreshold].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eNormalRelativeRelTimeFrame].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eNormalTTLRelTimeFrame].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eRssiPowerThreshold].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eMeasurementInterval].ActivatedRemote = false;
                    m_OIDMappingTable[BLConsts.eObjFields.eApproveRelBWIntervals].ActivatedRemote = false;
                }
            }
        }

        /// <summary>
        /// Rebuilds one side's RFP table from a comma-separated string of single digits, and stores
        /// it only when the string has exactly the expected number of entries. Units that do not
        /// report eCbw40Supported are handed to the two-argument overload with isAPI set to true,
        /// and this method does no more for them.
        /// </summary>
        protected override void UpdateHSSRfpTableValues(GlobalConsts.eCommunityType p_communityType)
        {
            //If to build for V252 special flag
            bool isAPI = true;
            //if current version is so newer, that huge rfp table won't require updates anymore
            bool isPlainRfpTable = false;

            if (p_communityType == GlobalConsts.eCommunityType.eLocal)
            {
                // "!= true" returns for a null feature object, one of another type, or one without
                // spectrum support. The stored RFP table is left as it was.
                if ((m_localSupportedFeaturesObj as CSupportedFeatures2000)?.IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported) != true)
                {
                    return;
                }
                // The direct cast runs only after the as-check above has found a
                // CSupportedFeatures2000, so it cannot fail here.
                if (((CSupportedFeatures2000)m_localSupportedFeaturesObj).IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eCbw40Supported))
                {
                    isPlainRfpTable = true;
                }
            }
            else
            {
                if ((m_remoteSupportedFeaturesObj as CSupportedFeatures2000)?.IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported) != true)
                {
                    return;
                }
                if (((CSupportedFeatures2000)m_remoteSupportedFeaturesObj).IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eCbw40Supported))
                {
                    isPlainRfpTable = true;
                }
            }

            if (!isPlainRfpTable)
            {
                //old methodology for version 252
                UpdateHSSRfpTableValues(p_communityType, isAPI);
                return;
            }

            try
            {
                Hashtable localAttributes = null;
                RFPTableValue rfpTableValue = new RFPTableValue();
                SortedList<string, RFPTableValue> sortedListOfRfpValues = new SortedList<string, RFPTableValue>();
                string attrValStr = string.Empty;
                string index = string.Empty;
                localAttributes = p_communityType == GlobalConsts.eCommunityType.eLocal ? m_localAttributesValues : m_remoteAttributesValues;
                // A missing key makes the indexer return null, so ToString throws. The catch logs
                // this and the stored table stays unchanged.
                attrValStr = localAttributes[ATTR_HSS_RFP_TABLE_STR].ToString();
                if (!string.IsNullOrEmpty(attrValStr))
                {
                    int j = 0;
                    IEnumerator<char> itr = attrValStr.GetEnumerator();
                    SortedList<int, GlobalConsts.eRFPState> intSortedList = new SortedList<int, GlobalConsts.eRFPState>();
                    // Each character that is not a comma becomes one entry, keyed from 1. For
                    // example, "2,0,1" gives {1:2, 2:0, 3:1}. A character that is not a digit,
                    // such as a space, makes double.Parse throw.
                    while (itr.MoveNext())
                    {
                        if (!itr.Current.Equals(','))
                        {
                            j++;
                            intSortedList.Add(j, (GlobalConsts.eRFPState)(double.Parse(itr.Current.ToString())));
                        }
                    }
                    // A table with any other entry count is dropped without an error, and the
                    // previously stored table is kept.
                    if (intSortedList.Count == MAX_RFP_VALUES_NUMBER)
                    {
                        int band = 0;
                        // There are four band blocks starting at offsets 1, 3, 5 and 7, each
                        // holding five pulses with a stride of 8. For k=0, j runs 1, 9, 17, 25, 33
                        // and reads the entry pairs (2,1) through (34,33). For k=3, j runs 7
                        // through 39, reaching entry 40. A list with fewer than 40 entries
                        // therefore throws here, and the catch logs it.
                        for (int k = 0; k < 4; k++)
                        {
                            switch (k)
                            {
                                case 0:
                                    j = 1;
                                    band = 5;
                                    break;
                                case 1:
                                    j = 3;
                                    band = 10;
                                    break;
                                case 2:
                                    j = 5;
                                    band = 20;
                                    break;
                                case 3:
                                    j = 7;
                                    band = MAX_RFP_VALUES_NUMBER;
                                    break;
                                default:
                                    break;
                            }
                            for (int pulse = 0; pulse < 5; pulse++)
                            {
                                // The higher entry of each pair is passed first, then the lower
                                // one.
                                rfpTableValue = new RFPTableValue(intSortedList[j + 1], intSortedList[j]);
                                // The key is the name of eHSSExtPulseTypes value pulse+2 (values 2
                                // to 6) with the band number appended. The keys must all differ,
                                // or SortedList.Add throws.
                                index = ((GlobalConsts.eHSSExtPulseTypes)(pulse + 2)).ToString() + band;
                                sortedListOfRfpValues.Add(index, rfpTableValue);
                                j = j + 8;
                            }
                        }

                        // The 20 built entries (4 bands times 5 pulses) replace the side's table
                        // in a single assignment.
                        if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                        {
                            m_localRfpTable = sortedListOfRfpValues;
                        }
                        else
                        {
                            m_remoteRfpTable = sortedListOfRfpValues;
                        }
                    }
                }
            }
            catch (Exception errExp)
            {
                ErrorLogger.addToLog(errExp.StackTrace, errExp.Message);
            }
        }

        /// <summary>
        /// There are three outcomes. eUndefined, compared as an int, marks ePreSpectrumData in the
        /// repair items and schedules the refresh timer. eRemote only schedules the refresh timer.
        /// Any other value only marks the repair item.
        /// </summary>
        private void RetrievePreSpectrumData(GlobalConsts.eCommunityType p_communityType)
        {
            if ((int)p_communityType == (int)GlobalConsts.eCommunityType.eUndefined)
            {
                SetRepairItem(GlobalConsts.eQueryStages.ePreSpectrumData, true);
                m_scheduleTimer.addAction(CAction.eScheduleActions.eSetRefreshTimer);
                return;
            }
            else if (p_communityType == GlobalConsts.eCommunityType.eRemote)
            {
                m_scheduleTimer.addAction(CAction.eScheduleActions.eSetRefreshTimer);
                return;
            }

            SetRepairItem(GlobalConsts.eQueryStages.ePreSpectrumData, true);
        }

        private void RetrieveSpectrumData(GlobalConsts.eCommunityType p_communityType)
        {
            // The repair item's flag is true only for the local side.
            SetRepairItem(GlobalConsts.eQueryStages.eSpectrumData, p_communityType == GlobalConsts.eCommunityType.eLocal);
        }

        /// <summary>
        /// First spectrum stage. It reads the channel count, system uptime, spectrum timestamp and
        /// RX powers, then either requests the full table or reports the eSpectrumData stage as
        /// done. It returns without raising any event when the side's spectrum object is missing or
        /// unsupported, or when the uptime or timestamp is not numeric.
        /// </summary>
        private void UpdatePreSpectrumData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CSpectrumAnalysis currentSpecObj = null;
                Hashtable attributes = null;
                bool forceSpectrumUpdate = false;
                double prevTimestamp = default(double);
                int numberOfChannels = 0;
                List<string> indicesAttrList = null;
                //Local
                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                {
                    if (m_localSpectrumAnalysis == null ||
                        m_localSpectrumAnalysis.SpecOperState == CSpectrumAnalysis.eSpectrumOperStates.eNotSupported)
                    {
                        return;
                    }
                    attributes = m_localAttributesValues;
                    currentSpecObj = m_localSpectrumAnalysis;
                    indicesAttrList = m_spectrumLocalMIBAttrIndices;
                }
                //Remote
                else if (p_communityType == GlobalConsts.eCommunityType.eRemote)
                {
                    if (m_remoteSpectrumAnalysis == null ||
                        m_remoteSpectrumAnalysis.SpecOperState == CSpectrumAnalysis.eSpectrumOperStates.eNotSupported)
                    {
                        return;
                    }
                    attributes = m_remoteAttributesValues;
                    currentSpecObj = m_remoteSpectrumAnalysis;
                    indicesAttrList = m_spectrumRemoteMIBAttrIndices;
                }

                // A non-numeric channel count leaves the index list from the previous call as it
                // is. For example, a count of 3 gives the indices "1", "2", "3".
                if (GlobalMethods.IsNumeric(attributes[ATTR_ODU_SPEC_NUM_OF_CHANNELS]))
                {
                    numberOfChannels = Convert.ToInt32(attributes[ATTR_ODU_SPEC_NUM_OF_CHANNELS]);
                    // The index list is cleared before refilling, so fewer channels than last time
                    // drops the stale indices. A count of 0 or less leaves the list and the table
                    // empty, and the (empty) spectrum is reported as read.
                    indicesAttrList.Clear();
                    if (numberOfChannels > 0)
                    {
                        // Indices start on 1, until value
                        for (int index = 1; index <= numberOfChannels; index++)
                        {
                            indicesAttrList.Add(index.ToString());
                        }
                    }
                    else
                    {
                        currentSpecObj.SpectrumDataTable.Clear();
                        RaiseQueryStageUpdated(GlobalConsts.eQueryStages.eSpectrumData, p_communityType);
                        return;
                    }
                }

                // The uptime goes into the spectrum object before any timestamp work. Without a
                // numeric uptime the stage ends here, and neither the spectrum fetch nor the stage
                // event happens.
                if (GlobalMethods.IsNumeric(attributes[ATTR_SYS_UP_TIME]))
                {
                    currentSpecObj.CalcSysUpTime(Convert.ToDouble(attributes[ATTR_SYS_UP_TIME]));
                }
                else
                {
                    return;
                }

                if (GlobalMethods.IsNumeric(attributes[ATTR_ODU_SPEC_TIMESTAMP]))
                {
                    double currtimeStamp = Convert.ToDouble(attributes[ATTR_ODU_SPEC_TIMESTAMP]);
                    prevTimestamp = currentSpecObj.ChannelTimestampFromUpTime;

                    // A fetch is forced only when the timestamp has changed and is not zero. For
                    // example, stored 1200 and read 1500 stores 1500 and forces a fetch. A read of
                    // 1200 or 0 forces nothing and keeps 1200.
                    if (prevTimestamp != currtimeStamp && currtimeStamp != 0)
                    {
                        currentSpecObj.ChannelTimestampFromUpTime = currtimeStamp;
                        forceSpectrumUpdate = true;
                    }
                }
                else
                {
                    return;
                }

                // The RX powers are optional; a non-numeric value keeps the previous reading.
                if (GlobalMethods.IsNumeric(attributes[ATTR_ODU_RXPOWER_ANT_A]))
                {
                    currentSpecObj.RxPowerAntA = Convert.ToInt32(attributes[ATTR_ODU_RXPOWER_ANT_A]);
                }

                if (GlobalMethods.IsNumeric(attributes[ATTR_ODU_RXPOWER_ANT_B]))
                {
                    currentSpecObj.RxPowerAntB = Convert.ToInt32(attributes[ATTR_ODU_RXPOWER_ANT_B]);
                }

                // When no fetch is needed and DFS is not on, the stage is reported finished at
                // once and the existing spectrum table is kept.
                if (forceSpectrumUpdate ||
                    Link.FrequencyManager.State == CFrequencyManager.eStates.DFSOn)
                {
                    RetrieveSpectrumData(p_communityType);
                }
                else
                {
                    RaiseQueryStageUpdated(GlobalConsts.eQueryStages.eSpectrumData, p_communityType);
                }
            }
            catch (Exception errExp)
            {
                ErrorLogger.addToLog(errExp.StackTrace, errExp.Message);
            }
        }

        /// <summary>
        /// Second spectrum stage. It relies on the index list that UpdatePreSpectrumData filled,
        /// and returns without touching the table when that list is empty. The table is cleared
        /// first, so it is always rebuilt from scratch. A unit reporting eSyncLossThreshold is
        /// parsed from packed byte arrays; any other unit is parsed from one attribute per field.
        /// </summary>
        private void UpdateSpectrumData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CSpectrumAnalysis currentSpecObj = null;
                System.Collections.Hashtable attributes = null;
                List<string> indicesAttrList = null;
                bool badDataReceived = false;
                bool syncLossThresholdFeatEnabled = false;

                if (p_communityType == GlobalConsts.eCommunityType.eLocal)
                {
                    attributes = m_localAttributesValues;
                    currentSpecObj = m_localSpectrumAnalysis;
                    indicesAttrList = m_spectrumLocalMIBAttrIndices;
                    // The direct cast throws for a feature object of another type, and a null one
                    // makes the call throw. The catch below logs either case.
                    syncLossThresholdFeatEnabled = ((CSupportedFeatures2000)m_localSupportedFeaturesObj).IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eSyncLossThreshold);
                }
                else
                {
                    attributes = m_remoteAttributesValues;
                    currentSpecObj = m_remoteSpectrumAnalysis;
                    indicesAttrList = m_spectrumRemoteMIBAttrIndices;
                    syncLossThresholdFeatEnabled = ((CSupportedFeatures2000)m_remoteSupportedFeaturesObj).IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eSyncLossThreshold);
                }

                if (indicesAttrList.Count == 0)
                {
                    return;
                }
                currentSpecObj.SpectrumDataTable.Clear();

                if (!syncLossThresholdFeatEnabled)
                {
                    SpectrumTableInitialization(indicesAttrList, currentSpecObj, attributes, out badDataReceived);
                }
                else
                {
                    SpectrumTableInitializationComp(indicesAttrList, currentSpecObj, attributes, out badDataReceived);
                }

                // Both parsers stop at the first bad field after the earlier channels have already
                // been added. Clearing here means a partial table is never kept.
                if (badDataReceived)
                {
                    currentSpecObj.SpectrumDataTable.Clear();
                }
            }
            catch (Exception errExp)
            {
                ErrorLogger.addToLog(errExp.StackTrace, errExp.Message);
            }
        }

        /// <summary>
        /// Per-field parser. Each attribute key is a base name with the index appended, such as
        /// ATTR_ODU_SPEC_FREQ + "3". Status attributes count as true only when they equal 2, and
        /// any other number means false. A channel that is not scanned carries only its index,
        /// frequency and scanned flag, because the remaining eleven fields are read only for
        /// scanned channels.
        /// </summary>
        private void SpectrumTableInitialization(List<string> l_indices, CSpectrumAnalysis l_spectrumAnalysis, Hashtable l_attributeValues, out bool l_badDataReceived)
        {
            l_badDataReceived = false;
            BLConsts.SSpectrumData specItem;
            foreach (string index in l_indices)
            {
                specItem = new BLConsts.SSpectrumData();
                specItem.Index = Convert.ToInt32(index);
                // The first missing or non-numeric field sets the bad-data flag and returns at
                // once. Channels added before it stay in the table for the caller to clear.
                if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_FREQ + index]))
                {
                    specItem.SpecFrequency = Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_FREQ + index]);
                }
                else { l_badDataReceived = true; return; }

                if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_IS_SCANNED + index]))
                {
                    //scan completed
                    if (Convert.ToInt32(l_attributeValues[ATTR_ODU_SPEC_IS_SCANNED + index]) == 2)
                    {
                        specItem.SpecIsScanned = true;
                    }
                }
                else { l_badDataReceived = true; return; }

                if (specItem.SpecIsScanned)
                {
                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_LAST_ANT_A + index]))
                    {
                        specItem.SpecLastNfAntA = Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_LAST_ANT_A + index]);
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_LAST_ANT_B + index]))
                    {
                        specItem.SpecLastNfAntB = Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_LAST_ANT_B + index]);
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_AVG_ANT_A + index]))
                    {
                        specItem.SpecAvgNfAntA = Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_AVG_ANT_A + index]);
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_AVG_ANT_B + index]))
                    {
                        specItem.SpecAvgNfAntB = Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_AVG_ANT_B + index]);
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_MAX_ANT_A + index]))
                    {
                        specItem.SpecMaxNfAntA = Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_MAX_ANT_A + index]);
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_MAX_ANT_B + index]))
                    {
                        specItem.SpecMaxNfAntB = Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_MAX_ANT_B + index]);
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_IS_CACED + index]))
                    {
                        //cac completed
                        if (Convert.ToInt32(l_attributeValues[ATTR_ODU_SPEC_IS_CACED + index]) == 2)
                        {
                            specItem.SpecIsCAC = true;
                        }
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_LAST_CAC_TIMESTAMP + index]))
                    {
                        specItem.SpecCACTimeStamp = l_spectrumAnalysis.CalcTimeStamp(Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_LAST_CAC_TIMESTAMP + index]));
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_IS_RADAR_DETECTED + index]))
                    {
                        //radar signal detected
                        if (Convert.ToInt32(l_attributeValues[ATTR_ODU_SPEC_IS_RADAR_DETECTED + index]) == 2)
                        {
                            specItem.SpecIsRadarDetected = true;
                        }
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_RADAR_TIMESTAMP + index]))
                    {
                        specItem.SpecRadarTimeStamp = l_spectrumAnalysis.CalcTimeStamp(Convert.ToDouble(l_attributeValues[ATTR_ODU_SPEC_RADAR_TIMESTAMP + index]));
                    }
                    else { l_badDataReceived = true; return; }

                    if (GlobalMethods.IsNumeric(l_attributeValues[ATTR_ODU_SPEC_IS_AVAILABLE + index]))
                    {
                        //DFS feature is available
                        if (Convert.ToInt32(l_attributeValues[ATTR_ODU_SPEC_IS_AVAILABLE + index]) == 2)
                        {
                            specItem.SpecDfsAvailable = true;
                        }
                    }
                    else { l_badDataReceived = true; return; }
                }

                // The table is keyed by the frequency truncated to an int, so 5745.5 becomes key
                // 5745.
                l_spectrumAnalysis.SpectrumDataTable.Add((int)specItem.SpecFrequency, specItem);
            }
        }

        /// <summary>
        /// Packed parser. For each index it takes one byte array stored under
        /// ATTR_SPECTRUM_TABLE_COMP + index and reads its fields from fixed byte positions. The
        /// status bytes at positions 4, 15, 20 and 25 count as true only when they equal 2.
        /// </summary>
        private void SpectrumTableInitializationComp(List<string> l_indices, CSpectrumAnalysis l_spectrumAnalysis, Hashtable l_attributeValues, out bool l_badDataReceived)
        {
            l_badDataReceived = false;
            BLConsts.SSpectrumData specItem;
            byte[] resValues;
            string ch;
            List<string> resStrValues;

            foreach (string index in l_indices)
            {
                specItem = new BLConsts.SSpectrumData();
                specItem.Index = Convert.ToInt32(index);
                // Only the ToString text is checked for emptiness. The value is then cast to
                // byte[], which throws for any other type.
                if (!string.IsNullOrEmpty(l_attributeValues[ATTR_SPECTRUM_TABLE_COMP + index].ToString()))
                {
                    resValues = (byte[])l_attributeValues[ATTR_SPECTRUM_TABLE_COMP + index];
                }
                else {l_badDataReceived = true; return;}
                
                // A scanned channel needs at least 26 bytes (highest position 25), and one that is
                // not scanned needs 5. A shorter array throws, and UpdateSpectrumData's catch logs
                // it.
                resStrValues = ParseHexToStrings(resValues);
                // Bytes 0 to 3 are read big-endian by joining their hex text and parsing it in
                // base 16. For example, 00 00 16 6D gives "0000166d", which is 5741.
                ch = resStrValues[0] + resStrValues[1] + resStrValues[2] + resStrValues[3];
                specItem.SpecFrequency =  Convert.ToUInt32(ch, 16);
                ch = resStrValues[4];
                specItem.SpecIsScanned = Convert.ToUInt32(ch, 16) == 2;

                if (specItem.SpecIsScanned)
                {
                    // OR with -256 sets every bit above the low eight, turning the byte into a
                    // negative int equal to its value minus 256. For example, 0xB0 (176) | -256 =
                    // -80, so each of these six fields ranges from -256 to -1.
                    specItem.SpecLastNfAntA = resValues[9] | -256;
                    specItem.SpecLastNfAntB = resValues[10] | -256;
                    specItem.SpecAvgNfAntA = resValues[11] | -256;
                    specItem.SpecAvgNfAntB = resValues[12] | -256;
                    specItem.SpecMaxNfAntA = resValues[13] | -256;
                    specItem.SpecMaxNfAntB = resValues[14] | -256;
                    ch = resStrValues[15];
                    specItem.SpecIsCAC = Convert.ToUInt32(ch, 16) == 2;
                    // Bytes 16 to 19, and later 21 to 24, form big-endian counts that
                    // CalcTimeStamp turns into timestamps, in the same way as the frequency bytes.
                    ch = resStrValues[16] + resStrValues[17] + resStrValues[18] + resStrValues[19];
                    specItem.SpecCACTimeStamp = l_spectrumAnalysis.CalcTimeStamp(Convert.ToUInt32(ch, 16));
                    ch = resStrValues[20];
                    specItem.SpecIsRadarDetected = Convert.ToUInt32(ch, 16) == 2;
                    ch = resStrValues[21] + resStrValues[22] + resStrValues[23] + resStrValues[24];
                    specItem.SpecRadarTimeStamp = l_spectrumAnalysis.CalcTimeStamp(Convert.ToUInt32(ch, 16));
                    ch = resStrValues[25];
                    specItem.SpecDfsAvailable = Convert.ToUInt32(ch, 16) == 2;
                }
                l_spectrumAnalysis.SpectrumDataTable.Add((int)specItem.SpecFrequency, specItem);
            }
        }

        /// <summary>
        /// Renders each byte as two lowercase hex digits, keeping the order and count; for example,
        /// 10 becomes "0a" and 255 becomes "ff". The value passes through its decimal text and
        /// UInt32 before being formatted.
        /// </summary>
        private static List<string> ParseHexToStrings(byte[] resValues)
        {
            int resValuesLength = resValues.Length;
            List<string> resStrValues = new List<string>(resValuesLength);
            for (int i = 0; i < resValuesLength; i++)
            {
                resStrValues.Add(string.Format("{0:x2}", Convert.ToUInt32(resValues[i].ToString())));
            }
            return resStrValues;
        }

        /// <summary>
        /// Copies one side's spectrum timeout into its spectrum object. A non-numeric value leaves
        /// the current Timeout unchanged. There is no try/catch here, so any exception goes to the
        /// caller.
        /// </summary>
        private void UpdateSpectrumTimeout(GlobalConsts.eCommunityType p_communityType)
        {
            CSpectrumAnalysis currentSpecObj = null;
            System.Collections.Hashtable attributes = null;
            if (p_communityType == GlobalConsts.eCommunityType.eLocal)
            {
                attributes = m_localAttributesValues;
                currentSpecObj = m_localSpectrumAnalysis;
            }
            else
            {
                attributes = m_remoteAttributesValues;
                currentSpecObj = m_remoteSpectrumAnalysis;
            }

            if (GlobalMethods.IsNumeric(attributes[ATTR_SPECTRUM_TIMEOUT]))
            {
                currentSpecObj.Timeout = Convert.ToInt32(attributes[ATTR_SPECTRUM_TIMEOUT]);
            }
        }

        /// <summary>
        /// Only the side that is currently master is processed. A call for the other side leaves
        /// localAttributes null and returns. m_attdMasterObj is created on first use and then
        /// reused, so values not refreshed in a call are kept.
        /// </summary>
        private void UpdateAtddData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable localAttributes = null;
                List<CCBWItemWrapper> availableChannelBandwidths = null;
                int minTxRatio = 0;
                int maxTxRatio = 0;
                bool noData = false;

                if (m_attdMasterObj == null)
                {
                    m_attdMasterObj = new CAtddMasterObj();
                }

                if ((p_communityType.Equals(GlobalConsts.eCommunityType.eLocal)) && (p_communityType == m_masterCommunityType))
                {
                    localAttributes = m_localAttributesValues;
                    // The per-bandwidth list is used only when the side reports eCbw40Supported.
                    // Otherwise the bandwidth ratios below are skipped and CbwTxRatioList is not
                    // cleared.
                    if (((CSupportedFeatures2000)m_localSupportedFeaturesObj).IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eCbw40Supported))
                    {
                        availableChannelBandwidths = m_localAvailableChannelBandwidths;
                    }
                }
                else
                    if ((p_communityType.Equals(GlobalConsts.eCommunityType.eRemote)) && (p_communityType == m_masterCommunityType))
                    {
                        localAttributes = m_remoteAttributesValues;
                        if (((CSupportedFeatures2000)m_remoteSupportedFeaturesObj).IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eCbw40Supported))
                        {
                            availableChannelBandwidths = m_remoteAvailableChannelBandwidths;
                        }
                    }

                if (localAttributes == null)
                {
                    return;
                }

                if (GlobalMethods.IsNumeric(localAttributes[ATTR_ODU_ATDD_MIN]))
                {
                    minTxRatio = Convert.ToInt32((localAttributes[ATTR_ODU_ATDD_MIN]));
                }
                else
                {
                    noData = true;
                }

                if (GlobalMethods.IsNumeric(localAttributes[ATTR_ODU_ATDD_MAX]))
                {
                    maxTxRatio = Convert.ToInt32((localAttributes[ATTR_ODU_ATDD_MAX]));
                }
                else
                {
                    noData = true;
                }

                // The overall ratios are applied only when both parsed and neither master
                // attribute value is -1. Otherwise the previous data in m_attdMasterObj stays.
                if ((!noData) && (m_atddCurrentMaster.AttrValue != -1) && (m_atddDesiredMaster.AttrValue != -1))
                {
                    m_attdMasterObj.UpdateData(m_atddCurrentMaster.AttrValue, m_atddDesiredMaster.AttrValue, minTxRatio, maxTxRatio);
                }

                if (availableChannelBandwidths != null)
                {
                    // The list is cleared and refilled on each call, so a bandwidth that is no
                    // longer available drops out.
                    m_attdMasterObj.CbwTxRatioList.Clear();

                    for (int i = 0; i < availableChannelBandwidths.Count; i++)
                    {
                        minTxRatio = 0;
                        maxTxRatio = 0;
                       // Keys are a base name plus the bandwidth's CbwIndex. A bandwidth is
                       // applied only when both its minimum and maximum parse, and one with a bad
                       // value is skipped while the others are still set. A missing key makes
                       // ToString throw on null, and the catch below ends the loop.
                       if ((int.TryParse(localAttributes[ATTR_ODU_CBW_ATDD_MIN + availableChannelBandwidths[i].CbwIndex].ToString(), out minTxRatio)) &&
                          (int.TryParse(localAttributes[ATTR_ODU_CBW_ATDD_MAX + availableChannelBandwidths[i].CbwIndex].ToString(), out maxTxRatio)))
                        {
                            m_attdMasterObj.SetMinMaxTxRatioForCbw(availableChannelBandwidths[i].CBWValue, minTxRatio, maxTxRatio);
                        }
                    }
                }
            }
            catch (Exception errExp)
            {
                ErrorLogger.addToLog(errExp.StackTrace, errExp.Message);
            }
        }

        /// <summary>
        /// Picks the side's feature object and casts it, which throws here, with no catch, for an
        /// object that is not a CSupportedFeatures2000. It then passes the object and the community
        /// type on to UpdateCbwMibIndices.
        /// </summary>
        protected override void UpdateMIBIndicesArrays(GlobalConsts.eCommunityType p_communityType)
        {
            CSupportedFeatures2000 supportedFeatures = p_communityType == GlobalConsts.eCommunityType.eLocal ? (CSupportedFeatures2000)m_localSupportedFeaturesObj : (CSupportedFeatures2000)m_remoteSupportedFeaturesObj;
            UpdateCbwMibIndices(supportedFeatures, p_communityType);
        }
    }
}
