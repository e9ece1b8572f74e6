/*
 * Builds the attribute tables for a device manager and the two CBW lookup tables that one of them
 * depends on. After the base class registers its own keys, a long fixed list of further keys goes
 * into a local and a remote collection, each starting with an empty string as its value. Some keys
 * come in numbered families, made by loops that combine a constant with an index. One of those
 * loops takes its bound from the CBW index table built by InitCBWMappingTable, so that table has
 * to exist before the attribute table is built. Both methods catch any exception, log its stack
 * trace and message through ErrorLogger, and return normally.
 */
using System;
using System.Collections.Generic;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxCommonCS;
using System.Diagnostics;
using WmuxSnmpMng;


namespace WmuxBusinessLogic
{
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager
    {
        #region Main Methods

        /// <summary>
        /// Calls the base version first and then adds every key below twice, once to
        /// m_localAttributesValues and once to m_remoteAttributesValues, so within this method both
        /// sides receive the same key set in the same order. Nothing here removes existing keys, so
        /// these entries go on top of whatever the collections already hold, including the base
        /// entries.
        /// </summary>
        protected override void InitAttributesValuesTable()
        {
                // The whole registration sits in one try block. If any step throws, the adds after
                // it never run, and the tables are left partly built.
                try
                {
                    // This call must come first, so the base entries are in place before this
                    // class's keys. An exception from the base call skips every add below.
                    base.InitAttributesValuesTable();

                    // Local and remote adds are paired throughout. If a local add succeeds and its
                    // remote partner throws, the key ends up only in the local collection, because
                    // the catch ends the method at that point.
                    m_localAttributesValues.Add(ATTR_CURRENT_CBW, "");
                    m_remoteAttributesValues.Add(ATTR_CURRENT_CBW, "");

                    m_localAttributesValues.Add(ATTR_MIN_TX_POWER, "");
                    m_remoteAttributesValues.Add(ATTR_MIN_TX_POWER, "");

                    m_localAttributesValues.Add(ATTR_TX_POWER_VALUE, "");
                    m_remoteAttributesValues.Add(ATTR_TX_POWER_VALUE, "");

                    m_localAttributesValues.Add(ATTR_TX_POWER_ENABLED, "");
                    m_remoteAttributesValues.Add(ATTR_TX_POWER_ENABLED, "");

                    m_localAttributesValues.Add(ATTR_ARA_REMOTE_TDM_QUALITY, "");
                    m_remoteAttributesValues.Add(ATTR_ARA_REMOTE_TDM_QUALITY, "");

                    m_localAttributesValues.Add(ATTR_ARA_REMOTE_TDM_EVAL_QUALITY, "");
                    m_remoteAttributesValues.Add(ATTR_ARA_REMOTE_TDM_EVAL_QUALITY, "");

                    m_localAttributesValues.Add(ATTR_ARA_ETH_THROUGHPUT, "");
                    m_remoteAttributesValues.Add(ATTR_ARA_ETH_THROUGHPUT, "");

                    m_localAttributesValues.Add(ATTR_ARA_ETH_AVAILABLE, "");
                    m_remoteAttributesValues.Add(ATTR_ARA_ETH_AVAILABLE, "");

                    m_localAttributesValues.Add(ATTR_ARA_ETH_ACTIVE, "");
                    m_remoteAttributesValues.Add(ATTR_ARA_ETH_ACTIVE, "");

                    m_localAttributesValues.Add(ATTR_AIR_MASTER_SLAVE, "");
                    m_remoteAttributesValues.Add(ATTR_AIR_MASTER_SLAVE, "");

                    m_localAttributesValues.Add(ATTR_SRV_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_SRV_MODE, "");

                    m_localAttributesValues.Add(ATTR_LINK_DISTANCE, "");
                    m_remoteAttributesValues.Add(ATTR_LINK_DISTANCE, "");

                    m_localAttributesValues.Add(ATTR_HSS_DESIRED_OPER_STATE, "");
                    m_remoteAttributesValues.Add(ATTR_HSS_DESIRED_OPER_STATE, "");

                    m_localAttributesValues.Add(ATTR_HSS_SYNCH_STATUS, "");
                    m_remoteAttributesValues.Add(ATTR_HSS_SYNCH_STATUS, "");

                    m_localAttributesValues.Add(ATTR_MAX_ETH_INFO_RATE, "");
                    m_remoteAttributesValues.Add(ATTR_MAX_ETH_INFO_RATE, "");

                    m_localAttributesValues.Add(ATTR_AIR_FREQUENCY_RESOLUTION, "");
                    m_remoteAttributesValues.Add(ATTR_AIR_FREQUENCY_RESOLUTION, "");

                    m_localAttributesValues.Add(ATTR_AIR_MIN_FREQUENCY, "");
                    m_remoteAttributesValues.Add(ATTR_AIR_MIN_FREQUENCY, "");

                    m_localAttributesValues.Add(ATTR_AIR_MAX_FREQUENCY, "");
                    m_remoteAttributesValues.Add(ATTR_AIR_MAX_FREQUENCY, "");

                    // The bound comes from m_CBWIndexValueMappingTable, so InitCBWMappingTable has
                    // to run before this method. With the three entries set there, i runs 1, 2, 3
                    // and adds two keys per index, which is six per collection. If the table is
                    // still null, reading Count throws and the catch skips every add from here to
                    // the end. An empty table adds nothing here and the method carries on.
                    for (int i = 1; i <= m_CBWIndexValueMappingTable.Count; i++)
                    {
                        // Each index is combined with the constant to give a separate key; for
                        // example, i = 2 gives ATTR_AVAILABLE_CHANNEL_BANDWIDTH + 2. The loop
                        // reads only the table's Count, not its keys.
                        m_localAttributesValues.Add(ATTR_AVAILABLE_CHANNEL_BANDWIDTH + i, "");
                        m_remoteAttributesValues.Add(ATTR_AVAILABLE_CHANNEL_BANDWIDTH + i, "");

                        m_localAttributesValues.Add(ATTR_CHANNELS_FREQ_ADMIN_STATE + i, "");
                        m_remoteAttributesValues.Add(ATTR_CHANNELS_FREQ_ADMIN_STATE + i, "");
                    }

                    // This range is fixed at 2 to 5 and does not depend on the CBW table. Four
                    // indices times six families gives 24 keys per collection, and these families
                    // get no key for index 0 or 1.
                    for (int i = 2; i <= 5; i++)
                    {
                        m_localAttributesValues.Add(ATTR_HSS_RFP_ETH_CBW_5 + i, "");
                        m_remoteAttributesValues.Add(ATTR_HSS_RFP_ETH_CBW_5 + i, "");

                        m_localAttributesValues.Add(ATTR_HSS_RFP_TDM_CBW_5 + i, "");
                        m_remoteAttributesValues.Add(ATTR_HSS_RFP_TDM_CBW_5 + i, "");

                        m_localAttributesValues.Add(ATTR_HSS_RFP_ETH_CBW_10 + i, "");
                        m_remoteAttributesValues.Add(ATTR_HSS_RFP_ETH_CBW_10 + i, "");

                        m_localAttributesValues.Add(ATTR_HSS_RFP_TDM_CBW_10 + i, "");
                        m_remoteAttributesValues.Add(ATTR_HSS_RFP_TDM_CBW_10 + i, "");

                        m_localAttributesValues.Add(ATTR_HSS_RFP_ETH_CBW_20 + i, "");
                        m_remoteAttributesValues.Add(ATTR_HSS_RFP_ETH_CBW_20 + i, "");

                        m_localAttributesValues.Add(ATTR_HSS_RFP_TDM_CBW_20 + i, "");
                        m_remoteAttributesValues.Add(ATTR_HSS_RFP_TDM_CBW_20 + i, "");
                    }

                    m_localAttributesValues.Add(ATTR_TDM_JB_SIZE, "");
                    m_remoteAttributesValues.Add(ATTR_TDM_JB_SIZE, "");

                    m_localAttributesValues.Add(ATTR_TDM_JB_DEFAULT_SIZE, "");
                    m_remoteAttributesValues.Add(ATTR_TDM_JB_DEFAULT_SIZE, "");

                    m_localAttributesValues.Add(ATTR_TDM_JB_MIN_SIZE, "");
                    m_remoteAttributesValues.Add(ATTR_TDM_JB_MIN_SIZE, "");

                    m_localAttributesValues.Add(ATTR_TDM_JB_MAX_SIZE, "");
                    m_remoteAttributesValues.Add(ATTR_TDM_JB_MAX_SIZE, "");

                    m_localAttributesValues.Add(ATTR_IDU_DESIRED_TRUNKS, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_DESIRED_TRUNKS, "");

                    m_localAttributesValues.Add(ATTR_BASIC_LINK_NAME, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_LINK_NAME, "");

                    m_localAttributesValues.Add(ATTR_BASIC_SSID, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_SSID, "");

                    m_localAttributesValues.Add(ATTR_BASIC_CURRENT_RATE, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_CURRENT_RATE, "");

                    m_localAttributesValues.Add(ATTR_BASIC_CURRENT_FREQUENCY, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_CURRENT_FREQUENCY, "");

                    m_localAttributesValues.Add(ATTR_AIR_FREQUENCY, "");
                    m_remoteAttributesValues.Add(ATTR_AIR_FREQUENCY, "");


                    m_localAttributesValues.Add(ATTR_BASIC_IDU_PRODUCT_TYPE, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_IDU_PRODUCT_TYPE, "");

                    m_localAttributesValues.Add(ATTR_BASIC_AVAILABLE_TRUNKS, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_AVAILABLE_TRUNKS, "");

                    m_localAttributesValues.Add(ATTR_BASIC_ACTIVE_TRUNKS, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_ACTIVE_TRUNKS, "");

                    m_localAttributesValues.Add(ATTR_CURRENT_TX_POWER, "");
                    m_remoteAttributesValues.Add(ATTR_CURRENT_TX_POWER, "");

                    m_localAttributesValues.Add(ATTR_BASIC_CURRENT_RATE_INDEX, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_CURRENT_RATE_INDEX, "");

                    m_localAttributesValues.Add(ATTR_BASIC_LINK_LOCK, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_LINK_LOCK, "");

                    m_localAttributesValues.Add(ATTR_BASIC_AVAILABLE_TRUNKS_T1, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_AVAILABLE_TRUNKS_T1, "");

                    m_localAttributesValues.Add(ATTR_ANTENNA_GAIN, "");
                    m_remoteAttributesValues.Add(ATTR_ANTENNA_GAIN, "");

                    m_localAttributesValues.Add(ATTR_FEEDER_LOSS, "");
                    m_remoteAttributesValues.Add(ATTR_FEEDER_LOSS, "");

                    m_localAttributesValues.Add(ATTR_MAX_EIRP, "");
                    m_remoteAttributesValues.Add(ATTR_MAX_EIRP, "");

                    m_localAttributesValues.Add(ATTR_MAX_ANTENNA_GAIN, "");
                    m_remoteAttributesValues.Add(ATTR_MAX_ANTENNA_GAIN, "");

                    m_localAttributesValues.Add(ATTR_MIN_ANTENNA_GAIN, "");
                    m_remoteAttributesValues.Add(ATTR_MIN_ANTENNA_GAIN, "");

                    m_localAttributesValues.Add(ATTR_ANTENNA_GAIN_SUPPORTED, "");
                    m_remoteAttributesValues.Add(ATTR_ANTENNA_GAIN_SUPPORTED, "");


                    m_localAttributesValues.Add(ATTR_BASIC_RX_POWER, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_RX_POWER, "");

                    m_localAttributesValues.Add(ATTR_BASIC_TOTAL_FRAMES, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_TOTAL_FRAMES, "");

                    m_localAttributesValues.Add(ATTR_BASIC_BAD_FRAMES, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_BAD_FRAMES, "");

                    m_localAttributesValues.Add(ATTR_BASIC_PORT_IN_BYTES, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_PORT_IN_BYTES, "");

                    m_localAttributesValues.Add(ATTR_BASIC_PORT_OUT_BYTES, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_PORT_OUT_BYTES, "");

                    m_localAttributesValues.Add(ATTR_BASIC_PORT_IN_FRAMES, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_PORT_IN_FRAMES, "");

                    m_localAttributesValues.Add(ATTR_BASIC_PORT_OUT_FRAMES, "");
                    m_remoteAttributesValues.Add(ATTR_BASIC_PORT_OUT_FRAMES, "");



                    m_localAttributesValues.Add(ATTR_INIT_BUZZER_ADMIN_STATE, "");
                    m_remoteAttributesValues.Add(ATTR_INIT_BUZZER_ADMIN_STATE, "");

                    m_localAttributesValues.Add(ATTR_AIR_LINK_WORKING_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_AIR_LINK_WORKING_MODE, "");

                    m_localAttributesValues.Add(ATTR_COMMON_MAJOR_AGENT_VERSION, "");
                    m_remoteAttributesValues.Add(ATTR_COMMON_MAJOR_AGENT_VERSION, "");

                    m_localAttributesValues.Add(ATTR_COMMON_MINOR_AGENT_VERSION, "");
                    m_remoteAttributesValues.Add(ATTR_COMMON_MINOR_AGENT_VERSION, "");

                    m_localAttributesValues.Add(ATTR_INIT_NUM_OF_LAN_PORTS, "");
                    m_remoteAttributesValues.Add(ATTR_INIT_NUM_OF_LAN_PORTS, "");

                    m_localAttributesValues.Add(ATTR_INIT_NUM_OF_ETH_PORTS, "");
                    m_remoteAttributesValues.Add(ATTR_INIT_NUM_OF_ETH_PORTS, "");

                    m_localAttributesValues.Add(ATTR_IDU_HW_REV, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_HW_REV, "");

                    m_localAttributesValues.Add(ATTR_IDU_SW_REV, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_SW_REV, "");

                    m_localAttributesValues.Add(ATTR_TDM_TYPE, "");
                    m_remoteAttributesValues.Add(ATTR_TDM_TYPE, "");

                    m_localAttributesValues.Add(ATTR_TDM_LINE_CODING, "");
                    m_remoteAttributesValues.Add(ATTR_TDM_LINE_CODING, "");

                    m_localAttributesValues.Add(ATTR_TDM_TX_CLOCK_AVAILABLE_STATE, "");
                    m_remoteAttributesValues.Add(ATTR_TDM_TX_CLOCK_AVAILABLE_STATE, "");

                    m_localAttributesValues.Add(ATTR_TDM_LINE_STATUS_STR, "");
                    m_remoteAttributesValues.Add(ATTR_TDM_LINE_STATUS_STR, "");

                    m_localAttributesValues.Add(ATTR_NUM_OF_SFP_PORTS, "");
                    m_remoteAttributesValues.Add(ATTR_NUM_OF_SFP_PORTS, "");

                    m_localAttributesValues.Add(ATTR_SFP_PROPERTIES, "");
                    m_remoteAttributesValues.Add(ATTR_SFP_PROPERTIES, "");

                    // This count is the literal 150, with indices 1 through 150, and is not tied
                    // to m_CBWIndexValueMappingTable or to ATTR_CHANNELS_NUMBER. With three
                    // families per index, this loop alone adds 450 keys per collection.
                    for (int i = 1; i <= 150; i++)
                    {
                        m_localAttributesValues.Add(ATTR_CHANNELS_FREQ_OPER_STATE + i, "");
                        m_remoteAttributesValues.Add(ATTR_CHANNELS_FREQ_OPER_STATE + i, "");

                        m_localAttributesValues.Add(ATTR_CHANNELS_FREQ_AVAIL_STATE + i, "");
                        m_remoteAttributesValues.Add(ATTR_CHANNELS_FREQ_AVAIL_STATE + i, "");

                        m_localAttributesValues.Add(ATTR_CHANNELS_FREQ_DEFAULT + i, "");
                        m_remoteAttributesValues.Add(ATTR_CHANNELS_FREQ_DEFAULT + i, "");
                    }

                    m_localAttributesValues.Add(ATTR_CHANNELS_NUMBER, "");
                    m_remoteAttributesValues.Add(ATTR_CHANNELS_NUMBER, "");

                    m_localAttributesValues.Add(ATTR_DFS_TYPE, "");
                    m_remoteAttributesValues.Add(ATTR_DFS_TYPE, "");

                    m_localAttributesValues.Add(ATTR_DFS_STATE, "");
                    m_remoteAttributesValues.Add(ATTR_DFS_STATE, "");

                    m_localAttributesValues.Add(ATTR_ACS_STATE, "");
                    m_remoteAttributesValues.Add(ATTR_ACS_STATE, "");

                    m_localAttributesValues.Add(ATTR_IDU_MOUNTED_TRUNKS, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_MOUNTED_TRUNKS, "");

                    m_localAttributesValues.Add(ATTR_IDU_LICENSED_TRUNKS, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_LICENSED_TRUNKS, "");

                    m_localAttributesValues.Add(ATTR_IDU_DETECTION_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_DETECTION_MODE, "");

                    // Unlike the other loops, this one is zero-based: i runs from 0 to
                    // MAX_SUB_BAND_INDEX - 1. If that constant were 4, the indices would be 0, 1,
                    // 2, 3, and six families would give 24 keys per collection. A value of 0 or
                    // less adds none.
                    for (int i = 0; i < MAX_SUB_BAND_INDEX; i++)
                    {
                        m_localAttributesValues.Add(ATTR_ODU_COMBO_BAND_ID + i, "");
                        m_remoteAttributesValues.Add(ATTR_ODU_COMBO_BAND_ID + i, "");

                        m_localAttributesValues.Add(ATTR_ODU_COMBO_BAND_DESCRIPTION + i, "");
                        m_remoteAttributesValues.Add(ATTR_ODU_COMBO_BAND_DESCRIPTION + i, "");

                        m_localAttributesValues.Add(ATTR_ODU_COMBO_BAND_INSTALL_FREQ + i, "");
                        m_remoteAttributesValues.Add(ATTR_ODU_COMBO_BAND_INSTALL_FREQ + i, "");

                        m_localAttributesValues.Add(ATTR_ODU_COMBO_BAND_ADMIN_STATE + i, "");
                        m_remoteAttributesValues.Add(ATTR_ODU_COMBO_BAND_ADMIN_STATE + i, "");

                        m_localAttributesValues.Add(ATTR_ODU_COMBO_BAND_INSTALL_ALLOWED + i, "");
                        m_remoteAttributesValues.Add(ATTR_ODU_COMBO_BAND_INSTALL_ALLOWED + i, "");

                        m_localAttributesValues.Add(ATTR_ODU_COMBO_FREQ_BAND_ID + i, "");
                        m_remoteAttributesValues.Add(ATTR_ODU_COMBO_FREQ_BAND_ID + i, "");
                    }

                    m_localAttributesValues.Add(ATTR_ODU_COMBO_BANDS_NUMBER, "");
                    m_remoteAttributesValues.Add(ATTR_ODU_COMBO_BANDS_NUMBER, "");

                    m_localAttributesValues.Add(ATTR_ODU_COMBO_SWITCH_BAND, "");
                    m_remoteAttributesValues.Add(ATTR_ODU_COMBO_SWITCH_BAND, "");

                    m_localAttributesValues.Add(ATTR_ODU_LICENSE_KEY, "");
                    m_remoteAttributesValues.Add(ATTR_ODU_LICENSE_KEY, "");

                    m_localAttributesValues.Add(ATTR_IDU_SERIAL_NUMBER, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_SERIAL_NUMBER, "");

                    m_localAttributesValues.Add(ATTR_IDU_OPO_SUPPORT, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_OPO_SUPPORT, "");

                    m_localAttributesValues.Add(ATTR_IDU_OPO_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_OPO_MODE, "");

                    m_localAttributesValues.Add(ATTR_IDU_OPO_OPERATION_STATUS, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_OPO_OPERATION_STATUS, "");

                    m_localAttributesValues.Add(ATTR_FRAME_FILL_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_FRAME_FILL_MODE, "");

                    m_localAttributesValues.Add(ATTR_MAX_MIR, "");
                    m_remoteAttributesValues.Add(ATTR_MAX_MIR, "");

                    // Indices 1 to 64 give 64 keys per collection. ATTR_ODU_CHAT_CURRENT_INDEX
                    // below is a single key and is not part of this family.
                    for (int i = 1; i <= 64; i++)
                    {
                        m_localAttributesValues.Add(ATTR_ODU_CHAT_OUTPUT_DATA + i, "");
                        m_remoteAttributesValues.Add(ATTR_ODU_CHAT_OUTPUT_DATA + i, "");
                    }
                    m_localAttributesValues.Add(ATTR_ODU_CHAT_CURRENT_INDEX, "");
                    m_remoteAttributesValues.Add(ATTR_ODU_CHAT_CURRENT_INDEX, "");

                    m_localAttributesValues.Add(ATTR_ODU_CHAT_TYPING_IN_PROGRESS, "");
                    m_remoteAttributesValues.Add(ATTR_ODU_CHAT_TYPING_IN_PROGRESS, "");

                    m_localAttributesValues.Add(ATTR_IDU_AGING_TIME, "");
                    m_remoteAttributesValues.Add(ATTR_IDU_AGING_TIME, "");

                    // There are three indices, 1 to 3, each with three families, so this adds 9
                    // keys per collection.
                    for (int i = 1; i <= 3; i++)
                    {
                        m_localAttributesValues.Add(ATTR_ETH_PORT_OPER_STATUS + i, "");
                        m_remoteAttributesValues.Add(ATTR_ETH_PORT_OPER_STATUS + i, "");

                        m_localAttributesValues.Add(ATTR_ETH_PORT_ADMIN_STATUS + i, "");
                        m_remoteAttributesValues.Add(ATTR_ETH_PORT_ADMIN_STATUS + i, "");

                        m_localAttributesValues.Add(ATTR_ETH_PORT_FAIL_ACTION + i, "");
                        m_remoteAttributesValues.Add(ATTR_ETH_PORT_FAIL_ACTION + i, "");
                    }

                    m_localAttributesValues.Add(ATTR_EXT_ALARM_COUNT, "");
                    m_remoteAttributesValues.Add(ATTR_EXT_ALARM_COUNT, "");

                    // The bound is the literal 4 and is not read from ATTR_EXT_ALARM_COUNT. Three
                    // families per index give 12 keys per collection.
                    for (int i = 1; i <= 4; i++)
                    {
                        m_localAttributesValues.Add(ATTR_EXT_ALARM_TEXT + i, "");
                        m_remoteAttributesValues.Add(ATTR_EXT_ALARM_TEXT + i, "");

                        m_localAttributesValues.Add(ATTR_EXT_ALARM_ADMIN_STATE + i, "");
                        m_remoteAttributesValues.Add(ATTR_EXT_ALARM_ADMIN_STATE + i, "");

                        m_localAttributesValues.Add(ATTR_EXT_ALARM_STATUS + i, "");
                        m_remoteAttributesValues.Add(ATTR_EXT_ALARM_STATUS + i, "");
                    }

                    m_localAttributesValues.Add(ATTR_RING_SUPPORT, "");
                    m_remoteAttributesValues.Add(ATTR_RING_SUPPORT, "");

                    m_localAttributesValues.Add(ATTR_RING_LINK_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_RING_LINK_MODE, "");

                    // Four indices in one family give 4 keys per collection.
                    for (int i = 1; i <= 4; i++)
                    {
                        m_localAttributesValues.Add(ATTR_RING_VLAN_IDS + i, "");
                        m_remoteAttributesValues.Add(ATTR_RING_VLAN_IDS + i, "");
                    }

                    m_localAttributesValues.Add(ATTR_RING_RPL_STATE, "");
                    m_remoteAttributesValues.Add(ATTR_RING_RPL_STATE, "");

                    m_localAttributesValues.Add(ATTR_RING_MAX_ALLOWED_TIME, "");
                    m_remoteAttributesValues.Add(ATTR_RING_MAX_ALLOWED_TIME, "");

                    m_localAttributesValues.Add(ATTR_RING_MIN_TIME_FOR_RECOVERY, "");
                    m_remoteAttributesValues.Add(ATTR_RING_MIN_TIME_FOR_RECOVERY, "");

                    m_localAttributesValues.Add(ATTR_HUB_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_HUB_MODE, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_SUPPORT, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_SUPPORT, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_EGRESS_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_EGRESS_MODE, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_INGRESS_MODE, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_INGRESS_MODE, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_PORT_DEF_VID, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_PORT_DEF_VID, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_LAN1_UNTAGGED_VIDS, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_LAN1_UNTAGGED_VIDS, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_LAN2_UNTAGGED_VIDS, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_LAN2_UNTAGGED_VIDS, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_SFP_UNTAGGED_VIDS, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_SFP_UNTAGGED_VIDS, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_LAN1_FILTERED_VIDS, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_LAN1_FILTERED_VIDS, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_LAN2_FILTERED_VIDS, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_LAN2_FILTERED_VIDS, "");

                    m_localAttributesValues.Add(ATTR_VLAN_TAGGING_SFP_FILTERED_VIDS, "");
                    m_remoteAttributesValues.Add(ATTR_VLAN_TAGGING_SFP_FILTERED_VIDS, "");

                    // This is the last key, so reaching it means every add above succeeded. With
                    // three CBW entries, the indexed families add 569 keys per collection (6 + 24
                    // + 450 + 64 + 9 + 12 + 4), plus six more for each sub-band index.
                    m_localAttributesValues.Add(ATTR_ODU_BRIDGE_CONFIG, "");
                    m_remoteAttributesValues.Add(ATTR_ODU_BRIDGE_CONFIG, "");

                }
                catch (Exception ex)
                {
                    // The exception is logged and swallowed. The caller gets a normal return with
                    // only the keys added before the failure and cannot tell a partial table from
                    // a full one.
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
        }

        /// <summary>
        /// Each run replaces both CBW tables with new instances. Both use 1, 2 and 3 as keys, so
        /// the same index finds its number in m_CBWIndexValueMappingTable (1 gives 5, 2 gives 10, 3
        /// gives 20) and its state in m_CBWStateMappingTable. InitAttributesValuesTable uses the
        /// first table's Count, which is 3 here, as the bound of one of its loops.
        /// </summary>
        protected override void InitCBWMappingTable()
        {
            {
                // Errors are logged, not rethrown. If the second assignment fails after the first
                // has succeeded, the value table is new while the state table keeps its earlier
                // value or stays unset.
                try
                {
                    // The keys need to stay contiguous from 1. The loop in
                    // InitAttributesValuesTable runs i from 1 to Count and never reads these keys,
                    // so a gap such as keys 1, 2, 4 would still produce attribute keys for index 3
                    // and none for 4.
                    m_CBWIndexValueMappingTable = new Dictionary<int, int>() { {1, 5}, {2, 10},  {3, 20}}; 
                    // This table uses the same keys as the value table above, so every index found
                    // in one also has an entry in the other.
                    m_CBWStateMappingTable = new Dictionary<int, GlobalConsts.eCBWACSStates>() { { 1, GlobalConsts.eCBWACSStates.CBW5 }, { 2, GlobalConsts.eCBWACSStates.CBW10 },  { 3, GlobalConsts.eCBWACSStates.CBW20 } };
                }
                catch (Exception ex)
                {
                    // If construction failed before m_CBWIndexValueMappingTable was first
                    // assigned, InitAttributesValuesTable can later find it null. It then stops at
                    // its first loop, and every key from that point on is skipped.
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
        }

        #endregion

    }

}
