/*
 * Turns raw attribute tables read from the local and remote units into the link's model objects:
 * QoS settings, site configuration, HSS state, CRC counters, false-radar history, VLAN settings
 * and TDM line parameters. Each update method uses its community type to pick the local or remote
 * hashtable and the matching target fields. Table data is read in two steps. A "pre" method reads
 * a row count, rebuilds a shared index list of "1".."n" and passes a query stage to SetRepairItem.
 * A later method then reads one description string per index and splits it into fields. Most
 * methods catch any exception and send it to ErrorLogger instead of passing it on.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;

using WmuxMVCInterfaces;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALCommon.Converters;

namespace WmuxBusinessLogic
{
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        #region Properties

        /// <summary>
        /// Returns the stored single-stream flag unchanged.
        /// </summary>
        internal override bool IsSingleStream
        {
            get
            {
                return m_isSingleStream;
            }
        }

        /// <summary>
        /// Picks the local or the remote power attribute by the flag and returns its AttrValue.
        /// </summary>
        internal override int get_TotalTxPower(bool p_isLocal)
        {
            if (p_isLocal)
                return m_localTotalTxPowerValue.AttrValue;
            else
                return m_remoteTotalTxPowerValue.AttrValue;
        }

        public override int MinRateIndex
        {
            get { return MIN_RATE_INDEX; }
        }

        public override int MaxRateIndex
        {
            get { return MAX_RATE_INDEX; }
        }

        /// <summary>
        /// Gives the service limit as the smaller licensed trunk count of the two IDUs, for example
        /// 4 locally and 2 remotely gives 2. It returns -1 when either IDU object is not set yet,
        /// and 0 after logging if reading the counts throws, so callers must handle both negative
        /// and zero results.
        /// </summary>
        public override int MaximalService
        {
            get
            {
                try
                {
                    if (m_localIDUObj == null || m_remoteIDUObj == null)
                        return -1;
                    return GlobalMethods.Min(m_localIDUObj.LicensedTrunksNbr, m_remoteIDUObj.LicensedTrunksNbr);
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return 0;
                }
            }
        }

        /// <summary>
        /// Works like MaximalService but compares mounted trunk counts, using the same -1 rule for
        /// a missing IDU and the same log-and-return-0 rule on an exception.
        /// </summary>
        public override int MaximalMountedTrunks
        {
            get
            {
                try
                {
                    if (m_localIDUObj == null || m_remoteIDUObj == null)
                        return -1;
                    return Math.Min(m_localIDUObj.MountedTrunksNbr, m_remoteIDUObj.MountedTrunksNbr);
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return 0;
                }
            }
        }

        /// <summary>
        /// Exposes the ATDD master object kept in m_attdMasterObj.
        /// </summary>
        internal override CAtddMasterObj AtddMasterObj
        {
            get { return m_attdMasterObj; }
        }

        #endregion

        #region Functions

        /// <summary>
        /// Returns the remote GbE flag when the flag is false and the local one otherwise.
        /// </summary>
        internal override bool GetIduGbeSupported(bool p_isLocal)
        {
            if (!p_isLocal)
                return m_remoteIduGbeSupported;
            else
                return m_localIduGbeSupported;
        }

        #region WI

        /// <summary>
        /// Keeps the string index "4" in the local or remote CBW MIB index list exactly when the
        /// supported-features object reports eCbw40Supported, and takes it out otherwise. Any
        /// community type other than local updates the remote list.
        /// </summary>
        private void UpdateCbwMibIndices(CSupportedFeatures2000 supportedObj, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    if (supportedObj.IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eCbw40Supported))
                    {
                        // The Contains check keeps "4" from being added twice when this runs on
                        // every refresh.
                        if (!m_CbwLocalMIBAttrIndices.Contains(4.ToString()))
                        {
                            m_CbwLocalMIBAttrIndices.Add(4.ToString());
                        }
                    }
                    else
                    {
                        // Removal is guarded the same way, so calling this while the feature is
                        // off and the index is already gone does nothing.
                        if (m_CbwLocalMIBAttrIndices.Contains(4.ToString()))
                            m_CbwLocalMIBAttrIndices.Remove(4.ToString());
                    }
                }
                else
                {
                    if (supportedObj.IsFeatureSupported(CSupportedFeatures2000.eSupportedFeatures.eCbw40Supported))
                    {
                        if (!m_CbwRemoteMIBAttrIndices.Contains(4.ToString()))
                        {
                            m_CbwRemoteMIBAttrIndices.Add(4.ToString());
                        }
                    }
                    else
                    {
                        if (m_CbwRemoteMIBAttrIndices.Contains(4.ToString()))
                            m_CbwRemoteMIBAttrIndices.Remove(4.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region QoS

        /// <summary>
        /// Does no parsing itself. It passes the RetrieveQoSConfig stage to SetRepairItem, together
        /// with whether the side is local.
        /// </summary>
        protected override void RetrieveQoSData(GlobalConsts.eCommunityType p_communityType)
        {
            SetRepairItem(GlobalConsts.eQueryStages.RetrieveQoSConfig, p_communityType == GlobalConsts.eCommunityType.LocalCommunity);
        }

        #endregion

        #region VLAN

        /// <summary>
        /// Passes the OduVlanConfig stage to SetRepairItem for the given side.
        /// </summary>
        private void RetrieveOduVlanConfiguration(GlobalConsts.eCommunityType communityType)
        {
            SetRepairItem(GlobalConsts.eQueryStages.OduVlanConfig, communityType == GlobalConsts.eCommunityType.LocalCommunity);
        }

        /// <summary>
        /// Passes the IduVlanMembershipConfig stage to SetRepairItem for the given side.
        /// </summary>
        private void RetrieveIduVlanMembershipConfiguration(GlobalConsts.eCommunityType communityType)
        {
            SetRepairItem(GlobalConsts.eQueryStages.IduVlanMembershipConfig, communityType == GlobalConsts.eCommunityType.LocalCommunity);
        }

        #endregion

        /// <summary>
        /// Parses the QoS mode, the maximal real-time weight and four ports of VLAN, DiffServ, MIR
        /// and weight values. It copies them into the side's QoS model, creating the model the
        /// first time it is needed. The copy is all-or-nothing: one value that does not parse logs
        /// an error and leaves the model as it was. A key missing from the table makes ToString
        /// throw on null, and that ends in the catch block rather than setting the error flag.
        /// </summary>
        private void UpdateQoSData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_attributesValues = null;
                CQoSDataModel l_QoSDataObj = null;
                // Disable is only an initial value. If the mode does not parse, the error flag is
                // set too, so this default never reaches UpdateData.
                GlobalConsts.eQoSMode l_eQoSMode = GlobalConsts.eQoSMode.Disable;
                int l_maxRTweight;
                int[] l_vlan = new int[4], l_diffServ = new int[4],
                    l_mir = new int[4], l_weight = new int[4];
                bool l_cast_err_flag = false;

                // Returns at once when the chosen side has no attribute table yet. In that case no
                // QoS model is created.
                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    l_attributesValues = m_localAttributesValues;
                    if (l_attributesValues == null)
                        return;
                    if (m_localQoSData == null)
                        m_localQoSData = new CQoSDataModel();
                    l_QoSDataObj = m_localQoSData;
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                {
                    l_attributesValues = m_remoteAttributesValues;
                    if (l_attributesValues == null)
                        return;
                    if (m_remoteQoSData == null)
                        m_remoteQoSData = new CQoSDataModel();
                    l_QoSDataObj = m_remoteQoSData;
                }

                int l_iQoSModeTmp;

                // The raw number is cast straight to eQoSMode without a range check, so an
                // undefined number is kept as it is.
                if (Int32.TryParse(l_attributesValues[CODULinkConstants2000.ATTR_ODU_QOS_MODE].ToString(), out l_iQoSModeTmp))
                    l_eQoSMode = (GlobalConsts.eQoSMode)l_iQoSModeTmp;
                else
                    l_cast_err_flag = true;

                if (!Int32.TryParse(l_attributesValues[CODULinkConstants2000.ATTR_ODU_QOS_MAX_RT_WEIGHT].ToString(), out l_maxRTweight))
                    l_cast_err_flag = true;

                // go over all 4 ports
                int K = 1;

                // K runs from 1 to 4, and the port number is appended to each attribute key. For
                // port 3, for example, the VLAN value is read from ATTR_ODU_QOS_VLAN + 3.
                for (; K < 5; K++)
                {
                    int l_vlanTmp, l_diffServTmp, l_mirTmp, l_weightTmp;

                    //extract values to local int vars
                    if (Int32.TryParse(l_attributesValues[CODULinkConstants.ATTR_ODU_QOS_VLAN + K].ToString(), out l_vlanTmp) &&
                        Int32.TryParse(l_attributesValues[CODULinkConstants.ATTR_ODU_QOS_DIFFSERV + K].ToString(), out l_diffServTmp) &&
                        Int32.TryParse(l_attributesValues[CODULinkConstants.ATTR_ODU_QOS_MIR + K].ToString(), out l_mirTmp) &&
                        Int32.TryParse(l_attributesValues[CODULinkConstants.ATTR_ODU_QOS_WEIGHT + K].ToString(), out l_weightTmp))
                    {
                        // Port numbers start at 1 but the arrays start at 0, so port K is stored
                        // at index K-1.
                        l_vlan[K - 1] = l_vlanTmp;
                        l_diffServ[K - 1] = l_diffServTmp;
                        l_mir[K - 1] = l_mirTmp;
                        l_weight[K - 1] = l_weightTmp;
                    }
                    else
                    {
                        // Stops at the first port with an unparsable value. Later ports are not
                        // read because the whole update will be dropped anyway.
                        l_cast_err_flag = true;
                        break;
                    }
                }
                // Only a fully parsed set is passed on, so the model never mixes new and old port
                // values.
                if (!l_cast_err_flag)
                {
                    l_QoSDataObj.UpdateData(l_eQoSMode, l_vlan, l_diffServ, l_mir, l_weight, l_maxRTweight);
                }
                else
                {
                    ErrorLogger.addToLog("Invalid data arrived.", "UpdateQoSData() - " + p_communityType, LogLevel.ERROR);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Runs the base update first, then adds fields specific to this link type. It fills the
        /// CRC holder, the site configuration and the HSS state for the chosen side, and then
        /// refreshes the false-radar data. Most fields change only when their attribute parses, so
        /// a missing value keeps the previous one. WI support and the SNMP model fall back to
        /// defaults instead.
        /// </summary>
        protected override void UpdateSiteConfigData(GlobalConsts.eCommunityType p_communityType)
        {
            base.UpdateSiteConfigData(p_communityType);
            // Only LocalCommunity sets this flag. Every other community type is handled with the
            // remote fields below.
            var isLocal = false;

            switch (p_communityType)
            {
                case GlobalConsts.eCommunityType.LocalCommunity:
                    // Creates the site configuration only when none exists, so an existing object
                    // and its values are kept across refreshes.
                    m_localSiteConfig = m_localSiteConfig ?? (m_localSiteConfig = new CSiteConfiguration());
                    isLocal = true;
                    break;
                case GlobalConsts.eCommunityType.RemoteCommunity:
                    m_remoteSiteConfig = m_remoteSiteConfig ?? (m_remoteSiteConfig = new CSiteConfiguration());
                    break;
            }

            int l_iTmpValue, j;
            String l_strTmpValue;
            Hashtable attributesValues = isLocal ? m_localAttributesValues : m_remoteAttributesValues;

            // Returns after the site configuration has been created but before any field is
            // touched, when the side has no attribute table.
            if (attributesValues == null)
                return;
            var crcDataHolder = isLocal ? _localCrcDataHolder : _remoteCrcDataHolder;
            var siteConfig = isLocal ? m_localSiteConfig : m_remoteSiteConfig;

            #region CRC

            // The ifInErrors1 counter is stored as the ODU cable CRC error count.
            if (RetrieveIntResult(attributesValues, "ifInErrors1", out l_iTmpValue))
            {
                crcDataHolder.OduCableCrcErrors = l_iTmpValue;
            }

            #endregion

            if (int.TryParse(attributesValues[CODULinkConstants.ATTR_ODU_ETH_GBESUPPORTED].ToString(), out l_iTmpValue))
            {
                // Only the exact value 2 counts as GbE supported. Any other number clears the
                // flag, and a value that does not parse leaves the flag as it was.
                siteConfig.OduGbeSupported = l_iTmpValue == 2;
            }

            if (int.TryParse(attributesValues[CODULinkConstants2000.ATTR_ODU_PORT_VLANSUPPORTED].ToString(), out l_iTmpValue))
            {
                // Only the value 3 counts as VLAN supported, with the same rule for other numbers
                // and for unparsable values.
                siteConfig.OduVlanSupported = l_iTmpValue == 3;
            }

            if (int.TryParse(attributesValues[CODULinkConstants2000.ATTR_IDU_ADM_VLAN_MODE].ToString(), out l_iTmpValue))
            {
                // The raw number is cast to eIduVlanMode without checking that it is a defined
                // member.
                siteConfig.IduVlanMode = (eIduVlanMode)l_iTmpValue;
            }

            #region WI

            // Unlike the fields above, a value that does not parse sets the state to Disabled
            // instead of keeping the old one.
            if (int.TryParse(attributesValues[CODULinkConstants2000.ATTR_ODU_WI_SUPPORT].ToString(), out l_iTmpValue))
                siteConfig.WiSupportedState = ((GlobalConsts.eWISupportState)l_iTmpValue);
            else
                siteConfig.WiSupportedState = GlobalConsts.eWISupportState.Disabled;

            #endregion

            // HSS state
            CHSSState hssState = isLocal ? m_localHSSState : m_remoteHSSState;

            // Each HSS field below is written only when RetrieveIntResult or RetrieveStringResult
            // reports success, so a field that fails to come back keeps its previous value.
            if (RetrieveIntResult(attributesValues, CODULinkConstants2000.ATTR_HSS_SUPPORTED_SYNC_PROTO, out l_iTmpValue))
            {
                hssState.SupportedSyncProto = (GlobalConsts.HssSyncProtocols)l_iTmpValue;
            }

            if (RetrieveIntResult(attributesValues, CODULinkConstants2000.ATTR_HSS_DESIRED_SYNC_PROTO, out l_iTmpValue))
            {
                hssState.DesiredSyncProto = (GlobalConsts.HssSyncProtocols)l_iTmpValue;
            }

            if (RetrieveStringResult(attributesValues, CODULinkConstants2000.ATTR_HSS_DOMAIN_ID, out l_strTmpValue))
            {
                hssState.HssDomainId = l_strTmpValue;
            }

            if (RetrieveStringResult(attributesValues, CODULinkConstants2000.ATTR_HSS_EHSM_IP_ADDRESS, out l_strTmpValue))
            {
                hssState.EhsmIpAddress = l_strTmpValue;
            }

            if (RetrieveIntResult(attributesValues, CODULinkConstants2000.ATTR_HSS_DELAY_TO_EHSM, out l_iTmpValue))
            {
                hssState.DelayToEhsm = l_iTmpValue;
            }

            if (RetrieveIntResult(attributesValues, CODULinkConstants2000.ATTR_HSS_SYNC_ACQUSITION_SEC, out l_iTmpValue))
            {
                hssState.SyncSeconds = l_iTmpValue;
            }

            if (RetrieveIntResult(attributesValues, CODULinkConstants2000.ATTR_HSS_ETHERNET_VLAN, out l_iTmpValue))
            {
                // One number carries both values: the tens and above are the VLAN id and the last
                // decimal digit is the priority. For example, 1235 gives id 123 and priority 5.
                // Any value below 10 sets both to 0.
                if (l_iTmpValue >= 10)
                {
                    hssState.HssVlanId = l_iTmpValue / 10;
                    hssState.HssVlanPriority = l_iTmpValue - hssState.HssVlanId * 10;
                }
                else
                {
                    hssState.HssVlanId = 0;
                    hssState.HssVlanPriority = 0;
                }
            }

            // The mode is cast from the raw number. It falls back to V3 when the attribute cannot
            // be retrieved.
            if (RetrieveIntResult(attributesValues, CODULinkConstants2000.ATTR_SNMP_SUPPORT, out j))
            {
                siteConfig.SnmpModel = (GlobalConsts.SnmpMode)j;
            }
            else
            {
                siteConfig.SnmpModel = GlobalConsts.SnmpMode.V3;
            }

            // Radar data reads SysUptime from the site configuration, so it is updated after the
            // fields above.
            UpdateFalseRadarData(attributesValues, siteConfig);
        }

        /// <summary>
        /// Rebuilds the single _falseRadarData object, which both sides share, so each call
        /// replaces what the previous call of either side wrote. The radar configuration is stored
        /// inverted as 31 minus the raw number. A raw value of 6, for example, becomes 25. A value
        /// that does not parse is read as 0 and so becomes 31. Enum.Parse accepts that numeric
        /// string even when no member has that value.
        /// </summary>
        private void UpdateFalseRadarData(Hashtable attributesValues, CSiteConfiguration l_site)
        {
            if (_falseRadarData == null)
                _falseRadarData = new CFalseRadarData();

            string rivr, dateTime, typeTmp, freqTmp;

            if (RetrieveStringResult(attributesValues, CODULinkConstants2000.ATTR_FRADAR_CONFIGURATION, out rivr))
            {
                int rivrInt;
                Int32.TryParse(rivr, out rivrInt);
                rivrInt = 31 - rivrInt;
                _falseRadarData.RadarsConfiguration = (eFalseRadarType)Enum.Parse(typeof(eFalseRadarType), rivrInt.ToString());
            }

            // The list is emptied before refilling, so it only ever shows the latest read and
            // never collects duplicates.
            _falseRadarData.LastDetectedRadars.Clear();

            // Reads up to 10 entries. An entry with any of its three strings missing is skipped
            // and the loop goes on to the next index.
            for (int i = 1; i <= 10; i++)
            {
                if (RetrieveStringResult(attributesValues, CODULinkConstants2000.ATTR_FRADAR_LAST_DETECTED_TIME + i, out dateTime) &&
                    RetrieveStringResult(attributesValues, CODULinkConstants2000.ATTR_FRADAR_LAST_DETECTED_RADAR_TYPE + i, out typeTmp) &&
                    RetrieveStringResult(attributesValues, CODULinkConstants2000.ATTR_FRADAR_LAST_DETECTED_FREQUENCY + i, out freqTmp))
                {
                    Double lastDetectedTime;
                    // TryParse leaves 0 on failure, so unreadable time, uptime, type or frequency
                    // strings all count as 0.
                    Double.TryParse(dateTime, out lastDetectedTime);

                    Double sysUpTime;
                    Double.TryParse(l_site.SysUptime, out sysUpTime);

                    Int32 fRadarTypeTmp;
                    Int32.TryParse(typeTmp, out fRadarTypeTmp);

                    int frequencyTmp;
                    Int32.TryParse(freqTmp, out frequencyTmp);

                    // A zero time or frequency ends the whole scan, so entries after the first
                    // empty slot are never added.
                    if (lastDetectedTime == 0 || frequencyTmp == 0)
                        break;

                    // The stored time is an age, not a timestamp: uptime 5000 and a detection at
                    // 4200 give 800.
                    _falseRadarData.LastDetectedRadars.Add(new CRadarDetectedInfo
                    {
                        RadarDifferenceTime = sysUpTime - lastDetectedTime,
                        Type = fRadarTypeTmp,
                        Frequency = frequencyTmp
                    });
                }
            }
        }

        /// <summary>
        /// Reads the trap model for destination i. Only when that succeeds does it copy that host's
        /// user and password strings, and those two are read without checking that their keys
        /// exist.
        /// </summary>
        protected override void UpdateV3DestinationParams(Hashtable lAttributesValues, TrapHosts lDestinations, int i)
        {
            int l_iTmpValue;
            if (RetrieveIntResult(lAttributesValues, CODULinkConstants2000.ATTR_TRAP_HOST_MODEL + i, out l_iTmpValue))
            {
                lDestinations.Model = (GlobalConsts.SnmpTrapMode)l_iTmpValue;
                lDestinations.User = lAttributesValues[CODULinkConstants2000.ATTR_TRAP_HOST_USER + i].ToString();
                lDestinations.Password = lAttributesValues[CODULinkConstants2000.ATTR_TRAP_HOST_PASSWORD + i].ToString();
            }
        }

        /// <summary>
        /// Copies the ifInErrors2, ifInErrors3 and ifInErrors10 counters into the side's LAN1, LAN2
        /// and SFP CRC counts. Each one is written only if its key exists and holds a number, so a
        /// missing counter keeps its last value. A missing attribute table throws and is logged.
        /// </summary>
        private void UpdateIduCrcData(GlobalConsts.eCommunityType communityType)
        {
            try
            {
                if (communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    if (m_localAttributesValues.Contains("ifInErrors2") &&
                        GlobalMethods.IsNumeric(m_localAttributesValues["ifInErrors2"]))
                    {
                        _localCrcDataHolder.Lan1CrcErrors = Convert.ToInt32(m_localAttributesValues["ifInErrors2"]);
                    }

                    if (m_localAttributesValues.Contains("ifInErrors3") &&
                        GlobalMethods.IsNumeric(m_localAttributesValues["ifInErrors3"]))
                    {
                        _localCrcDataHolder.Lan2CrcErrors = Convert.ToInt32(m_localAttributesValues["ifInErrors3"]);
                    }

                    if (m_localAttributesValues.Contains("ifInErrors10") &&
                        GlobalMethods.IsNumeric(m_localAttributesValues["ifInErrors10"]))
                    {
                        _localCrcDataHolder.SfpCrcErrors = Convert.ToInt32(m_localAttributesValues["ifInErrors10"]);
                    }

                }
                else if (communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                {
                    if (m_remoteAttributesValues.Contains("ifInErrors2") &&
                        GlobalMethods.IsNumeric(m_remoteAttributesValues["ifInErrors2"]))
                    {
                        _remoteCrcDataHolder.Lan1CrcErrors = Convert.ToInt32(m_remoteAttributesValues["ifInErrors2"]);
                    }

                    if (m_remoteAttributesValues.Contains("ifInErrors3") &&
                        GlobalMethods.IsNumeric(m_remoteAttributesValues["ifInErrors3"]))
                    {
                        _remoteCrcDataHolder.Lan2CrcErrors = Convert.ToInt32(m_remoteAttributesValues["ifInErrors3"]);
                    }

                    if (m_remoteAttributesValues.Contains("ifInErrors10") &&
                        GlobalMethods.IsNumeric(m_remoteAttributesValues["ifInErrors10"]))
                    {
                        _remoteCrcDataHolder.SfpCrcErrors = Convert.ToInt32(m_remoteAttributesValues["ifInErrors10"]);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads how many devices are associated and rebuilds _hssPtpAttrIndices as "1".."n", for
        /// example "1","2","3" for a count of 3, ready for UpdateHssAssociatedData. The index list
        /// is shared by both sides and is rebuilt only when the count is numeric.
        /// </summary>
        private void UpdatePreHssAssociatedData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_attributesValues = null;
                int l_hssCusNum = 0;
                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                    l_attributesValues = m_localAttributesValues;
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                    l_attributesValues = m_remoteAttributesValues;

                if (GlobalMethods.IsNumeric(l_attributesValues[CODULinkConstants2000.ATTR_HSS_ASSOSIATED_CU_NUM]))
                {
                    l_hssCusNum = Convert.ToInt32(l_attributesValues[CODULinkConstants2000.ATTR_HSS_ASSOSIATED_CU_NUM]);
                    _hssPtpAttrIndices.Clear();
                    if (l_hssCusNum > 0)
                    {
                        for (int i = 1; i <= l_hssCusNum; i++)
                            _hssPtpAttrIndices.Add(i.ToString());
                    }
                    else
                    {
                        // For a count of zero or less, the associated-device list is emptied here
                        // and the count is stored, because no rows will be read.
                        CHSSState hssState = p_communityType == GlobalConsts.eCommunityType.LocalCommunity ? m_localHSSState : m_remoteHSSState;
                        hssState.EthernetHSCes.Clear();
                        hssState.NumberOfAssociatedDevices = l_hssCusNum;

                        // Only an exact 0 returns before SetRepairItem. A negative count, or a
                        // count that is not numeric, still reaches the call below.
                        if (l_hssCusNum == 0)
                            return;
                    }
                }

                // Passes the GetHssLocalAssociatedNum stage to SetRepairItem for this side.
                SetRepairItem(GlobalConsts.eQueryStages.GetHssLocalAssociatedNum, p_communityType == GlobalConsts.eCommunityType.LocalCommunity);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Refills the side's associated-device list from the description rows named in
        /// _hssPtpAttrIndices, so it depends on UpdatePreHssAssociatedData having set those indices
        /// first. Each row is one comma-separated string. Rows with fewer than 10 fields are
        /// skipped without logging.
        /// </summary>
        private void UpdateHssAssociatedData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                Hashtable l_attributesValues = null;
                String l_strDesc;
                CHSSState l_hssState = null;

                l_attributesValues = (p_communityType == GlobalConsts.eCommunityType.LocalCommunity ? m_localAttributesValues : m_remoteAttributesValues);
                l_hssState = (p_communityType == GlobalConsts.eCommunityType.LocalCommunity ? m_localHSSState : m_remoteHSSState);
                // Cleared before the loop, so a row that cannot be read simply leaves that device
                // out of the list.
                l_hssState.EthernetHSCes.Clear();

                HssEthernetSyncStatesConvertor l_hssStatesConvertor = new HssEthernetSyncStatesConvertor();

                foreach (var index in _hssPtpAttrIndices)
                {
                    if (RetrieveStringResult(l_attributesValues, CODULinkConstants2000.ATTR_HSS_ASSOSIATED_CU_DESCRIPTION + index, out l_strDesc))
                    {
                        var arParamms = l_strDesc.Split(',');
                        // Field order is fixed: IP, delay, compatibility, speed, Rx, name, status,
                        // VLAN id, VLAN priority and sync seconds. Any extra fields after the
                        // tenth are ignored.
                        if (arParamms.Length >= 10)
                        {
                            // Only the exact string "1" counts as compatible. The status text is
                            // turned back into an enum value by the converter's ConvertBack.
                            var l_hsc = new EthernetHsc
                            {
                                Ip = arParamms[0],
                                Delay = arParamms[1],
                                Compatibility = arParamms[2].Equals("1") ? GlobalResource.Compatible :  GlobalResource.Incompatible,
                                Speed = arParamms[3],
                                Rx = arParamms[4],
                                Name = arParamms[5],
                                Status = (GlobalConsts.HssEthernetSyncStatuses)l_hssStatesConvertor.ConvertBack( arParamms[6], null, null, null),
                                VlanId = arParamms[7],
                                VlanPriority = arParamms[8],
                                SyncSeconds = arParamms[9]
                            };

                            l_hssState.EthernetHSCes.Add(l_hsc);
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
        /// Rebuilds the side's discovery list from the rows named in _hssPtpDiscoveryIndices, which
        /// UpdateHssPreDiscovery fills. Each row must split into at least 11 comma-separated
        /// fields. Role, support, protocol, sync status and pulse type are mapped back to enums by
        /// their converters. Shorter rows are logged together with the raw string and then left
        /// out.
        /// </summary>
        private void UpdateHssDiscoveryData(GlobalConsts.eCommunityType communityType)
        {
            try
            {
                String discItemStr;
                var isLocal = communityType == GlobalConsts.eCommunityType.LocalCommunity;
                var attributesValues = isLocal ? m_localAttributesValues : m_remoteAttributesValues;
                var hssState = isLocal ? m_localHSSState : m_remoteHSSState;
                hssState.HssDiscoveryData.Clear();
                HssRfpConverter hssExtPulseTypesConvertor = new HssRfpConverter();
                HssOpStatesConverter hssOperatingStatesConvertor = new HssOpStatesConverter();
                HssProtocolsConverter hssSyncProtocolsConvertor = new HssProtocolsConverter();
                HssEthernetSyncStatesConvertor hssEthernetSyncStatesConvertor = new HssEthernetSyncStatesConvertor();

                foreach (var index in _hssPtpDiscoveryIndices)
                {
                    if (RetrieveStringResult(attributesValues, CODULinkConstants2000.ATTR_HSS_DISCOVER_DESCRIPTION + index, out discItemStr))
                    {
                        // Split keeps empty fields, so "a,,b" still counts as three fields and the
                        // position of each value is kept.
                        var discTableRow = discItemStr.Split(',');

                        if (discTableRow.Length >= 11)
                        {
                            var discItem = new HssDiscoveryItem
                                               {
                                                   Domain = discTableRow[0],
                                                   IpAddress = discTableRow[1],
                                                   HssRole = (GlobalConsts.eHSSOperatingStates)hssOperatingStatesConvertor.ConvertBack(discTableRow[2], null, null, null),
                                                   HssSupport = (GlobalConsts.HssSyncProtocols)hssSyncProtocolsConvertor.ConvertBack(discTableRow[3], null, null, null),
                                                   SyncProto = (GlobalConsts.HssSyncProtocols)hssSyncProtocolsConvertor.ConvertBack(discTableRow[4], null, null, null),
                                                   SyncStatus = (GlobalConsts.HssEthernetSyncStatuses)hssEthernetSyncStatesConvertor.ConvertBack(discTableRow[5], null, null, null),
                                                   Location = discTableRow[6],
                                                   RfpType = (GlobalConsts.eHSSExtPulseTypes)hssExtPulseTypesConvertor.ConvertBack(discTableRow[7],null,null,null),
                                                   VlanId = discTableRow[8],
                                                   VlanPriority = discTableRow[9],
                                                   DeviceName = discTableRow[10]
                                               };

                            hssState.HssDiscoveryData.Add(discItem);
                        }
                        else
                        {
                            // 11 is the number of fields the item initializer above reads.
                            var msg = string.Format("ERROR :: Incorrect Discovery table length received, should be {0}({1}).", 11, discItemStr);
                            GlobalMethods.Log(msg, true);
                            ErrorLogger.addToLog(msg, "CODULinkManager2000::UpdateHssDiscoveryData");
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
        /// Reads how many units were discovered. If the value cannot be retrieved, it logs and
        /// returns without touching the existing discovery data. Otherwise it clears the data and
        /// stores the count, and for a positive count it rebuilds the index list "1".."n" and
        /// passes the GetHssRemoteDiscoveryTable stage to SetRepairItem.
        /// </summary>
        private void UpdateHssPreDiscovery(GlobalConsts.eCommunityType communityType)
        {
            try
            {
                var attributesValues = communityType == GlobalConsts.eCommunityType.LocalCommunity ? m_localAttributesValues : m_remoteAttributesValues;
                int disNum;
                if (!RetrieveIntResult(attributesValues, CODULinkConstants2000.ATTR_HSS_DISCOVERED_ODUS_NUM, out disNum))
                {
                    var msg = string.Format("MIB value can not be received ({0})", CODULinkConstants2000.ATTR_HSS_DISCOVERED_ODUS_NUM);
                    GlobalMethods.Log(msg, true);
                    ErrorLogger.addToLog(msg, "CODULinkManager2000::UpdateHssPreDiscovery");
                    return;
                }

                var hssState = communityType == GlobalConsts.eCommunityType.LocalCommunity ? m_localHSSState : m_remoteHSSState;
                hssState.HssDiscoveryData.Clear();
                hssState.NumberOfDiscoveryDevices = disNum;

                // With a count of 0 the method returns before the index list is rebuilt and before
                // SetRepairItem is called.
                if (disNum == 0)
                    return;
                _hssPtpDiscoveryIndices.Clear();
                for (int i = 1; i <= disNum; i++)
                {
                    _hssPtpDiscoveryIndices.Add(i.ToString());
                }
                SetRepairItem(GlobalConsts.eQueryStages.GetHssRemoteDiscoveryTable, communityType == GlobalConsts.eCommunityType.LocalCommunity);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Copies the VLAN tagging egress and ingress mode strings into the side's tagging object,
        /// but only when that object exists and reports Supported. When the site reports ODU VLAN
        /// support, it also creates a new ODU port VLAN object for the side and sets its egress
        /// mode. It expects UpdateSiteConfigData to have created the side's site configuration
        /// already. If it has not, the null access is caught and logged.
        /// </summary>
        private void UpdateVLANForEHssData(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                CVLANTaggingData l_vlanConfig = null;
                Hashtable l_attributesValues = null;

                CSiteConfiguration l_site = null;
                COduPortVlanConfig l_oduVlanConfig = null;

                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    l_site = m_localSiteConfig;
                    l_attributesValues = m_localAttributesValues;

                    if (m_localVLANTagging != null && m_localVLANTagging.Supported)
                        l_vlanConfig = m_localVLANTagging;
                    if (l_site.OduVlanSupported)
                    {
                        // A new object replaces the previous one on every call. If the egress
                        // attribute is missing, the side is left with an object holding default
                        // values.
                        l_oduVlanConfig = new COduPortVlanConfig();
                        _oduVlanConfigLocal = l_oduVlanConfig;
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                {
                    l_site = m_remoteSiteConfig;
                    l_attributesValues = m_remoteAttributesValues;

                    if (m_remoteVLANTagging != null && m_remoteVLANTagging.Supported)
                        l_vlanConfig = m_remoteVLANTagging;
                    if (l_site.OduVlanSupported)
                    {
                        l_oduVlanConfig = new COduPortVlanConfig();
                        _oduVlanConfigRemote = l_oduVlanConfig;
                    }
                }

                if (l_attributesValues != null && l_vlanConfig != null)
                {
                    if (l_attributesValues.Contains(CODULinkConstants.ATTR_VLAN_TAGGING_EGRESS_MODE))
                    {
                        l_vlanConfig.EgressModes = l_attributesValues[CODULinkConstants.ATTR_VLAN_TAGGING_EGRESS_MODE].ToString();
                    }

                    if (l_attributesValues.Contains(CODULinkConstants.ATTR_VLAN_TAGGING_INGRESS_MODE))
                    {
                        l_vlanConfig.IngressModes = l_attributesValues[CODULinkConstants.ATTR_VLAN_TAGGING_INGRESS_MODE].ToString();
                    }
                }

                int eOduVlanEgressMode;
                // The egress mode is written only when the key exists and its value parses. The
                // number is cast to the enum without a range check.
                if (l_attributesValues != null && l_oduVlanConfig != null &&
                    l_attributesValues.Contains(CODULinkConstants2000.ATTR_ODU_PORT_VLAN_EGRESS_MODE) &&
                    Int32.TryParse(l_attributesValues[CODULinkConstants2000.ATTR_ODU_PORT_VLAN_EGRESS_MODE].ToString(), out eOduVlanEgressMode))
                {
                    l_oduVlanConfig.EgressModeConfig = (GlobalConsts.eOduVlanEgressMode)eOduVlanEgressMode;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Returns null if the stored product ID is not a CProductID2000, so callers must check for
        /// null.
        /// </summary>
        internal CProductID2000 GetProductId(bool isLocal)
        {
            // A 1000-series link (CODULinkManager1000) holds a CProductID1000: null then.
            if (!isLocal)
                return m_remoteProductIDRef as CProductID2000;
            else
                return m_localProductIDRef as CProductID2000;
        }

        internal override System.Collections.Generic.Dictionary<int, CTDMBackupState> TDMBackupStates
        {
            get { throw new Exception("The method or operation is not implemented in RENRELOR2000."); }
        }

        /// <summary>
        /// Returns the position of the first set entry in the BitArray built from m_activeTrunks.
        /// It returns -1 when no trunk is active, when the value is zero or less, or when the
        /// conversion throws.
        /// </summary>
        private int getCurrentDropIndex()
        {
            try
            {
                if (m_activeTrunks > 0)
                {
                    BitArray bits = GlobalMethods.convertIntToBitArray(m_activeTrunks);
                    for (int i = 0; i < bits.Count; i++)
                        if (bits[i])
                            return i;
                }
                return -1;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return -1;
            }
        }

        /// <summary>
        /// Creates the TX clock table with room for 16 trunks when it does not exist yet, so the
        /// base update always has a table to fill. The same table serves both sides.
        /// </summary>
        protected override void UpdateTXClockTable(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (m_TXClockTable == null)
                    m_TXClockTable = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates>(16);
                base.UpdateTXClockTable(p_communityType);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        internal override int get_CapacityDirection(bool p_isLocal)
        {
            throw new Exception("The method or operation is not implemented in RENRELOR2000.");
        }

        /// <summary>
        /// Makes sure the loopback table for the chosen side exists, with capacity 16, before the
        /// base class fills it. A community type that is neither local nor remote creates nothing
        /// but still calls the base method.
        /// </summary>
        protected override void UpdateLoopbackTable(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    if (m_localLoopbackTable == null)
                        m_localLoopbackTable = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback>(16);
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                {
                    if (m_remoteLoopbackTable == null)
                        m_remoteLoopbackTable = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback>(16);
                }
                base.UpdateLoopbackTable(p_communityType);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads the TDM line interface and line impedance for the chosen side. Each is cast to its
        /// enum only when the key is present and holds a number, so a missing value keeps the
        /// previous setting.
        /// </summary>
        private void UpdateLineParams(GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                if (p_communityType == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    if (m_localAttributesValues.Contains(CODULinkConstants2000.ATTR_IDU_TDMLINECONFIGURATION) && GlobalMethods.IsNumeric(m_localAttributesValues[CODULinkConstants2000.ATTR_IDU_TDMLINECONFIGURATION]))
                    {
                        m_localLineInterface = (BLConsts.eLineInterface)Convert.ToInt32((m_localAttributesValues[CODULinkConstants2000.ATTR_IDU_TDMLINECONFIGURATION]));
                    }

                    if (m_localAttributesValues.Contains(CODULinkConstants2000.ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION) && GlobalMethods.IsNumeric(m_localAttributesValues[CODULinkConstants2000.ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION]))
                    {
                        m_localLineImpedance = (BLConsts.eLineImpedance)Convert.ToInt32(m_localAttributesValues[CODULinkConstants2000.ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION]);
                    }
                }
                else if (p_communityType == GlobalConsts.eCommunityType.RemoteCommunity)
                {
                    if (m_remoteAttributesValues.Contains(CODULinkConstants2000.ATTR_IDU_TDMLINECONFIGURATION) && GlobalMethods.IsNumeric(m_remoteAttributesValues[CODULinkConstants2000.ATTR_IDU_TDMLINECONFIGURATION]))
                    {
                        m_remoteLineInterface = (BLConsts.eLineInterface)Convert.ToInt32((m_remoteAttributesValues[CODULinkConstants2000.ATTR_IDU_TDMLINECONFIGURATION]));
                    }

                    if (m_remoteAttributesValues.Contains(CODULinkConstants2000.ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION) && GlobalMethods.IsNumeric(m_remoteAttributesValues[CODULinkConstants2000.ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION]))
                    {
                        m_remoteLineImpedance = (BLConsts.eLineImpedance)Convert.ToInt32(m_remoteAttributesValues[CODULinkConstants2000.ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION]);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Returns the local or remote spectrum analysis object as stored, which may be null if it
        /// has not been filled.
        /// </summary>
        internal override CSpectrumAnalysis get_SpectrumAnalysis(bool p_isLocal)
        {
            if (p_isLocal)
                return m_localSpectrumAnalysis;
            else
                return m_remoteSpectrumAnalysis;
        }

        /// <summary>
        /// Returns the stored list itself rather than a copy, so changes made by the caller affect
        /// this manager's data.
        /// </summary>
        internal override List<double> RemaingRates(bool p_isLocal)
        {
            if (p_isLocal)
                return m_localRemainingRates;
            else
                return m_remoteRemainingRates;
        }

        /// <summary>
        /// Returns the CRC holder for the side, whose fields UpdateSiteConfigData and
        /// UpdateIduCrcData fill.
        /// </summary>
        internal override CrcDataHolder GetCrcData(bool isLocal)
        {
            if (!isLocal)
                return _remoteCrcDataHolder;
            else
                return _localCrcDataHolder;
        }

        /// <summary>
        /// There is one false-radar object for the whole link. It stays null until
        /// UpdateFalseRadarData runs for the first time.
        /// </summary>
        internal CFalseRadarData GetFalseRadar()
        {
            return _falseRadarData;
        }

        #endregion
    }
}
