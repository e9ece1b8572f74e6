// Missing piece of the project, written from its caller (CODULinkManager2000.InternalData/.QosVlanAndHss.cs): the attribute names that CODULinkManager2000 reads from its value tables by the model name.
// Values are the names of WmuxSnmpMng/Files/Mib.txt, the same as the managers' own constants.
namespace WmuxBusinessLogic
{
    /// <summary>
    /// The class holds only string constants, used as keys when attribute values are read by name.
    /// Because they are const, each value is compiled into every caller, so changing one takes
    /// effect in a caller only after that caller is rebuilt.
    /// </summary>
    public static class InformationModel
    {
        /// <summary>
        /// All keys in this class but one start with winlink1000, followed by an Odu, Idu or
        /// General group name; the value after the prefix is spelled exactly as given.
        /// </summary>
        public const string ATTR_AIR_MASTER_SLAVE = "winlink1000OduAirMstrSlv";
        public const string ATTR_ARA_ETH_ACTIVE = "winlink1000IduSrvEthActive";
        public const string ATTR_ARA_ETH_AVAILABLE = "winlink1000IduSrvEthAvailable";
        public const string ATTR_AVAILABLE_RATE_INDEX = "winlink1000OduAirRatesAvail";
        public const string ATTR_BASIC_ACTIVE_TRUNKS = "winlink1000IduSrvActiveTrunks";
        public const string ATTR_BASIC_AVAILABLE_TRUNKS = "winlink1000IduSrvAvailableTrunks";
        /// <summary>
        /// This key differs from ATTR_BASIC_AVAILABLE_TRUNKS only by its T1 suffix, so the two name
        /// separate attributes and cannot stand in for each other.
        /// </summary>
        public const string ATTR_BASIC_AVAILABLE_TRUNKS_T1 = "winlink1000IduSrvAvailableTrunksT1";
        public const string ATTR_BASIC_CURRENT_FREQUENCY = "winlink1000OduAirCurrentFreq";
        public const string ATTR_BASIC_CURRENT_RATE_INDEX = "winlink1000OduAirCurrentRateIdx";
        public const string ATTR_BASIC_IDU_PRODUCT_TYPE = "winlink1000IduAdmProductType";
        public const string ATTR_BASIC_LINK_LOCK = "winlink1000OduAirLockRemote";
        public const string ATTR_BASIC_LINK_NAME = "winlink1000OduAdmLinkName";
        public const string ATTR_BASIC_LINK_STATUS = "winlink1000OduAirSesState";
        public const string ATTR_BASIC_RFD = "winlink1000OduAirRFD";
        /// <summary>
        /// This is the only key outside the winlink1000 names: sysLocation is the standard MIB-II
        /// system object, and here it supplies the site name.
        /// </summary>
        public const string ATTR_BASIC_SITE_NAME = "sysLocation";
        public const string ATTR_BASIC_SSID = "winlink1000OduAirSSID";
        public const string ATTR_CHANGES_COUNTER = "winlink1000GeneralEcChangesCounter";
        public const string ATTR_CURRENT_CBW = "winlink1000OduAirCurrentRateCBW";
        public const string ATTR_FRAME_FILL_MODE = "winlink1000OduAirFrameFillMode";
        public const string ATTR_IDU_HW_REV = "winlink1000IduAdmHwRev";
        public const string ATTR_IDU_LICENSED_TRUNKS = "winlink1000IduAdmLicensedTrunks";
        public const string ATTR_IDU_MOUNTED_TRUNKS = "winlink1000IduAdmMountedTrunks";
        public const string ATTR_IDU_SERIAL_NUMBER = "winlink1000IduAdmSN";
        public const string ATTR_IDU_SW_REV = "winlink1000IduAdmSwRev";
        public const string ATTR_MAX_TX_POWER = "winlink1000OduAirMaxTxPower";
        /// <summary>
        /// This key pairs with ATTR_ODU_ATDD_DESIRED below, one naming the current master transmit
        /// ratio and the other the desired one.
        /// </summary>
        public const string ATTR_ODU_ATDD_CURRENT = "winlink1000OduAirCurrentNetMasterTxRatio";
        public const string ATTR_ODU_ATDD_DESIRED = "winlink1000OduAirDesiredNetMasterTxRatio";
        public const string ATTR_ODU_CHAT_CURRENT_INDEX = "winlink1000OduAdmChatCurrentIndex";
        public const string ATTR_ODU_SET_MODE = "winlink1000OduAgnGenSetMode";
        public const string ATTR_POS_SERVICES_REMAINING_RATE = "winlink1000IduSrvRemainingRate";
        public const string ATTR_POS_SERVICES_TRUNK_COST = "winlink1000IduSrvTrunkCost";
        public const string ATTR_SRV_MODE = "winlink1000OduSrvMode";
    }
}
