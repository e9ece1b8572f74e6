/*
 * Translates business-logic interrupts for a base unit into queued query stages, then reads the
 * returned values back into the unit's model objects. GetDataRequestSwitch picks the stage to
 * queue for an interrupt and hands a count back through queriesCounter. UpdateIndexSwitch rewrites
 * the row indices of the prepared query templates held in _queries for the same interrupts, so one
 * stage can be read for different rows. UpdateSiteConfigValues runs after the base class's update
 * and copies values from Results into the Ethernet, channel, HSS, security, RADIUS and IGMP
 * objects, using AddRadiusServerAddressItem to build the RADIUS address list. In both switches,
 * interrupts that are not listed fall through to the base class.
 */
using System;
using System.CodeDom;
using System.Collections.Generic;
using System.Linq.Expressions;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALImpl.Classes;
using WmuxDALImpl.Classes.Helpers;

namespace WmuxDALImpl
{
    public abstract partial class BtsCommon : CMpDeviceBase, IBts
    {
        /// <summary>
        /// Queues at most one stage per handled interrupt, always under the current SessionId and
        /// the general-configuration business logic, and hands a count back through queriesCounter.
        /// That count is not always the number of stages queued. Most cases report 1 and
        /// BridgeTable can report 0, while Default, SyncThresholdsMo and BandDetails report 2 or
        /// more for a single queued stage.
        /// </summary>
        protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
        {
            switch (type)
            {
                case BLConsts.eMPBLInterrupts.GetRegistrationTimeOut:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0101ConfigCounter, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.SyncSmRegTimeout:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0102SMRegistrationTimeout, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                // The base unit's own LAN (index 1) and air (index 2) performance data.
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonCurrentIndex:
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonCurrentIndex1:
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMon:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0205ThresholdsPerfMonCurrent, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                // As with the current-value group above, the plain, Index and Index1 variants
                // share one stage. UpdateIndexSwitch sets a different row range on that stage for
                // each variant.
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonDayIndex:
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonDayIndex1:
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonDay:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0207ThresholdsPerfMon15MinutesIntervalDay, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                // The 15-minute interval stage follows the same pattern: the three variants differ
                // only in the indices UpdateIndexSwitch writes for them.
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMon15MinutesIntervalIndex:
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMon15MinutesIntervalIndex1:
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMon15Minutes:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0206ThresholdsPerfMon15MinutesInterval, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                // The remote thresholds stage carries six threshold attributes, and
                // UpdateIndexSwitch points all six at one row.
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonRemote:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0209ThresholdsRemotePerfMonThreshold, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.VlanTable:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0402BVlanTableSupported, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.CpeGeoLocationInBts:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0519CpeGeoLocationsInfo, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.HssUpaIp:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0508HssUpaIpTable, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.HssMonitor:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0507HssMonitor, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.HssAssosiatedCU:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0511HssAssosiatedCU, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.HssAssosiatedCUDescriptionIndex:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0510HssAssosiatedCUDescription, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.HssDiscoverOdu:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0509HssDiscoverOdu, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.HssDiscoverOduDescriptionIndex:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0512HssDiscoverOduDescription, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.AutoRealignmentConfigurationTable:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0521AutoRealignmentConfigurationTable, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.ConnectionConf:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.GET_INIT_ESTABLISH_ACTIVATION_VALUES, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                // This case reads only the entry count. The BridgeTable case below uses
                // m_bridgeTableCounter to decide whether any rows are requested.
                case BLConsts.eMPBLInterrupts.BridgeTableEntriesCounter:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.GET_BRIDGE_TABLE_COUNTER, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.BridgeTable:
                    // An empty table has no rows to read: nothing is queued and the caller is not kept waiting.
                    if (m_bridgeTableCounter > 0)
                    {
                        InsertQueryToQueue(GlobalConsts.eQueryStages.GET_BRIDGE_TABLE_DATA, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                        queriesCounter = 1;
                    }
                    else
                    {
                        queriesCounter = 0;
                    }
                    break;
                case BLConsts.eMPBLInterrupts.Default:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.S0104DefaultValues, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    // Reports 3 when the support object says Link32 is supported and 2 otherwise,
                    // although only S0104DefaultValues is queued here. For example, a unit without
                    // Link32 yields queriesCounter = 2. The cast requires Support to implement
                    // ISupportMp; otherwise it throws InvalidCastException.
                    queriesCounter = ((ISupportMp)Support).Link32Supported ? 3 : 2;
                    break;
                case BLConsts.eMPBLInterrupts.SyncThresholdsMo:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.StMoThresholds, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    // Like Default, this reports a count of 2 for a single queued stage.
                    queriesCounter = 2;
                    break;
                case BLConsts.eMPBLInterrupts.RegionalSettingsRestore:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.ComboBandCfgValidation, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.QosMaxCirDlStatus:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.QosSyncStatus, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                // Change band on a unit with compressed change band (009 AdvancedChangeBandOperationService):
                // the compressed band list, then the bands' details.
                case BLConsts.eMPBLInterrupts.BandDetails:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.GET_CHANGE_BAND_INDEXES_LIST, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 2;
                    break;
                case BLConsts.eMPBLInterrupts.QosStatusComplete:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.ReadComplete, SessionId, GlobalConsts.eBusinessLogicTypes.GeneralConfigurationBL);
                    queriesCounter = 1;
                    break;
                default:
                    // Any interrupt not listed here is left to the base class, which must assign
                    // queriesCounter because it is an out parameter.
                    base.GetDataRequestSwitch(type, out queriesCounter);
                    break;
            }
        }

