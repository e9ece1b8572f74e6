// Missing piece of the project, written from its caller (CODULinkManager2000.InternalData/.QosVlanAndHss.cs): MIB attribute names of the 2000-series ODU link manager, for CODULinkManager2000.
// Values are the names of WmuxSnmpMng/Files/Mib.txt, the same as the managers' own constants.
namespace WmuxBusinessLogic
{
    /// <summary>
    /// Holds MIB attribute names as const strings that serve as keys into the per-community
    /// attribute hashtables. Because they are const, each value is compiled into the code that uses
    /// it, so a changed value reaches other assemblies only after they are rebuilt.
    /// </summary>
    public static class CODULinkConstants2000
    {
        public const string ATTR_FRADAR_CONFIGURATION = "winlink1000OduAirDfsAlgorithmTypeState";
        public const string ATTR_FRADAR_LAST_DETECTED_FREQUENCY = "winlink1000OduAirDfsLastDetectedFrequency";
        public const string ATTR_FRADAR_LAST_DETECTED_RADAR_TYPE = "winlink1000OduAirDfsLastDetectedAlgorithmType";
        public const string ATTR_FRADAR_LAST_DETECTED_TIME = "winlink1000OduAirDfsLastDetectedTime";
        public const string ATTR_HSS_ASSOSIATED_CU_DESCRIPTION = "winlink1000OduAirHssAssociatedCUDescription";
        public const string ATTR_HSS_ASSOSIATED_CU_NUM = "winlink1000OduAirHssNumberOfAssociatedCU";
        public const string ATTR_HSS_DELAY_TO_EHSM = "winlink1000OduAirHssDelayToHSM";
        /// <summary>
        /// The value under this name is cast to HssSyncProtocols and stored without a change check.
        /// It is read only when the product supports HSS over Ethernet.
        /// </summary>
        public const string ATTR_HSS_DESIRED_SYNC_PROTO = "winlink1000OduAirHssDesiredSynchronizationProtocol";
        public const string ATTR_HSS_DISCOVERED_ODUS_NUM = "winlink1000OduAirHssNumberOfDiscoveredODUs";
        public const string ATTR_HSS_DISCOVER_DESCRIPTION = "winlink1000OduAirHssDiscoverODUDescription";
        /// <summary>
        /// The domain ID and the EHSM address are read as strings. A stored value is replaced only
        /// when it is non-null and different.
        /// </summary>
        public const string ATTR_HSS_DOMAIN_ID = "winlink1000OduAirHssDomainID";
        public const string ATTR_HSS_EHSM_IP_ADDRESS = "winlink1000OduAirHssHSMIPAddress";
        /// <summary>
        /// The value read under this name packs the VLAN ID and priority as ID * 10 + priority. For
        /// example, 57 gives ID 5 and priority 7, and any value below 10 clears both.
        /// </summary>
        public const string ATTR_HSS_ETHERNET_VLAN = "winlink1000OduAirHssEthVLANTag";
        public const string ATTR_HSS_SUPPORTED_SYNC_PROTO = "winlink1000OduAirHssSupportedSynchronizationProtocol";
        public const string ATTR_HSS_SYNC_ACQUSITION_SEC = "winlink1000OduAirHssSyncAcquisitionSeconds";
        public const string ATTR_IDU_ADM_VLAN_MODE = "winlink1000IduAdmVlanMode";
        public const string ATTR_IDU_TDMLINECONFIGURATION = "winlink1000IduTdmLineInterfaceConfiguration";
        public const string ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION = "winlink1000IduTdmLineImpedanceConfiguration";
        /// <summary>
        /// The manager treats port VLAN as supported only when this attribute equals 3.
        /// </summary>
        public const string ATTR_ODU_PORT_VLANSUPPORTED = "winlink1000OduSrvVlanSupport";
        public const string ATTR_ODU_PORT_VLAN_EGRESS_MODE = "winlink1000OduSrvVlanEgressMode";
        public const string ATTR_ODU_QOS_MAX_RT_WEIGHT = "winlink1000OduSrvQoSMaxRTQuePercent";
        public const string ATTR_ODU_QOS_MODE = "winlink1000OduSrvQoSMode";
        public const string ATTR_ODU_WI_SUPPORT = "winlink1000GeneralWISupport";
        public const string ATTR_SNMP_SUPPORT = "winlink1000GeneralSNMPSupport";
        public const string ATTR_TRAP_HOST_MODEL = "winlink1000OduAdmHostsSecurityModel";
        public const string ATTR_TRAP_HOST_PASSWORD = "winlink1000OduAdmHostsPassword";
        public const string ATTR_TRAP_HOST_USER = "winlink1000OduAdmHostsUserName";
    }
}
