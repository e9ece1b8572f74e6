/*
 * Builds and adjusts this link manager's table of monitored attributes. InitOIDMonitorTable lets
 * the base class fill the table first. It then adds entries to m_OIDMonitorTable, keyed by a
 * BLConsts.eObjFields value, and each wrapper holds a query stage, an attribute constant, the
 * shared m_BasicMIBAttrIndices, null and a numeric argument. FillSiteMonitorAttributes then adds
 * the site-monitor-stage entries. The Activate overrides flip the Activated flag on entries that
 * must already be in the table, so InitOIDMonitorTable has to run before them.
 * UpdateSupportedFeaturesObj creates the local or remote CSupportedFeatures2000 object on first
 * use and then defers to the base; every failure is logged and swallowed.
 */
using System;
using System.Linq;
using Caliburn.Micro;
using WmuxDALCommon;
using WmuxDALIntefaces;
using System.Timers;
using WmuxCommonCS;
using WmuxSnmpMng;
using WmuxDALImpl;


namespace WmuxBusinessLogic
{
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        //This function initializes a table of all managed attributes, these attributes will be monitored in case they are activated.
        protected override void InitOIDMonitorTable()
        {
            // The base entries go in first, so the additions below sit on top of them. If the base
            // already holds one of the keys used here, that Add throws, which ends up in the catch
            // and stops the rest of the filling.
            base.InitOIDMonitorTable();
           
            // Each Add below runs in order inside one try. An exception from any of them skips
            // every later Add, including the whole site group filled by FillSiteMonitorAttributes
            // at the end.
            try
            {
                //-----------------------------ODU Attributes---------------------------------//
                //Basic Config queries
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_link_status, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_LINK_STATUS, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_name, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_LINK_NAME, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_ssid, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_SSID, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_cbw, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_CURRENT_CBW, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_frequency, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_CURRENT_FREQUENCY, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_radio_modulation, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_CURRENT_RATE_INDEX, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_aairDuplexMode, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_AIR_MASTER_SLAVE, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_srvMode, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_SRV_MODE, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_rfd, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_RFD, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_rxPower, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_RX_POWER, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_total_frames, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_TOTAL_FRAMES, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_bad_frames, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_BAD_FRAMES, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_port_in_bytes, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_PORT_IN_BYTES, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_port_out_bytes, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_PORT_OUT_BYTES, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_port_in_frames, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_PORT_IN_FRAMES, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_port_out_frames, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_PORT_OUT_FRAMES, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                // The changes-counter entry sits in the same group and uses the same arguments as
                // the basic link fields.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.iduMonitor_changesCounter, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_CHANGES_COUNTER, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                //IDU queries
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_idu_product_type, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_IDU_PRODUCT_TYPE, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_idu_hw_revision, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_IDU_HW_REV, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_idu_sw_revision, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_IDU_SW_REV, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                // The mounted and licensed trunk entries pass 2 as the fifth argument where their
                // neighbours pass 1. Keep the value per entry when copying a line.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_mounted_trunks, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_IDU_MOUNTED_TRUNKS, m_BasicMIBAttrIndices, null, 2, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_configured_trunks, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_IDU_LICENSED_TRUNKS, m_BasicMIBAttrIndices, null, 2, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_serial_number, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_IDU_SERIAL_NUMBER, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                //RTP\ARA queries
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_ara_ethIpConnection, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ARA_ETH_AVAILABLE, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_ara_ethActive, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ARA_ETH_ACTIVE, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_ara_ethThoroughput, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ARA_ETH_THROUGHPUT, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                // These two trunk entries use the ATTR_BASIC_* constants and the value 1. They
                // differ from the IDU trunk entries above, which use 2.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_available_trunks, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_AVAILABLE_TRUNKS, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_link_active_trunks, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_ACTIVE_TRUNKS, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_ara_remoteTdmQuality, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ARA_REMOTE_TDM_QUALITY, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_ara_remoteTdmEvalQuality, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ARA_REMOTE_TDM_EVAL_QUALITY, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                //TDM Tunl Statistics queries
                m_OIDMonitorTable.Add(BLConsts.eObjFields.line_statistics_line_state, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_TDM_LINE_STATUS_STR, m_BasicMIBAttrIndices, null, 2, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.line_statistics_line_drops, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_TDM_CURRENT_DROPS, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.line_statistics_line_current_blocks, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_TDM_CURRENT_BLOCKS, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.line_statistics_line_current_high_blocks, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_TDM_CURRENT_BLOCKS_HIGH, m_BasicMIBAttrIndices, null, 2, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                m_OIDMonitorTable.Add(BLConsts.eObjFields.line_statistics_line_tdmType, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_TDM_TYPE, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                // The allocated-lines field reads the T1 available-trunks attribute with 2 as the
                // fifth argument.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.line_statistics_lines_allocated, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_AVAILABLE_TRUNKS_T1, m_BasicMIBAttrIndices, null, 2, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                //ODU Installation configuration
                m_OIDMonitorTable.Add(BLConsts.eObjFields.installation_aairRssBalance, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_RSS_BALANCE, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));  
                // The link-lock entry also passes 2, unlike the RSS balance entry added just
                // before it.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.basic_opo_link_lock_name, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_BASIC_LINK_LOCK, m_BasicMIBAttrIndices, null, 2, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                 
                //General Configuration group - ALM Output setting
                m_OIDMonitorTable.Add(BLConsts.eObjFields.radio_opo_set_mode, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ODU_SET_MODE, m_BasicMIBAttrIndices, null, 2, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                //Read antenna type from the radio plane
                m_OIDMonitorTable.Add(BLConsts.eObjFields.radio_aair_antenna_type, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ANTENNA_TYPE, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                //IDU OPO Configuration
                m_OIDMonitorTable.Add(BLConsts.eObjFields.iduOpo_configuration_mode, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_IDU_OPO_MODE, m_BasicMIBAttrIndices, null, (UInt32)PeerRecordHolder.peerTableFormat.OPO_PEER, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                // This entry and the one before it cast an OPO_PEER member of
                // PeerRecordHolder.peerTableFormat to UInt32 for the fifth argument, instead of
                // passing a literal.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.iduOpo_configuration_operation_status, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_IDU_OPO_OPERATION_STATUS, m_BasicMIBAttrIndices, null, (UInt32)PeerRecordHolder.peerTableFormat.OPO_PEER, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                
               
                
                //ODU Only Monitoor attribtes from generic MIB
                //Installation
                m_OIDMonitorTable.Add(BLConsts.eObjFields.installation_aairTpcCurPower, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ODU_ATDD_CURRENT, m_BasicMIBAttrIndices, null, CARRIER2_HW_INDEX));
                // This entry and the one before it pass only five arguments, with
                // CARRIER2_HW_INDEX last and no monitor type. They are built by the shorter
                // constructor overload, and installation_aairTpcDesPower is also listed in
                // InitMonitorConfigurationAttributesList.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.installation_aairTpcDesPower, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ODU_ATDD_DESIRED, m_BasicMIBAttrIndices, null, CARRIER2_HW_INDEX));
                //General Configuration group - System frame fill
                m_OIDMonitorTable.Add(BLConsts.eObjFields.conf_gen_system_frame_fill, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_FRAME_FILL_MODE, m_BasicMIBAttrIndices, null, 8, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                //Account
                m_OIDMonitorTable.Add(BLConsts.eObjFields.account_chat_currentIndex, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ODU_CHAT_CURRENT_INDEX, m_BasicMIBAttrIndices, null, (int)eRelevantPartner.ePartnerETSI, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                // Both chat entries cast eRelevantPartner.ePartnerETSI to int for the fifth
                // argument.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.account_chat_isTyping, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_ODU_CHAT_TYPING_IN_PROGRESS, m_BasicMIBAttrIndices, null, (int)eRelevantPartner.ePartnerETSI, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                //Ring Protection Statitics
                m_OIDMonitorTable.Add(BLConsts.eObjFields.rpl_status, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_RING_RPL_STATE, m_BasicMIBAttrIndices, null, (int)eRelevantPartner.ePartnerRing, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
                // Both ring protection entries cast eRelevantPartner.ePartnerRing to int for the
                // fifth argument.
                m_OIDMonitorTable.Add(BLConsts.eObjFields.link_mode, new AttributeWrapper(GlobalConsts.eQueryStages.monitor_stage, ATTR_RING_LINK_MODE, m_BasicMIBAttrIndices, null, (int)eRelevantPartner.ePartnerRing, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));

                //-----------------------------Site Manager Attributes---------------------------------//
                FillSiteMonitorAttributes();
            }
            catch (Exception ex)
            {
                // Only the stack trace and message are logged and the exception is not rethrown.
                // After a failure the caller carries on with a partly filled table, and every
                // entry from the failing Add onward is missing.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// Adds the site-manager entries. It has no try of its own and is called only inside
        /// InitOIDMonitorTable's try, so its exceptions reach that catch.
        /// </summary>
        private void FillSiteMonitorAttributes()
        {
            // One local holds the stage for every entry below, so they all use siteMonitor_stage
            // instead of monitor_stage, and the stage can be changed in one place.
            GlobalConsts.eQueryStages queryStage = GlobalConsts.eQueryStages.siteMonitor_stage;

            // The three radio power entries use the same arguments and differ only in key and
            // attribute constant.
            m_OIDMonitorTable.Add(BLConsts.eObjFields.radio_aair_current_tx_power, new AttributeWrapper(queryStage, ATTR_CURRENT_TX_POWER, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.radio_aair_max_eirp, new AttributeWrapper(queryStage, ATTR_MAX_EIRP, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.radio_total_tx_power, new AttributeWrapper(queryStage, ATTR_TOTAL_TX_POWER, m_BasicMIBAttrIndices, null, 1, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            // The SFP properties entry casts CPeerRecord2000.eOPOIndices.primaryLow to uint for
            // its fifth argument.
            m_OIDMonitorTable.Add(BLConsts.eObjFields.conf_sys_sfpProperties, new AttributeWrapper(queryStage, ATTR_SFP_PROPERTIES, m_BasicMIBAttrIndices, null,(uint)(CPeerRecord2000.eOPOIndices.primaryLow), CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            // The VLAN-supported entry passes the literal 4096 as its fifth argument, unlike the
            // other entries in this group.
            m_OIDMonitorTable.Add(BLConsts.eObjFields.port_vlanSupportedStatus, new AttributeWrapper(queryStage, ATTR_ODU_PORT_VLANSUPPORTED, m_BasicMIBAttrIndices, null, 4096, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));

            //HSS
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_dwncnv_clock_sync_current_opr_state, new AttributeWrapper(queryStage, ATTR_HSS_CURRENT_OPER_STATE, m_BasicMIBAttrIndices, null, (uint)CPeerRecordHSS2000.eHSSIndices.downCnvSyncClockModule, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            // This entry, the one before it and the next one all use
            // CPeerRecordHSS2000.eHSSIndices.downCnvSyncClockModule cast to uint, so the three
            // clock-sync fields share one fifth argument.
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_dwncnv_clock_sync_desired_opr_state, new AttributeWrapper(queryStage, ATTR_HSS_DESIRED_OPER_STATE, m_BasicMIBAttrIndices, null, (uint)CPeerRecordHSS2000.eHSSIndices.downCnvSyncClockModule, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_dwncnv_clock_sync_current_sync_status, new AttributeWrapper(queryStage, ATTR_HSS_SYNCH_STATUS, m_BasicMIBAttrIndices, null, (uint)CPeerRecordHSS2000.eHSSIndices.downCnvSyncClockModule, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            
            // The three pulse generator entries share
            // CPeerRecordHSS2000.eHSSIndices.cdmaSyncPulsesGenerator cast to uint.
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_cdma_sync_pulses_generator_current_operation_status, new AttributeWrapper(queryStage, ATTR_HSS_EXT_PULSES_STATUS, m_BasicMIBAttrIndices, null, (uint)CPeerRecordHSS2000.eHSSIndices.cdmaSyncPulsesGenerator, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_cdma_sync_pulses_generator_current_pulse_type, new AttributeWrapper(queryStage, ATTR_HSS_EXT_PULSE_TYPE, m_BasicMIBAttrIndices, null, (uint)CPeerRecordHSS2000.eHSSIndices.cdmaSyncPulsesGenerator, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_cdma_sync_pulses_generator_desired_pulse_type, new AttributeWrapper(queryStage, ATTR_HSS_DESIRED_EXT_PULSE_TYPE, m_BasicMIBAttrIndices, null, (uint)CPeerRecordHSS2000.eHSSIndices.cdmaSyncPulsesGenerator, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));

            // This entry and the five after it, except the sync-acquisition-seconds entry, share
            // the hexadecimal literal 0x00004000 as the fifth argument.
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_ieee1588_current_sync_status, new AttributeWrapper(queryStage, ATTR_HSS_SYNC_STAT_ETH, m_BasicMIBAttrIndices, null, 0x00004000, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_ieee1588_supported_synchronization_protocol , new AttributeWrapper(queryStage, ATTR_HSS_SUPPORTED_SYNC_PROTO, m_BasicMIBAttrIndices, null, 0x00004000, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_ieee1588_desired_synchronization_protocol , new AttributeWrapper(queryStage, ATTR_HSS_DESIRED_SYNC_PROTO, m_BasicMIBAttrIndices, null, 0x00004000, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_ieee1588_domain_id , new AttributeWrapper(queryStage, ATTR_HSS_DOMAIN_ID, m_BasicMIBAttrIndices, null, 0x00004000, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_ehsm_ip_address  , new AttributeWrapper(queryStage, ATTR_HSS_EHSM_IP_ADDRESS, m_BasicMIBAttrIndices, null, 0x00004000, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_delay_to_ehsm   , new AttributeWrapper(queryStage, ATTR_HSS_DELAY_TO_EHSM, m_BasicMIBAttrIndices, null, 0x00004000, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            // The sync-acquisition-seconds entry passes 0x00008000, not the 0x00004000 used by the
            // entries around it, so it does not follow its neighbours' value.
            m_OIDMonitorTable.Add(BLConsts.eObjFields.HSS_sync_acquisition_seconds , new AttributeWrapper(queryStage, ATTR_HSS_SYNC_ACQUSITION_SEC, m_BasicMIBAttrIndices, null, 0x00008000, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
            m_OIDMonitorTable.Add(BLConsts.eObjFields.hss_ehsm_eth_vlan_tag   , new AttributeWrapper(queryStage, ATTR_HSS_ETHERNET_VLAN, m_BasicMIBAttrIndices, null, 0x00004000, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeFast));
    }

        /// <summary>
        /// Turns the IDU monitor set on or off. The base sets its own entries first, and this
        /// override then sets the two current-block counters to the same flag.
        /// </summary>
        protected override void ActivateIduMonitorAttributes(bool p_activate)
        {
            // The base runs before the two assignments, so whatever it sets for these keys is
            // overwritten with p_activate.
            base.ActivateIduMonitorAttributes(p_activate);
            try
            {
                // ActivateTDMMonitorAttributes writes the same two keys, so when both are called
                // the later call decides their state. The indexer needs each key to be present,
                // which holds only if InitOIDMonitorTable got past these Adds.
                m_OIDMonitorTable[BLConsts.eObjFields.line_statistics_line_current_blocks].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.line_statistics_line_current_high_blocks].Activated = p_activate;
            }
            catch (Exception ex)
            {
                // If the first assignment throws, the second one is skipped. The error is then
                // logged and not rethrown.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Turns the IDU init-time monitor set on or off. On top of the base, only the
        /// serial-number entry is added here.
        /// </summary>
        protected override void ActivateIduMonitorInitAttributes(bool p_activate)
        {
            // The base call comes first, so the serial-number flag set below is the last write to
            // that key.
            base.ActivateIduMonitorInitAttributes(p_activate);
            try
            {
                // The serial-number entry must be in the table. If the filling in
                // InitOIDMonitorTable stopped early, this indexer fails, and the failure is logged
                // below.
                m_OIDMonitorTable[BLConsts.eObjFields.basic_link_serial_number].Activated = p_activate;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Turns the TDM monitor set on or off. After the base call it sets the same pair of block
        /// counters that ActivateIduMonitorAttributes sets.
        /// </summary>
        protected override void ActivateTDMMonitorAttributes(bool p_activate)
        {
            // As in the IDU override, the base goes first and the two flags below overwrite
            // anything it set for these keys.
            base.ActivateTDMMonitorAttributes(p_activate);
            try
            {
                // These are the same two keys as in ActivateIduMonitorAttributes. A later call to
                // either method decides their final Activated value.
                m_OIDMonitorTable[BLConsts.eObjFields.line_statistics_line_current_blocks].Activated = p_activate;
                m_OIDMonitorTable[BLConsts.eObjFields.line_statistics_line_current_high_blocks].Activated = p_activate;
            }
            catch (Exception ex)
            {
                // A missing key or any other exception is logged and swallowed, and the method
                // returns normally.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Extends the base list of configuration attributes read during monitoring with three
        /// fields. All three are also registered as monitor entries in InitOIDMonitorTable.
        /// </summary>
        protected override void InitMonitorConfigurationAttributesList()
        {
            //--- call base InitMonitorConfigurationAttributesList() because we need some base attributes to be filled too
            base.InitMonitorConfigurationAttributesList();

            
            // Antenna type, frame fill and desired TPC power are appended after the base's
            // entries. They keep this order in m_monitorConfigAttributesArr.
            m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.radio_aair_antenna_type);
            m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.conf_gen_system_frame_fill);
            m_monitorConfigAttributesArr.Add(BLConsts.eObjFields.installation_aairTpcDesPower);
        }


        /// <summary>
        /// Makes sure the supported-features object for the given side exists, then runs the base
        /// update. Only LOCAL_200 and REMOTE_200 are handled; any other community type returns
        /// false at once and never reaches the base.
        /// </summary>
        protected override bool UpdateSupportedFeaturesObj(GlobalConsts.eCommunityType p_communityType)
        {
            // retVal stays true unless the base call returns a different value. If the base
            // throws, the catch logs the error and the method still returns true.
            bool retVal =true;
            try
            {
                // The local and remote sides each keep their own object, chosen by community type.
                if (p_communityType == GlobalConsts.eCommunityType.LOCAL_200)
                {
                    // The ?? keeps an existing object and builds a CSupportedFeatures2000 only
                    // when the field is null. For example, the first LOCAL_200 call on a null
                    // field creates one, and a second call reuses it. The outer assignment writes
                    // the same reference back.
                    m_localSupportedFeaturesObj = m_localSupportedFeaturesObj ?? (m_localSupportedFeaturesObj = new CSupportedFeatures2000());
                }
                else if (p_communityType == GlobalConsts.eCommunityType.REMOTE_200)
                {
                    // This is the same create-on-first-use step for the remote side, and it leaves
                    // the local object untouched.
                    m_remoteSupportedFeaturesObj = m_remoteSupportedFeaturesObj ?? (m_remoteSupportedFeaturesObj = new CSupportedFeatures2000());
                }
                else
                    return false;

                // The base runs only after the matching object is known to be non-null, and its
                // return value becomes this method's result.
                retVal= base.UpdateSupportedFeaturesObj(p_communityType);
            }
            catch (Exception ex)
            {
                // Exceptions from object creation or from the base are logged here and not passed
                // to the caller.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            // Returns the base's result, or the initial true if the base call threw.
            return retVal;
        }

    }
}