        /// <summary>
        /// Rewrites the Indices of attributes inside the query templates stored in _queries, keyed
        /// first by stage and then by MIB attribute name. Most cases first check that _queries
        /// exists and holds the stage, and do nothing otherwise, so a call for a stage that was
        /// never prepared has no effect. The index argument is ignored by the fixed-row
        /// Index/Index1 cases and the two HSS description cases.
        /// </summary>
        protected override void UpdateIndexSwitch(BLConsts.eMPBLInterrupts type, int index)
        {
            switch (type)
            {
                // Index variants address row 1 and Index1 variants address row 2. The day table is
                // always built with 30 as the second argument.
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonDayIndex:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0207ThresholdsPerfMon15MinutesIntervalDay))
                    {
                        _queries[GlobalConsts.eQueryStages.S0207ThresholdsPerfMon15MinutesIntervalDay][MibAttributes.PerfMonDay].Indices = CreateIndexesList(1, 30);
                    }
                    break;
                // The 15-minute table uses 96 as the second argument, where the day table uses 30.
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMon15MinutesIntervalIndex:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0206ThresholdsPerfMon15MinutesInterval))
                    {
                        _queries[GlobalConsts.eQueryStages.S0206ThresholdsPerfMon15MinutesInterval][MibAttributes.PerfMonInterval].Indices = CreateIndexesList(1, 96);
                    }
                    break;
                // The current-value table takes a single row string rather than a built range.
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonCurrentIndex:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0205ThresholdsPerfMonCurrent))
                    {
                        _queries[GlobalConsts.eQueryStages.S0205ThresholdsPerfMonCurrent][MibAttributes.PerfMonCurrent].Indices = new List<string> { "1" };
                    }
                    break;
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonDayIndex1:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0207ThresholdsPerfMon15MinutesIntervalDay))
                    {
                        _queries[GlobalConsts.eQueryStages.S0207ThresholdsPerfMon15MinutesIntervalDay][MibAttributes.PerfMonDay].Indices = CreateIndexesList(2, 30);
                    }
                    break;
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMon15MinutesIntervalIndex1:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0206ThresholdsPerfMon15MinutesInterval))
                    {
                        _queries[GlobalConsts.eQueryStages.S0206ThresholdsPerfMon15MinutesInterval][MibAttributes.PerfMonInterval].Indices = CreateIndexesList(2, 96);
                    }
                    break;
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonCurrentIndex1:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0205ThresholdsPerfMonCurrent))
                    {
                        _queries[GlobalConsts.eQueryStages.S0205ThresholdsPerfMonCurrent][MibAttributes.PerfMonCurrent].Indices = new List<string> { "2" };
                    }
                    break;
                // Here the caller's index is offset by 100 before use, so index 3 addresses 103.
                // The second argument stays 96, as in the fixed-row cases.
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMon15Minutes:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0206ThresholdsPerfMon15MinutesInterval))
                    {
                        _queries[GlobalConsts.eQueryStages.S0206ThresholdsPerfMon15MinutesInterval][MibAttributes.PerfMonInterval].Indices = CreateIndexesList(100 + index, 96);
                    }
                    break;
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonDay:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0207ThresholdsPerfMon15MinutesIntervalDay))
                    {
                        _queries[GlobalConsts.eQueryStages.S0207ThresholdsPerfMon15MinutesIntervalDay][MibAttributes.PerfMonDay].Indices = CreateIndexesList(100 + index, 30);
                    }
                    break;
                // The same 100 offset applies here, so index 1 gives the single row string "101".
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMon:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0205ThresholdsPerfMonCurrent))
                    {
                        _queries[GlobalConsts.eQueryStages.S0205ThresholdsPerfMonCurrent][MibAttributes.PerfMonCurrent].Indices = new List<string> { (100 + index).ToString() };
                    }
                    break;
                case BLConsts.eMPBLInterrupts.ThresholdsPerfMonRemote:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0209ThresholdsRemotePerfMonThreshold))
                    {
                        // One list object is shared by all six remote threshold attributes, so
                        // they all read the same row. For example, index 2 gives "102" for each of
                        // them.
                        List<string> list = new List<string> { (100 + index).ToString() };
                        _queries[GlobalConsts.eQueryStages.S0209ThresholdsRemotePerfMonThreshold][MibAttributes.PerfMonTxThreshRemote].Indices = list;
                        _queries[GlobalConsts.eQueryStages.S0209ThresholdsRemotePerfMonThreshold][MibAttributes.PerfMonRxThresh1Remote].Indices = list;
                        _queries[GlobalConsts.eQueryStages.S0209ThresholdsRemotePerfMonThreshold][MibAttributes.PerfMonRxThresh2Remote].Indices = list;
                        _queries[GlobalConsts.eQueryStages.S0209ThresholdsRemotePerfMonThreshold][MibAttributes.PerfMonBBERThreshRemote].Indices = list;
                        _queries[GlobalConsts.eQueryStages.S0209ThresholdsRemotePerfMonThreshold][MibAttributes.PerfMonEthCapacityThreshKbpsRemote].Indices = list;
                        _queries[GlobalConsts.eQueryStages.S0209ThresholdsRemotePerfMonThreshold][MibAttributes.PerfMonHighTrafficThreshKbpsRemote].Indices = list;
                    }
                    break;
                case BLConsts.eMPBLInterrupts.VlanTable:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0402BVlanTableSupported))
                    {
                        // The same row string is applied to 22 attributes covering both VLAN
                        // tables through _queriesHelper, so the first and second VLAN tables are
                        // always read at the same row. Unlike the threshold cases, the index is
                        // used without an offset.
                        List<string> newValue = new List<string> { index.ToString() };
                        List<string> attrs = new List<string>
                        {
                            MibAttributes.VlanTableTag,
                            MibAttributes.VlanTabelPriority,
                            MibAttributes.VlanTblMajorMode, 
                            MibAttributes.VlanTblEgressMode,
                            MibAttributes.VlanTblIngressMode,
                            MibAttributes.VlanTblEgressFilter1,
                            MibAttributes.VlanTblEgressFilter2,
                            MibAttributes.VlanTblEgressFilter3,
                            MibAttributes.VlanTblEgressFilter4,
                            MibAttributes.VlanTblUntagFilteredBitmap,
                            MibAttributes.VlanProviderTPID,
                            MibAttributes.Vlan2TableTag,
                            MibAttributes.Vlan2TabelPriority,
                            MibAttributes.Vlan2TblMajorMode, 
                            MibAttributes.Vlan2TblEgressMode,
                            MibAttributes.Vlan2TblIngressMode,
                            MibAttributes.Vlan2TblEgressFilter1,
                            MibAttributes.Vlan2TblEgressFilter2,
                            MibAttributes.Vlan2TblEgressFilter3,
                            MibAttributes.Vlan2TblEgressFilter4,
                            MibAttributes.Vlan2TblUntagFilteredBitmap,
                            MibAttributes.Vlan2ProviderTPID,
                        };
                        _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.S0402BVlanTableSupported, attrs, newValue);
                    }
                    break;
                case BLConsts.eMPBLInterrupts.CpeGeoLocationInBts:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0519CpeGeoLocationsInfo))
                    {
                        // The row is the caller's index as given, with no offset.
                        _queries[GlobalConsts.eQueryStages.S0519CpeGeoLocationsInfo][MibAttributes.CpeGeoLocationInBts].Indices = new List<string> { (index).ToString() };
                    }
                    break;

                // The row counts come from m_hssData, so the HSS association and discovery counts
                // must be filled before these two cases run. These two cases also require _queries
                // to already hold their stage.
                case BLConsts.eMPBLInterrupts.HssAssosiatedCUDescriptionIndex:
                    _queries[GlobalConsts.eQueryStages.S0510HssAssosiatedCUDescription]
                        [MibAttributes.HssAssosiatedCUDescription].Indices =
                        CreateIndexesList(m_hssData.NumberOfAssociatedHscs);
                    break;

                case BLConsts.eMPBLInterrupts.HssDiscoverOduDescriptionIndex:
                    _queries[GlobalConsts.eQueryStages.S0512HssDiscoverOduDescription]
                        [MibAttributes.HssDiscoverOduDescription].Indices =
                        CreateIndexesList(m_hssData.NumberOfDiscoveredOdus);
                    break;

                case BLConsts.eMPBLInterrupts.AutoRealignmentConfigurationTable:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.S0521AutoRealignmentConfigurationTable))
                    {
                        List<string> newValue = new List<string> { (index).ToString() };
                        // The auto-realignment attribute gets the caller's index unchanged, as a
                        // one-element list.
                        _queries[GlobalConsts.eQueryStages.S0521AutoRealignmentConfigurationTable][MibAttributes.AutoRealignmentConfiguration].Indices = newValue;
                    }
                    break;

                // Three combo-band attributes are moved to the caller's row together through
                // _queriesHelper, in the same way as the VLAN case.
                case BLConsts.eMPBLInterrupts.RegionalSettingsRestore:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.ComboBandCfgValidation))
                    {
                        List<string> newValue = new List<string> { (index).ToString() };
                        List<string> attrs = new List<string>
                        {
                            MibAttributes.ComboBandDfsOn,
                            MibAttributes.ComboBandDefaultChannels,
                            MibAttributes.ComboBandDefaultCbw,
                        };
                        _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.ComboBandCfgValidation, attrs, newValue);
                    }
                    break;

                // Interrupts not listed here are passed unchanged to the base class.
                default:
                    base.UpdateIndexSwitch(type, index);
                    break;
            }
        }


        /// <summary>
        /// Builds one entry for RadiusServerItems from values already in Results, for the given
        /// server descriptor and row. The result keys are formed by appending the row number to the
        /// server's MIB names, so index 2 reads server.IpAddrerssMib + "2". The port is kept as a
        /// string and stays empty if it cannot be read.
        /// </summary>
        protected void AddRadiusServerAddressItem(RadiusServerBase server, int index)
        {
            string ip;
            int port;

            string stringIp = string.Empty;
            string stringPort = string.Empty;

            if (TryExtractStringVal(Results, server.IpAddrerssMib + index, out ip))
            {
                stringIp = ip ?? "0.0.0.0";
            }

            if (TryExtractIntVal(Results, server.PortMib + index, out port))
            {
                stringPort = port.ToString();
            }

            // The item carries the address, the port, the row, the server type and the server's
            // MIB names for retries, timeout and secret.
            var item = new RadiusServerCollectionItem(stringIp, stringPort)
                           {
                               Index = index,
                               ServerType = server.ServerType,
                               NumberOfRetriesMib = server.NumberOfRetriesMib,
                               TimeoutMib = server.ServerTimeoutMib,
                               SectretKeyMib = server.SecretMib,
                           };

            item.NumberOfRetriesMib = server.NumberOfRetriesMib;
            item.TimeoutMib = server.ServerTimeoutMib;
            if (stringIp != "0.0.0.0")
            {
                RadiusServerItems.Add(item);
            }
        }

        /// <summary>
        /// Refreshes the model from Results after the base class has done its part, so values set
        /// here override anything the base wrote to the same fields. Every read goes through a Try
        /// call, and the target is assigned only when the read succeeds, so a missing value leaves
        /// the previous one in place. The RADIUS lists are the exception: they are cleared and
        /// fully rebuilt on each call. Single-instance values are looked up with a "0" suffix on
        /// the MIB name, while the RADIUS tables use rows 1 and 2.
        /// </summary>
        protected override void UpdateSiteConfigValues()
        {
            base.UpdateSiteConfigValues();

            int val;
            string str;
            // The plain casts here and below require the shared objects to be the base-unit types
            // (GlobalDataBts, EthernetBts, SecurityBts); any other runtime type throws
            // InvalidCastException.
            var globalData = ((GlobalDataBts)m_globalData);

            if (TryExtractIntVal(Results, MibAttributes.BtsAgingTime + "0", out val))
            {
                ((EthernetBts)m_ethernet).AgingTime = val;
            }

            // High-resolution units use the ChannelManagerBtsHR path and skip the channel-count
            // read. Other units read NumberOfChannels before UpdateCbwList is called. Both
            // branches use an "as" cast, which yields null when the channel manager is of another
            // type.
            if (m_productObj.IsHighResolution)
            {
                UpdateCbwListHR(m_channelMngr as ChannelManagerBtsHR);
            }
            else
            {
                if (TryExtractIntVal(Results, MibAttributes.NumberOfChannels + "0", out val))
                {
                    (m_channelMngr as ChannelManagerBts).NumOfChannels = val;
                }
                UpdateCbwList(m_channelMngr as ChannelManagerBts);
            }

            // The integer is cast straight to the operating-state enum, and an enum cast in C#
            // keeps an unlisted value as it is.
            if (TryExtractIntVal(Results, MibAttributes.HssDesiredState + "0", out val))
            {
                m_hssData.DesiredOperatingState = (GlobalConsts.eHSSOperatingStates)val;
            }

            // HSS monitor data is refreshed only when the support object reports HSS support,
            // whereas the desired state above is read in every case.
            if (Support.HssSupported)
            {
                UpdateHssMonitorData();
            }

            // This runs after both channel-bandwidth branches above have finished.
            UpdateSectorSupportedCbw();

            if (TryExtractStringVal(Results, MibAttributes.TrapCommunity + "0", out str))
            {
                m_settings.TrapCommunity = str;
            }

            // For this flag and the other flags in this method compared with 2, only the value 2
            // sets true. Any other value that is read sets false.
            if (TryExtractIntVal(Results, MibAttributes.Aes256Supported + "0", out val))
            {
                ((SecurityBts)_security).Aes256Supported = (val == 2); //true, false options
            }

            if (TryExtractIntVal(Results, MibAttributes.Aes256Enabled + "0", out val))
            {
                ((SecurityBts)_security).Aes256Enabled = (val == 2); //true, false options
            }

            // The UCBP sharing percentage and the minimum CS length are stored exactly as read,
            // with no range check here.
            if (TryExtractIntVal(Results, MibAttributes.UcbpSharingPercentage + "0", out val))
            {
                _globalDataBts.SharingPercentage = val;
            }

            if (TryExtractIntVal(Results, MibAttributes.UcbpMinCSLength + "0", out val))
            {
                _globalDataBts.MinCSLength = val;
            }

            if (TryExtractIntVal(Results, MibAttributes.HssSupportedSyncProtocol + "0", out val))
            {
                m_hssData.SupportedSyncProto = (GlobalConsts.HssSyncProtocols)val;
            }

            if (TryExtractIntVal(Results, MibAttributes.HssDesiredSyncProtocol + "0", out val))
            {
                m_hssData.DesiredSyncProto = (GlobalConsts.HssSyncProtocols)val;
            }

            // The empty-allowed read accepts an empty string. An empty or null value is stored as
            // GlobalResource.Default instead.
            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.HssDomainId + "0", out str))
            {
                m_hssData.HssDomainId = !string.IsNullOrEmpty(str)
                                            ? str
                                            : GlobalResource.Default;
            }

            // The tag packs the VLAN id and priority as id * 10 + priority. For example, 57 gives
            // HssVlanId 5 and HssVlanPriority 7, and 120 gives id 12 with priority 0.
            if (TryExtractIntVal(Results, MibAttributes.HssEthVlanTag + "0", out val))
            {
                if (val >= 10) // = VLAN of 1 priority 0
                {
                    m_hssData.HssVlanId = (val) / 10;
                    m_hssData.HssVlanPriority = val - (m_hssData.HssVlanId * 10);
                }
                else
                {
                    // Any value below 10, including a negative one, resets both parts to 0.
                    m_hssData.HssVlanPriority = 0;
                    m_hssData.HssVlanId = 0;
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.SingleHsuMode + "0", out val))
            {
                m_globalData.SingleHsuMode = ((SingleHsuMode)val);
            }

            if (TryExtractIntVal(Results, MibAttributes.HssRfpPhase + "0", out val))
            {
                m_hssData.TransmissionPhase = (GlobalConsts.eTxPhase)val;
            }

            if (TryExtractIntVal(Results, MibAttributes.RemoteTrapGenerationMode + "0", out val))
            {
                _globalDataBts.RemoteTrapMode = (val == 2); //Remote trap agent
            }

            if (TryExtractIntVal(Results, MibAttributes.MinTimeBetweenReAlignment + "0", out val))
            {
                m_antenna.MinTimeBetwinReAlignment = val;
            }

            if (TryExtractIntVal(Results, MibAttributes.UserAuthenticationRadiusMode + "0", out val))
            {
                globalData.UserAuthenticationRadiusEnabled = (val == 2);
            }

            // The 802.1X settings are stored on the SecurityBts object. Like the other enum reads,
            // the integer is cast without any range check.
            if (TryExtractIntVal(Results, MibAttributes.HbsServicedotXEnable + "0", out val))
            {
                ((SecurityBts)_security).Authenticator8021X = ((BLConsts.Authenticator8021X)val);
            }

            if (TryExtractIntVal(Results, MibAttributes.HbsServicedotXReAuthenticatePeriod + "0", out val))
            {
                ((SecurityBts)_security).ServicedotXReAuthenticatePeriod = val;
            }
            if (TryExtractIntVal(Results, MibAttributes.HbsServiceRadiusDotXAccountingMode + "0", out val))
            {
                ((SecurityBts)_security).AccountingMode8021x = (val == 2); //True/ False
            }

            if (TryExtractIntVal(Results, MibAttributes.HbsServiceRadiusHsuNasIdentifierConvention + "0", out val))
            {
                ((SecurityBts)_security).NasIdentifier = (BLConsts.NasIdentifierConvention)val;
            }

            // The address list is rebuilt from scratch on each call. The loops below append to it
            // in a fixed order, each for rows 1 and 2: general servers, then accounting servers
            // when enhanced authorization is supported, then 802.1X authentication, then 802.1X
            // accounting, then default authentication servers.
            RadiusServerItems.Clear();

            for (int i = 1; i <= 2; i++)
            {
                // The descriptor supplies the MIB names for this row's address and port. Its first
                // argument is false here and in the accounting loop, and its second follows the
                // RADIUS authentication support flag.
                var server = new RadiusServer(false, ((ISupportMp)Support).RadiusAuthenticationSupported);

                AddRadiusServerAddressItem(server, i);

            }

            if (((ISupportMp)Support).EnhancedRadiusAuthorizationSupported)
            {
                for (int i = 1; i <= 2; i++)
                {
                    var server = new RadiusAccountingServer(false, ((ISupportMp)Support).RadiusAuthenticationSupported);

                    AddRadiusServerAddressItem(server, i);
                }
            }

            // Both 802.1X tables keep every row, configured or not, while RadiusServerItems gets
            // only the rows whose address is set.
            RadiusAuthenticationDotx.Servers.Clear();
            for (int i = 1; i <= 2; i++)
            {
                var server = new RadiusAuthenticationDotxServer { Index = i };

                // A null read becomes 0.0.0.0. A failed read leaves Ip at whatever value the new
                // object starts with.
                if (TryExtractStringVal(Results, MibAttributes.HbsServicedotXRadiusServerIPAddr + i, out str))
                {
                    server.Ip = str ?? "0.0.0.0";
                }

                if (TryExtractIntVal(Results, MibAttributes.HbsServicedotXRadiusServerPort + i, out val))
                {
                    server.Port = val;
                }

                if (TryExtractStringVal(Results, MibAttributes.HbsServicedotXRadiusServerSecret + i, out str))
                {
                    server.Secret = str;
                }

                if (TryExtractIntVal(Results, MibAttributes.HbsServicedotXRadiusServerAccountingPort + i, out val))
                {
                    server.AccountingPort = val;
                }

                RadiusAuthenticationDotx.Servers.Add(server);

                if (server.Ip != "0.0.0.0")
                {
                    AddRadiusServerAddressItem(server, i);
                }
            }

            RadiusAuthenticationDotx.AccountingServers.Clear();
            for (int i = 1; i <= 2; i++)
            {
                // The accounting table reads the address, port and secret for each row, with no
                // separate accounting port.
                var server = new RadiusAccountingServerDotx { Index = i };

                if (TryExtractStringVal(Results, MibAttributes.HbsServicedotXRadiusAccountingServerIpAddr + i, out str))
                {
                    server.Ip = str ?? "0.0.0.0";
                }

                if (TryExtractIntVal(Results, MibAttributes.HbsServicedotXRadiusAccountingServerPort + i, out val))
                {
                    server.Port = val;
                }

                if (TryExtractStringVal(Results, MibAttributes.HbsServicedotXRadiusAccountingServerSecret + i, out str))
                {
                    server.Secret = str;
                }

                RadiusAuthenticationDotx.AccountingServers.Add(server);

                if (server.Ip != "0.0.0.0")
                {
                    AddRadiusServerAddressItem(server, i);
                }
            }

            // Default Authentication Server
            for (int i = 1; i <= 2; i++)
            {
                // Default authentication servers are not filtered beforehand, so the check inside
                // AddRadiusServerAddressItem is the only filter for these rows.
                var server = new RadiusAuthenticationServer { Index = i };
                AddRadiusServerAddressItem(server, i);
            }


            // IGMP snooping values are read only on units whose support object reports IGMP
            // support; otherwise _igmp keeps its previous values.
            if (((ISupportMp)Support).IgmpSupported)
            {
                if (TryExtractIntVal(Results, MibAttributes.IGMPSnoopingEnable + "0", out val))
                {
                    _igmp.SnoopingEnable = ((BLConsts.IGMPSnoopingMode)val);
                }

                if (TryExtractIntVal(Results, MibAttributes.IGMPSnoopingRobustnesVariable + "0", out val))
                {
                    _igmp.RobustnessVariable = val;
                }

                if (TryExtractIntVal(Results, MibAttributes.IGMPVlanId + "0", out val))
                {
                    _igmp.VlanId = val;
                }

            }

            // This value is read regardless of the RADIUS and IGMP blocks above and is stored on
            // the GlobalDataBts reference cast at the start of the method.
            if (TryExtractIntVal(Results, MibAttributes.HbsAirSecuredSyncType + "0", out val))
            {
                globalData.SecuritySyncType = (GlobalConsts.SecuritySyncTypes)val;
            }
        }
    }
}
