/*
 * Turns SNMP results into HSS synchronization lists, switches monitoring queries on and off for
 * configuration pages and RADIUS server types, and drives scheduled actions and chained write
 * requests for a base station. Table rows come from the shared Results store as comma-separated
 * strings and are parsed into lists held in m_hssData. Activation flags live in the shared
 * _queries dictionary, keyed by query stage and then by attribute, and mark which attributes are
 * active for later queries. Scheduler callbacks arrive in ServiceScheduleTimerFired, which runs
 * monitoring, queues query stages through InsertQueryToQueue or removes one-shot actions. Init
 * fills the first-time query stage, registers DeviceDataUpdated for results and queues the first
 * query.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Converters;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALImpl.Classes.Helpers;

namespace WmuxDALImpl
{
    public abstract partial class BtsCommon : CMpDeviceBase, IBts, IHaveAntenna, IRestorable
    {
        #region HSS data update region

        /// <summary>
        /// Rebuilds the associated HSC list from scratch on each call, reading rows by 1-based
        /// index from 1 to NumberOfAssociatedHscs. Each row is a comma-separated string whose
        /// positions map to fixed fields. Rows that are absent from Results or have fewer than 10
        /// fields are skipped without logging, so the list can end up shorter than the reported
        /// count.
        /// </summary>
        private void UpdateHssAssociatedHscsData()
        {
            // Clearing first keeps repeated updates from piling up duplicate entries.
            m_hssData.EthernetHSCes.Clear();
            HssEthernetSyncStatesConvertor syncStatesConvertor = new HssEthernetSyncStatesConvertor();

            for (int i = 1; i <= m_hssData.NumberOfAssociatedHscs; i++)
            {
                string infoStr;
                // The key is the description attribute with the index appended as text; for
                // example, index 3 gives the attribute name followed by "3".
                if (TryExtractStringVal(Results, string.Concat(MibAttributes.HssAssosiatedCUDescription, i), out infoStr))
                {
                    string[] param = infoStr.Split(',');
                    // Ten fields cover positions 0 to 9. Position 10 is never read, and Ipv6 needs
                    // at least 12 fields: a 12-field row sets Ipv6 from param[11], while an
                    // 11-field row leaves it empty.
                    if (param.Length >= 10)
                    {
                        // Compatibility is Compatible only when field 2 is exactly "1"; any other
                        // text, including "0" or " 1", maps to Incompatible. The sync status text
                        // becomes the enum through the converter's ConvertBack, with the unused
                        // converter arguments passed as null.
                        var fedSysHSCe = new EthernetHsc()
                        {
                            Ip = param[0],
                            Delay = param[1],
                            Compatibility = (param[2].Equals("1")) ? GlobalResource.Compatible : GlobalResource.Incompatible,
                            Speed = param[3],
                            Rx = param[4],
                            Name = param[5],
                            Status = (GlobalConsts.HssEthernetSyncStatuses)syncStatesConvertor.ConvertBack(param[6], null, null, null),
                            VlanId = param[7],
                            VlanPriority = param[8],
                            SyncSeconds = param[9],
                            Ipv6 = param.Length > 11 ? param[11] : string.Empty
                        };
                        m_hssData.EthernetHSCes.Add(fedSysHSCe);
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the HSS discovery list from 1-based rows, from 1 up to NumberOfDiscoveredOdus.
        /// Each row needs at least 11 comma-separated fields. Positions 11, 12 and 13 are optional
        /// and default to IsuState.None and empty strings, so rows with fewer columns still parse.
        /// The converters are created once and reused for every row.
        /// </summary>
        private void UpdateHssDiscoveryData()
        {
            m_hssData.HssDiscoveryData.Clear();
            HssRfpConverter hssRfpConverter = new HssRfpConverter();
            HssOpStatesConverter hssOpStates = new HssOpStatesConverter();
            HssProtocolsConverter hssProtocolsConverter = new HssProtocolsConverter();
            HssProtocolsSupportConverter hssProtocolsSupportConverter = new HssProtocolsSupportConverter();
            HssEthernetSyncStatesConvertor syncStatesConvertor = new HssEthernetSyncStatesConvertor();
            var isuStateConverter = new IsuStateConverter();

            for (int i = 1; i <= m_hssData.NumberOfDiscoveredOdus; i++)
            {
                string infoStr;
                if (TryExtractStringVal(Results, string.Concat(MibAttributes.HssDiscoverOduDescription, i), out infoStr))
                {
                    var param = infoStr.Split(',');
                    // An 11-field row fills Domain through DeviceName. A 12-field row adds only
                    // IsuState. A 14-field row also fills Ipv6Address and TcMode.
                    if (param.Length >= 11)
                    {
                        var fedSysTransmitter = new HssDiscoveryItem()
                        {
                            Domain = param[0],
                            IpAddress = param[1],
                            HssRole = (GlobalConsts.eHSSOperatingStates)hssOpStates.ConvertBack(param[2], null, null, null),
                            HssSupport = (GlobalConsts.HssSyncProtocols)hssProtocolsSupportConverter.ConvertBack(param[3], null, null, null),
                            SyncProto = (GlobalConsts.HssSyncProtocols)hssProtocolsConverter.ConvertBack(param[4], null, null, null),
                            SyncStatus = (GlobalConsts.HssEthernetSyncStatuses)syncStatesConvertor.ConvertBack(param[5], null, null, null),
                            Location = param[6],
                            RfpType = (GlobalConsts.eHSSExtPulseTypes)hssRfpConverter.ConvertBack(param[7], null, null, null),
                            VlanId = param[8],
                            VlanPriority = param[9],
                            DeviceName = param[10],
                            IsuState = param.Length > 11 ? (GlobalConsts.IsuState)isuStateConverter.ConvertBack(param[11], null, null, null) : GlobalConsts.IsuState.None,
                            Ipv6Address = param.Length > 12 ? param[12] : string.Empty,
                            TcMode = param.Length > 13 ? param[13] : string.Empty
                        };

                        m_hssData.HssDiscoveryData.Add(fedSysTransmitter);
                    }
                    else
                    {
                        // Unlike the HSC table, short discovery rows are reported to both the
                        // global log and the error logger, with the raw row text included. Rows
                        // missing from Results entirely are still skipped silently.
                        string msg = string.Format("Incorrect Discovery table length received, should be {0}({1}).", 11, infoStr);
                        GlobalMethods.Log(msg, true);
                        ErrorLogger.addToLog(msg, "UpdateHssDiscoveryData", LogLevel.iERROR_LEVEL);
                    }
                }
            }
        }
        
        #endregion

        /// <summary>
        /// Runs the base validation update first, then reads the AES-256 support attribute with "0"
        /// appended. Only the value 2 sets Aes256Supported to true; any other integer sets it
        /// false. If the attribute is absent, the flag keeps its previous value. The cast assumes
        /// _security is a SecurityBts; any exception, a failed cast included, is logged with its
        /// stack trace and not rethrown.
        /// </summary>
        protected override void UpdateBandsValidationList()
        {
            base.UpdateBandsValidationList();
            try
            {
                int aes256SupportedCode;
                if (TryExtractIntVal(Results, MibAttributes.Aes256Supported + "0", out aes256SupportedCode))
                {
                    ((SecurityBts)_security).Aes256Supported = (aes256SupportedCode == 2);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads the conflict status for the given index, with the index appended to the attribute
        /// name, and casts the integer straight to EConflictStates, so device codes must match the
        /// enum's values. A missing attribute yields CR_ERR.
        /// </summary>
        protected override EConflictStates GetConflictState(int index)
        {
            int status;
            if (TryExtractIntVal(Results, MibAttributes.HSSATDDConflictPerCBW + index, out status))
            {
                return (EConflictStates)status;
            }
            return EConflictStates.CR_ERR;
        }
        
        /// <summary>
        /// Marks the second VLAN table attributes and the provider TPID as active in the generic
        /// query stage; the true argument turns activation on rather than off.
        /// </summary>
        protected void AcivateLan2VlanAttributes()
        {
            var tblActivationAttributes = new List<string>()
            {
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
                MibAttributes.Vlan2ProviderTPID
            };

            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.stGeneric, tblActivationAttributes, true);
        }

        /// <summary>
        /// The base handler runs first for every action. This override then acts only on the listed
        /// actions and does nothing more when data is not a SchedulerData.
        /// </summary>
        protected override void ServiceScheduleTimerFired(object data)
        {
            base.ServiceScheduleTimerFired(data);
            var param = data as SchedulerData;

            if (param != null)
                switch (param.ActionName)
                {
                    // This is the action that is removed and re-added with a new interval when
                    // MonitorInterval changes.
                    case BLConsts.eMpScheduleActions.mpMonitor:
                        RunMonitor();
                        break;
                    case BLConsts.eMpScheduleActions.mpFreqParamsMonitor:
                        // Frequency parameters are refreshed only when the station is not
                        // reverting to FDD and has at least one link; the link config indices are
                        // updated for NumberOfLinks before the link config query is requested.
                        if (Status != BLConsts.eBtsStates.bsRevertToFDD && NumberOfLinks > 0)
                        {
                            UpdateLinkConfigIndices(NumberOfLinks);
                            GetUpdatedLinkConfigIfPossible();
                        }
                        break;
                    case BLConsts.eMpScheduleActions.mpMIRAcquisitionData:       // basic broadcast enable support
                        InsertQueryToQueue(GlobalConsts.eQueryStages.stBasicBroadcast, SessionId, GlobalConsts.eBusinessLogicTypes.MPMainBL);
                        // This action is one-shot: after queuing its stage it removes itself from
                        // the scheduler, by Id when one was set and otherwise by action name.
                        if (param.Id == null)
                            m_service.RemoveActionFromScheduler(param.ActionName);
                        else
                            m_service.RemoveActionFromScheduler(param.Id);
                        break;
                    case BLConsts.eMpScheduleActions.mpCPEConfigAcquisitionData:  // cpes mgmt
                        // Data is expected to be a list of strings; data of any other type reaches
                        // UpdateCpeConfigIndicies as null because of the as cast.
                        if (param.Data != null)
                            UpdateCpeConfigIndicies(param.Data as List<string>);
                        InsertQueryToQueue(GlobalConsts.eQueryStages.stMpCpeMgmtGeneric, SessionId, GlobalConsts.eBusinessLogicTypes.MPMainBL);
                        // Same one-shot removal as the basic broadcast case, by Id when present
                        // and otherwise by action name.
                        if (param.Id == null)
                            m_service.RemoveActionFromScheduler(param.ActionName);
                        else
                            m_service.RemoveActionFromScheduler(param.Id);
                        break;
                    case BLConsts.eMpScheduleActions.mpRequestForEnablebroadcast:
                        // Broadcast enabling runs directly on each firing; unlike the acquisition
                        // cases, this action is not removed from the scheduler here.
                        SetBroadCast();
                        break;
                }
        }

        /// <summary>
        /// A request timeout or an invalid MAC security status raises the communication failure
        /// event instead of handing the message to the base handler, so base result processing does
        /// not run for such replies.
        /// </summary>
        protected override void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
            if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.RequestTimeout
                || e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.MacSecurityInvalid)
            {
                SendEvent(BtsEventID.btsevCommunicationFail);
            }
            else
            {
                base.DeviceDataUpdated(sender, e);
            }
        }

        /// <summary>
        /// When MonitorInterval changes, the monitor action is removed and then re-added with the
        /// new interval, so the entry scheduled at the old interval does not stay alongside the new
        /// one. Any other property name is ignored.
        /// </summary>
        private void m_settings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("MonitorInterval"))
            {
                m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.mpMonitor);
                
                // Start Monitor (connection verification ) timer
                m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.mpMonitor), m_settings.MonitorInterval, ServiceScheduleTimerFired);
            }
        }

        
        #region IBts

        /// <summary>
        /// The setter is private, so only this class can assign the list.
        /// </summary>
        public List<RadiusServerCollectionItem> RadiusServerItems { get; private set; }
        /// <summary>
        /// Returns null at this level; the method is virtual, so derived station types can return a
        /// RADIUS object for the requested type.
        /// </summary>
        public virtual IRadiusBase GetRadius(RadiusServerType radiusType)
        {
            return null;
            
        }

        /// <summary>
        /// Switch on RadiusAuthenticationconfig state query
        /// </summary>
        public void StartRadiusConfigMonitor(RadiusServerType radiusType)
        {
            // Each server type maps to its own connectivity attribute in the stMpHaveHeadConfig
            // stage. The flag is set only when that attribute is in the stage and marked
            // Supported, so devices without it are left untouched, and unlisted types do nothing.
            // The stage itself is indexed without a check, so it must already exist in _queries.
            switch (radiusType)
            {
                case RadiusServerType.RadiusServerType:
                    string activationTagAttrib = MibAttributes.RadiusServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib].Activated = true;
                    }
                    break;

                case RadiusServerType.RadiuAcctServerType:
                    string activationTagAttrib1 = MibAttributes.RadiusAccountingServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib1)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib1].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib1].Activated = true;
                    }
                    break;

                case RadiusServerType.UserAuthenticationRadiusServerType:
                    string activationTagAttrib2 = MibAttributes.UserAuthenticationRadiusServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib2)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib2].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib2].Activated = true;
                    }
                    break;

                case RadiusServerType.HBSServicedotXType:
                    string activationTagAttrib3 = MibAttributes.HbsServicedotXRadiusServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib3)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib3].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib3].Activated = true;
                    }
                    break;

                case RadiusServerType.HBSServicedotXAcctType:
                    string activationTagAttrib4= MibAttributes.HbsServicedotXRadiusAccountingServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib4)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib4].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib4].Activated = true;
                    }
                    break;
                
                default:
                    break;
            }
        }



        /// <summary>
        /// Switch off RadiusAuthenticationconfig query
        /// </summary>
        public void StopRadiusConfigMonitor(RadiusServerType radiusType)
        {
            // Clears the Activated flag for the types that have a case here, using the same
            // presence and Supported checks as the start method. Any type without a case falls to
            // default and keeps its flag unchanged.
            switch (radiusType)
            {
                case RadiusServerType.RadiusServerType:
                    string activationTagAttrib = MibAttributes.RadiusServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib].Activated = false;
                    }
                    break;

                case RadiusServerType.UserAuthenticationRadiusServerType:
                    string activationTagAttrib2 = MibAttributes.UserAuthenticationRadiusServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib2)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib2].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib2].Activated = false;
                    }
                    break;

                case RadiusServerType.HBSServicedotXType:
                    string activationTagAttrib3 = MibAttributes.HbsServicedotXRadiusServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib3)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib3].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib3].Activated = false;
                    }
                    break;

                case RadiusServerType.HBSServicedotXAcctType:
                    string activationTagAttrib4 = MibAttributes.HbsServicedotXRadiusAccountingServerConnectivity;
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(activationTagAttrib4)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib4].Supported)
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][activationTagAttrib4].Activated = false;
                    }
                    break;
               
                default:
                    break;
            }

        }
        /// <summary>
        /// Switch on HssConfig state query
        /// </summary>
        public override void StartConfigMonitor(BLConsts.eConfigPages page)
        {
            // The presence of CurrentTxPower in the stage gates each block. TotalTxPower and
            // MaxEIRP are then indexed directly, so they must be in the stage whenever
            // CurrentTxPower is, or a KeyNotFoundException follows. Pages other than the two
            // listed are ignored.
            switch (page)
            {
                case BLConsts.eConfigPages.cpHssConfig:
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(MibAttributes.CurrentTxPower))
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.CurrentTxPower].Activated = true;
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.TotalTxPower].Activated = true;
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.MaxEIRP].Activated = true;
                    }
                    break;

                case BLConsts.eConfigPages.cpSystemEnvConfig:

                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(MibAttributes.CurrentTxPower))
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.CurrentTxPower].Activated = true;
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.TotalTxPower].Activated = true;
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.MaxEIRP].Activated = true;
                        // get BTS real time while update sys env page
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.RealTimeAndDate].Activated = true;
                        // The HSS state attributes are activated only when HSS is supported. The
                        // Ethernet HSS attributes also need both the Ethernet HSS support flag and
                        // hardware that reports Ethernet HSS capability.
                        if (Support.HssSupported)
                        {
                            var activationAttrs = new List<string>()
                            {
                                MibAttributes.HssCurrentState,
                                MibAttributes.HssSyncStatus,
                                MibAttributes.HssPulseStatus,
                            };
                            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.stMpHaveHeadConfig, activationAttrs, true);
                            if (Support.EthHssSupported && m_hssData.IsHssEthSupportedHw)
                            {
                                activationAttrs = new List<string>()
                                {
                                    MibAttributes.HssSyncStatusEthernet,
                                    MibAttributes.HssHsmIpAddress,
                                    MibAttributes.HssDelayToHsm,
                                    MibAttributes.HssAcquisitionSeconds,
                                };
                                _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.stMpHaveHeadConfig, activationAttrs, true);
                            }
                        }

                        // Passes true whenever the WiFi power mode is anything other than off.
                        ActivateWiFiMonitorAttributes(m_ethernet.WiFiPowerMode != WiFiPowerModes.wpmOff);
                    }
                    break;
            }
        }

        /// <summary>
        /// Switch off HssConfig state query
        /// </summary>
        public override void StopConfigMonitor(BLConsts.eConfigPages page)
        {
            // Unlike the start path, each case checks that the stage exists before looking up
            // CurrentTxPower.
            switch (page)
            {
                case BLConsts.eConfigPages.cpHssConfig:
                    if (_queries.ContainsKey(GlobalConsts.eQueryStages.stMpHaveHeadConfig)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(MibAttributes.CurrentTxPower))
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.CurrentTxPower].Activated = false;
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.TotalTxPower].Activated = false;
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.MaxEIRP].Activated = false;
                    }
                    break;

                case BLConsts.eConfigPages.cpSystemEnvConfig:
                    if (_queries.ContainsKey(GlobalConsts.eQueryStages.stMpHaveHeadConfig)
                        && _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(MibAttributes.CurrentTxPower))
                    {
                        // Lists every attribute the start path can turn on for this page and
                        // deactivates them all in one call, whichever of them were actually
                        // activated on this device.
                        var activationAttrs = new List<string>()
                        {
                            MibAttributes.CurrentTxPower,
                            MibAttributes.TotalTxPower,
                            MibAttributes.MaxEIRP,
                            MibAttributes.RealTimeAndDate,
                            MibAttributes.HssCurrentState,
                            MibAttributes.HssSyncStatus,
                            MibAttributes.HssPulseStatus,
                            MibAttributes.HssSyncStatusEthernet,
                            MibAttributes.HssHsmIpAddress,
                            MibAttributes.HssDelayToHsm,
                            MibAttributes.HssAcquisitionSeconds
                        };
                        _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.stMpHaveHeadConfig, activationAttrs, false);
                        // WiFi monitoring is passed false here whatever the current power mode is.
                        ActivateWiFiMonitorAttributes(false);
                    }

                    // turn off radius config activation after applying
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(MibAttributes.RadiusServerConnectivity))
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.RadiusServerConnectivity].Activated = false;
                    }

                    // turn off radius config activation after applying
                    if (_queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig].ContainsKey(MibAttributes.UserAuthenticationRadiusServerConnectivity))
                    {
                        _queries[GlobalConsts.eQueryStages.stMpHaveHeadConfig][MibAttributes.UserAuthenticationRadiusServerConnectivity].Activated = false;
                    }
                    break;
            }
        }

        /// <summary>
        /// Returns without writing when the model or the indexes are null, or when the index list
        /// is empty. A model can implement several of these interfaces, and each matching setter
        /// runs, in the order VLAN, QoS, Ethernet CPE. All of them go through one SetConfigHelper
        /// bound to this station.
        /// </summary>
        public override void SetModelParameters(IModel newModelParameters, List<int> mibIndexes)
        {
            if (newModelParameters == null || mibIndexes == null || mibIndexes.Count == 0)
                return;

            var setHelper = new SetConfigHelper(this);

            if (newModelParameters is IVlanConfig)
            {
                setHelper.SetVlanParameters(newModelParameters as IVlanConfig, mibIndexes);
            }

            if (newModelParameters is IQosCpeData)
            {
                setHelper.SetCpeQosParameters(newModelParameters as IQosCpeData, mibIndexes);
            }


            if (newModelParameters is IEthernetCpe)
            {
                setHelper.SetCpeMirParameters(newModelParameters as IEthernetCpe, mibIndexes);
                // Filtering values are written only when the device supports PPPoE and DHCP
                // filtering.
                if (Support.PppoeAndDhcpFilteringSupported)
                {
                    setHelper.SetCpeFilteringParameters(newModelParameters as IEthernetCpe, mibIndexes);
                }
            }

        }

        /// <summary>
        /// Writes a level in three stages, each started from the completion of the previous write
        /// request: Ethernet CPE settings (plus the desired rate index when BSA mode is
        /// unsupported), then QoS, then VLAN, and finally the callback. The results handed to each
        /// completion are not inspected, so every later stage runs whatever the previous write
        /// returned. An exception in the first stage or in the QoS stage is logged and the callback
        /// is still invoked, so the caller is not left waiting.
        /// </summary>
        public void SetLevelData(ILevelSettings levelSettings, List<int> newCpes, Action callback)
        {
            try
            {
                // Set cpe cfg parameters
                SetModelParameters(levelSettings.EthernetData, newCpes);
                if (!Support.BsaModeSupported)
                {
                    SetAttributeData(MibAttributes.CpeDesiredRateIndex, levelSettings.RateIndex, newCpes);
                }
                SetDataRequest(BLConsts.eMPBLInterrupts.mpblAnyWriteAttrRequest, mirResult =>
                {
                    // Set QOS configuration parameters
                    try
                    {
                        SetModelParameters(levelSettings.QosData, newCpes);
                    }
                    catch (Exception ex)
                    {
                        // Returning here skips the QoS and VLAN writes after the callback has
                        // signalled completion.
                        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                        callback.Invoke();
                        return;
                    }

                    // The VLAN stage starts only after the QoS write request completes.
                    SetDataRequest(BLConsts.eMPBLInterrupts.mpblAnyWriteAttrRequest, qosResult =>
                    {
                        // Send VLAN configuration parameters
                        SetModelParameters(levelSettings.VlanData, newCpes);

                        SetDataRequest(BLConsts.eMPBLInterrupts.mpblAnyWriteAttrRequest, vlanResult =>
                        {
                            callback.Invoke();
                        });
                    });
                });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                callback.Invoke();
            }
        }
        
        /// <summary>
        /// Get updated link config from bts.
        /// </summary>
        public void GetUpdatedLinkConfigIfPossible()
        {
            // A link config query is queued only while the waiting counter is 5 or less, but the
            // counter rises on every call. For example, at 5 the query is queued and the count
            // becomes 6; the next call queues nothing and the count becomes 7.
            if (_waitingLinkConfigQueriesCount <= 5)
            {
                GlobalMethods.Log("Adding linksconfig query", false);
                InsertQueryToQueue(GlobalConsts.eQueryStages.stMpToBtsDiffParams, SessionId, GlobalConsts.eBusinessLogicTypes.MPMainBL);
            }

            _waitingLinkConfigQueriesCount++;
            GlobalMethods.Log("GetUpdatedLinkConfigIfPossible : _waitingLinkConfigQueriesCount is " + _waitingLinkConfigQueriesCount , false);
        }
        #endregion IBts

        /// <summary>
        /// Fills the first-time query stage for this device type. It then registers
        /// DeviceDataUpdated for results, using the proxy address when WithProxy is set and the
        /// device address otherwise, and only then queues the first-time stage. Because
        /// registration comes before queuing, the handler is already in place when a reply to that
        /// stage arrives.
        /// </summary>
        public void Init()
        {
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.stFirstTime, _mibDeviceType, 0);

            string IpAddress = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;
            m_service.ResultsRegistration(Results, IpAddress, "0", DeviceDataUpdated);

            // запускаем цепочку запросов
            InsertQueryToQueue(GlobalConsts.eQueryStages.stFirstTime, SessionId, GlobalConsts.eBusinessLogicTypes.MPMainBL);

            /* our 4100s have limited support for SNMPv3. this means that sometimes after a long connection we need to re-discover the agent
             * so le'ts register a timer to do so.
             * we're doing it, because these boards had moved to production despite the fact that it's no put out of beta */
            if (m_settings.ConnectionType == GlobalConsts.eConnectionTypes.ctV3)
            {
                // Only SNMPv3 connections get this rediscovery action; the interval passed is 35 *
                // 1000, that is 35000, and ServiceScheduleTimerFired is the callback.
                m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.mpAgentIdRediscovery), 35 * 1000, ServiceScheduleTimerFired);
            }
        }

        /// <summary>
        /// Queues the registered CPE configuration stage on the main business logic for the current
        /// session.
        /// </summary>
        internal void RetrieveRegisterCpeConfigData()
        {
            InsertQueryToQueue(GlobalConsts.eQueryStages.stMpCpeRegsiterConfig, SessionId, GlobalConsts.eBusinessLogicTypes.MPMainBL);
        }

        /// <summary>
        /// Read-only access to _igmp; there is no setter.
        /// </summary>
        public IIgmp Igmp
        {
            get { return _igmp; }
        }

        /// <summary>
        /// Read-only; _radiusAuthenticationDotx has no setter here, so it can only be assigned from
        /// within the class.
        /// </summary>
        public IRadiusBase RadiusAuthenticationDotx
        {
            get { return _radiusAuthenticationDotx; }
        }
    }
}
