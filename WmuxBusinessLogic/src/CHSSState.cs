/*
 * Holds one HSS unit's synchronization state as read from the device. UpdateData maps raw ints
 * onto enums, turning numbers an enum does not define into HSS_SNMP_DATA_UNKNOWN, and tells the
 * caller through a ref flag whether any tracked value changed. Ethernet-sync fields arrive through
 * UpdateHssOverTheEthData and the internal setters. RFP lookups use RFPTableList or a table passed
 * in, and BuildCommonRfpTable can merge the tables from two sides. The converters created in the
 * constructor back the DisplayValue properties, and the discovery and HSC lists feed the master
 * filter and the StringBuilder table writers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Diagnostics;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Converters;


namespace WmuxBusinessLogic
{
    public class CHSSState
    {
        /// <summary>
        /// Converters shared by the DisplayValue properties. Each is created once in the
        /// constructor, after UpdateData has already run.
        /// </summary>
        private readonly HssPulsesDirectionStatConvertor _extPulsesDetectionConverter;
        private readonly HssSyncStatusConvertor _hssSyncStatusConverter;
        private readonly HssOpStatesConverter _hssOpStatesConverter;
        private readonly HssEthernetSyncStatesConvertor _hssEthernetSyncStatConvertor;

        /// <summary>
        /// UpdateData runs first and compares against the default zero enum values. The result is
        /// not used, because dataChanged is seeded true. Only after that are the converters and the
        /// empty discovery and HSC lists created, so an exception in this block leaves them
        /// unassigned.
        /// </summary>
        public CHSSState(int p_currentOperState, int p_desiredOperState, int p_synchStatus, int p_extPulsesDetectionStatus, int p_extPulseType, int p_desiredRfpValue)
        {
            try
            {
                Boolean dataChanged = true;
                UpdateData(p_currentOperState, p_desiredOperState, p_synchStatus, p_extPulsesDetectionStatus, p_extPulseType, p_desiredRfpValue, ref dataChanged);
                _hssEthernetSyncStatConvertor = new HssEthernetSyncStatesConvertor();
                _extPulsesDetectionConverter = new HssPulsesDirectionStatConvertor();
                _hssSyncStatusConverter = new HssSyncStatusConvertor();
                _hssOpStatesConverter = new HssOpStatesConverter();
                EthernetHSCes = new List<EthernetHsc>();
                HssDiscoveryData = new List<HssDiscoveryItem>();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Uses the one value as both current and desired operating state, 1 as synchronization
        /// status and -1 for the pulse fields. All of them go through the same Enum.IsDefined
        /// mapping in UpdateData.
        /// </summary>
        public CHSSState(Int32 state)
            : this(state, state, 1, -1, -1, -1)
        {
        }

        /// <summary>
        /// Uses the given table, or else RFPTableList. The key is the enum name followed by the
        /// bandwidth digits, so HSS_SNMP_DATA_UNKNOWN with cbw 20 looks up
        /// "HSS_SNMP_DATA_UNKNOWN20". A null or empty table, a missing key or an exception all
        /// return the sentinel below.
        /// </summary>
        public RFPTableValue GetRFPTableValue(GlobalConsts.eHSSExtPulseTypes pulseType, int cbwValue, SortedList<String, RFPTableValue> p_rfpTable = null)
        {
            // Sentinel for "not found": both states are -1 cast to eRFPState, and a new instance
            // is built on each call.
            var empty = new RFPTableValue { TDMState = (GlobalConsts.eRFPState)(-1), EDOState = (GlobalConsts.eRFPState)(-1) };
            try
            {
                SortedList<String, RFPTableValue> tbl = p_rfpTable ?? RFPTableList;
                if (tbl != null && tbl.Count > 0)
                {
                    String key = pulseType.ToString() + cbwValue.ToString();
                    if (tbl.ContainsKey(key))
                    {
                        return tbl[key];
                    }
                }
                return empty;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return empty;
            }
        }

        /// <summary>
        /// Merges the local and remote RFP tables and keeps only the keys present in both. Returns
        /// null when either side is null or empty, or when an exception is logged.
        /// </summary>
        public static SortedList<String, RFPTableValue> BuildCommonRfpTable(SortedList<String, RFPTableValue> localTable, SortedList<String, RFPTableValue> remoteTable)
        {
            try
            {
                // Verify values have been read for both sides
                if (localTable == null || localTable.Count <= 0 || remoteTable == null || remoteTable.Count <= 0)
                    return null;

                // Walking the smaller table is enough, because only shared keys survive. When the
                // counts are equal, the remote table is walked.
                var exhRFPList = localTable.Count >= remoteTable.Count ? remoteTable : localTable;

                // The local count is only an initial capacity; the result can hold fewer entries.
                var maxOfRFPValues = new SortedList<String, RFPTableValue>(localTable.Count);
                foreach (var RFPval in exhRFPList.Keys)
                {
                    if (localTable.ContainsKey(RFPval) && remoteTable.ContainsKey(RFPval))
                    {
                        if (localTable[RFPval].EDOState == remoteTable[RFPval].EDOState && localTable[RFPval].TDMState == remoteTable[RFPval].TDMState)
                        {
                            maxOfRFPValues.Add(RFPval, localTable[RFPval]);
                        }
                        else
                        {
                            // When the states differ, each state independently takes the larger
                            // enum value. For example, local TDM 1 / EDO 3 with remote TDM 2 / EDO
                            // 0 gives TDM 2 / EDO 3.
                            var EDOState = localTable[RFPval].EDOState >= remoteTable[RFPval].EDOState ? localTable[RFPval].EDOState : remoteTable[RFPval].EDOState;
                            var TDMState = localTable[RFPval].TDMState >= remoteTable[RFPval].TDMState ? localTable[RFPval].TDMState : remoteTable[RFPval].TDMState;

                            RFPTableValue newval = new RFPTableValue(TDMState, EDOState);
                            maxOfRFPValues.Add(RFPval, newval);
                        }
                    }
                }

                return maxOfRFPValues;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Stores each raw number as its enum, or HSS_SNMP_DATA_UNKNOWN when the enum does not
        /// define it. Only current operating state, synchronization status, pulse detection status
        /// and pulse type feed the change flag. Desired operating state and desired RFP value are
        /// stored without comparison.
        /// </summary>
        internal void UpdateData(int curOpState, int desiredOpState, int synchStat, int extPulsesDetectStatus, int extPulseType, int desiredRfpValue, ref bool dataChanged)
        {
            try
            {
                // Each comparison has to run before its property is overwritten, since it compares
                // the stored value, cast to int, with the new raw number.
                bool changed = Changed((int)CurrentOperatingState, curOpState);
                CurrentOperatingState = Enum.IsDefined(typeof (GlobalConsts.eHSSOperatingStates), curOpState)
                                            ? (GlobalConsts.eHSSOperatingStates) curOpState
                                            : GlobalConsts.eHSSOperatingStates.HSS_SNMP_DATA_UNKNOWN;

                DesiredOperatingState = Enum.IsDefined(typeof (GlobalConsts.eHSSOperatingStates), desiredOpState)
                                            ? (GlobalConsts.eHSSOperatingStates) desiredOpState
                                            : GlobalConsts.eHSSOperatingStates.HSS_SNMP_DATA_UNKNOWN;

                changed |= Changed((int)SynchronizationStatus, synchStat);
                SynchronizationStatus = Enum.IsDefined(typeof (GlobalConsts.eHSSSynchronizationStatus), synchStat)
                                            ? (GlobalConsts.eHSSSynchronizationStatus) synchStat
                                            : GlobalConsts.eHSSSynchronizationStatus.HSS_SNMP_DATA_UNKNOWN;

                changed |= Changed((int)ExternalPulsesDetectionStatus, extPulsesDetectStatus);
                ExternalPulsesDetectionStatus = Enum.IsDefined(typeof (GlobalConsts.eHSSExtPulsesDetectionStatus), extPulsesDetectStatus)
                                            ? (GlobalConsts.eHSSExtPulsesDetectionStatus) extPulsesDetectStatus
                                            : GlobalConsts.eHSSExtPulsesDetectionStatus.HSS_SNMP_DATA_UNKNOWN;

                changed |= Changed((int)ExternalPulseType, extPulseType);
                ExternalPulseType = Enum.IsDefined(typeof (GlobalConsts.eHSSExtPulseTypes), extPulseType)
                                            ? (GlobalConsts.eHSSExtPulseTypes) extPulseType
                                            : GlobalConsts.eHSSExtPulseTypes.HSS_SNMP_DATA_UNKNOWN;

                DesiredRFPValue = Enum.IsDefined(typeof (GlobalConsts.eHSSExtPulseTypes), desiredRfpValue)
                                            ? (GlobalConsts.eHSSExtPulseTypes) desiredRfpValue
                                            : GlobalConsts.eHSSExtPulseTypes.HSS_SNMP_DATA_UNKNOWN;


                // The flag is only ever raised here and never cleared, so a true passed in stays
                // true.
                dataChanged = changed || dataChanged;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // A failure part-way through counts as a change, because some properties may
                // already hold new values.
                dataChanged = true;
            }
        }

        public const Int32 HSS_RFP_TABLE_MIN_INDEX = 2;
        public const Int32 HSS_RFP_TABLE_MAX_INDEX = 5;
        /// <summary>
        /// Evaluates to 4, for indexes 2 through 5 inclusive.
        /// </summary>
        public const Int32 HSS_RFP_TABLE_PATTERNS_NUM = HSS_RFP_TABLE_MAX_INDEX - HSS_RFP_TABLE_MIN_INDEX + 1;
        public const Int32 HSS_RFP_TABLE_NEW_MAX_INDEX = 6;
        

        /// <summary>
        /// Raises needToUpdate when either the Ethernet sync status or the supported protocol
        /// differs from the stored value, then stores both. The flag is never lowered here.
        /// </summary>
        internal void UpdateHssOverTheEthData(GlobalConsts.HssEthernetSyncStatuses hssSyncStatEth, GlobalConsts.HssSyncProtocols supportedSyncProto, ref Boolean needToUpdate)
        {
            if (HssSyncStatEth != hssSyncStatEth ||
                SupportedSyncProto != supportedSyncProto)
            {
                needToUpdate = true;
            }

            SupportedSyncProto = supportedSyncProto;
            HssSyncStatEth = hssSyncStatEth;
        }

        internal void UpdateRFPTableList(SortedList<String, RFPTableValue> rfpTableList)
        {
            try
            {
                // Stores the reference, not a copy, so later edits to the passed list show up
                // through RFPTableList and GetRFPTableValue.
                RFPTableList = rfpTableList;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private Boolean Changed(int oldValue, int newValue)
        {
            return oldValue != newValue;
        }

        public GlobalConsts.eHSSOperatingStates CurrentOperatingState { get; private set; }

        public GlobalConsts.eHSSOperatingStates DesiredOperatingState { get; set; }

        public GlobalConsts.eHSSSynchronizationStatus SynchronizationStatus { get; private set; }

        public GlobalConsts.eHSSExtPulsesDetectionStatus ExternalPulsesDetectionStatus { get; private set; }

        public GlobalConsts.eHSSExtPulseTypes ExternalPulseType { get; private set; }

        
        public SortedList<String, RFPTableValue> RFPTableList { get; private set; }

        /// <summary>
        /// Returns true only when DistDictionary is set, has the pulse type, that entry has the
        /// bandwidth, and the stored flag is true. A missing level at any point yields false.
        /// </summary>
        public Boolean IsCbwRfpConfigurationAvailable(int cbw, GlobalConsts.eHSSExtPulseTypes rfp)
        {
            bool res = false;
            if (DistDictionary == null)
            {
                return false;
            }
            if (DistDictionary.ContainsKey(rfp) && DistDictionary[rfp].ContainsKey(cbw))
                res = DistDictionary[rfp][cbw];
            return res;
        }

        public List<HsmDevicesInSameDomain> BuildHsmListInSameDomain()
        {
            return new List<HsmDevicesInSameDomain>();
        }
      
        public GlobalConsts.HssSyncProtocols DesiredSyncProto { get; internal set; }

        public GlobalConsts.HssSyncProtocols SupportedSyncProto { get; internal set; }

        public GlobalConsts.HssEthernetSyncStatuses HssSyncStatEth { get; internal set; }

        public GlobalConsts.eHSSExtPulsesDetectionStatus HssExtPulseStatEth { get; internal set; }

        /// <summary>
        /// Written from inside the assembly but readable only within this class, so
        /// IsCbwRfpConfigurationAvailable is how it gets queried.
        /// </summary>
        internal Dictionary<GlobalConsts.eHSSExtPulseTypes, Dictionary<int, bool>> DistDictionary { private get; set; }

        public GlobalConsts.eHSSExtPulseTypes DesiredRFPValue { get; set; }

        public String HssDomainId { get; set; }

        public String EhsmIpAddress { get; set; }

        public int DelayToEhsm { get; set; }

        public int HssVlanId { get; set; }

        public int HssVlanPriority { get; set; }

        public int SyncSeconds { get; set; }

        public List<EthernetHsc> EthernetHSCes { get; internal set; }

        public List<HssDiscoveryItem> HssDiscoveryData { get; private set; }

        /// <summary>
        /// Builds a new list on every read, holding the discovery items whose role is HSS_MASTER.
        /// Changing the result does not affect HssDiscoveryData.
        /// </summary>
        public List<HssDiscoveryItem> HsmInSameDomain
        { get { return HssDiscoveryData.Where(item => item.HssRole == GlobalConsts.eHSSOperatingStates.HSS_MASTER).ToList(); } }

        public int NumberOfAssociatedDevices { get; set; }

        public int NumberOfDiscoveryDevices { get; set; }

        /// <summary>
        /// Each DisplayValue property passes its enum to the matching converter, with the other
        /// three arguments null, and returns the result's ToString.
        /// </summary>
        public string CurrentOperatingStateDisplayValue
        {   get { return _hssOpStatesConverter.Convert(CurrentOperatingState, null, null, null).ToString();}    }

        public string DesiredOperatingStateDisplayValue
        {   get { return _hssOpStatesConverter.Convert(DesiredOperatingState, null, null, null).ToString(); }    }

        public string SynchronizationStatusDisplayValue
        {   get { return _hssSyncStatusConverter.Convert(SynchronizationStatus, null, null, null).ToString(); }    }

        public string EthernetSyncStatusDisplayValue
        {   get { return _hssEthernetSyncStatConvertor.Convert(HssSyncStatEth, null, null, null).ToString(); }    }

        public string ExternalPulsesDetectionStatusDisplayValue
        {   get { return _extPulsesDetectionConverter.Convert(ExternalPulsesDetectionStatus, null, null, null).ToString(); }    }

        /// <summary>
        /// Reuses the pulse detection converter, since HssExtPulseStatEth has the same
        /// eHSSExtPulsesDetectionStatus type.
        /// </summary>
        public string EthernetPulsesDetectionStatusDisplayValue
        {   get { return _extPulsesDetectionConverter.Convert(HssExtPulseStatEth, null, null, null).ToString(); }    }

        /// <summary>
        /// Checks the desired protocol, whereas IsHssEthSupportedHardware checks the supported one.
        /// Either 1G or 10G counts.
        /// </summary>
        public Boolean IsSyncOverEthernetEnabled
        { get { return (DesiredSyncProto == GlobalConsts.HssSyncProtocols.HSS_OVER_1G || DesiredSyncProto == GlobalConsts.HssSyncProtocols.HSS_OVER_10G); } }

        public Boolean IsHssEthSupportedHardware
        { get { return (SupportedSyncProto == GlobalConsts.HssSyncProtocols.HSS_OVER_10G || SupportedSyncProto == GlobalConsts.HssSyncProtocols.HSS_OVER_1G); }}

        public Boolean IsHssClient
        {
            get{
                return (CurrentOperatingState == GlobalConsts.eHSSOperatingStates.HSS_CLIENT_SLAVE || CurrentOperatingState == GlobalConsts.eHSSOperatingStates.HSS_CLIENT_MASTER);
            }
        }

        /// <summary>
        /// Appends each master's ToString back to back with no separator, so row layout depends on
        /// the item's own ToString. The two writers below do the same for the HSC and full
        /// discovery lists.
        /// </summary>
        public void HssEthMastersInSameDomainTableData(StringBuilder sb)
        {
            HsmInSameDomain.ForEach(a =>  sb.Append(a.ToString()));
        }

        public void HssEthMonitorTableData(StringBuilder sb)
        {
            EthernetHSCes.ForEach(a => sb.Append(a.ToString()));
        }

        public void HssEthDiscoveryTableData(StringBuilder sb)
        {
            HssDiscoveryData.ForEach(a => sb.Append(a.ToString()));
        }
    } // End of CHSSState
}
