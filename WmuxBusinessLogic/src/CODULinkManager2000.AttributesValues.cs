/*
 * Registers this link manager's attributes in its local and remote value tables and builds the
 * string index lists for indexed MIB attributes. InitAttributesValuesTable lets the base class
 * register its entries first. It then adds each attribute with a null value, expanding indexed
 * attributes into one key per index. InitMIBIndicesArrays also calls the base first, then builds
 * index lists whose ranges match those key loops. The CRC error loop in the attribute table reads
 * _crcErrorsMibIndexes, so it relies on InitMIBIndicesArrays having assigned that list.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// This class was based upon the CODULinkManager which contained access to attributes requeqired for WiMax-Winlink2k (Platino) platform
    /// As opposed to Platino, which the protocols parameters are fixed hexadecimal mibs, this platform's parameters are "readable" mibs (winlink1000..RadPhyProtocolType)
    /// </summary>
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        /// <summary>
        /// Init attributes values table
        /// </summary>
        protected override void InitAttributesValuesTable()
        {
            // The base class registers its entries first, and the keys below extend that same
            // table.
            base.InitAttributesValuesTable();

            //TDM MinMax
            foreach (GlobalConsts.eTDMBitmask i in Enum.GetValues(typeof(GlobalConsts.eTDMBitmask)))
            {
                // The numeric value is used twice: it filters out non-positive members and it
                // becomes the key suffix. For example, a member with value 2 yields five keys
                // ending in 2.
                int iIntValue = (Int32)i;

                //Not for No Suppport
                if (iIntValue > 0)
                {
                    // Each positive bitmask member gets five keys: index, state, reason, minimum
                    // rate index and maximum rate index.
                    AddAttrebuteValueBoth(ATTR_ARA_POS_SERVICES_INDEX + iIntValue, null);
                    AddAttrebuteValueBoth(ATTR_ARA_POS_SERVICES_STATE + iIntValue, null);
                    AddAttrebuteValueBoth(ATTR_ARA_POS_SERVICES_REASON + iIntValue, null);
                    AddAttrebuteValueBoth(ATTR_ARA_POS_SERVICES_MIN_RATE_INDEX + iIntValue, null);
                    AddAttrebuteValueBoth(ATTR_ARA_POS_SERVICES_MAX_RATE_INDEX + iIntValue, null);
                }
            }

            // Sixteen TDM lines, indexes 0 through 15. These match the "0" to "15" entries that
            // InitMIBIndicesArrays adds to m_TDMTxClockLoopbackMIBAttrIndices.
            for (int i = 0; i <= 15; i++)
            {
                AddAttrebuteValueBoth(ATTR_TDM_CURRENT_TX_CLOCK + i, null);
            }

            for (int i = 0; i <= 15; i++)
            {
                AddAttrebuteValueBoth(ATTR_TDM_LOOPBACK + i, null);
            }

            //CurrentTDMDrops
            AddAttrebuteValueBoth(ATTR_BASIC_TDM_CURRENT_DROPS, null);

            //CurrentBlocks
            AddAttrebuteValueBoth(ATTR_TDM_CURRENT_BLOCKS, null);
            AddAttrebuteValueBoth(ATTR_TDM_CURRENT_BLOCKS_HIGH, null);

            // The range is inclusive, so both MIN_RATE_INDEX and MAX_RATE_INDEX get an
            // available-rate key and a max-TX-power key. The same range fills m_RateMIBAttrIndices
            // and m_MaxTXPowerMIBAttrIndices.
            for (int i = MIN_RATE_INDEX; i <= MAX_RATE_INDEX; i++)
            {
                AddAttrebuteValueBoth(ATTR_AVAILABLE_RATE_INDEX + i, null);
                AddAttrebuteValueBoth(ATTR_MAX_TX_POWER + i, null);
            }

            // The loop starts one above MIN_RATE_INDEX, so remaining-rate and trunk-cost get no
            // key for the lowest rate index.
            for (int i = MIN_RATE_INDEX + 1; i <= MAX_RATE_INDEX; i++)
            {
                AddAttrebuteValueBoth(ATTR_POS_SERVICES_REMAINING_RATE + i, null);
                AddAttrebuteValueBoth(ATTR_POS_SERVICES_TRUNK_COST + i, null);
            }

            AddAttrebuteValueBoth(ATTR_TOTAL_TX_POWER, null);
            AddAttrebuteValueBoth(ATTR_ANTENNA_TYPE, null);
            AddAttrebuteValueBoth(ATTR_RSS_BALANCE, null);

            // Local Spectrum
            AddAttrebuteValueBoth(ATTR_ODU_RXPOWER_ANT_B, null);
            AddAttrebuteValueBoth(ATTR_ODU_SPEC_OPER_STATE, null);
            AddAttrebuteValueBoth(ATTR_ODU_SPEC_TIMESTAMP, null);
            AddAttrebuteValueBoth(ATTR_ODU_RXPOWER_ANT_A, null);
            AddAttrebuteValueBoth(ATTR_ODU_SPEC_NUM_OF_CHANNELS, null);
            // Channels 1 through 150 inclusive, with fourteen keys per channel, which makes 2100
            // keys in all.
            for (int i = 1; i <= 150; i++)
            {
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_FREQ + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_IS_SCANNED + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_LAST_ANT_A + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_LAST_ANT_B + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_AVG_ANT_A + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_AVG_ANT_B + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_MAX_ANT_A + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_MAX_ANT_B + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_IS_CACED + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_LAST_CAC_TIMESTAMP + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_IS_RADAR_DETECTED + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_RADAR_TIMESTAMP + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_SPEC_IS_AVAILABLE + i, null);
                AddAttrebuteValueBoth(ATTR_SPECTRUM_TABLE_COMP + i, null);
            }

            AddAttrebuteValueBoth(ATTR_SPECTRUM_TIMEOUT, null);
            AddAttrebuteValueBoth(ATTR_ODU_ATDD_DESIRED, null);
            AddAttrebuteValueBoth(ATTR_ODU_ATDD_CURRENT, null);
            AddAttrebuteValueBoth(ATTR_ODU_ATDD_MIN, null);
            AddAttrebuteValueBoth(ATTR_ODU_ATDD_MAX, null);
            AddAttrebuteValueBoth(ATTR_ODU_ANTENNA_TX_MODE, null);
            AddAttrebuteValueBoth(ATTR_ODU_ANTENNA_STATUS, null);

            // Adds three keys per entry in m_CBWIndexValueMappingTable, numbered from 1, so that
            // table must already be filled here. If it is empty, no keys are added.
            for (int i = 1; i <= m_CBWIndexValueMappingTable.Count; i++)
            {
                AddAttrebuteValueBoth(ATTR_ODU_CBW_ATDD_CONFLICT + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_CBW_ATDD_MIN + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_CBW_ATDD_MAX + i, null);
            }

            // QoS

            AddAttrebuteValueBoth(ATTR_ODU_QOS_MODE, null);
            AddAttrebuteValueBoth(ATTR_ODU_QOS_MAX_RT_WEIGHT, null);

            // The condition i < 5 gives indexes 1 to 4, the same four entries as
            // m_qosMIBAttrIndices.
            for (int i = 1; i < 5; i++)
            {
                AddAttrebuteValueBoth(ATTR_ODU_QOS_VLAN + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_QOS_DIFFSERV + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_QOS_MIR + i, null);
                AddAttrebuteValueBoth(ATTR_ODU_QOS_WEIGHT + i, null);
            }

            //Distance
            AddAttrebuteValueBoth(ATTR_ODU_DISTANCE_STR, null);

            //ETh port 4 attributes
            AddAttrebuteValueBoth(ATTR_ETH_PORT_OPER_STATUS + 4, null);
            // Only port 4 gets these three keys in this method.
            AddAttrebuteValueBoth(ATTR_ETH_PORT_ADMIN_STATUS + 4, null);
            AddAttrebuteValueBoth(ATTR_ETH_PORT_FAIL_ACTION + 4, null);

            AddAttrebuteValueBoth(ATTR_ODU_ETH_GBESUPPORTED, null);

            AddAttrebuteValueBoth(ATTR_IDU_ETH_GBESUPPORTED, null);
            
            AddAttrebuteValueBoth(ATTR_ODU_ANTENNA_CONNECTION_TYPE, null);

            //WI
            AddAttrebuteValueBoth(ATTR_ODU_WI_SUPPORT, null);
            AddAttrebuteValueBoth(ATTR_IDU_TDMLINECONFIGURATION, null);
            AddAttrebuteValueBoth(ATTR_IDU_PORT_CONNECTIONS, null);
            //Vlan
            AddAttrebuteValueBoth(ATTR_ODU_PORT_VLANSUPPORTED, null);
            AddAttrebuteValueBoth(ATTR_ODU_PORT_VLAN_INGRESS_MODE, null);
            AddAttrebuteValueBoth(ATTR_ODU_PORT_VLAN_EGRESS_MODE, null);
            AddAttrebuteValueBoth(ATTR_ODU_PORT_VLAN_EGRESS_TAG, null);
            AddAttrebuteValueBoth(ATTR_ODU_PORT_VLAN_PROVIDER_TAG, null);
            AddAttrebuteValueBoth(ATTR_ODU_PORT_VLAN_FILTER, null);

            //Vlan IDU FW 6 0
            AddAttrebuteValueBoth(ATTR_IDU_ADM_VLAN_MODE, null);
            AddAttrebuteValueBoth(ATTR_IDU_ADM_VLAN_MEMBER_VIDS, null);
            AddAttrebuteValueBoth(ATTR_IDU_ADM_VLAN_MEMBER_PORTS_CODE, null);
            AddAttrebuteValueBoth(ATTR_IDU_ADM_VLAN_MEMBER_UNTAG_HANDELED, null);
            AddAttrebuteValueBoth(ATTR_IDU_ADM_VLAN_MEMBER_TAG, null);

            //Health
            AddAttrebuteValueBoth(ATTR_ODU_SYNCLOSS_THRESHOLD, null);
            AddAttrebuteValueBoth(ATTR_ODU_PREFERED_CHALNNELS, null);
            AddAttrebuteValueBoth(ATTR_IDU_CABLE_CRC_ERRORS, null);
            // The list holds "1", "2", "3" and "10", which gives four interface error keys.
            foreach (string ErrorMibIndex in _crcErrorsMibIndexes)
                AddAttrebuteValueBoth(ATTR_INTERFACES_ERROR + ErrorMibIndex, null);
            AddAttrebuteValueBoth(ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION, null);

            //HSS PTP
            AddAttrebuteValueBoth(ATTR_HSS_SYNC_STAT_ETH, null);
            AddAttrebuteValueBoth(ATTR_HSS_DOMAIN_ID, null);
            AddAttrebuteValueBoth(ATTR_HSS_EHSM_IP_ADDRESS, null);
            AddAttrebuteValueBoth(ATTR_HSS_DELAY_TO_EHSM, null);
            AddAttrebuteValueBoth(ATTR_HSS_SYNC_ACQUSITION_SEC, null);
            AddAttrebuteValueBoth(ATTR_HSS_DESIRED_SYNC_PROTO, null);
            AddAttrebuteValueBoth(ATTR_HSS_SUPPORTED_SYNC_PROTO, null);

            AddAttrebuteValueBoth(ATTR_HSS_ETHERNET_VLAN, null);
            AddAttrebuteValueBoth(ATTR_HSS_DISCOVER, null);
            AddAttrebuteValueBoth(ATTR_HSS_DISCOVERED_ODUS_NUM, null);
            AddAttrebuteValueBoth(ATTR_HSS_ASSOSIATED_CU_NUM, null);
            AddAttrebuteValueBoth(ATTR_HSS_MASTER_SLAVE_COMPAT, null);
            // The strict less-than runs indexes from 1 to MAX_HSS_ETH_TABLE_SIZE - 1; a size of 5
            // would give four keys. The discover loop below follows the same rule with its own
            // size.
            for (int i = 1; i < MAX_HSS_ETH_TABLE_SIZE; i++)
            {
                AddAttrebuteValueBoth(ATTR_HSS_ASSOSIATED_CU_DESCRIPTION + i, null);
            }
            for (int i = 1; i < MAX_HSS_DISCOVER_TABLE_SIZE; i++)
            {
                AddAttrebuteValueBoth(ATTR_HSS_DISCOVER_DESCRIPTION + i, null);
            }

            //Adding the Provision-only attribute but not doing "AddAttrebuteValueBoth" so it will not be sent.
            //Its value will be calculated by the "m_ItemsUpdateStrategyTable" in InitUpdateStrategyTable.
            m_localAttributesValues.Add(ATTR_ODU_AGGREGATED_CAPACITY, "");
            // This entry goes into both tables directly and starts as an empty string rather than
            // null.
            m_remoteAttributesValues.Add(ATTR_ODU_AGGREGATED_CAPACITY, "");

            //SNMPV3 TRAPS
            for (int i = 1; i <= 10; i++)
            {
                // Ten trap hosts, indexes 1 through 10, with three keys each.
                AddAttrebuteValueBoth(ATTR_TRAP_HOST_MODEL + i, null);
                AddAttrebuteValueBoth(ATTR_TRAP_HOST_USER + i, null);
                AddAttrebuteValueBoth(ATTR_TRAP_HOST_PASSWORD + i, null);
            }

            //SNMP
            AddAttrebuteValueBoth(ATTR_SNMP_SUPPORT, null);

            //Drs
            AddAttrebuteValueBoth(ATTR_FRADAR_CONFIGURATION, null);
            // Ten radar detection records, indexes 1 through 10, with three keys each.
            for (int i = 1; i <= 10; i++)
            {
                AddAttrebuteValueBoth(ATTR_FRADAR_LAST_DETECTED_TIME + i, null);
                AddAttrebuteValueBoth(ATTR_FRADAR_LAST_DETECTED_RADAR_TYPE + i, null);
                AddAttrebuteValueBoth(ATTR_FRADAR_LAST_DETECTED_FREQUENCY + i, null);
            }
        }

		/// <summary>
        /// Init MIB indices arrays
		/// </summary>
        protected override void InitMIBIndicesArrays()
        {
            // The base class builds its index lists first.
            base.InitMIBIndicesArrays();
            try
            {
                int i = 0;
                // The variable i is reused by every loop below. These two lists are appended to
                // rather than recreated, so they must already exist before this point.
                for (i = 0; i <= 15; i++)
                {
                    m_TDMLineMIBAttrIndices.Add(i.ToString());
                    m_TDMTxClockLoopbackMIBAttrIndices.Add(i.ToString());
                }
                // A new list replaces any earlier one. It ends up holding MIN_RATE_INDEX through
                // MAX_RATE_INDEX as strings, like the rate list below.
                m_MaxTXPowerMIBAttrIndices = new List<string>();
                for (i = MIN_RATE_INDEX; i <= MAX_RATE_INDEX; i++)
                {
                    m_MaxTXPowerMIBAttrIndices.Add(i.ToString());
                }
                m_RateMIBAttrIndices = new List<string>();
                for (i = MIN_RATE_INDEX; i <= MAX_RATE_INDEX; i++)
                {
                    m_RateMIBAttrIndices.Add(i.ToString());
                }

                // The spectrum lists and the HSS PTP lists start empty here, and this method never
                // fills them.
                m_spectrumLocalMIBAttrIndices = new List<string>();
                m_spectrumRemoteMIBAttrIndices = new List<string>();
                // The capacity of 4 matches the four indexes 1 to 4 added below.
                m_qosMIBAttrIndices = new List<string>(4);
                for (i = 1; i < 5; i++)
                {
                    m_qosMIBAttrIndices.Add(i.ToString());
                }

                // The indexes are not contiguous, since 10 follows 3. Each one becomes an
                // interface error key in InitAttributesValuesTable.
                _crcErrorsMibIndexes = new List<string>(){"1", "2", "3", "10"};

                _hssPtpAttrIndices = new List<string>();
                _hssPtpDiscoveryIndices = new List<string>();
            }
            catch (Exception e)
            {
                // The exception is logged and not rethrown. Any list not yet assigned when it was
                // thrown keeps its earlier value.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
    }
}
