/*
 * Builds the lookup from object fields to the attributes this link manager queries. It lets the
 * base class fill the table first, then lowers the mask of every inherited entry to 1L, then adds
 * its own entries. Each added entry pairs a BLConsts.eObjFields key with an AttributeWrapper made
 * of a query stage, an attribute constant, a local index table, an optional remote index table and
 * a single-bit mask between 1L and 262144L. The index tables and attribute constants are class
 * members that the method only reads. An exception at any point is logged and ends the method, so
 * any entries after the failing one are never added.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        /// <summary>
        /// Override that extends the base table rather than replacing it. Callers get the inherited
        /// entries, now all at mask 1L, together with every entry added below, provided no Add
        /// throws.
        /// </summary>
        protected override void InitOIDMappingTable()
        {
            // One try block covers the base call, the mask reset and all the Adds, so the first
            // failure skips everything after it, not just the entry that failed.
            try
            {
                // The base must run first: it fills m_OIDMappingTable, and both the reset loop and
                // the Adds below build on that content.
                base.InitOIDMappingTable();

                // This loop runs before any Add, so it touches only the entries the base created.
                // It changes a property on each stored wrapper and adds or removes no keys. If it
                // ran after the Adds, entries such as eFHSSRFPTABLE would drop from 8L to 1L.
                foreach (BLConsts.eObjFields i_eObjFields in m_OIDMappingTable.Keys)
                {
                    // Every inherited entry ends at 1L, whatever mask the base gave it. That is
                    // the same level as the entries added here with 1L, such as eFMaxTxPower,
                    // eFHUBMODE and eFSysUpTime.
                    m_OIDMappingTable[i_eObjFields].Mask = 1L;
                }
                // The AttributeWrapper arguments follow the same order in every Add: query stage,
                // attribute constant, local index table, remote index table (null when there is
                // none) and mask.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFMaxTxPower, new AttributeWrapper(GlobalConsts.eQueryStages.Stage2_Q, ATTR_MAX_TX_POWER, m_MaxTXPowerMIBAttrIndices, null, 1L));
                // Stage0_Q holds seven of these entries: TDM type eval, install frequency and CBW,
                // chat input, chat typing, the two QoS _Set fields and the VLAN service disable
                // flag. All seven use basic indices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFTDMTypeEval, new AttributeWrapper(GlobalConsts.eQueryStages.Stage0_Q, ATTR_TDM_TYPE_EVAL, m_BasicMIBAttrIndices, null, 1L));
                // Only the available rate entry uses m_RateMIBAttrIndices. It shares Stage3_Q with
                // the ATDD limits, the distance string and the TDM line settings, but its mask of
                // 1L differs from theirs.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFAvailableRate, new AttributeWrapper(GlobalConsts.eQueryStages.Stage3_Q, ATTR_AVAILABLE_RATE_INDEX, m_RateMIBAttrIndices, null, 1L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSerialNumber, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_SERIAL_NUMBER, m_BasicMIBAttrIndices, null, 1L));
                // The MAC address uses m_BasicMibIndex1 rather than m_BasicMIBAttrIndices, even
                // though it is on the same stage as the serial number above. eFODUSpecTimestamp
                // and eFInterfaceError also use this index table.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eOduMacAddress, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_MAC_ADDRESS, m_BasicMibIndex1, null, 1L));
                // A stage does not fix the mask. Stage6_Q entries carry 8L here, 2L for IDU
                // detection mode, 8L for the antenna TX mode and status, and 1024L for the antenna
                // connection type.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHSSRFPTABLE, new AttributeWrapper(GlobalConsts.eQueryStages.Stage6_Q, ATTR_HSS_RFP_TABLE_STR, m_BasicMIBAttrIndices, null, 8L));
                // The five ARA POS services entries (index, state, min rate, max rate, reason)
                // share Stage4_Q, m_ARAServicesMIBAttrIndices and 2L. A new column of that table
                // should match all three values.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFARAPOSServicesIndex, new AttributeWrapper(GlobalConsts.eQueryStages.Stage4_Q, ATTR_ARA_POS_SERVICES_INDEX, m_ARAServicesMIBAttrIndices, null, 2L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFARAPOSServicesState, new AttributeWrapper(GlobalConsts.eQueryStages.Stage4_Q, ATTR_ARA_POS_SERVICES_STATE, m_ARAServicesMIBAttrIndices, null, 2L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFARAPOSServicesMinRateIndex, new AttributeWrapper(GlobalConsts.eQueryStages.Stage4_Q, ATTR_ARA_POS_SERVICES_MIN_RATE_INDEX, m_ARAServicesMIBAttrIndices, null, 2L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFARAPOSServicesMaxRateIndex, new AttributeWrapper(GlobalConsts.eQueryStages.Stage4_Q, ATTR_ARA_POS_SERVICES_MAX_RATE_INDEX, m_ARAServicesMIBAttrIndices, null, 2L));

                m_OIDMappingTable.Add(BLConsts.eObjFields.eFARAPOSServicesReason, new AttributeWrapper(GlobalConsts.eQueryStages.Stage4_Q, ATTR_ARA_POS_SERVICES_REASON, m_ARAServicesMIBAttrIndices, null, 2L));
                // Stage12_Q gathers five entries with five different masks: SFP port count 4L, IDU
                // OPO support 8L, VLAN tagging support 256L, IDU GbE support 1024L and IDU cable
                // CRC errors 8192L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFNumOfSFPPorts, new AttributeWrapper(GlobalConsts.eQueryStages.Stage12_Q, ATTR_NUM_OF_SFP_PORTS, m_BasicMIBAttrIndices, null, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFInstallFreqAndCBW, new AttributeWrapper(GlobalConsts.eQueryStages.Stage0_Q, ATTR_INSTALL_FREQ_AND_CBW, m_BasicMIBAttrIndices, null, 2L));
                // This is the first of four entries that use the CBW local and remote index pair.
                // This one is Stage2_Q at 2L. The ATDD CBW limits are Stage3_Q at 64L, and the
                // conflict entry is Stage2_Q at 64L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCHANNELS_FreqAdminState, new AttributeWrapper(GlobalConsts.eQueryStages.Stage2_Q, ATTR_CHANNELS_FREQ_ADMIN_STATE, m_CbwLocalMIBAttrIndices, m_CbwRemoteMIBAttrIndices, 2L));
                // Only a local index table is given here.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCHANNELS_FreqDefault, new AttributeWrapper(GlobalConsts.eQueryStages.Stage9_Q, ATTR_CHANNELS_FREQ_DEFAULT, m_ChannelsLocalMIBAttrIndices, null, 2L));
                // Stage1_Q has the most entries in this method. They span masks from 1L (hub mode)
                // to 16384L (aggregated capacity), and all of them except the MAC address use the
                // basic index tables.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFProductName, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_PRODUCT_NAME, m_BasicMIBAttrIndices, null, 2L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFDfsType, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_DFS_TYPE, m_BasicMIBAttrIndices, null, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODULicenseKey, new AttributeWrapper(GlobalConsts.eQueryStages.Stage15_Q, ATTR_ODU_LICENSE_KEY, m_BasicMIBAttrIndices, null, 4L));
                // The combo switch band and band count are read through basic indices on Stage1_Q.
                // The per-band combo fields that follow use separate local and remote index tables
                // on Stage13_Q.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_SWITCH_BAND, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_COMBO_SWITCH_BAND, m_BasicMIBAttrIndices, null, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_BANDS_NUMBER, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_COMBO_BANDS_NUMBER, m_BasicMIBAttrIndices, null, 4L));

                // Six combo band entries share Stage13_Q and the comboInfo local and remote pair.
                // Five use 4L, and the frequency band ID on the last of them uses 16L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_BAND_ID, new AttributeWrapper(GlobalConsts.eQueryStages.Stage13_Q, ATTR_ODU_COMBO_BAND_ID, m_comboInfoLocalMIBAttrIndices, m_comboInfoRemoteMIBAttrIndices, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_BAND_DESCRIPTION, new AttributeWrapper(GlobalConsts.eQueryStages.Stage13_Q, ATTR_ODU_COMBO_BAND_DESCRIPTION, m_comboInfoLocalMIBAttrIndices, m_comboInfoRemoteMIBAttrIndices, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_BAND_INSTALL_FREQ, new AttributeWrapper(GlobalConsts.eQueryStages.Stage13_Q, ATTR_ODU_COMBO_BAND_INSTALL_FREQ, m_comboInfoLocalMIBAttrIndices, m_comboInfoRemoteMIBAttrIndices, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_BAND_ADMIN_STATE, new AttributeWrapper(GlobalConsts.eQueryStages.Stage13_Q, ATTR_ODU_COMBO_BAND_ADMIN_STATE, m_comboInfoLocalMIBAttrIndices, m_comboInfoRemoteMIBAttrIndices, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_BAND_INSTALL_ALLOWED, new AttributeWrapper(GlobalConsts.eQueryStages.Stage13_Q, ATTR_ODU_COMBO_BAND_INSTALL_ALLOWED, m_comboInfoLocalMIBAttrIndices, m_comboInfoRemoteMIBAttrIndices, 4L));
                // This entry's 16L is the only mask in the combo group that differs. It matches
                // the ATDD minimum and maximum entries rather than its neighbours.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_FREQ_BAND_ID, new AttributeWrapper(GlobalConsts.eQueryStages.Stage13_Q, ATTR_ODU_COMBO_FREQ_BAND_ID, m_comboInfoLocalMIBAttrIndices, m_comboInfoRemoteMIBAttrIndices, 16L));
                // IDU detection mode is on Stage6_Q at 2L, the same stage as the HSS RFP table and
                // the antenna entries, but with a different mask.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIDU_DETECTION_MODE, new AttributeWrapper(GlobalConsts.eQueryStages.Stage6_Q, ATTR_IDU_DETECTION_MODE, m_BasicMIBAttrIndices, null, 2L));
                // The history events counter uses basic indices on Stage16_Q, apart from the four
                // history table columns below, which have their own stage and index pair.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHISTORY_EVENTS_COUNTER, new AttributeWrapper(GlobalConsts.eQueryStages.Stage16_Q, ATTR_HISTORY_EVENTS_COUNTER, m_BasicMIBAttrIndices, null, 4L));
                // The four history table columns (severity, text, time, ifIndex) share Stage14_Q,
                // 4L and the local and remote history index tables.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHISTORYTABLESEVERITY, new AttributeWrapper(GlobalConsts.eQueryStages.Stage14_Q, ATTR_HISTORY_EVENTS_SEVERITY, m_HistoryEventsAttrIndicesLocal, m_HistoryEventsAttrIndicesRemote, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHISTORYTABLETEXT, new AttributeWrapper(GlobalConsts.eQueryStages.Stage14_Q, ATTR_HISTORY_EVENTS_TEXT, m_HistoryEventsAttrIndicesLocal, m_HistoryEventsAttrIndicesRemote, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHISTORYTABLETIME, new AttributeWrapper(GlobalConsts.eQueryStages.Stage14_Q, ATTR_HISTORY_EVENTS_TIME, m_HistoryEventsAttrIndicesLocal, m_HistoryEventsAttrIndicesRemote, 4L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHISTORYTABLEIFINDEX, new AttributeWrapper(GlobalConsts.eQueryStages.Stage14_Q, ATTR_HISTORY_EVENTS_IFINDEX, m_HistoryEventsAttrIndicesLocal, m_HistoryEventsAttrIndicesRemote, 4L));
                // IDU OPO support is on Stage12_Q at 8L, unlike the ODU spectrum entries, which
                // share 8L but use Stage18_Q and Stage19_Q.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIDU_OPO_SUPPORT, new AttributeWrapper(GlobalConsts.eQueryStages.Stage12_Q, ATTR_IDU_OPO_SUPPORT, m_BasicMIBAttrIndices, null, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecOperState, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_SPEC_OPER_STATE, m_BasicMIBAttrIndices, null, 8L));
                // Stage18_Q holds five entries: channel count and the two antenna RX powers on
                // basic indices at 8L, the spectrum timestamp on m_BasicMibIndex1 at 8L, and
                // sysUpTime on basic indices at 1L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecNumOfChannels, new AttributeWrapper(GlobalConsts.eQueryStages.Stage18_Q, ATTR_ODU_SPEC_NUM_OF_CHANNELS, m_BasicMIBAttrIndices, null, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODURXPowerA, new AttributeWrapper(GlobalConsts.eQueryStages.Stage18_Q, ATTR_ODU_RXPOWER_ANT_A, m_BasicMIBAttrIndices, null, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODURXPowerB, new AttributeWrapper(GlobalConsts.eQueryStages.Stage18_Q, ATTR_ODU_RXPOWER_ANT_B, m_BasicMIBAttrIndices, null, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecTimestamp, new AttributeWrapper(GlobalConsts.eQueryStages.Stage18_Q, ATTR_ODU_SPEC_TIMESTAMP, m_BasicMibIndex1, null, 8L));
                // sysUpTime is the only Stage18_Q entry at 1L, so it matches the inherited
                // entries' mask level rather than the 8L of the spectrum fields around it.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFSysUpTime, new AttributeWrapper(GlobalConsts.eQueryStages.Stage18_Q, ATTR_SYS_UP_TIME, m_BasicMIBAttrIndices, null, 1L));
                // Fourteen spectrum table columns from here through eFSpectrumTable_Compress share
                // Stage19_Q and the spectrum local and remote index pair. The first thirteen use
                // 8L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecFreq, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_FREQ, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecIsScanned, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_IS_SCANNED, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecLastAnt_A, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_LAST_ANT_A, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecLastAnt_B, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_LAST_ANT_B, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecAvgAnt_A, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_AVG_ANT_A, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecAvgAnt_B, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_AVG_ANT_B, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecMaxAnt_A, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_MAX_ANT_A, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecMaxAnt_B, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_MAX_ANT_B, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecIsCaced, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_IS_CACED, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecLastCacTimestamp, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_LAST_CAC_TIMESTAMP, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecIsRadarDetected, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_IS_RADAR_DETECTED, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecRadarTimestamp, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_RADAR_TIMESTAMP, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSpecIsAvailable, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_ODU_SPEC_IS_AVAILABLE, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8L));
                // The compressed spectrum table uses the same stage and indices as the thirteen
                // columns above but has mask 8192L. It shares that level with the spectrum timeout
                // and the sync-loss and interface error entries.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFSpectrumTable_Compress, new AttributeWrapper(GlobalConsts.eQueryStages.Stage19_Q, ATTR_SPECTRUM_TABLE_COMP, m_spectrumLocalMIBAttrIndices, m_spectrumRemoteMIBAttrIndices, 8192L));
                // The spectrum timeout is on its own stage, Stage88_Q, with basic indices, and has
                // the same 8192L mask as the compressed spectrum table.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFSpectrumTimeout, new AttributeWrapper(GlobalConsts.eQueryStages.Stage88_Q, ATTR_SPECTRUM_TIMEOUT, m_BasicMIBAttrIndices, null, 8192L));
                // The ODU ATDD minimum and maximum use basic indices at 16L. The CBW variants two
                // lines below use the CBW index pair at 64L, on the same stage.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUATDDMin, new AttributeWrapper(GlobalConsts.eQueryStages.Stage3_Q, ATTR_ODU_ATDD_MIN, m_BasicMIBAttrIndices, null, 16L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUATDDMax, new AttributeWrapper(GlobalConsts.eQueryStages.Stage3_Q, ATTR_ODU_ATDD_MAX, m_BasicMIBAttrIndices, null, 16L));
                // The CBW ATDD minimum and maximum and the CBW ATDD conflict entry are the only
                // entries at 64L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUCBW_ATDDMin, new AttributeWrapper(GlobalConsts.eQueryStages.Stage3_Q, ATTR_ODU_CBW_ATDD_MIN, m_CbwLocalMIBAttrIndices, m_CbwRemoteMIBAttrIndices, 64L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUCBW_ATDDMax, new AttributeWrapper(GlobalConsts.eQueryStages.Stage3_Q, ATTR_ODU_CBW_ATDD_MAX, m_CbwLocalMIBAttrIndices, m_CbwRemoteMIBAttrIndices, 64L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUAntennaTXMode, new AttributeWrapper(GlobalConsts.eQueryStages.Stage6_Q, ATTR_ODU_ANTENNA_TX_MODE, m_BasicMIBAttrIndices, null, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUAntennaStatus, new AttributeWrapper(GlobalConsts.eQueryStages.Stage6_Q, ATTR_ODU_ANTENNA_STATUS, m_BasicMIBAttrIndices, null, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_BridgeConfig, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_BRIDGE_CONFIG, m_BasicMIBAttrIndices, null, 16L));
                // The maximum MIR uses basic indices on Stage2_Q at 8L. It is separate from the
                // QoS MIR entry, which uses m_qosMIBAttrIndices on Stage55_Q.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUMaxMIR, new AttributeWrapper(GlobalConsts.eQueryStages.Stage2_Q, ATTR_MAX_MIR, m_BasicMIBAttrIndices, null, 8L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUCBW_ATDDConflict, new AttributeWrapper(GlobalConsts.eQueryStages.Stage2_Q, ATTR_ODU_CBW_ATDD_CONFLICT, m_CbwLocalMIBAttrIndices, m_CbwRemoteMIBAttrIndices, 64L));
                // Chat input and output share the 262144L level but not the stage or index tables.
                // Input is on Stage0_Q with basic indices. Output is on Stage50_Q with the local
                // and remote chat row tables.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUChatInputData, new AttributeWrapper(GlobalConsts.eQueryStages.Stage0_Q, ATTR_ODU_CHAT_INPUT_DATA, m_BasicMIBAttrIndices, null, 262144L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.TYPING_IN_PROCESS, new AttributeWrapper(GlobalConsts.eQueryStages.Stage0_Q, ATTR_ODU_CHAT_TYPING_IN_PROGRESS, m_BasicMIBAttrIndices, null, 262144L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUChatOutputData, new AttributeWrapper(GlobalConsts.eQueryStages.Stage50_Q, ATTR_ODU_CHAT_OUTPUT_DATA, m_chatDataLocalMIBAttrIndices, m_chatDataRemoteMIBAttrIndices, 262144L));

                // The 256L group starts here: ring, VLAN tagging, QoS and CPU ID entries. Hub
                // mode, on the next line, sits among the ring entries but uses 1L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRINGSUPPORT, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_RING_SUPPORT, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHUBMODE, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_HUB_MODE, m_BasicMIBAttrIndices, null, 1L));
                // The ring VLAN IDs entry is the only one that uses m_RingVLANIDMIBAttrIndices.
                // The other three Stage52_Q ring entries use basic indices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRING_VLAN_IDS, new AttributeWrapper(GlobalConsts.eQueryStages.Stage52_Q, ATTR_RING_VLAN_IDS, m_RingVLANIDMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRING_MAX_ALLOWED_TIME, new AttributeWrapper(GlobalConsts.eQueryStages.Stage52_Q, ATTR_RING_MAX_ALLOWED_TIME, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRING_MIN_TIME_FOR_RECOVERY, new AttributeWrapper(GlobalConsts.eQueryStages.Stage52_Q, ATTR_RING_MIN_TIME_FOR_RECOVERY, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRING_LINK_MODE, new AttributeWrapper(GlobalConsts.eQueryStages.Stage52_Q, ATTR_RING_LINK_MODE, m_BasicMIBAttrIndices, null, 256L));
                // VLAN tagging support is read on Stage12_Q. The ingress and egress modes and
                // per-port VID lists that follow are on Stage53_Q.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLANTAGGING_SUPPORT, new AttributeWrapper(GlobalConsts.eQueryStages.Stage12_Q, ATTR_VLAN_TAGGING_SUPPORT, m_BasicMIBAttrIndices, null, 256L));

                // Nine VLAN tagging entries from here through the SFP filtered VIDs share
                // Stage53_Q, basic indices and 256L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_INGRESS_MODE, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_INGRESS_MODE, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_EGRESS_MODE, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_EGRESS_MODE, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLANTAGGINGPORTDEFVID, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_PORT_DEF_VID, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_LAN1_UNTAGGED_VIDS, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_LAN1_UNTAGGED_VIDS, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_LAN2_UNTAGGED_VIDS, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_LAN2_UNTAGGED_VIDS, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_SFP_UNTAGGED_VIDS, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_SFP_UNTAGGED_VIDS, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_LAN1_FILTERED_VIDS, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_LAN1_FILTERED_VIDS, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_LAN2_FILTERED_VIDS, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_LAN2_FILTERED_VIDS, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_SFP_FILTERED_VIDS, new AttributeWrapper(GlobalConsts.eQueryStages.Stage53_Q, ATTR_VLAN_TAGGING_SFP_FILTERED_VIDS, m_BasicMIBAttrIndices, null, 256L));
                // The QoS mode and maximum RT weight use basic indices. The QoS VLAN, DiffServ,
                // MIR and weight entries use m_qosMIBAttrIndices. All six share Stage55_Q and
                // 256L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_QOS_Mode, new AttributeWrapper(GlobalConsts.eQueryStages.Stage55_Q, ATTR_ODU_QOS_MODE, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_QOS_Vlan, new AttributeWrapper(GlobalConsts.eQueryStages.Stage55_Q, ATTR_ODU_QOS_VLAN, m_qosMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_QOS_DiffServ, new AttributeWrapper(GlobalConsts.eQueryStages.Stage55_Q, ATTR_ODU_QOS_DIFFSERV, m_qosMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_QOS_MIR, new AttributeWrapper(GlobalConsts.eQueryStages.Stage55_Q, ATTR_ODU_QOS_MIR, m_qosMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_QOS_Weight, new AttributeWrapper(GlobalConsts.eQueryStages.Stage55_Q, ATTR_ODU_QOS_WEIGHT, m_qosMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_QOS_Max_RT_Weight, new AttributeWrapper(GlobalConsts.eQueryStages.Stage55_Q, ATTR_ODU_QOS_MAX_RT_WEIGHT, m_BasicMIBAttrIndices, null, 256L));
                // The two _Set entries use the 256L level of the QoS group, but they are on
                // Stage0_Q with basic indices rather than on Stage55_Q.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_QOS_Vlan_Set, new AttributeWrapper(GlobalConsts.eQueryStages.Stage0_Q, ATTR_ODU_QOS_VLAN_SET, m_BasicMIBAttrIndices, null, 256L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_QOS_DiffServ_Set, new AttributeWrapper(GlobalConsts.eQueryStages.Stage0_Q, ATTR_ODU_QOS_DIFFSERV_SET, m_BasicMIBAttrIndices, null, 256L));
                // Telnet enable is the only entry at 128L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOduTelnetEnable, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_TELNET_ENABLE, m_BasicMIBAttrIndices, null, 128L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCPU_ID, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_CPU_ID, m_BasicMIBAttrIndices, null, 256L));
                // The distance string is the only entry at 512L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUDistanceStr, new AttributeWrapper(GlobalConsts.eQueryStages.Stage3_Q, ATTR_ODU_DISTANCE_STR, m_BasicMIBAttrIndices, null, 512L));
                // The 1024L group holds the ODU and IDU GbE support entries, a bookmark entry, the
                // antenna connection type and WI support.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUGbESupported, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_ODU_ETH_GBESUPPORTED, m_BasicMIBAttrIndices, null, 1024L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIDUGbESupported, new AttributeWrapper(GlobalConsts.eQueryStages.Stage12_Q, ATTR_IDU_ETH_GBESUPPORTED, m_BasicMIBAttrIndices, null, 1024L));
                // The bookmark key reads ATTR_ODU_ETH_GBESUPPORTED, the same attribute as
                // eFODUGbESupported, but on Stage1_Q instead of Stage21_Q. A change to one of them
                // does not carry over to the other.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIDUGbESupported_Bookmark, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_ETH_GBESUPPORTED, m_BasicMIBAttrIndices, null, 1024L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUAntennaConnectionType, new AttributeWrapper(GlobalConsts.eQueryStages.Stage6_Q, ATTR_ODU_ANTENNA_CONNECTION_TYPE, m_BasicMIBAttrIndices, null, 1024L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUWISupported, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_ODU_WI_SUPPORT, m_BasicMIBAttrIndices, null, 1024L));
                // IDU TDM line configuration is the only entry at 2048L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIDU_TDMLINECONFIGURATION, new AttributeWrapper(GlobalConsts.eQueryStages.Stage3_Q, ATTR_IDU_TDMLINECONFIGURATION, m_BasicMIBAttrIndices, null, 2048L));
                // The 4096L group covers port connections on Stage54_Q, five per-port VLAN fields
                // on Stage81_Q and four VLAN member fields on Stage82_Q. It also has two Stage21_Q
                // entries and one Stage0_Q entry, all on basic indices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFInterfaceVlanConf, new AttributeWrapper(GlobalConsts.eQueryStages.Stage54_Q, ATTR_IDU_PORT_CONNECTIONS, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFPortAttachmentVlanSupported, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_ODU_PORT_VLANSUPPORTED, m_BasicMIBAttrIndices, null, 4096L));
                // The five per-port VLAN settings (ingress, egress, egress tag, provider tag,
                // filter) share Stage81_Q, basic indices and 4096L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVlanIngressModeOduPerPort, new AttributeWrapper(GlobalConsts.eQueryStages.Stage81_Q, ATTR_ODU_PORT_VLAN_INGRESS_MODE, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVlanEgressModeOduPerPort, new AttributeWrapper(GlobalConsts.eQueryStages.Stage81_Q, ATTR_ODU_PORT_VLAN_EGRESS_MODE, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVlanTagModeOduPerPort, new AttributeWrapper(GlobalConsts.eQueryStages.Stage81_Q, ATTR_ODU_PORT_VLAN_EGRESS_TAG, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVlanProivderTagModeOduPerPort, new AttributeWrapper(GlobalConsts.eQueryStages.Stage81_Q, ATTR_ODU_PORT_VLAN_PROVIDER_TAG, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVlanFilterOduPerPort, new AttributeWrapper(GlobalConsts.eQueryStages.Stage81_Q, ATTR_ODU_PORT_VLAN_FILTER, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIduVlanMode, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_IDU_ADM_VLAN_MODE, m_BasicMIBAttrIndices, null, 4096L));
                // The four VLAN member fields share Stage82_Q. The VLAN mode they go with is read
                // earlier, on Stage21_Q.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIduVlanMemberVIDs, new AttributeWrapper(GlobalConsts.eQueryStages.Stage82_Q, ATTR_IDU_ADM_VLAN_MEMBER_VIDS, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIduVlanMemberPortsCode, new AttributeWrapper(GlobalConsts.eQueryStages.Stage82_Q, ATTR_IDU_ADM_VLAN_MEMBER_PORTS_CODE, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIduVlanMemberUntagHandeled, new AttributeWrapper(GlobalConsts.eQueryStages.Stage82_Q, ATTR_IDU_ADM_VLAN_MEMBER_UNTAG_HANDELED, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIduVlanMemberTag, new AttributeWrapper(GlobalConsts.eQueryStages.Stage82_Q, ATTR_IDU_ADM_VLAN_MEMBER_TAG, m_BasicMIBAttrIndices, null, 4096L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOduDisableSrvOnVlanProtocol, new AttributeWrapper(GlobalConsts.eQueryStages.Stage0_Q, ATTR_ODU_SVR_VLAN_DISABLE, m_BasicMIBAttrIndices, null, 4096L));
                // The sync-loss threshold and the preferred channels each have a stage of their
                // own, Stage85_Q and Stage86_Q, and both use 8192L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOduSyncLossThreshold, new AttributeWrapper(GlobalConsts.eQueryStages.Stage85_Q, ATTR_ODU_SYNCLOSS_THRESHOLD, m_BasicMIBAttrIndices, null, 8192L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOduPreferedChannels, new AttributeWrapper(GlobalConsts.eQueryStages.Stage86_Q, ATTR_ODU_PREFERED_CHALNNELS, m_BasicMIBAttrIndices, null, 8192L));

                // ATTR_INTERFACES_ERROR is registered under two keys. Here it uses
                // m_BasicMibIndex1 on Stage21_Q, and on the next line it uses _crcErrorsMibIndexes
                // on Stage87_Q. The mask is 8192L for both.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFInterfaceError, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_INTERFACES_ERROR, m_BasicMibIndex1, null, 8192L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFInterfaceError_crcErrors, new AttributeWrapper(GlobalConsts.eQueryStages.Stage87_Q, ATTR_INTERFACES_ERROR, _crcErrorsMibIndexes, null, 8192L));
                // The IDU cable CRC error count is a separate attribute from the interface error
                // entries above and is read on Stage12_Q with basic indices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIDU_Cable_Crc_Errors, new AttributeWrapper(GlobalConsts.eQueryStages.Stage12_Q, ATTR_IDU_CABLE_CRC_ERRORS, m_BasicMIBAttrIndices, null, 8192L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFIDUTdmLineImpedanceConfiguration, new AttributeWrapper(GlobalConsts.eQueryStages.Stage3_Q, ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION, m_BasicMIBAttrIndices, null, 8192L));
                // The 16384L group starts with the aggregated capacity on Stage1_Q. It continues
                // through the HSS sync and discovery entries and the four bookmark entries.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOD_AggregatedCapacity, new AttributeWrapper(GlobalConsts.eQueryStages.Stage1_Q, ATTR_ODU_AGGREGATED_CAPACITY, m_BasicMIBAttrIndices, null, 16384L));


                // The desired and supported sync protocol entries and the HSS Ethernet VLAN entry
                // share Stage21_Q and basic indices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHSS_DESIRED_SYNC_PROTO, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_HSS_DESIRED_SYNC_PROTO, m_BasicMIBAttrIndices, null, 16384L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFHSS_SUPPORTED_SYNC_PROTO, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_HSS_SUPPORTED_SYNC_PROTO, m_BasicMIBAttrIndices, null, 16384L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFCOMBO_BAND_HSS_ETHERNET_VLAN, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_HSS_ETHERNET_VLAN, m_BasicMIBAttrIndices, null, 16384L));
                // Each associated-CU and discovery entry has its own stage: 98 for the count, 99
                // for the description, 102 for discover, 100 for the discovered count and 101 for
                // the discovery description.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOD_HSS_ASSOSIATED_CU_NUM, new AttributeWrapper(GlobalConsts.eQueryStages.Stage98_Q, ATTR_HSS_ASSOSIATED_CU_NUM, m_BasicMIBAttrIndices, null, 16384L));
                // The associated-CU description is the only entry that uses _hssPtpAttrIndices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOD_HSS_ASSOSIATED_CU_DESCRIPTION, new AttributeWrapper(GlobalConsts.eQueryStages.Stage99_Q, ATTR_HSS_ASSOSIATED_CU_DESCRIPTION, _hssPtpAttrIndices, null, 16384L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOD_HSS_DISCOVER, new AttributeWrapper(GlobalConsts.eQueryStages.Stage102_Q, ATTR_HSS_DISCOVER, m_BasicMIBAttrIndices, null, 16384L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOD_HSS_DISCOVERED_ODUS_NUM, new AttributeWrapper(GlobalConsts.eQueryStages.Stage100_Q, ATTR_HSS_DISCOVERED_ODUS_NUM, m_BasicMIBAttrIndices, null, 16384L));
                // The discovery description is the only entry that uses _hssPtpDiscoveryIndices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFOD_HSS_DISCOVER_DESCRIPTION, new AttributeWrapper(GlobalConsts.eQueryStages.Stage101_Q, ATTR_HSS_DISCOVER_DESCRIPTION, _hssPtpDiscoveryIndices, null, 16384L));


                // The four bookmark entries share Stage114_Q and 16384L and reread attributes
                // already registered under other keys. VLAN tagging support is also on Stage12_Q,
                // the ingress and egress modes on Stage53_Q, and the ODU port egress mode on
                // Stage81_Q.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLANTAGGINGSUPPORT_BOOKMARK, new AttributeWrapper(GlobalConsts.eQueryStages.Stage114_Q, ATTR_VLAN_TAGGING_SUPPORT, m_BasicMIBAttrIndices, null, 16384L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_EGRESS_MODE_BOOKMARK, new AttributeWrapper(GlobalConsts.eQueryStages.Stage114_Q, ATTR_VLAN_TAGGING_EGRESS_MODE, m_BasicMIBAttrIndices, null, 16384L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFVLAN_TAGGING_INGRESS_MODE_BOOKMARK, new AttributeWrapper(GlobalConsts.eQueryStages.Stage114_Q, ATTR_VLAN_TAGGING_INGRESS_MODE, m_BasicMIBAttrIndices, null, 16384L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODU_VLAN_EGRESS_MODE_BOOKMARK, new AttributeWrapper(GlobalConsts.eQueryStages.Stage114_Q, ATTR_ODU_PORT_VLAN_EGRESS_MODE, m_BasicMIBAttrIndices, null, 16384L));

                // The trap host model, user and password use m_trapHostsTableMIBAttrIndices. SNMP
                // support uses basic indices. All four share Stage21_Q and 32768L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFTRAP_HOST_MODEL, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_TRAP_HOST_MODEL, m_trapHostsTableMIBAttrIndices, null, 32768L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFTRAP_HOST_USER, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_TRAP_HOST_USER, m_trapHostsTableMIBAttrIndices, null, 32768L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFTRAP_HOST_PASSWORD, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_TRAP_HOST_PASSWORD, m_trapHostsTableMIBAttrIndices, null, 32768L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFODUSNMP_Support, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_SNMP_SUPPORT, m_BasicMIBAttrIndices, null, 32768L));
                // The radar configuration uses basic indices. The three last-detected radar fields
                // use m_dfsLastDetectedTableMIBAttrIndices. All four share Stage21_Q and 65536L.
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRadar_Configuration, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_FRADAR_CONFIGURATION, m_BasicMIBAttrIndices, null, 65536L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRadar_LastDetectedTime, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_FRADAR_LAST_DETECTED_TIME, m_dfsLastDetectedTableMIBAttrIndices, null, 65536L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRadar_LastDetectedRadarType, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_FRADAR_LAST_DETECTED_RADAR_TYPE, m_dfsLastDetectedTableMIBAttrIndices, null, 65536L));
                m_OIDMappingTable.Add(BLConsts.eObjFields.eFRadar_LastDetectedFrequency, new AttributeWrapper(GlobalConsts.eQueryStages.Stage21_Q, ATTR_FRADAR_LAST_DETECTED_FREQUENCY, m_dfsLastDetectedTableMIBAttrIndices, null, 65536L));
            }
            catch (Exception exception)
            {
                // The exception is logged and not rethrown, so the method returns normally. Any
                // entries after the failing call are missing from the table, and callers receive
                // no signal of the failure.
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
        }
    }
}
