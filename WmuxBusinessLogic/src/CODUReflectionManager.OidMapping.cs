/*
 * Fills the mapping table that links each object field to an attribute wrapper. Each wrapper holds
 * a query stage, the attribute identifier sent in the request, a local index set, an optional
 * remote index set and, in most entries, a fifth numeric argument. The base class's own entries
 * are added first, and then this class adds its entries in one long list. Any exception is logged
 * and swallowed, so the method always returns normally, even if the table was only partly built.
 * The index-set fields are read at the moment each wrapper is built, so they must already hold
 * their values when this method runs.
 */
using System;
using System.Net;
using WmuxCommonCS;
using WmuxMVCInterfaces;
using WmuxDALCommon;
using WmuxDALIntefaces;




namespace WmuxBusinessLogic
{
    /// <summary>
    /// This is the base class of the shelf reflection class, and serves as an adapter between the UI models
    /// and the device. Each concrete device UI model should have such a class.
    /// </summary>
    public abstract partial class CODUReflectionManager : CDeviceManagerBase, IODUReflectionManager
    {

        #region <-- Attributes Events Mapping (Reflection) Initialization -->

        /// <summary>
        /// This method initializes the mapping between the object fields and the MIB attribute
        /// group numbers (sent in the PDU), their query stages and indices.
        /// 
        /// <warning>
        /// This is an essential method. If it is not defined all applicative flows may not work correctly.
        /// </warning>
        /// </summary>
        protected override void InitOIDMappingTable()
        {
            // A single try block covers every Add. If any entry throws, the entries before it stay
            // in the table, all later ones are skipped, and the catch only logs the error.
            try
            {
                // The base entries are added before these. If the table's Add throws on a repeated
                // key, as a Dictionary does, then any key here that repeats a base key would cut
                // off the rest of this list through the catch block.
                base.InitOIDMappingTable();
                //-----------------------------------------------------------------------------------
                // Stage Zero
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.DESIRED_TX_RATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ZERO,
                            ATTR_DESIRED_RATE_INDEX, m_BasicMIBAttrIndices, null, 1 /*FFU*/));

