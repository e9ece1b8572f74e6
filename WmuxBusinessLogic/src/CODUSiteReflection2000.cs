/*
 * Models one end of a 2000-series link, local or remote as chosen by m_isLocal. Most reads come
 * straight from the CODUReflectionManager (or CODULinkManager2000) held in m_ODUManager. Writes
 * are queued as dirty attributes through addDirtyAttribute and only reach the device when
 * setObjData runs. UpdateObjData caches the total transmit power before the base refresh, and
 * several setters update the manager's local model first so reads show the change before the next
 * refresh. A dot-separated "general cookie" holds the band plan and the antenna-gain flag at fixed
 * positions; InitCookieAttribute pads it to full length before SetToGeneralCookie edits it.
 * CollectSpectrumData exports spectrum scan results as separator-delimited text, adding DFS
 * columns only when DFS applies.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxMVCInterfaces;
using static WmuxCommonCS.BLConsts;

namespace WmuxBusinessLogic
{
    public class CODUSiteReflection2000 : CODUReflectionObj
    {
        /// <summary>
        /// Value queued for VLAN_MEMBERSHIP_STATE by SetVlanDisableCommand.
        /// </summary>
        private const int VLAN_DISABLE_VALUE = 3; 

        #region Members

        // Flag: Has Dispose already been called?
        private bool m_disposed = false;
        /// <summary>
        /// Set by UpdateObjData from the manager and returned by TotalTxPower; it stays 0 until the
        /// first update that runs with a manager.
        /// </summary>
        private int m_totalTxPower;
        
        #endregion

        #region CComponents methods

        public CODUSiteReflection2000(CODUReflectionManager p_ODUReflectionManager, bool p_isLocal) : base (p_ODUReflectionManager, p_isLocal) { }

        /// <summary>
        /// The m_disposed guard means repeated calls reach the base Dispose only once, and the base
        /// is what drops the manager reference and the pending attributes. Exceptions are logged,
        /// not rethrown.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!m_disposed)
                {
                    base.Dispose(disposing);

                    m_disposed = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Reads the total transmit power first, then lets the base refresh the rest. With no
        /// manager nothing is read but true is still returned; only a thrown exception gives false.
        /// </summary>
        protected override bool UpdateObjData(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (m_ODUManager != null)
                {
                    m_totalTxPower = ((CODUReflectionManager)m_ODUManager).get_TotalTxPower(m_isLocal);
                    base.UpdateObjData(p_queryStage);
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Availability depends on the index. A positive index takes IsAvailable from the first
        /// entry in the manager's available-rate list with the same RateIndex; a null list or no
        /// match gives false. Zero is the bypass rate and counts as available, and a negative index
        /// counts as unavailable. The wrapper is built for the current channel bandwidth. An
        /// exception is logged and returns null, so callers must handle a null wrapper.
        /// </summary>
        protected override CCBWRateWrapper BuildRateObj(int p_rateIndex)
        {
            try
            {
                CCBWRateWrapper rateObj = null;
                bool blnIsAvailable = false;

                ArrayList availableRates = ((CODUReflectionManager)m_ODUManager).get_AvailableRates(m_isLocal);
                if (p_rateIndex > 0)
                {
                    if (availableRates != null)
                    {
                        foreach (CCBWRateWrapper wrapper in availableRates)
                        {
                            if (wrapper.RateIndex == p_rateIndex)
                            {
                                blnIsAvailable = wrapper.IsAvailable;
                                break;
                            }
                        }
                    }
                }
                else
                {
                    if (p_rateIndex == 0)
                    {
                        blnIsAvailable = true;// for bypass rate, set always available as default
                    }
                }

                rateObj = new CCBWRateWrapper2000(m_currentChannelBandwidthValue, p_rateIndex, blnIsAvailable, p_rateIndex);

                return rateObj;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Delegates to the static lookup in CCBWRateWrapper2000, passing the current bandwidth and
        /// the stream mode. If that lookup throws, -1 is returned.
        /// </summary>
        public override int GetRateIndexByValue(double p_rateValue)
        {
            try
            {
                return CCBWRateWrapper2000.GetRateIndexByValue(m_currentChannelBandwidthValue, p_rateValue, IsSingleStream); 
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return -1;
            }
        }

        /// <summary>
        /// Reads one field of the dotted general cookie, using the enum value as the position. With
        /// cookie "0.3.1", eGCBRS (1) gives "3" and eGCAntennaGainAccepted (2) gives "1". A null
        /// cookie gives an empty string.
        /// </summary>
        protected override string GetFromGeneralCookie(CReflectionObj.eGeneralCookies p_feature)
        {
            try
            {
                if (m_generalCookie == null) return String.Empty;
                string[] tempStr;

                switch (p_feature)
                {
                    case eGeneralCookies.eGCBRS:
                        tempStr = m_generalCookie.Split(POINT_DELIMETER_CHAR);
                        if ((!tempStr.Equals(String.Empty)) && (tempStr.Length > (int)(eGeneralCookies.eGCBRS)) && (GlobalMethods.IsNumeric(tempStr[(int)(eGeneralCookies.eGCBRS)])))
                        {
                            return tempStr[(int)(eGeneralCookies.eGCBRS)];
                        }
                        // A missing or non-numeric band-plan field falls back to the number of
                        // eBPNone, so this case always returns a numeric string.
                        return System.Convert.ToInt32(CBRSObj.eBandPalns.eBPNone).ToString();

                    case eGeneralCookies.eGCAntennaGainAccepted:
                        tempStr = m_generalCookie.Split(POINT_DELIMETER_CHAR);
                        if ((!tempStr.Equals(String.Empty)) && (tempStr.Length > (int)(eGeneralCookies.eGCAntennaGainAccepted)) && (GlobalMethods.IsNumeric(tempStr[(int)(eGeneralCookies.eGCAntennaGainAccepted)])))
                        {
                            return tempStr[(int)(eGeneralCookies.eGCAntennaGainAccepted)];
                        }
                        // A missing or non-numeric antenna-gain field gives an empty string,
                        // unlike the band-plan fallback.
                        return String.Empty;

                    default: return String.Empty;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return String.Empty;
            }
        }

        /// <summary>
        /// Writes p_value into the feature's position and returns the rejoined string through
        /// p_generalCookie; for example, cookie "0.0.0" with eGCBRS and "4" gives "0.4.0". A
        /// non-numeric value or an unlisted feature returns false and leaves p_generalCookie as it
        /// was. The edited string is not assigned back to m_generalCookie here.
        /// </summary>
        protected override bool SetToGeneralCookie(string p_value, CReflectionObj.eGeneralCookies p_feature, ref string p_generalCookie)
        {
            try
            {
                // Pads a null, empty or undotted cookie first, so a fresh cookie passes the length
                // checks below.
                InitCookieAttribute();

                string[] tempStr;
                switch (p_feature)
                {
                    case eGeneralCookies.eGCBRS:
                        tempStr = m_generalCookie.Split(POINT_DELIMETER_CHAR);
                        if (GlobalMethods.IsNumeric(p_value) && (tempStr.Length > (int)(eGeneralCookies.eGCBRS)))
                        {
                            tempStr[(int)(eGeneralCookies.eGCBRS)] = p_value;
                            p_generalCookie = string.Join(POINT_DELIMETER_CHAR.ToString(), tempStr);
                            return true;
                        }
                        return false;

                    case eGeneralCookies.eGCAntennaGainAccepted:
                        tempStr = m_generalCookie.Split(POINT_DELIMETER_CHAR);
                        if (GlobalMethods.IsNumeric(p_value) && (tempStr.Length > (int)(eGeneralCookies.eGCAntennaGainAccepted)))
                        {
                            tempStr[(int)(eGeneralCookies.eGCAntennaGainAccepted)] = p_value;
                            p_generalCookie = string.Join(POINT_DELIMETER_CHAR.ToString(), tempStr);
                            return true;
                        }
                        return false;

                    default: return false;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// A cookie that splits into a single part (null, empty, or without dots) is replaced by
        /// "0" followed by ".0" for each eGeneralCookies value. With the two values that gives
        /// "0.0.0", so positions 0–2 exist and both feature indexes are valid. A cookie that
        /// already contains a dot is left unchanged, whatever its length.
        /// </summary>
        protected override void InitCookieAttribute()
        {
            try
            {
                string[] tempStr;
                Array features = Enum.GetValues(typeof(eGeneralCookies));
                String gCookie = "0";//for BypassFeatures
                if (m_generalCookie == null)
                {
                    m_generalCookie = String.Empty;
                }
                tempStr = m_generalCookie.Split(POINT_DELIMETER_CHAR);
                if ((tempStr.Equals(String.Empty)) || (tempStr.Length == 1))
                {
                    for (int i = 0; i < features.Length; i++)
                    {
                        gCookie += ".0";
                    }
                    m_generalCookie = gCookie;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region Public properties

        /// <summary>
        /// Not supported on this model: both accessors throw, so 2000 sites must not use it.
        /// </summary>
        public override Boolean IsAntennaGainAccepted
        {
            get
            {
                throw new Exception("Unsupported propertie in SiteReflection2000 used");
            }
            set
            {
                throw new Exception("Unsupported propertie in SiteReflection2000 used");
            }
        }

        /// <summary>
        /// Queues the dynamic-control flag and sends it at once through setObjData, together with
        /// any attributes already pending.
        /// </summary>
        protected override void ReleaseReadonly()
        {
            addDirtyAttribute(eObjFields.FALSE_RADAR_REENABLE_DYNAMIC_CONTROL, 1);
            setObjData();
        }

        /// <summary>
        /// Builds one line with a title and the site name, then a header row. It adds one row per
        /// SpectrumDataTable entry and ends with one line each for the Rx power of antennas A and
        /// B. If an exception occurs it is logged, and the text built so far is returned.
        /// </summary>
        public override StringBuilder CollectSpectrumData(String p_separator)
        {
            StringBuilder sb = new StringBuilder();

            try
            {
                // DFS columns are included when there is no frequency manager or when its state is
                // DFSOn. Any other state leaves them out of both the header and the rows.
                Boolean isDfsOn = ((Link.FrequencyManager == null) || (Link.FrequencyManager.State == CFrequencyManager.eStates.DFSOn));

                sb.Append(GlobalResource.frmSpectrumViewTitle + " - " + GlobalResource.genTxt_btnSite + " " + Name)
                    .Append(Environment.NewLine)
                    .Append(GlobalResource.frmInventoryMsg_Frequency).Append(p_separator)
                    .Append(GlobalResource.frmSpectrumViewMsg_IsScanned).Append(p_separator)
                    .Append(GlobalResource.frmSpectrumViewMsg_LastScanTimestamp).Append(p_separator)
                    .Append(GlobalResource.frmSpectrumViewMsg_LastNFAntennaA).Append(p_separator)
                    .Append(GlobalResource.frmSpectrumViewMsg_LastNFAntennaB).Append(p_separator)
                    .Append(GlobalResource.frmSpectrumViewMsg_AverageNFAntennaA).Append(p_separator)
                    .Append(GlobalResource.frmSpectrumViewMsg_AverageNFAntennaB).Append(p_separator)
                    .Append(GlobalResource.frmSpectrumViewMsg_MaxNFAntennaA).Append(p_separator)
                    .Append(GlobalResource.frmSpectrumViewMsg_MaxNFAntennaB);

                if (isDfsOn)
                {
                    sb.Append(p_separator)
                        .Append(GlobalResource.frmSpectrumViewMsg_CACpefrormed).Append(p_separator)
                        .Append(GlobalResource.frmSpectrumViewMsg_LastCACTimestamp).Append(p_separator)
                        .Append(GlobalResource.frmSpectrumViewMsg_RadarDetected).Append(p_separator)
                        .Append(GlobalResource.frmSpectrumViewMsg_RadarDetectionTimestamp).Append(p_separator)
                        .Append(GlobalResource.frmSpectrumViewMsg_IsAvailable);
                }

                sb.Append(Environment.NewLine);

				foreach (BLConsts.SSpectrumData dataStruct in SpectrumAnalysis.SpectrumDataTable.Values)
				{
					// Each value is followed by the separator. The timestamp column reads a single
					// SpectrumAnalysis value, so every row shows the same timestamp.
					sb.Append(dataStruct.SpecFrequency.ToString()).Append(p_separator)
                      .Append(dataStruct.SpecIsScanned.ToString()).Append(p_separator)
                      .Append(SpectrumAnalysis.GetChannelTimestamp).Append(p_separator)
                      .Append(dataStruct.SpecLastNfAntA.ToString()).Append(p_separator)
                      .Append(dataStruct.SpecLastNfAntB.ToString()).Append(p_separator)
                      .Append(dataStruct.SpecAvgNfAntA.ToString()).Append(p_separator)
                      .Append(dataStruct.SpecAvgNfAntB.ToString()).Append(p_separator)
                      .Append(dataStruct.SpecMaxNfAntA.ToString()).Append(p_separator)
                      .Append(dataStruct.SpecMaxNfAntB.ToString()).Append(p_separator);

                    if (isDfsOn)
                    {
                        sb.Append(dataStruct.SpecIsCAC.ToString()).Append(p_separator)
                            .Append(dataStruct.SpecCACTimeStamp).Append(p_separator)
                            .Append(dataStruct.SpecIsRadarDetected.ToString()).Append(p_separator)
                            .Append(dataStruct.SpecRadarTimeStamp).Append(p_separator)
                            .Append(dataStruct.SpecDfsAvailable.ToString()).Append(p_separator);
                    }
                    sb.Append(Environment.NewLine);
                }
                sb.Append(GlobalResource.frmSpectrumViewMsg_RxPowerAntennaA + " " + SpectrumAnalysis.GetRxPowerAntA.ToString()).Append(Environment.NewLine);
                sb.Append(GlobalResource.frmSpectrumViewMsg_RxPowerAntennaB + " " + SpectrumAnalysis.GetRxPowerAntB.ToString()).Append(Environment.NewLine);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return sb;
        }

        #region HSS Methods

        /// <summary>
        /// Returns the conflict state of the first available channel bandwidth whose CBWValue
        /// equals p_cbwValue. A null list, an empty list or no match gives eNone. Items are cast to
        /// CCBWItemWrapper2000, so the list must hold that type or the loop throws.
        /// </summary>
        private CCBWItemWrapper2000.eConflictStates GetConflictState(int p_cbwValue)
        {
            CCBWItemWrapper2000.eConflictStates conflictState = CCBWItemWrapper2000.eConflictStates.eNone;

            List<CCBWItemWrapper> availableCBWList = ((CODUReflectionManager)m_ODUManager).get_AvailableChannelBandwidths(m_isLocal);
          
            if (availableCBWList != null && availableCBWList.Count > 0)
            {
                foreach (CCBWItemWrapper2000 currentItem in availableCBWList)
                {
                    if (currentItem.CBWValue == p_cbwValue)
                    {
                        conflictState = currentItem.ConflictState;
                        break;
                    }
                }
            }
            
            return conflictState;
        }

        /// <summary>
        /// A single conflict always gives the HSC-detected message. A dual conflict gives it only
        /// when the antenna is configured dual. Any other state, or null antenna parameters, gives
        /// an empty string. The manager's antenna object must be a CAntennaParams2000 for the cast
        /// to succeed.
        /// </summary>
        public String GetCbwAtddConflictMessage(int p_cbwValue)
        {
            String message = string.Empty;

            CAntennaParams2000 antennaParams = (CAntennaParams2000)(((CODUReflectionManager)m_ODUManager).get_AntennaParamsObj(m_isLocal));
            CCBWItemWrapper2000.eConflictStates conflictState = GetConflictState(p_cbwValue);
            if (antennaParams != null && conflictState != CCBWItemWrapper2000.eConflictStates.eNone)
            {
                switch (conflictState)
                {
                    case CCBWItemWrapper2000.eConflictStates.eConflictSingle: message = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSC_DETECTED_WIZARD; break;

                    case CCBWItemWrapper2000.eConflictStates.eConflictDual:
                        if (antennaParams.AntennaConfigStatus == GlobalConsts.eAntennaConfigStatus.eDual)
                        {
                            message = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSC_DETECTED_WIZARD;
                        }
                        break;
                    default:
                        break;
                }
            }

            return message;
        }

        /// <summary>
        /// A message is produced only for a dual conflict with both ends in ATDD master mode. If
        /// both antennas are integrated, it is always a conflict; one integrated and one external
        /// is a conflict only while the link is active. The label, antenna type or TX mode as
        /// chosen by p_isAntTypeChanged, fills the format placeholder. Every other combination
        /// returns an empty string.
        /// </summary>
        public String GetAntennaAtddConflictMessage(int p_cbwValue, GlobalConsts.eAntennaType p_localAntenna, GlobalConsts.eAntennaType p_remoteAntenna, 
                                                    GlobalConsts.eAntennaTxMode p_localAntennaMode, GlobalConsts.eAntennaTxMode p_remoteAntennaMode,
                                                    Boolean p_isLinkActive, Boolean p_isAntTypeChanged)
        {
            String antennaLabel;
            String message = String.Empty;

            if (p_isAntTypeChanged)
            {
                antennaLabel = GlobalResource.genTxtAntennaType;
            }
            else
            {
                antennaLabel = GlobalResource.CPagePanelAntennaGain2000Txt_grpAntTxMode;
            }

            CCBWItemWrapper2000.eConflictStates conflictState = GetConflictState(p_cbwValue);
            if (conflictState == CCBWItemWrapper2000.eConflictStates.eConflictDual && p_localAntennaMode == GlobalConsts.eAntennaTxMode.eATddMaster && p_remoteAntennaMode == GlobalConsts.eAntennaTxMode.eATddMaster)
            {
                if (p_localAntenna == GlobalConsts.eAntennaType.eIntegrated && p_remoteAntenna == GlobalConsts.eAntennaType.eIntegrated)
                {
                    message = String.Format(GlobalResource.genMsg_AntennaAtddChange_Conflict + "\r\n" + GlobalResource.hssMsgCbwChangeForHscDetectedWizard + ":", antennaLabel);
                }
                else if (p_isLinkActive && ((p_localAntenna == GlobalConsts.eAntennaType.eIntegrated && p_remoteAntenna == GlobalConsts.eAntennaType.eExternal)
                                         ||(p_localAntenna == GlobalConsts.eAntennaType.eExternal && p_remoteAntenna == GlobalConsts.eAntennaType.eIntegrated)))
                {
                    message = String.Format(GlobalResource.genMsg_AntennaAtddChange_Conflict + "\r\n" + GlobalResource.hssMsgCbwChangeForHscDetectedWizard + ":", antennaLabel);
                }
            }

            return message;
        }
      
        /// <summary>
        /// Like the other setters in this region, this only queues the attribute; nothing is sent
        /// until setObjData runs.
        /// </summary>
        public void SetOduVlanFilters(String str)
        {
            addDirtyAttribute(eObjFields.ODU_VLAN_FILTER_SELECT, str);
        }

        public void SetOduVlanEgressProvTag(int id, int priority)
        {
            // Packs id and priority into one number as id*10+priority; for example, id 100 with
            // priority 5 gives 1005. The two parts stay separable only while priority is 0–9.
            int val = id * 10 + priority;
            addDirtyAttribute(eObjFields.ODU_VLAN_EGRESS_PROV_TAG, val);
        }

        public void SetOduVlanEgressTag(int id, int priority)
        {
            // Uses the same id*10+priority packing as SetOduVlanEgressProvTag.
            int val = id * 10 + priority;
            addDirtyAttribute(eObjFields.ODU_VLAN_EGRESS_TAG, val);
        }

        public void SetOduVlanEgressMode(GlobalConsts.eOduVlanEgressMode mode)
        {
            addDirtyAttribute(eObjFields.ODU_VLAN_EGRESS_MODE, (int)mode);
        }

        public void SetOduVlanIngessMode(GlobalConsts.eOduVlanIngressMode mode)
        {
            addDirtyAttribute(eObjFields.ODU_VLAN_INGRESS_MODE, (int)mode);
        }

        public void SetIduVlanMode(int mode)
        {
            addDirtyAttribute(eObjFields.IDU_VLAN_MODE, mode);
        }

        /// <summary>
        /// Writes straight into the manager's site configuration for this side instead of queuing a
        /// device attribute.
        /// </summary>
        public void UpdateIduVlanMode(eIduVlanMode vlanMode)
        {
            m_ODUManager.get_SiteConfig(m_isLocal).IduVlanMode = vlanMode;
        }

        /// <summary>
        /// Queues two attributes, the VLAN id and the port attribute string, which go out together
        /// on the next setObjData.
        /// </summary>
        public void SetVlanMembership(String vid, String portSt)
        {
            addDirtyAttribute(eObjFields.VLAN_MEMBERSHIP_VID, vid);
            addDirtyAttribute(eObjFields.VLAN_MEMBERSHIP_PORT_ATTRIBUTE, portSt);
        }

        public void SetVlanUntaggedHandle(String str)
        {
            addDirtyAttribute(eObjFields.VLAN_MEMBERSHIP_UNTAGGED_HANDLE, str);
        }

        public void SetVlanMembershipTagParams(String str)
        {
            addDirtyAttribute(eObjFields.VLAN_MEMBERSHIP_TAG_PARAMS, str);
        }

        public void SetVlanDisableCommand()
        {
            addDirtyAttribute(eObjFields.VLAN_MEMBERSHIP_STATE, VLAN_DISABLE_VALUE);
        }

        /// <summary>
        /// Appends the digit 7 to vlanId before parsing, so "100" becomes 1007, which matches the
        /// id*10+priority layout with priority 7. A non-numeric vlanId makes int.Parse throw to the
        /// caller, because nothing here catches it.
        /// </summary>
        public void SetHssEthernetVlan(string vlanId, String vlanPrior)
        {
            //need to embed priority
            int vlanInt = int.Parse(vlanId + 7);
            SetHssEthernetVlan(vlanInt);
        }

        public void SetHssEthernetVlan(int vlanParam)
        {
            addDirtyAttribute(eObjFields.HSS_ETHERNET_VLAN, vlanParam);
        }

        public void SetHssEthernetDomainId(String domain)
        {
            addDirtyAttribute(eObjFields.HSS_ETHERNET_DOMAIN_ID, domain);
        }

        public void SetHssEthernetDesiredProtocol(GlobalConsts.HssSyncProtocols proto)
        {
            addDirtyAttribute(eObjFields.HSS_ETHERNET_DESIRED_SYNC_PROTO, (int)proto);
        }

        /// <summary>
        /// Unlike most setters here, this sends at once through setObjData, which also flushes
        /// anything else already queued.
        /// </summary>
        public void SetStartDiscovery(DiscoveryOptions option)
        {
            addDirtyAttribute(eObjFields.DISCOVERY_START_STOP, (int)option);
            setObjData();
        }

        public void SetFalseRadarTypes(int radarTypes)
        {
            addDirtyAttribute(eObjFields.FACTORY_FALSE_RADAR_TYPES, radarTypes);
        }

        #endregion

        #endregion

        #region Overrides

        /// <summary>
        /// Asks the manager without passing m_isLocal, so the value does not depend on which side
        /// this object mirrors.
        /// </summary>
        public override Boolean IsSingleStream
        {
            get
            {
                return (((CODUReflectionManager)m_ODUManager).IsSingleStream); 
            }
        }
       
        public override int TotalTxPower
        {
            get
            {
                return m_totalTxPower;
            }
        }

        public override CSpectrumAnalysis SpectrumAnalysis
        {
            get
            {
                return ((CODUReflectionManager)m_ODUManager).get_SpectrumAnalysis(m_isLocal);
            }
        }

        /// <summary>
        /// Set-only: updates this side's spectrum model in the manager first, then queues the
        /// operation for the device.
        /// </summary>
        public override CSpectrumAnalysis.eSpectrumOperStates SpectrumOperationState
        {
            set
            {
                ((CODUReflectionManager)m_ODUManager).get_SpectrumAnalysis(m_isLocal).SpecOperState = value;
                addDirtyAttribute(eObjFields.SPECTRUM_ANALYSIS_OPERATION, (int)value);
            }
        }

        public override CAtddMasterObj AtddMasterObj
        {
            get
            {
                return m_ODUManager.AtddMasterObj;
            }
        }

        public override int AtddDesiredMaster
        {
            set
            {
                addDirtyAttribute(eObjFields.ATDD_UNIT_DESIRED_TYPE, value);
            }
        }

        /// <summary>
        /// Updates the manager's antenna parameters before queuing, so reads see the new type
        /// before the device confirms it.
        /// </summary>
        public override GlobalConsts.eAntennaType AntennaType
        {
            set
            {
                ((CODUReflectionManager)m_ODUManager).get_AntennaParamsObj(m_isLocal).UpdateAntennaType(value);
                addDirtyAttribute(eObjFields.ANTENNA_TYPE, (int)value);
            }
        }

       
        public override GlobalConsts.eAntennaConnectionType AntennaConnectionType
        {
            set
            {
                addDirtyAttribute(eObjFields.ANTENNA_CONNECTION_TYPE, ((int)value));
            }
        }

        /// <summary>
        /// Same order as AntennaType: the local antenna parameters are updated first, then the
        /// write is queued.
        /// </summary>
        public override GlobalConsts.eAntennaTxMode AntennaTxMode
        {
            set
            {
                ((CODUReflectionManager)m_ODUManager).get_AntennaParamsObj(m_isLocal).UpdateAntennaTxMode(value);
                addDirtyAttribute(eObjFields.ANTENNA_GAIN_TX_MODE, (int)value);
            }
        }
       
        /// <summary>
        /// Reads the mode from the manager as a number and casts it to the enum; writes are only
        /// queued.
        /// </summary>
        public override GlobalConsts.eFrameFillMode FrameFillMode
        {
            get
            {
				return (GlobalConsts.eFrameFillMode)(((CODUReflectionManager)m_ODUManager).get_FrameFillMode(m_isLocal));
            }
            set
            {
                addDirtyAttribute(eObjFields.FRAME_FILL_MODE, (int)value);
            }
        }

        public override bool IduGbeSupported
        {
            get
            {
                return ((CODUReflectionManager)m_ODUManager).GetIduGbeSupported(m_isLocal);
            }
        }

        public override IQoSDataModel QoSDataModel
        {
            get
            {
                return ((CODUReflectionManager)m_ODUManager).get_QoSDataModel(m_isLocal);
            }
        }

        public GlobalConsts.eQoSMode QoSMode
        {
            set
            {
                addDirtyAttribute(eObjFields.QOS_MODE, (int)value);
            }
        }

        /// <summary>
        /// p_index is passed as the MIB index of the queued item instead of the default 0.
        /// </summary>
        public void SetQoSQWeight(int p_value, int p_index)
        {
            addDirtyAttribute(eObjFields.QOS_Q_WEIGHT, p_value, p_index);
        }

        public void SetQoSQMir(int p_value, int p_index)
        {
            addDirtyAttribute(eObjFields.QOS_Q_MIR, p_value, p_index);
        }

        /// <summary>
        /// Eight-queue mode sends the string as PCP priorities; every other mode sends it as DSCP
        /// priorities.
        /// </summary>
        public void SetQoSPriorities(String p_value, GlobalConsts.eQoSMode p_mode)
        {
            if (p_mode == GlobalConsts.eQoSMode.eQoSMode_8Queues)
            {
                addDirtyAttribute(eObjFields.QOS_PCP_PRIORTIES, p_value);
            }
            else
            {
                addDirtyAttribute(eObjFields.QOS_DSCP_PRIORTIES, p_value);
            }
        }

        public override GlobalConsts.eWISupportState WiSupportState
        {
            set
            {
                addDirtyAttribute(eObjFields.WI_SUPPORT_STATE, (int)(value));
            }
        }
        
        public override ePortConnectionType PortConnectionsConfiguration
        {
            get
            {
                return ((CODUReflectionManager)m_ODUManager).GetPortConnectionsConfiguration(m_isLocal);
            }
            set
            {
                addDirtyAttribute(eObjFields.PORT_CONNECTIONS_CONFIGURATION, (int)value);
            }
        }

        /// <summary>
        /// The getter casts the manager to CODULinkManager2000, so it throws if the manager is any
        /// other type.
        /// </summary>
        public eLineInterface LineInterface
        {
            get
            {
                return ((CODULinkManager2000)m_ODUManager).GetLineInterface(m_isLocal);
            }
            set
            {
                addDirtyAttribute(eObjFields.ETH_LINE_INTERFACE, (int)value);
            }
        }

        public eLineImpedance LineImpedance
        {
            get
            {
                return ((CODULinkManager2000)m_ODUManager).GetLineImpedance(m_isLocal);
            }
            set
            {
                addDirtyAttribute(eObjFields.LINE_IMPEDANCE, (int)value); 
            }
        }

        public override COduPortVlanConfig OduVlanconfigurations
        {
            get 
            {
                return ((CODUReflectionManager)m_ODUManager).GetOduVlanConfigurations(m_isLocal);
            }
        }

        public override IVlanMembershipConfig VlanMembershipConfig
        {
            get
            {
                return ((CODUReflectionManager)m_ODUManager).GetVlanMembershipConfig(m_isLocal);
            }
        }

        public override int SyncLossThreshold
        {
            get
            {
                return ((CODUReflectionManager)m_ODUManager).GetSyncLossThreshold(m_isLocal);
            }
            set
            {
                addDirtyAttribute(eObjFields.SYNC_LOSS_THRESH, value);
            }
        }

        /// <summary>
        /// The setter joins channel numbers with no separator; for example, [36, 40] is queued as
        /// "3640". A null list queues nothing, while an empty list queues an empty string.
        /// </summary>
        public override List<int> PreferedChannelsList
        {
            get
            {
                return ((CODUReflectionManager)m_ODUManager).GetPreferedChannelsList(m_isLocal);
            }
            set
            {
                StringBuilder sb = new StringBuilder();
                if (value != null)
                {
                    value.ForEach(a => { sb.Append(a.ToString()); /* separator - nothing */ });
                    addDirtyAttribute(eObjFields.PREFERRED_RF_CHANNEL_LIST, sb.ToString());
                }
            }
        }

        public override CrcDataHolder CrcData
        {
            get
            {
                return ((CODULinkManager2000)m_ODUManager).GetCrcData(m_isLocal);
            }
        }

        /// <summary>
        /// Sets the timeout on this side's spectrum model before queuing it. The manager must be a
        /// CODULinkManager2000 for the cast to succeed.
        /// </summary>
        public int SpectrumTimeout
        {
            set
            {
                ((CODULinkManager2000)m_ODUManager).get_SpectrumAnalysis(m_isLocal).Timeout = value;
                addDirtyAttribute(eObjFields.SPECTRUM_ANALYSIS_TIMEOUT, value);
            }
        }

        public GlobalConsts.SnmpMode SnmpModelSet
        {
            set
            {
                addDirtyAttribute(eObjFields.SNMP_MODE, (int)value);
            }
        }

       /// <summary>
       /// Read from the manager without m_isLocal, so it is not chosen by side.
       /// </summary>
       public CFalseRadarData FalseRadarData
        {
            get { return ((CODULinkManager2000)m_ODUManager).GetFalseRadar(); }
        }

    #endregion

        /// <summary>
        /// Not supported on this model; both accessors throw.
        /// </summary>
        public override BLConsts.eCapacityDirection CapacityDirection
        {
            get
            {
                throw new Exception("The method or operation is not implemented in RENRELOR2000.");
            }
            set { throw new Exception("The method or operation is not implemented in RENRELOR2000."); }
        }

        /// <summary>
        /// Not supported on this model; reading it throws.
        /// </summary>
        public override BLConsts.STdmParameters1000 TdmParamsData
        {
            get { throw new Exception("The method or operation is not implemented in RENRELOR2000."); }
        }
    }
}
