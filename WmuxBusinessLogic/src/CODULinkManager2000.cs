/*
 * Declares the state and constants for managing a pair of link units, a local side and a remote
 * side, on top of CODUReflectionManager. Most fields come in local/remote pairs: spectrum
 * analysis, possible services, remaining rates, QoS data, line interface and impedance, VLAN
 * configuration, sync-loss threshold, TX power, antenna type, preferred channels and CRC counters.
 * The string constants are MIB attribute names grouped by area, such as spectrum, QoS, VLAN, HSS,
 * trap hosts and false radar. The constructor adds nothing of its own and passes the communication
 * adapter and both product IDs to the base class. Dispose empties the TX power index list once,
 * hands off to the base class and then marks the object disposed.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALImpl;
using BLConstants = WmuxCommonCS.BLConsts;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// CODULinkManager2000 class
    /// </summary>
    public partial class CODULinkManager2000 : CODUReflectionManager
    {
        /// <summary>
        /// Starts false and is set only after base.Dispose returns, so a second call skips all
        /// work, while a call that threw before that point leaves it false and can run again.
        /// </summary>
        private bool m_disposed;
        /// <summary>
        /// This is the only collection that Dispose empties and drops; the other index lists here
        /// are left to the garbage collector.
        /// </summary>
        private List<string> m_MaxTXPowerMIBAttrIndices;
        private List<string> m_spectrumLocalMIBAttrIndices;
        private List<string> m_spectrumRemoteMIBAttrIndices;
        private List<string> m_qosMIBAttrIndices;
        /// <summary>
        /// Index lists without an initializer start as null by C# default, unlike the
        /// preferred-channel lists and CRC holders below, which are created along with the object.
        /// </summary>
        private List<string> _crcErrorsMibIndexes;
        private List<string> _hssPtpAttrIndices;
        private List<string> _hssPtpDiscoveryIndices;
        private CSpectrumAnalysis m_localSpectrumAnalysis;
        /// <summary>
        /// Keyed by Int32 and holding the base class's SPossibleServices entries; the remote side
        /// has its own dictionary, so results from the two units are stored apart.
        /// </summary>
        private Dictionary<Int32, CODUReflectionManager.SPossibleServices> m_localPossibleServices;
        private List<double> m_localRemainingRates;
        private CQoSDataModel m_localQoSData;
        private bool m_localIduGbeSupported;
        private BLConstants.eLineInterface m_localLineInterface;
        private BLConstants.ePortConnectionType _portConnctionTypeLocal;
        private COduPortVlanConfig _oduVlanConfigLocal;
        private CVlanMembershipConfig _vlanMembershipConfigLocal;
        private int _localSyncLossThreshold;
        private BLConstants.eLineImpedance m_localLineImpedance;
        /// <summary>
        /// Only the local side keeps false-radar data; none of the remote fields below corresponds
        /// to it.
        /// </summary>
        private CFalseRadarData _falseRadarData;
        /// <summary>
        /// Field initializers run before the base constructor, so TX power starts at -50 and
        /// antenna type at -1, each wrapped with the flag set to true, before
        /// CODUReflectionManager's constructor body executes; the remote copies start with the same
        /// values.
        /// </summary>
        private WmuxDALImpl.ValueWrapperInt m_localTotalTxPowerValue = new ValueWrapperInt(-50, true);
        private WmuxDALImpl.ValueWrapperInt m_localAntennaType = new ValueWrapperInt(-1, true);
        /// <summary>
        /// Created empty rather than left null, so these start as lists with zero items.
        /// </summary>
        private List<int> _localPreferedChannelsList = new List<int>();
        private CrcDataHolder _localCrcDataHolder = new CrcDataHolder();

        /// <summary>
        /// The remote fields mirror the local block above one for one, except m_isSingleStream,
        /// which exists only on this side.
        /// </summary>
        private CSpectrumAnalysis m_remoteSpectrumAnalysis;
        private Dictionary<Int32, CODUReflectionManager.SPossibleServices> m_remotePossibleServices;
        private List<double> m_remoteRemainingRates;
        private CQoSDataModel m_remoteQoSData;
        private bool m_remoteIduGbeSupported;
        private BLConstants.eLineInterface m_remoteLineInterface;
        private BLConstants.ePortConnectionType _portConnctionTypeRemote;
        private COduPortVlanConfig _oduVlanConfigRemote;
        private CVlanMembershipConfig _vlanMembershipConfigRemote;
        private int _remoteSyncLossThreshold;
        private BLConstants.eLineImpedance m_remoteLineImpedance;
        private WmuxDALImpl.ValueWrapperInt m_remoteTotalTxPowerValue = new ValueWrapperInt(-50, true);
        private WmuxDALImpl.ValueWrapperInt m_remoteAntennaType = new ValueWrapperInt(-1, true);
        private bool m_isSingleStream;
        private List<int> _remotePreferedChannelsList = new List<int>();
        private CrcDataHolder _remoteCrcDataHolder = new CrcDataHolder();

        /// <summary>
        /// Rate indices and table rows are linked by RATE_INDEX_OFFSET: 128 - 127 = 1, which is
        /// MIN_TABLE_INDEX, and 143 - 127 = 16, so the rate range 128..143 maps to the sixteen rows
        /// 1..16.
        /// </summary>
        private const int MIN_TABLE_INDEX = 1;
        private const int MIN_RATE_INDEX = 128;
        private const int MAX_RATE_INDEX = 143; //losing all rates above 32E1
        /// <summary>
        /// Public, unlike the other rate constants, so code outside this class can convert between
        /// rate indices and table rows.
        /// </summary>
        public const int RATE_INDEX_OFFSET = 127;
        /// <summary>
        /// Eight is half of the sixteen indices spanned by MIN_RATE_INDEX through MAX_RATE_INDEX.
        /// </summary>
        private const int RATES_NUMBER = 8; //the most you can support on E1 line

        private const int MAX_HSS_DISCOVER_TABLE_SIZE = 1000;
        private const int MAX_HSS_ETH_TABLE_SIZE = 256;

        #region ODU 2000 Consts

        // Sever Mib Attributes
        private const string ATTR_TDM_CURRENT_BLOCKS = "winlink1000IduTdmCurrentBlocks";
        private const string ATTR_TDM_CURRENT_BLOCKS_HIGH = "winlink1000IduTdmCurrentBlocksHigh";

        // ODU Mib Attributes
        private const string ATTR_TOTAL_TX_POWER = "winlink1000OduAirTotalTxPower";


        private const string ATTR_ANTENNA_TYPE = "winlink1000OduAirAntennaType";
        private const string ATTR_RSS_BALANCE = "winlink1000OduAirRssBalance";

        // Spectrum TBL
        private const string ATTR_ODU_SPEC_OPER_STATE = "winlink1000OduAirSpectrumAnalysisOperState";

        private const string ATTR_ODU_RXPOWER_ANT_A = "winlink1000OduAirRxPowerAntennaA";
        private const string ATTR_ODU_RXPOWER_ANT_B = "winlink1000OduAirRxPowerAntennaB";


        private const string ATTR_ODU_SPEC_NUM_OF_CHANNELS = "winlink1000OduAirNumberOfSpectrumChannels";

        // Channels TBL
        private const string ATTR_ODU_SPEC_FREQ = "winlink1000OduAirSpectrumChannelFrequency";

        /// <summary>
        /// Per-channel columns of the spectrum channel table; the Last, Average and Max readings
        /// each come in separate antenna A and antenna B variants.
        /// </summary>
        private const string ATTR_ODU_SPEC_IS_SCANNED = "winlink1000OduAirSpectrumChannelScanned";
        private const string ATTR_ODU_SPEC_TIMESTAMP = "winlink1000OduAirSpectrumChannelScanningTimestamp";
        private const string ATTR_ODU_SPEC_LAST_ANT_A = "winlink1000OduAirSpectrumChannelLastNFAntennaA";
        private const string ATTR_ODU_SPEC_LAST_ANT_B = "winlink1000OduAirSpectrumChannelLastNFAntennaB";
        private const string ATTR_ODU_SPEC_AVG_ANT_A = "winlink1000OduAirSpectrumChannelAverageNFAntennaA";
        private const string ATTR_ODU_SPEC_AVG_ANT_B = "winlink1000OduAirSpectrumChannelAverageNFAntennaB";
        private const string ATTR_ODU_SPEC_MAX_ANT_A = "winlink1000OduAirSpectrumChannelMaxNFAntennaA";
        private const string ATTR_ODU_SPEC_MAX_ANT_B = "winlink1000OduAirSpectrumChannelMaxNFAntennaB";
        private const string ATTR_ODU_SPEC_IS_CACED = "winlink1000OduAirSpectrumChannelCACPerformed";
        private const string ATTR_ODU_SPEC_LAST_CAC_TIMESTAMP = "winlink1000OduAirSpectrumChannelLastCACTimestamp";
        private const string ATTR_ODU_SPEC_IS_RADAR_DETECTED = "winlink1000OduAirSpectrumChannelRadarDetected";
        private const string ATTR_ODU_SPEC_RADAR_TIMESTAMP = "winlink1000OduAirSpectrumChannelRadarDetectionTimestamp";
        private const string ATTR_ODU_SPEC_IS_AVAILABLE = "winlink1000OduAirSpectrumChannelAvailable";
        private const string ATTR_SPECTRUM_TABLE_COMP = "winlink1000OduAirSpectrumChannelCompressed";

        private const string ATTR_SPECTRUM_TIMEOUT = "winlink1000OduAirSpectrumAnalysisTimeout";
        //ODU QoS Parameters
        private const string ATTR_ODU_QOS_MODE = "winlink1000OduSrvQoSMode";
        private const string ATTR_ODU_QOS_VLAN = "winlink1000OduSrvConfVlanQGroups";
        private const string ATTR_ODU_QOS_DIFFSERV = "winlink1000OduSrvConfDiffservQGroups";
        private const string ATTR_ODU_QOS_MIR = "winlink1000OduSrvConfQueMir";
        private const string ATTR_ODU_QOS_WEIGHT = "winlink1000OduSrvConfQueWeight";
        private const string ATTR_ODU_QOS_VLAN_SET = "winlink1000OduSrvQoSVlanQGroupsSetStr";
        private const string ATTR_ODU_QOS_DIFFSERV_SET = "winlink1000OduSrvQoSDiffservQGroupsSetStr";
        private const string ATTR_ODU_QOS_MAX_RT_WEIGHT = "winlink1000OduSrvQoSMaxRTQuePercent";

        private const int MAX_RFP_VALUES_NUMBER = 40;
        private const string ATTR_ODU_DISTANCE_STR = "winlink1000OduAirDistStr";
        private const int MAX_DISTANCE_VALUES_NUMBER = 30;
        /// <summary>
        /// Release bit of the TDD-ratio (ATDD) attributes of the monitor table: units whose agent
        /// release has the ATDD feature.
        /// </summary>
        private const long CARRIER2_HW_INDEX = (long)CSupportedFeatures2000.eSupportedFeatures.eAtddSupported;
        /// <summary>
        /// Remaining rates arrive in bits per second and are shown in Mbps.
        /// </summary>
        private const double MEGA = 1000000;

        private const string ATTR_ODU_ETH_GBESUPPORTED = "winlink1000OduEthernetGbeSupported";
        private const string ATTR_IDU_ETH_GBESUPPORTED = "winlink1000IduEthernetGbeSupported";
        private const string ATTR_ODU_ANTENNA_CONNECTION_TYPE = "winlink1000OduAirAntConnectionType";
        private const string ATTR_ODU_WI_SUPPORT = "winlink1000GeneralWISupport";
        private const string ATTR_IDU_PORT_CONNECTIONS = "winlink1000IduAdmPortsConnection";
        private const string ATTR_IDU_TDMLINECONFIGURATION = "winlink1000IduTdmLineInterfaceConfiguration";


        private const string ATTR_ODU_PORT_VLANSUPPORTED = "winlink1000OduSrvVlanSupport";
        private const string ATTR_ODU_PORT_VLAN_INGRESS_MODE = "winlink1000OduSrvVlanIngressMode";
        private const string ATTR_ODU_PORT_VLAN_EGRESS_MODE = "winlink1000OduSrvVlanEgressMode";
        private const string ATTR_ODU_PORT_VLAN_EGRESS_TAG = "winlink1000OduSrvEgressTag";
        private const string ATTR_ODU_PORT_VLAN_PROVIDER_TAG = "winlink1000OduSrvEgressProviderTag";
        private const string ATTR_ODU_PORT_VLAN_FILTER = "winlink1000OduSrvVlanIngressAllowedVIDs";

        //Vlan membership
        private const string ATTR_IDU_ADM_VLAN_MODE = "winlink1000IduAdmVlanMode";
        private const string ATTR_IDU_ADM_VLAN_MEMBER_VIDS = "winlink1000IduAdmVlanMembershipVIDs";
        private const string ATTR_IDU_ADM_VLAN_MEMBER_PORTS_CODE = "winlink1000IduAdmVlanMembershipPortsCode";
        private const string ATTR_IDU_ADM_VLAN_MEMBER_UNTAG_HANDELED = "winlink1000IduAdmVlanMembershipUntaggedHandle";
        private const string ATTR_IDU_ADM_VLAN_MEMBER_TAG = "winlink1000IduAdmVlanMembershipTagUntagged";

        private const string ATTR_ODU_SVR_VLAN_DISABLE = "winlink1000OduSrvVlanDisable";

        private const string ATTR_ODU_SYNCLOSS_THRESHOLD = "winlink1000OduAirSyncLossThreshold";

        private const string ATTR_ODU_PREFERED_CHALNNELS = "winlink1000OduAirPreferredChannelsStr";

        /// <summary>
        /// ifInErrors is the standard IF-MIB interface error counter, unlike the vendor-prefixed
        /// names around it.
        /// </summary>
        private const string ATTR_INTERFACES_ERROR = "ifInErrors";
        private const string ATTR_IDU_CABLE_CRC_ERRORS = "winlink1000IduEthernetOduInErrors";
        private const string ATTR_IDU_TDMLINE_IMPEDANCE_CONFIGURATION = "winlink1000IduTdmLineImpedanceConfiguration";
        /// <summary>
        /// HSS attribute names:
        /// </summary>
        private const string ATTR_HSS_SYNC_STAT_ETH = "winlink1000OduAirHssSyncStatusEth";
        private const string ATTR_HSS_DOMAIN_ID = "winlink1000OduAirHssDomainID";
        private const string ATTR_HSS_DESIRED_SYNC_PROTO = "winlink1000OduAirHssDesiredSynchronizationProtocol";
        private const string ATTR_HSS_SUPPORTED_SYNC_PROTO = "winlink1000OduAirHssSupportedSynchronizationProtocol";
        private const string ATTR_HSS_DISCOVER = "winlink1000OduAirHssDiscover";
        private const string ATTR_HSS_DISCOVERED_ODUS_NUM = "winlink1000OduAirHssNumberOfDiscoveredODUs";
        private const string ATTR_HSS_DISCOVER_DESCRIPTION = "winlink1000OduAirHssDiscoverODUDescription";
        private const string ATTR_HSS_MASTER_SLAVE_COMPAT = "winlink1000OduAirHssMasterSlaveCompatibility";
        private const string ATTR_HSS_ASSOSIATED_CU_NUM = "winlink1000OduAirHssNumberOfAssociatedCU";
        private const string ATTR_HSS_ETHERNET_VLAN = "winlink1000OduAirHssEthVLANTag";
        private const string ATTR_HSS_EHSM_IP_ADDRESS = "winlink1000OduAirHssHSMIPAddress";
        private const string ATTR_HSS_DELAY_TO_EHSM = "winlink1000OduAirHssDelayToHSM";
        private const string ATTR_HSS_SYNC_ACQUSITION_SEC = "winlink1000OduAirHssSyncAcquisitionSeconds";
        private const string ATTR_HSS_ASSOSIATED_CU_DESCRIPTION = "winlink1000OduAirHssAssociatedCUDescription";

        private const string ATTR_TRAP_HOST_MODEL = "winlink1000OduAdmHostsSecurityModel";
        private const string ATTR_TRAP_HOST_USER = "winlink1000OduAdmHostsUserName";
        private const string ATTR_TRAP_HOST_PASSWORD = "winlink1000OduAdmHostsPassword";


        private const string ATTR_SNMP_SUPPORT = "winlink1000GeneralSNMPSupport";


        // false radar
        private const string ATTR_FRADAR_CONFIGURATION = "winlink1000OduAirDfsAlgorithmTypeState";
        private const string ATTR_FRADAR_LAST_DETECTED_TIME = "winlink1000OduAirDfsLastDetectedTime";
        private const string ATTR_FRADAR_LAST_DETECTED_RADAR_TYPE = "winlink1000OduAirDfsLastDetectedAlgorithmType";
        private const string ATTR_FRADAR_LAST_DETECTED_FREQUENCY = "winlink1000OduAirDfsLastDetectedFrequency";

        #endregion ODU 2000 Consts

        /// <summary>
        /// CODULinkManager2000 C'tor
        /// </summary>
        public CODULinkManager2000(ICommunicationAdapter blNetwork, CProductID p_localProductIDRef, CProductID p_remoteProductIDRef) 
            : base(blNetwork, p_localProductIDRef, p_remoteProductIDRef)
        {
        }

        /// <summary>
        /// disposes this object - releases unmanaged resources
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Everything, including base.Dispose, sits inside the try, so any exception is logged
            // through ErrorLogger with its stack trace and message and is not rethrown.
            try
            {
                // This guard makes Dispose idempotent: calls after a completed pass do nothing.
                if (!m_disposed)
                {
                    // Managed lists are touched only when disposing is true; a call with false
                    // goes straight to base.Dispose.
                    if (disposing)
                    {
                        // The null check is needed because the list starts null when never
                        // assigned and is set to null after the first clear.
                        if (m_MaxTXPowerMIBAttrIndices != null)
                        {
                            // Clearing before dropping the reference also empties the list for any
                            // other holder of the same list object.
                            m_MaxTXPowerMIBAttrIndices.Clear();
                            m_MaxTXPowerMIBAttrIndices = null;
                        }
                    }
                    // Runs on both disposing paths and before the flag is set, so the base class
                    // releases its own resources once per completed pass.
                    base.Dispose(disposing);
                    // mark this object as disposed
                    m_disposed = true;
                }
            }
            catch (Exception ex)
            {
                // Logging takes the place of propagation, so callers of Dispose get no signal of
                // the failure; because m_disposed stays false when the exception came before it
                // was set, the next Dispose call runs the whole sequence again.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

    }
}