                //-----------------------------------------------------------------------------------
                // Stage Common
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.AVAILABLE_CHANNEL_BANDWIDTH,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON,
                                          ATTR_AVAILABLE_CHANNEL_BANDWIDTH,
                                          m_CbwLocalMIBAttrIndices,
                                          m_CbwRemoteMIBAttrIndices,
                                          1 /*FFU*/));
                // The minimum, value and enabled entries for transmit power all share the common
                // stage and the basic indices. None of them has a remote index set.
                m_OIDMappingTable.Add(BLConsts.eObjFields.MIN_TX_POWER,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON,
                                          ATTR_MIN_TX_POWER,
                                          m_BasicMIBAttrIndices,
                                          null,
                                          1 /*FFU*/));
                // This uses the same stage, index set and fifth argument as the minimum transmit
                // power entry above, so only the attribute identifier tells the two apart.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TX_POWER_VALUE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON,
                                          ATTR_TX_POWER_VALUE,
                                          m_BasicMIBAttrIndices,
                                          null,
                                          1 /*FFU*/));
                // The enable flag completes the transmit power group. Its fourth argument is null,
                // like the other two, so no remote index set is given.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TX_POWER_ENABLED,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON,
                                          ATTR_TX_POWER_ENABLED,
                                          m_BasicMIBAttrIndices,
                                          null,
                                          1 /*FFU*/));


                //-----------------------------------------------------------------------------------
                // Stage Two
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.POS_SERVICES_REMAINING_RATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWO,
                                          ATTR_POS_SERVICES_REMAINING_RATE,
                                          m_RateMIBAttrIndices,
                                          null,
                                          1 /*FFU*/));

                // This shares m_RateMIBAttrIndices and stage two with the remaining-rate entry
                // just above. The two are the only entries that use the rate index set.
                m_OIDMappingTable.Add(BLConsts.eObjFields.POS_SERVICES_TRUNK_COST,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWO,
                                          ATTR_POS_SERVICES_TRUNK_COST,
                                          m_RateMIBAttrIndices,
                                          null,
                                          1 /*FFU*/));

                // Although it sits among the rate entries at stage two, link distance is addressed
                // with the basic indices rather than the rate indices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.LINK_DISTANCE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWO,
                            ATTR_LINK_DISTANCE, m_BasicMIBAttrIndices, null, 1 /*FFU*/));


                // The section heading says Stage Two, but the first argument puts this entry at
                // stage zero. It therefore shares a stage with DESIRED_TX_RATE, TDM_JB_EVAL_SIZE
                // and LINK_RESYNCH.
                m_OIDMappingTable.Add(BLConsts.eObjFields.ARA_TDM_SRV_EVAL,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ZERO,
                            ATTR_ARA_TDM_SRV_EVAL, m_BasicMIBAttrIndices, null, 1 /*FFU*/));

                // The fifth argument here is 16, where the entries before it use 1. Despite the
                // heading it is placed, the stage is the common one.
                m_OIDMappingTable.Add(BLConsts.eObjFields.MAX_ETH_INFO_RATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON,
                                          ATTR_MAX_ETH_INFO_RATE,
                                          m_BasicMIBAttrIndices,
                                          null,
                                          16 /*FFU*/));

                //-----------------------------------------------------------------------------------
                // Queries Common Attributes
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.AIR_FREQUENCY,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_AIR_FREQUENCY,
                            m_BasicMIBAttrIndices, null, 1 /*FFU*/));

                // The resolution is grouped with AIR_FREQUENCY and the minimum and maximum
                // frequency entries. All four use the common stage, the basic indices and a fifth
                // argument of 1.
                m_OIDMappingTable.Add(BLConsts.eObjFields.AIR_FREQUENCY_RESOLUTION,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON,
                            ATTR_AIR_FREQUENCY_RESOLUTION, m_BasicMIBAttrIndices, null, 1 /*FFU*/));

                // If it's the ODU with no remote then don't query the (Link) Cookie.
                m_OIDMappingTable.Add(BLConsts.eObjFields.GENERAL_COOKIE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_GENERAL_COOKIE,
                            m_BasicMIBAttrIndices, null, 128));

                // The lower frequency bound is mapped at the same stage as the frequency it
                // bounds.
                m_OIDMappingTable.Add(BLConsts.eObjFields.AIR_MIN_FREQUENCY,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_AIR_MIN_FREQUENCY,
                            m_BasicMIBAttrIndices, null, 1 /*FFU*/));

                // The upper bound mirrors the lower-bound entry above in every argument except the
                // field key and the attribute.
                m_OIDMappingTable.Add(BLConsts.eObjFields.AIR_MAX_FREQUENCY,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_AIR_MAX_FREQUENCY,
                            m_BasicMIBAttrIndices, null, 1 /*FFU*/));
                // The jitter-buffer entries that follow use the common stage with a fifth argument
                // of 128, the same value the cookie entry above uses.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_JB_SIZE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_TDM_JB_SIZE,
                            m_BasicMIBAttrIndices, null, 128));

                // The default size follows the same pattern as the current jitter-buffer size,
                // with only the key and the attribute changed.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_JB_DEFAULT_SIZE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_TDM_JB_DEFAULT_SIZE,
                            m_BasicMIBAttrIndices, null, 128));

                // The minimum size is one bound of the jitter-buffer range. The maximum follows in
                // the next entry, with identical arguments apart from the attribute.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_JB_MIN_SIZE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_TDM_JB_MIN_SIZE,
                            m_BasicMIBAttrIndices, null, 128));

                // The maximum size completes the common-stage jitter-buffer group.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_JB_MAX_SIZE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_TDM_JB_MAX_SIZE,
                            m_BasicMIBAttrIndices, null, 128));
                // Unlike the other jitter-buffer entries, the evaluated size is placed at stage
                // zero, though it keeps their fifth argument of 128.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_JB_EVAL_SIZE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ZERO, ATTR_TDM_JB_EVAL_SIZE,
                            m_BasicMIBAttrIndices, null, 128));

                // The field key is INTERNAL_DESIRED_TRUNKS_NUM, but the attribute is
                // ATTR_IDU_DESIRED_TRUNKS. Lookups go by the key, so code that asks for this value
                // must use the key name. The fifth argument is 64, which no other entry uses.
                m_OIDMappingTable.Add(BLConsts.eObjFields.INTERNAL_DESIRED_TRUNKS_NUM,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWO,
                            ATTR_IDU_DESIRED_TRUNKS, m_BasicMIBAttrIndices, null, 64));

                // The VLAN entries use stage six, the same stage as the antenna entries further
                // down, but their fifth argument is 128 rather than 512.
                m_OIDMappingTable.Add(BLConsts.eObjFields.VLAN_ID,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_SIX,
                                             ATTR_VLAN_ID,
                                             m_BasicMIBAttrIndices,
                                             null,
                                             128));

                // The VLAN priority matches the VLAN identifier entry in stage, index set and
                // fifth argument.
                m_OIDMappingTable.Add(BLConsts.eObjFields.VLAN_PRIORITY,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_SIX,
                                             ATTR_VLAN_PRIORITY,
                                             m_BasicMIBAttrIndices,
                                             null,
                                             128));


                //-----------------------------------------------------------------------------------
                // Init Common Attributes
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.INIT_BUZZER_ADMIN_STATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE,
                            ATTR_INIT_BUZZER_ADMIN_STATE, m_BasicMIBAttrIndices, null, 1 /*FFU*/));

                // This entry shares stage one with the other initialisation entries, and its fifth
                // argument is 1, as for the buzzer entry above.
                m_OIDMappingTable.Add(BLConsts.eObjFields.INIT_READ_COMMUNITY,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE,
                            ATTR_INIT_READ_COMMUNITY, m_BasicMIBAttrIndices, null, 1 /*FFU*/));

                // The working mode is at stage one but has a fifth argument of 2, the same value
                // the agent version entries use.
                m_OIDMappingTable.Add(BLConsts.eObjFields.AIR_LINK_WORKING_MODE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE,
                            ATTR_AIR_LINK_WORKING_MODE, m_BasicMIBAttrIndices, null, 2));

                // -> ATTR_INIT_DESIRED_SERVICE is irrelevant for the ODU.
                m_OIDMappingTable.Add(BLConsts.eObjFields.INIT_MAJOR_AGENT_VERSION,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE,
                            ATTR_COMMON_MAJOR_AGENT_VERSION, m_BasicMIBAttrIndices, null, 2));

                // The minor agent version uses the same stage, indices and fifth argument as the
                // major version above, so both parts of the version are mapped together.
                m_OIDMappingTable.Add(BLConsts.eObjFields.INIT_MINOR_AGENT_VERSION,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE,
                            ATTR_COMMON_MINOR_AGENT_VERSION, m_BasicMIBAttrIndices, null, 2));
                // SYSUP_TIME maps ATTR_SYS_UP_TIME at stage one. A separate key, SYS_UP_TIME, maps
                // the same attribute again at stage fifty. Because the keys differ, both entries
                // exist side by side, and the stage depends on which key is looked up.
                m_OIDMappingTable.Add(BLConsts.eObjFields.SYSUP_TIME,
                       new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE,
                           ATTR_SYS_UP_TIME, m_BasicMIBAttrIndices, null, 1));

                // If it's the ODU with no remote then don't query the resynch(Link) .
                m_OIDMappingTable.Add(BLConsts.eObjFields.LINK_RESYNCH,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ZERO, ATTR_LINK_RESYNCH,
                            m_BasicMIBAttrIndices, null, 1));


                //-----------------------------------------------------------------------------------
                // Queries Stage Six - Antenna Attributes - Only for ODU500FD
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.ANTENNA_GAIN,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_SIX,
                            ATTR_ANTENNA_GAIN, m_BasicMIBAttrIndices, null, 512));
                // The antenna entries all use stage six and a fifth argument of 512. That value
                // appears nowhere else in the table.
                m_OIDMappingTable.Add(BLConsts.eObjFields.FEEDER_LOSS,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_SIX,
                            ATTR_FEEDER_LOSS, m_BasicMIBAttrIndices, null, 512));
                // The maximum gain is paired with the minimum gain entry that follows. Together
                // they give the range for ANTENNA_GAIN above.
                m_OIDMappingTable.Add(BLConsts.eObjFields.MAX_ANTENNA_GAIN,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_SIX,
                                        ATTR_MAX_ANTENNA_GAIN, m_BasicMIBAttrIndices,
                                        null,
                                        512));
                // The minimum gain is the lower half of the gain range and matches the maximum
                // entry in every argument except the attribute.
                m_OIDMappingTable.Add(BLConsts.eObjFields.MIN_ANTENNA_GAIN,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_SIX,
                                        ATTR_MIN_ANTENNA_GAIN, m_BasicMIBAttrIndices,
                                        null,
                                        512));
                // This entry uses the same stage, indices and fifth argument as the other antenna
                // gain entries.
                m_OIDMappingTable.Add(BLConsts.eObjFields.ANTENNA_GAIN_SUPPORTED,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_SIX,
                                        ATTR_ANTENNA_GAIN_SUPPORTED, m_BasicMIBAttrIndices,
                                        null, 512));

                //-----------------------------------------------------------------------------------
                // Queries - TDM Attributes
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_LINE_CODING,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_FOUR,
                                        ATTR_TDM_LINE_CODING,
                                        m_BasicMIBAttrIndices,
                                        null,
                                        1));
                // The current transmit clock uses m_TDMTxClockLoopbackMIBAttrIndices and a fifth
                // argument of 2048, like TDM_LOOPBACK. The two are the only entries that use this
                // index set, though loopback is placed at stage twelve.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_CURRENT_TX_CLOCK,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_FOUR,
                                          ATTR_TDM_CURRENT_TX_CLOCK,
                                          m_TDMTxClockLoopbackMIBAttrIndices,
                                          null,
                                          2048));

                // This is in the same stage four as the current clock, but it uses the basic
                // indices and a fifth argument of 1 instead of the clock-and-loopback index set.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_TX_CLOCK_AVAILABLE_STATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_FOUR,
                                          ATTR_TDM_TX_CLOCK_AVAILABLE_STATE,
                                          m_BasicMIBAttrIndices,
                                          null,
                                          1));

                // Loopback is mapped at stage twelve, unlike the stage-four TDM entries above,
                // while it shares the index set and fifth argument of the current transmit clock.
                m_OIDMappingTable.Add(BLConsts.eObjFields.TDM_LOOPBACK,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWELVE,
                            ATTR_TDM_LOOPBACK, m_TDMTxClockLoopbackMIBAttrIndices, null, 2048));

                //-----------------------------------------------------------------------------------
                // Queries Common
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.CHANNELS_OPER_STATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ELEVEN, ATTR_CHANNELS_FREQ_OPER_STATE,
                            m_ChannelsLocalMIBAttrIndices, null));

                // The channel availability entry, at stage ten, and the operating-state entry
                // above, at stage eleven, both use the per-channel local indices with no remote
                // set. They are built through the constructor form that takes no fifth argument.
                m_OIDMappingTable.Add(BLConsts.eObjFields.CHANNELS_AVAILABE_STATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TEN, ATTR_CHANNELS_FREQ_AVAIL_STATE,
                            m_ChannelsLocalMIBAttrIndices, null ));

                // The channel count is mapped at stage one, a lower stage number than the
                // per-channel state entries at ten and eleven. It uses the basic indices.
                m_OIDMappingTable.Add(BLConsts.eObjFields.CHANNELS_NUMBER,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE, ATTR_CHANNELS_NUMBER,
                            m_BasicMIBAttrIndices, null ));

                // The DFS state sits at stage one with the channel count, while the ACS state that
                // follows uses the common stage.
                m_OIDMappingTable.Add(BLConsts.eObjFields.DFS_STATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE, ATTR_DFS_STATE,
                            m_BasicMIBAttrIndices, null));

                // Like the other entries from here to the end, this is built through the
                // four-argument constructor and has no fifth argument.
                m_OIDMappingTable.Add(BLConsts.eObjFields.ACS_STATE,
                       new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_COMMON, ATTR_ACS_STATE,
                           m_BasicMIBAttrIndices, null));

                //-----------------------------------------------------------------------------------
                // System Up Time
                //-----------------------------------------------------------------------------------
                m_OIDMappingTable.Add(BLConsts.eObjFields.SYS_UP_TIME,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_FIFTY, ATTR_SYS_UP_TIME,
                            m_BasicMIBAttrIndices, null ));


                // This entry begins a group at stage twenty one. The group also holds the port
                // status entries and the external alarm entries.
                m_OIDMappingTable.Add(BLConsts.eObjFields.IDU_AGING_TIME,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_IDU_AGING_TIME,
                            m_BasicMIBAttrIndices, null));

                // The LAN port count is at stage twenty one, but the Ethernet port count in the
                // next entry is at stage one. The two counts are mapped to different stages.
                m_OIDMappingTable.Add(BLConsts.eObjFields.INIT_NUM_OF_LAN_PORTS,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_INIT_NUM_OF_LAN_PORTS,
                            m_BasicMIBAttrIndices, null));

                // This is the only port-count entry at stage one. Its neighbours in this part of
                // the list are at stage twenty one.
                m_OIDMappingTable.Add(BLConsts.eObjFields.INIT_NUM_OF_ETH_PORTS,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_ONE, ATTR_INIT_NUM_OF_ETH_PORTS,
                            m_BasicMIBAttrIndices, null));

                // The three Ethernet port entries and AVAILABLE_CHANNEL_BANDWIDTH are the only
                // entries that pass a remote index set. Each of them is given both a local and a
                // remote index set.
                m_OIDMappingTable.Add(BLConsts.eObjFields.ETH_PORT_OPER_STATUS,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_ETH_PORT_OPER_STATUS,
                            m_ethernetPortsLocalIndices , m_ethernetPortsRemoteIndices));

                // The admin status uses the same local and remote port index sets as the operating
                // status above.
                m_OIDMappingTable.Add(BLConsts.eObjFields.ETH_PORT_ADMIN_STATUS,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_ETH_PORT_ADMIN_STATUS,
                            m_ethernetPortsLocalIndices, m_ethernetPortsRemoteIndices));

                // The fail action completes the three Ethernet port entries, which share stage
                // twenty one and both port index sets.
                m_OIDMappingTable.Add(BLConsts.eObjFields.ETH_PORT_FAIL_ACTION,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_ETH_PORT_FAIL_ACTION,
                            m_ethernetPortsLocalIndices, m_ethernetPortsRemoteIndices));

                // The text, admin state and status alarm entries share
                // m_externalAlarmTableMIBAttrIndices. Each of them is addressed through the alarm
                // table's index set rather than the basic one.
                m_OIDMappingTable.Add(BLConsts.eObjFields.EXT_ALARM_TEXT,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_EXT_ALARM_TEXT,
                            m_externalAlarmTableMIBAttrIndices, null));

                // The admin state uses the same alarm table indices and stage as the alarm text.
                m_OIDMappingTable.Add(BLConsts.eObjFields.EXT_ALARM_ADMIN_STATE,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_EXT_ALARM_ADMIN_STATE,
                            m_externalAlarmTableMIBAttrIndices, null));

                // The status is the last entry built on the alarm table index set.
                m_OIDMappingTable.Add(BLConsts.eObjFields.EXT_ALARM_STATUS,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_EXT_ALARM_STATUS,
                            m_externalAlarmTableMIBAttrIndices, null));

                // The alarm count keeps the stage of the alarm entries but uses the basic indices
                // rather than the alarm table index set.
                m_OIDMappingTable.Add(BLConsts.eObjFields.EXT_ALARM_COUNT,
                        new AttributeWrapper(GlobalConsts.eQueryStages.QUERY_STAGE_TWENTY_ONE, ATTR_EXT_ALARM_COUNT,
                            m_BasicMIBAttrIndices, null));
            }
            catch (Exception e)
            {
                // Only the stack trace and the message are logged. The exception is not rethrown,
                // so callers cannot tell that the table may be incomplete.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
            // This return is reached on both the normal path and the exception path, and the table
            // is left as it stood when control left the try block.
            return;
        }

        #endregion <-- Attributes Events Mapping Initialization -->
    }
}
