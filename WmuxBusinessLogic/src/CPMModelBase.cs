/*
 * Reads performance-monitoring counters from the local and remote units over SNMP and either shows
 * them in a ListView or gathers them into a tab-separated diagnostics report. The constructor
 * attaches handlers to the shared link adapter and state machine, and then starts an
 * interface-table walk: local first, then remote. An interactive query goes GetPMPacketsAsynch,
 * then a threshold read answered in AsynchResponseUI, then SendGetPMPacketsRequest sending batched
 * requests. The batches return in MultiRequestsResponse and pass through AnalyzePacket and
 * ComposeItem into m_Items, which UpdateListView turns into rows. RequestRetrieveData instead
 * walks a queue of criteria built by derived classes, one request at a time, appending each table
 * to m_diagnostincsData. The handlers that touch the ListView or progress bar re-post themselves
 * onto m_sychForm's thread first.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using WmuxCommonCS;
using System.Diagnostics;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Derived classes supply the product-specific parts through the abstract members: the TDM
    /// column layout, the variable list for each request, parsing of the interface table, and
    /// building the diagnostics queue. Every request overwrites m_lastCriteria, and every handler
    /// that interprets a response reads it. A response is therefore always read against the most
    /// recent request's table, interval and community. The aborted flags, m_Items and
    /// m_timeIntervals are likewise per instance and shared by all handlers.
    /// </summary>
    public abstract class CPMModelBase : WmuxMVCInterfaces.IGetDiagnosticsPMModel, IDisposable
    {
        #region [ Enums ]

        /// <summary>
        /// El Eth ports.
        /// </summary>
        public enum eEthPorts
        {
            /// <summary>
            /// The port values are separate bits, so they could be combined. The code in this class
            /// only compares EthPort for equality with thpOdu, and prints the enum name with its
            /// "thp" prefix removed, e.g. "Odu" in the diagnostics header.
            /// </summary>
            thpNone = 0,
            thpOdu = 0x08,
            thpFirst = 0x10,
            thpSecond = 0x20,
            thpSfp = 0x40
        }

        /// <summary>
        /// El Interfaces enum
        /// </summary>
        public enum eInterfaces
        {
            /// <summary>
            /// Inclusive ranges of interface numbers: 1 to 100 Ethernet, 101 to 200 air, 201 to 300
            /// trunk. TDM_INTERFACE_CONST is 200, the top of the air range, so subtracting it from
            /// a trunk-range index turns 201 into trunk 1.
            /// </summary>
            ifEthMin    = 1,
            ifEthMax    = 100,
            ifAirMin    = 101,
            ifAirMax    = 200,
            ifTrunkMin  = 201,
            ifTrunkMax  = 300

        }


        /// <summary>
        /// El Interval type enum.
        /// </summary>
        public enum eIntervalType
        {
            /// <summary>
            /// GetTimePeriods turns itDay into 30 date labels, it15Minutes into 96 time stamps and
            /// itCurrent into one time stamp; itNone gives null. AppendHeaderByCriteria prints the
            /// name without "it", e.g. "15Minutes".
            /// </summary>
            itNone      = 0,
            itDay       = 1,
            itCurrent   = 2,
            it15Minutes = 3
        }


        /// <summary>
        /// El Service enum.
        /// </summary>
        public enum eService
        {
            /// <summary>
            /// The values 1, 2 and 4 are separate bits. RefreshInterfaces compares the numeric
            /// value with SrvAir, so only SrvNone and SrvAir pass its "&lt;= SrvAir" test. The
            /// names, minus "Srv", also appear in the report header and in the registry key for
            /// column widths, e.g. "\PM\SrvEthernet".
            /// </summary>
            SrvNone     = 0,
            SrvAir      = 1,
            SrvTDM      = 2,
            SrvEthernet = 4
        }


        /// <summary>
        /// El tables enum.
        /// </summary>
        public enum eTables
        {
            /// <summary>
            /// InitListViewColumnsByCriteria switches on this value to pick a column layout, and
            /// ComposeItem switches on it to decide which variable name fills which column. tblNone
            /// matches no case in either, so no columns are built and no values are stored.
            /// </summary>
            tblNone         = 0,
            tblAirCurrent   = 1,
            tblAirInterval  = 2,
            tblAirDay       = 3,
            tblEthCurrent   = 4,
            tblEthInterval  = 5,
            tblEthDay       = 6,
            tblTDMCurrent   = 7,
            tblTDMInterval  = 8,
            tblTDMDay       = 9
        }
        #endregion [ Enums ]

        #region [ Structures ]

        /// <summary>
        /// The interfaces.
        /// </summary>
        public struct Interfaces
        {
            /// <summary>
            /// Pairs an interface number with whether the unit supports it.
            /// </summary>
            public int ifNumber;
            public bool ifSupported;
        }

        #endregion [ Structures ]

        #region [ Delegates ]

        /// <summary>
        /// Updates the threshholds.
        /// </summary>
        /// <param name="p_snmpVars">
        /// The snmp vars.
        /// </param>
        public delegate void UpdateThreshholds(SNMPVariables p_snmpVars);

        /// <summary>
        /// "Asynches the response UIH andler.".
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="p_response">
        /// The p_response.
        /// </param>
        private delegate void AsynchResponseUIHandler(Object sender, ResponseEventArgs p_response);

        /// <summary>
        /// The retrieve all data finished.
        /// </summary>
        /// <param name="p_string">
        /// The p_string.
        /// </param>
        /// <param name="p_criteria">
        /// The p_criteria.
        /// </param>
        public delegate void RetrieveAllDataFinished(StringBuilder p_string, PMCriteriaBase p_criteria);
        #endregion [ Delegates ]

        #region [ Events ]
        /// <summary>
        /// The updated interfaces table event.
        /// </summary>
        public event WmuxMVCInterfaces.UpdatedInterfacesTable UpdatedInterfacesTableEvent;

        /// <summary>
        /// The failed.
        /// </summary>
        public event WmuxMVCInterfaces.FailedEventHandler Failed;

        /// <summary>
        /// The succeed p m.
        /// </summary>
        public event WmuxMVCInterfaces.ResponseGetPM SucceedPM;

        /// <summary>
        /// The update threshholds handler.
        /// </summary>
        public event UpdateThreshholds UpdateThreshholdsHandler;

        /// <summary>
        /// The response p m packets handler.
        /// </summary>
        public event WmuxMVCInterfaces.ResponsePMPackets ResponsePMPacketsHandler;

        #endregion [ Events ]

        #region [ Declarations ]
        #region [ Private Members ]
        /// <summary>
        /// The m_pb query.
        /// </summary>
        private ProgressBar m_pbQuery;

        /// <summary>
        /// The m_ sych form.
        /// </summary>
        private Form m_sychForm;

        /// <summary>
        /// The m_ t tx 1 local.
        /// </summary>
        private string m_TTx1Local;

        /// <summary>
        /// The m_ T rx 1 local.
        /// </summary>
        private string m_TRX1Local;

        /// <summary>
        /// The m_ T rx 2 local.
        /// </summary>
        private string m_TRX2Local;

        /// <summary>
        /// The m_ T bber local.
        /// </summary>
        private string m_TBBERLocal;

        /// <summary>
        /// The m_ throughput local.
        /// </summary>
        private string m_ThroughputLocal;

        /// <summary>
        /// The m_ traffic local.
        /// </summary>
        private string m_TrafficLocal;

        /// <summary>
        /// The m_ t tx 1 remote.
        /// </summary>
        private string m_TTx1Remote;

        /// <summary>
        /// The m_ T rx 1 remote.
        /// </summary>
        private string m_TRX1Remote;

        /// <summary>
        /// The m_ T rx 2 remote.
        /// </summary>
        private string m_TRX2Remote;

        /// <summary>
        /// The m_ T bber remote.
        /// </summary>
        private string m_TBBERRemote;

        /// <summary>
        /// The m_ throughput remote.
        /// </summary>
        private string m_ThroughputRemote;

        /// <summary>
        /// The m_ traffic remote.
        /// </summary>
        private string m_TrafficRemote;
        #endregion [ Private Members ]

        /// <summary>
        /// The m_b remote aborted.
        /// </summary>
        protected bool m_bRemoteAborted;

        /// <summary>
        /// The m_b local aborted.
        /// </summary>
        protected bool m_bLocalAborted;

        /// <summary>
        /// The m_need interfaces update.
        /// </summary>
        protected bool m_needInterfacesUpdate;


        #region [ Protected Members ]
        /// <summary>
        /// The m_ local interfaces.
        /// </summary>
        protected PMCriteriaBase m_LocalInterfaces;

        /// <summary>
        /// The m_ remote interfaces.
        /// </summary>
        protected PMCriteriaBase m_RemoteInterfaces;

        /// <summary>
        /// The m_ lv pm.
        /// </summary>
        protected ListView m_LvwPM;

        /// <summary>
        /// The m_ trunks list.
        /// </summary>
        public List<PMTrunk> m_localTrunksList;

        /// <summary>
        /// The m_ remote trunks list.
        /// </summary>
        public List<PMTrunk> m_remoteTrunksList;

        #endregion [ Protected Members ]

        #region [ Strings ]
        /// <summary>
        /// The e t h_ capacity.
        /// </summary>
        protected readonly string ETH_CAPACITY = GlobalResource.CPMManagerMsg_ETH_CAPACITY;

        /// <summary>
        /// The e t h_ traffic.
        /// </summary>
        protected readonly string ETH_TRAFFIC = GlobalResource.CPMManagerMsg_ETH_TRAFFIC;

        /// <summary>
        /// The r s l_ thresh.
        /// </summary>
        protected readonly string RSL_THRESH = GlobalResource.CPMManagerMsg_RSL_Thresh;

        /// <summary>
        /// The t s l_ thresh.
        /// </summary>
        protected readonly string TSL_THRESH = GlobalResource.CPMManagerMsg_TSL_Thresh;

        /// <summary>
        /// The b b e r_ thresh.
        /// </summary>
        protected readonly string BBER_THRESH = GlobalResource.CPMManagerMsg_BBER_Thresh;

        /// <summary>
        /// The integrity.
        /// </summary>
        protected readonly string INTEGRITY = GlobalResource.CPMManagerMsg_Integrity;

        /// <summary>
        /// The date_ time.
        /// </summary>
        protected readonly string DATE_TIME = GlobalResource.genDateTime;

        /// <summary>
        /// The date_ only.
        /// </summary>
        protected readonly string DATE_ONLY = GlobalResource.frmInventoryMsg_Date;

        /// <summary>
        /// The mi n_ rsl.
        /// </summary>
        protected readonly string MIN_RSL = GlobalResource.CPMManagerMsg_MinRSL;

        /// <summary>
        /// The ma x_ rsl.
        /// </summary>
        protected readonly string MAX_RSL = GlobalResource.CPMManagerMsg_MaxRSL;

        /// <summary>
        /// The mi n_ tsl.
        /// </summary>
        protected readonly string MIN_TSL = GlobalResource.CPMManagerMsg_MinTSL;

        /// <summary>
        /// The ma x_ tsl.
        /// </summary>
        protected readonly string MAX_TSL = GlobalResource.CPMManagerMsg_MaxTSL;

        /// <summary>
        /// The u a s.
        /// </summary>
        protected readonly string UAS = GlobalResource.CPMManagerMsg_UAS;

        /// <summary>
        /// The ra w_ es.
        /// </summary>
        protected readonly string RAW_ES = GlobalResource.CPMManagerMsg_RawES;

        /// <summary>
        /// The s e s.
        /// </summary>
        protected readonly string SES = GlobalResource.CPMManagerMsg_SES;

        /// <summary>
        /// The b b e.
        /// </summary>
        protected readonly string BBE = GlobalResource.CPMManagerMsg_BBE;

        /// <summary>
        /// The r x.
        /// </summary>
        protected readonly string RX = GlobalResource.CPMManagerMsg_Rx;

        /// <summary>
        /// The t x.
        /// </summary>
        protected readonly string TX = GlobalResource.CPMManagerMsg_Tx;

        /// <summary>
        /// The e s.
        /// </summary>
        protected readonly string ES = GlobalResource.CPMManagerMsg_ES;

        /// <summary>
        /// The a c t i v e_ seconds.
        /// </summary>
        protected readonly string ACTIVE_SECONDS = GlobalResource.CPMManagerMsg_ActiveSeconds;

        #endregion [ Strings ]
        #region [ Protected Constants ]
        #region Air
        /// <summary>
        /// These are the MIB object names for the air 15-minute table. AnalyzePacket maps each
        /// response OID back to a name through Mib.GetName, and ComposeItem matches that name
        /// against these constants in a string switch. A constant that differs from the MIB name by
        /// one character means its value is dropped without any error.
        /// </summary>
        protected const string Air15MinRSL = "winlink1000OduPerfMonAirIntervalMinRSL";
        protected const string Air15MaxRSL = "winlink1000OduPerfMonAirIntervalMaxRSL";
        protected const string Air15RSLThresh1 = "winlink1000OduPerfMonAirIntervalRSLThresh1Exceed";
        protected const string Air15RSLThresh2 = "winlink1000OduPerfMonAirIntervalRSLThresh2Exceed";
        protected const string Air15MinTSL = "winlink1000OduPerfMonAirIntervalMinTSL";
        protected const string Air15MaxTSL = "winlink1000OduPerfMonAirIntervalMaxTSL";
        protected const string Air15TSLThresh1 = "winlink1000OduPerfMonAirIntervalTSLThresh1Exceed";
        protected const string Air15BBERThresh1 = "winlink1000OduPerfMonAirIntervalBBERThresh1Exceed";
        /// <summary>
        /// These five names carry no "Air" part and hold the same strings as
        /// IntervalUAS..IntervalIntegrity and TDMCommonInterval*. The same response name therefore
        /// lands in different columns depending on the table in m_lastCriteria: UAS goes to column
        /// 10 for air and to column 4 for Ethernet.
        /// </summary>
        protected const string Air15UAS = "winlink1000OduPerfMonIntervalUAS";
        protected const string Air15ES = "winlink1000OduPerfMonIntervalES";
        protected const string Air15SES = "winlink1000OduPerfMonIntervalSES";
        protected const string Air15BBE = "winlink1000OduPerfMonIntervalBBE";
        protected const string Air15Integrity = "winlink1000OduPerfMonIntervalIntegrity";

        /// <summary>
        /// Names for the air daily table. Rows of daily tables are labelled with past dates from
        /// GetTimePeriods(itDay), one row per day.
        /// </summary>
        protected const string AirDayMinRSL = "winlink1000OduPerfMonAirDayMinRSL";
        protected const string AirDayMaxRSL = "winlink1000OduPerfMonAirDayMaxRSL";
        protected const string AirDayRSLThresh1 = "winlink1000OduPerfMonAirDayRSLThresh1Exceed";
        protected const string AirDayRSLThresh2 = "winlink1000OduPerfMonAirDayRSLThresh2Exceed";
        protected const string AirDayMinTSL = "winlink1000OduPerfMonAirDayMinTSL";
        protected const string AirDayMaxTSL = "winlink1000OduPerfMonAirDayMaxTSL";
        protected const string AirDayTSLThresh1 = "winlink1000OduPerfMonAirDayTSLThresh1Exceed";
        protected const string AirDayBBERThresh1 = "winlink1000OduPerfMonAirDayBBERThresh1Exceed";
        /// <summary>
        /// The Day* UAS/ES/SES/BBE/Integrity names equal the EthCommonDay* and TDMCommonDay*
        /// strings below. That is why the Ethernet and TDM daily switches can match them too.
        /// </summary>
        protected const string DayUAS = "winlink1000OduPerfMonDayUAS";
        protected const string DayES = "winlink1000OduPerfMonDayES";
        protected const string DaySES = "winlink1000OduPerfMonDaySES";
        protected const string DayBBE = "winlink1000OduPerfMonDayBBE";
        protected const string DayIntegrity = "winlink1000OduPerfMonDayIntegrity";
        /// <summary>
        /// This name is matched only in the Ethernet daily table. There its column is 10 or 8,
        /// depending on IsOduPortSupported and the selected port.
        /// </summary>
        protected const string DayEthActiveSeconds = "winlink1000OduPerfMonEthDayActiveSeconds";

        /// <summary>
        /// Names for the air current table. Current rows take their time stamp from DateTime.Now at
        /// parse time, not from m_timeIntervals.
        /// </summary>
        protected const string AirCurrMinRSL = "winlink1000OduPerfMonAirCurrMinRSL";
        protected const string AirCurrMaxRSL = "winlink1000OduPerfMonAirCurrMaxRSL";
        protected const string AirCurrRSLThresh1 = "winlink1000OduPerfMonAirCurrRSLThresh1Exceed";
        protected const string AirCurrRSLThresh2 = "winlink1000OduPerfMonAirCurrRSLThresh2Exceed";
        protected const string AirCurrMinTSL = "winlink1000OduPerfMonAirCurrMinTSL";
        protected const string AirCurrMaxTSL = "winlink1000OduPerfMonAirCurrMaxTSL";
        protected const string AirCurrTSLThresh1 = "winlink1000OduPerfMonAirCurrTSLThresh1Exceed";
        protected const string AirCurrBBERThresh1 = "winlink1000OduPerfMonAirCurrBBERThresh1Exceed";
        /// <summary>
        /// These common current names are shared with the Ethernet and TDM current tables, just as
        /// the interval and day names are.
        /// </summary>
        protected const string CurrUAS = "winlink1000OduPerfMonCurrUAS";
        protected const string CurrES = "winlink1000OduPerfMonCurrES";
        protected const string CurrSES = "winlink1000OduPerfMonCurrSES";
        protected const string CurrBBE = "winlink1000OduPerfMonCurrBBE";
        protected const string CurrIntegrity = "winlink1000OduPerfMonCurrIntegrity";
        protected const string CurrEthActiveSeconds = "winlink1000OduPerfMonEthCurrActiveSeconds";
        #endregion Air
        #region ETH
        /// <summary>
        /// Names for the Ethernet 15-minute table. Rx/Tx MBytes fill columns 2 and 3, and the
        /// common error counters fill columns 4 to 7.
        /// </summary>
        protected const string EthIntervalRxMBytes = "winlink1000OduPerfMonEthIntervalRxMBytes";
        protected const string EthIntervalTxMBytes = "winlink1000OduPerfMonEthIntervalTxMBytes";
        protected const string IntervalUAS = "winlink1000OduPerfMonIntervalUAS";
        protected const string IntervalES = "winlink1000OduPerfMonIntervalES";
        protected const string IntervalSES = "winlink1000OduPerfMonIntervalSES";
        protected const string IntervalBBE = "winlink1000OduPerfMonIntervalBBE";
        protected const string IntervalIntegrity = "winlink1000OduPerfMonIntervalIntegrity";
        protected const string IntervalEthActiveSeconds = "winlink1000OduPerfMonEthIntervalActiveSeconds";
        /// <summary>
        /// The constant says Throughput while the MIB name says Capacity. ComposeItem puts it in
        /// column 8, which is the ETH_CAPACITY header when CreateEthTable adds the two ODU columns.
        /// </summary>
        protected const string EthIntervalEthThroughputThreshUnder = "winlink1000OduPerfMonEthIntervalEthCapacityThreshUnder";
        protected const string EthIntervalHighTrafficThreshExceed = "winlink1000OduPerfMonEthIntervalHighTrafficThreshExceed";

        /// <summary>
        /// Names for the Ethernet daily table, placed by ComposeItem in the same columns as the
        /// interval names.
        /// </summary>
        protected const string EthDayRxMBytes = "winlink1000OduPerfMonEthDayRxMBytes";
        protected const string EthDayTxMBytes = "winlink1000OduPerfMonEthDayTxMBytes";
        protected const string EthCommonDayUAS = "winlink1000OduPerfMonDayUAS";
        protected const string EthCommonDayES = "winlink1000OduPerfMonDayES";
        protected const string EthCommonDaySES = "winlink1000OduPerfMonDaySES";
        protected const string EthCommonDayBBE = "winlink1000OduPerfMonDayBBE";
        protected const string EthCommonDayIntegrity = "winlink1000OduPerfMonDayIntegrity";
        protected const string EthDayEthThroughputThreshUnder = "winlink1000OduPerfMonEthDayEthCapacityThreshUnder";
        protected const string EthDayHighTrafficThreshExceed = "winlink1000OduPerfMonEthDayHighTrafficThreshExceed";

        /// <summary>
        /// Names for the Ethernet current table, placed in the same columns as the interval and day
        /// names.
        /// </summary>
        protected const string EthCurrRxMBytes = "winlink1000OduPerfMonEthCurrRxMBytes";
        protected const string EthCurrTxMBytes = "winlink1000OduPerfMonEthCurrTxMBytes";
        protected const string EthCommonCurrUAS = "winlink1000OduPerfMonCurrUAS";
        protected const string EthCommonCurrES = "winlink1000OduPerfMonCurrES";
        /// <summary>
        /// Its value is the current-SES object name, the same string as CurrSES and
        /// TDMCommonCurrSES.
        /// </summary>
        protected const string EthCommonCurrCurrUAS = "winlink1000OduPerfMonCurrSES";
        protected const string EthCommonCurrBBE = "winlink1000OduPerfMonCurrBBE";
        protected const string EthCommonCurrIntegrity = "winlink1000OduPerfMonCurrIntegrity";
        protected const string EthCurrEthThroughputThreshUnder = "winlink1000OduPerfMonEthCurrEthCapacityThreshUnder";
        protected const string EthCurrHighTrafficThreshExceed = "winlink1000OduPerfMonEthCurrHighTrafficThreshExceed";
        #endregion ETH
        #region TDM
        /// <summary>
        /// TDM tables reuse the common counter names, and only the active-seconds names are TDM
        /// specific. ComposeItem writes TDM rows as integrity, time, UAS, ES, SES, BBE and active
        /// seconds, in columns 0 to 6.
        /// </summary>
        protected const string TDMCommonIntervalUAS = "winlink1000OduPerfMonIntervalUAS";
        protected const string TDMCommonIntervalES = "winlink1000OduPerfMonIntervalES";
        protected const string TDMCommonIntervalSES = "winlink1000OduPerfMonIntervalSES";
        protected const string TDMCommonIntervalBBE = "winlink1000OduPerfMonIntervalBBE";
        protected const string TDMCommonIntervalIntegrity = "winlink1000OduPerfMonIntervalIntegrity";
        /// <summary>
        /// TDM active seconds go to column 6 in all three TDM tables.
        /// </summary>
        protected const string TDMCommonIntervalActiveSeconds = "winlink1000OduPerfMonTdmIntervalActiveSeconds";

        protected const string TDMCommonDayUAS = "winlink1000OduPerfMonDayUAS";
        protected const string TDMCommonDayES = "winlink1000OduPerfMonDayES";
        protected const string TDMCommonDaySES = "winlink1000OduPerfMonDaySES";
        protected const string TDMCommonDayBBE = "winlink1000OduPerfMonDayBBE";
        protected const string TDMCommonDayIntegrity = "winlink1000OduPerfMonDayIntegrity";
        protected const string TDMCommonDayActiveSeconds = "winlink1000OduPerfMonTdmDayActiveSeconds";

        protected const string TDMCommonCurrUAS = "winlink1000OduPerfMonCurrUAS";
        protected const string TDMCommonCurrES = "winlink1000OduPerfMonCurrES";
        protected const string TDMCommonCurrSES = "winlink1000OduPerfMonCurrSES";
        protected const string TDMCommonCurrBBE = "winlink1000OduPerfMonCurrBBE";
        protected const string TDMCommonCurrIntegrity = "winlink1000OduPerfMonCurrIntegrity";
        protected const string TDMCommonCurrActiveSeconds = "winlink1000OduPerfMonTdmCurrActiveSeconds";
        #endregion TDM
        /// <summary>
        /// Threshold objects read by GetThresholds. AnalyzeThresholds turns each returned value
        /// into a text suffix for the matching column header. The response names are matched
        /// without the "|0" suffix the request adds.
        /// </summary>
        protected const string TxCommonThresh = "winlink1000OduPerfMonTxThresh1";
        protected const string RxCommonThresh1 = "winlink1000OduPerfMonRxThresh1";
        protected const string RxCommonThresh2 = "winlink1000OduPerfMonRxThresh2";
        protected const string BBERCommonThresh1 = "winlink1000OduPerfMonBBERThresh1";

        /// <summary>
        /// The capacity and high-traffic thresholds are in Kbps and are requested only when
        /// IsOduPortSupported holds for the unit. AnalyzeThresholds divides by 1000 and rounds to
        /// one decimal, so 12345 becomes " ( 12.3 Mbps )".
        /// </summary>
        protected const string ThroughputThresh     = "winlink1000OduPerfMonEthCapacityThreshKbps";
        protected const string HighTrafficThresh    = "winlink1000OduPerfMonHighTrafficThreshKbps";

        /// <summary>
        /// The SUBTR e e_ ma x_ nu m_ o f_ iterations.
        /// </summary>
        protected const int SUBTREE_MAX_NUM_OF_ITERATIONS = 11;

        /// <summary>
        /// The SUBTR e e_ time out.
        /// </summary>
        protected const int SUBTREE_TIMEOUT = 2000;

        /// <summary>
        /// The SUBTR e e_ ma x_ processin g_ tim e_ msec.
        /// </summary>
        protected const int SUBTREE_MAX_PROCESSING_TIME_MSEC = 3000;

        /// <summary>
        /// The GE t_ DAT a_ timeout.
        /// </summary>
        protected const int GET_DATA_TIMEOUT = 2000;

        /// <summary>
        /// The MA x_ PACKE t_ SIZE.
        /// </summary>
        protected const int MAX_PACKET_SIZE = 45;

        /// <summary>
        /// The OD u_ POR t_ COLUMNS.
        /// </summary>
        protected const int ODU_PORT_COLUMNS = 9;
        #endregion [ Protected Constants ]

        #region [ Public Constants ]
        /// <summary>
        /// The TDM_INTERFACE_CONST.
        /// </summary>
        public const int TDM_INTERFACE_CONST = 200;
        #endregion [ Public Constants ]

        /// <summary>
        /// The m_ last criteria.
        /// </summary>
        protected PMCriteriaBase m_lastCriteria;

        /// <summary>
        /// The m_ is cancelled.
        /// </summary>
        private WmuxMVCInterfaces.Cancelled m_IsCancelled;

        /// <summary>
        /// The m_time intervals.
        /// </summary>
        private string[] m_timeIntervals;

        /// <summary>
        /// The m_ items.
        /// </summary>
        protected List<String[]> m_Items;

        /// <summary>
        /// The m_from get diagnostics.
        /// </summary>
        private bool m_fromGetDiagnostics;

        /// <summary>
        /// The m_diagnostincs data.
        /// </summary>
        private StringBuilder m_diagnostincsData;

        /// <summary>
        /// The m_pm packets requests.
        /// </summary>
        protected List<PMCriteriaBase> m_pmPacketsRequests;

        /// <summary>
        /// The m_pm packets requests enumerator.
        /// </summary>
        protected List<PMCriteriaBase>.Enumerator m_pmPacketsRequestsEnumerator;

        /// <summary>
        /// The m_is error occured.
        /// </summary>
        private bool m_isErrorOccured;
        #endregion [ Declarations ]

        #region [ Constructor & Destructor ]

        /// <summary>
        /// Initializes a new instance of the <see cref="CPMModelBase"/> class.
        /// </summary>
        /// <param name="LvwPM">
        /// The lvw pm.
        /// </param>
        /// <param name="PBar">
        /// The p bar.
        /// </param>
        /// <param name="p_pmForm">
        /// The p_pm form.
        /// </param>
        public CPMModelBase(ListView LvwPM, ProgressBar PBar, Form p_pmForm)
        {
            // Everything runs inside one try, so any failure is logged and the constructor still
            // returns. For example, a null Link.LinkManager makes addHandlers log its own error;
            // the discovery request then fails in GetSupportedInterfaces and is logged there as
            // well, leaving a model that receives no events.
            try
            {
                //get the main form 
                m_sychForm = p_pmForm;
                m_LvwPM = LvwPM;
                m_pbQuery = PBar;

                // Null controls are replaced with new, unparented instances, so later code can use
                // m_sychForm, m_LvwPM and m_pbQuery without null checks. A new Form has no window
                // handle, so InvokeRequired on it is false, the handlers run on whatever thread
                // raises the adapter events, and discovery below starts at once.
                if (m_sychForm == null)
                {
                    m_sychForm = new Form();
                }

                if (m_LvwPM == null)
                {
                    m_LvwPM = new ListView();
                }

                if (m_pbQuery == null)
                {
                    m_pbQuery = new ProgressBar();
                }
                
                addHandlers();
                // Starts true so that the first UpdatedInterfacesTableEvent passes true. The
                // handlers reset it to false right after raising that event, and link or service
                // transitions set it again.
                m_needInterfacesUpdate = true;
                // Interface discovery starts once the creating form's current work is done (the walk
                // is posted to it), so the form has subscribed to the model's events before the table
                // comes back. The adapter handlers are attached first.
                if (m_sychForm.IsHandleCreated) m_sychForm.BeginInvoke(new MethodInvoker(() => GetSupportedInterfaces(GlobalConsts.eCommunityType.LocalCommunity)));
                else GetSupportedInterfaces(GlobalConsts.eCommunityType.LocalCommunity);

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// release the inner resources
        /// </summary>
        public void Dispose()
        {
            try
            {
                // Only the references are released here; the controls themselves are not disposed.
                m_LvwPM     = null;
                m_pbQuery   = null;

                // Handlers are detached before StopMultiRequest and before the final diagnostics
                // callback. After this point no adapter or state-machine event reaches this
                // instance.
                removeHandlers();
                // Clearing the queue and disposing its enumerator ends any diagnostics walk that
                // was in progress. The list reference is then dropped, so a new
                // RequestRetrieveData builds a new one.
                if (m_pmPacketsRequests != null)
                {
                    m_pmPacketsRequests.Clear();
                    m_pmPacketsRequestsEnumerator.Dispose();
                    m_pmPacketsRequests = null;
                }

                // SendResponseToDiagnostics hands whatever report text has built up, possibly
                // null, to ResponsePMPacketsHandler. A subscriber therefore gets one final
                // callback even when the walk is cut short by disposal.
                if (Link.LinkManager != null)
                {
                    Link.LinkManager.CLAdapter.StopMultiRequest(GlobalConsts.eBusinessLogicTypes.BLTypeCPM);
                    SendResponseToDiagnostics();
                }

                m_LocalInterfaces.Clear();
                m_RemoteInterfaces.Clear();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }  
        #endregion [ Constructor & Destructor ]

        #region [ Methods ]
        #region [ Private ]
        /// <summary>
        /// Cancels the operation.
        /// </summary>
        /// <param name="p_toCancel">
        /// The p_to cancel.
        /// </param>
        private void CancelOperation(Boolean p_toCancel)
        {
            // Clears or sets only the flag for the community already in m_lastCriteria. Callers
            // run this before copying the new criteria in, so the previous request's community is
            // the one affected. Example: last request Local, m_bRemoteAborted true, new request
            // Remote. The call with false clears the Local flag, the copy switches to Remote, and
            // IsOperationCancelled then returns true, so the Remote request is skipped.
            switch (m_lastCriteria.Community)
            {
                case GlobalConsts.eCommunityType.LocalCommunity:
                    m_bLocalAborted = p_toCancel;
                    break;

                case GlobalConsts.eCommunityType.RemoteCommunity:
                    m_bRemoteAborted = p_toCancel;
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// Determines whether [is operation cancelled].
        /// </summary>
        /// <returns>
        /// True if cancelled
        /// </returns>
        private bool IsOperationCancelled()
        {
            // Any exception here counts as "not cancelled", so the request goes ahead.
            try
            {
                // Only the Local and Remote communities can be cancelled; any other community
                // value returns false.
                if ( (m_lastCriteria.Community == GlobalConsts.eCommunityType.LocalCommunity && m_bLocalAborted) 
                     || 
                     (m_lastCriteria.Community == GlobalConsts.eCommunityType.RemoteCommunity && m_bRemoteAborted) )
                {
                    return true;
                }
                return false;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Adds the handlers of delegates.
        /// </summary>
        private void addHandlers()
        {
            
            try
            {
                // Removing first means repeated calls do not stack duplicate subscriptions, since
                // each handler is removed before it is added back once.
                removeHandlers();
                // Both the state machine and the adapter are reached through Link.LinkManager. If
                // anything here throws, the error is logged and the model gets only the handlers
                // attached so far.
                Link.LinkManager.BLStateMachine.TransitionCompleted += TransitionCompleted;
                Link.LinkManager.CLAdapter.TableAsynchResponse      += TableResponse;
                Link.LinkManager.CLAdapter.BLNoResponse             += BLNoTableResponse;
                Link.LinkManager.CLAdapter.AsynchResponseUI         += AsynchResponseUI;
                Link.LinkManager.CLAdapter.NoResponseUI             += NoResponseUI;
                Link.LinkManager.CLAdapter.MultiRequestsResponse    += MultiRequestsResponse;
                Link.LinkManager.CLAdapter.MultiReportProgress      += MultiReportProgress;
                Link.LinkManager.CLAdapter.MultiResponseFailureEvent += MultiResponseFailureEvent;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            
        }

        /// <summary>
        /// handle the multi responses error
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void MultiResponseFailureEvent(object sender, EventArgs e)
        {
            // Adapter events can arrive on a worker thread. BeginInvoke queues this same method on
            // the form's thread and returns at once, so the adapter is not blocked while the UI
            // catches up.
            if (m_sychForm.InvokeRequired)
            {
                m_sychForm.BeginInvoke(new EventHandler(MultiResponseFailureEvent), new[]{sender, e});
                return;
            }

            // Records the failure so that SucceedPM reports false when the batch completes. A
            // failed packet still advances the progress bar by one step, just like a successful
            // one, so the bar still reaches its Maximum.
            m_isErrorOccured = true;
            if (m_fromGetDiagnostics == false && m_pbQuery != null) 
            {
                m_pbQuery.PerformStep(); 
            }
        }

        /// <summary>
        /// handle the multi responses progess step
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void MultiReportProgress(object sender, EventArgs e)
        {
            if (m_sychForm.InvokeRequired)
            {
                // The arguments are dropped on re-post because the method does not read them.
                m_sychForm.BeginInvoke(new EventHandler(MultiReportProgress), new object[] { });
                return;
            }

            // In diagnostics mode the bar is left alone. Interactive queries use it with Maximum
            // set to the packet count in SendGetPMPacketsRequest and Step set to 1.
            if (m_fromGetDiagnostics == false && m_pbQuery != null)
            {
                m_pbQuery.PerformStep();
            }
        }

        /// <summary>
        /// handle the multi responses end
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void MultiRequestsResponse(
            object sender, ResponseTableEventArgs<Dictionary<int, SNMPVariables>> e)
        {
            
            // Re-posted to the form's thread before anything touches m_Items or the ListView. The
            // second call runs the same checks from the top.
            if (m_sychForm.InvokeRequired)
            {
                m_sychForm.BeginInvoke(
                    new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(MultiRequestsResponse),
                    new object[] { sender, e });
                return;
            }

            // Checked after the hop to the UI thread, because the queued call may run after the
            // link objects are gone; in that case the response is ignored.
            if (Link.LinkManager == null || Link.LinkManager.CLAdapter == null)
            {
                return;
            }

            // Null data means the batch produced nothing. A ResponsePMPacketsHandler subscriber
            // receives null instead of report text, and the queue and enumerator are reset, ending
            // a diagnostics walk. With no subscriber nothing is reset, and interactive callers
            // also get no SucceedPM for this batch.
            if (e.MessageData == null)
            {
                if (ResponsePMPacketsHandler != null)
                {
                    ResponsePMPacketsHandler(null);
                    m_diagnostincsData = null;
                    if (m_pmPacketsRequests != null)
                    {
                        m_pmPacketsRequests.Clear();
                    }

                    m_pmPacketsRequestsEnumerator.Dispose();
                }

                return;
            }

            // Each dictionary value holds the variables of one packet. ComposeItem places every
            // value by its row and column, so the order of the packets does not change the rows
            // built.
            foreach (var snmpVars in e.MessageData.Values)
            {
                AnalyzePacket(snmpVars);
            }

            // On the interactive path the parsed rows are shown, the bar is hidden and reset to 0,
            // and SucceedPM reports true unless MultiResponseFailureEvent flagged a failed packet.
            if (m_fromGetDiagnostics == false && m_pbQuery != null)
            {
                UpdateListView();
                m_pbQuery.Visible   = false;
                m_pbQuery.Value     = 0;
                if (SucceedPM != null)
                {
                    SucceedPM(!m_isErrorOccured);
                }
            }
            // the files are devided into several packets 
            if (m_fromGetDiagnostics)
            {
                // Appends this criteria's table to the report and sends the next queued request,
                // so a diagnostics walk advances one criteria per completed batch until the queue
                // or a cancellation ends it.
                AnalazyGiagnosticsDataByCriteria(m_lastCriteria);
            }
        }

        /// <summary>
        /// handle add failure response
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void NoResponseUI(object sender, NoResponseEventArgs e)
        {

            try
            {
                // Re-posted to the form's thread like the other UI handlers, so subscribers to
                // Failed run on that thread.
                if (m_sychForm.InvokeRequired)
                {
                    m_sychForm.BeginInvoke(new EventHandler<NoResponseEventArgs>(NoResponseUI), new[] { sender, e });
                    return;
                }

                // Only failures tagged CPM_MANAGER are raised, which is the stage GetThresholds
                // uses. No-response events for other stages are ignored here.
                if (e.QueryStage == GlobalConsts.eQueryStages.CPM_MANAGER && Failed != null)
                {
                    Failed(e.Community, e.QueryStage);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }


        /// <summary>
        /// handle add response
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="p_response">
        /// The p_response.
        /// </param>
        private void AsynchResponseUI(Object sender, ResponseEventArgs p_response)
        {
            try
            {
                // Runs again on the form's thread, because the success path relabels columns and
                // may clear rows.
                if (m_sychForm.InvokeRequired)
                {
                    m_sychForm.BeginInvoke(new AsynchResponseUIHandler(AsynchResponseUI), new[] { sender, p_response });
                    return;
                }

                if (p_response.QueryStage != GlobalConsts.eQueryStages.CPM_MANAGER)
                {
                    // response from CLNernet Manager, skip it
                    return;
                }

                // Thresholds are parsed before the branches, so both the diagnostics path and the
                // interactive path see updated header suffixes.
                if (p_response.ErrorStatus == GlobalConsts.ErrorStatusSNMP.NoError)
                {
                    AnalyzeThresholds(p_response.Results, p_response.Community);
                    if (m_fromGetDiagnostics)
                    {
                        // Diagnostics order is: local thresholds, then remote thresholds when the
                        // link is up, then the queued PM requests. RequestRetrieveData starts the
                        // local read, and this branch chains the remote read. When the remote
                        // answers, or the link is down, the walk moves on to the queue.
                        if (p_response.Community == GlobalConsts.eCommunityType.LocalCommunity && Link.LinkManager.LinkAvailable)
                        {
                            GetThresholds(GlobalConsts.eCommunityType.RemoteCommunity);
                        }
                        else
                        {
                            // MoveNext advances the enumerator built in RequestRetrieveData. An
                            // empty queue or a cancellation hands the report over at once;
                            // otherwise the first queued criteria is requested.
                            if (m_IsCancelled(false) || (!m_pmPacketsRequestsEnumerator.MoveNext()))
                            {
                                SendResponseToDiagnostics();
                            }
                            else
                            {
                                SendGetPMPacketsRequest(m_pmPacketsRequestsEnumerator.Current);
                            }
                        }

                        return;
                    }

                    // update the crireria labels
                    if (m_LvwPM.Columns.Count != 0)
                    {
                        // Existing columns are relabelled in place. UpdateAirTable writes columns
                        // 4, 5, 8 and 9, which exist in the 14-column air layout.
                        if (m_lastCriteria.Services == eService.SrvAir)
                        {
                            UpdateAirTable(p_response.Community);
                        }

                        // Ethernet labels change only for the ODU port, whose layout carries the
                        // capacity and traffic columns at 8 and 9.
                        if (m_lastCriteria.Services == eService.SrvEthernet && m_lastCriteria.EthPort == eEthPorts.thpOdu)
                        {
                            UpdateEthTable(p_response.Community);
                        }
                    }

                    // With no UpdateThreshholdsHandler subscriber, the threshold read is only the
                    // first step of a PM query, so the PM request follows. With a subscriber, the
                    // parsed variables go to it instead, and no PM request is sent from here.
                    if (UpdateThreshholdsHandler == null)
                    {
                        // Rows of a current table build up across reads, one appended per read.
                        // Other intervals are cleared before they are refilled.
                        if (m_lastCriteria.Interval != eIntervalType.itCurrent)
                        {
                            m_LvwPM.Items.Clear();
                        }

                        SendGetPMPacketsRequest(m_lastCriteria);
                    }
                    else
                    {
                        UpdateThreshholdsHandler(p_response.Results);
                    }
                }
                else
                {
                    // An SNMP error status is reported through Failed with the response's
                    // community. In that case no PM request is sent, on either path.
                    if (Failed != null)
                    {
                        Failed(p_response.Community, p_response.QueryStage);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// The send response to diagnostics.
        /// </summary>
        private void SendResponseToDiagnostics()
        {
            // Passes the report to the subscriber, or null when none was started. The field, the
            // queue and the enumerator are then reset, so the next RequestRetrieveData starts from
            // nothing.
            if (ResponsePMPacketsHandler != null)
            {
                ResponsePMPacketsHandler(m_diagnostincsData);
            }

            // Only the field is cleared. The StringBuilder passed to the subscriber is still
            // intact.
            m_diagnostincsData = null;
            if (m_pmPacketsRequests != null)
            {
                m_pmPacketsRequests.Clear();
            }

            m_pmPacketsRequestsEnumerator.Dispose();
        }

        /// <summary>
        /// release the delegates
        /// </summary>
        private void removeHandlers()
        {
            try
            {
                // Each block is guarded so this can run during construction and teardown, when the
                // manager or adapter may not exist.
                if (Link.LinkManager != null)
                {
                    Link.LinkManager.BLStateMachine.TransitionCompleted -= TransitionCompleted;
                }

                if (Link.LinkManager != null && Link.LinkManager.CLAdapter != null)
                {
                    Link.LinkManager.CLAdapter.TableAsynchResponse      -= TableResponse;
                    Link.LinkManager.CLAdapter.BLNoResponse             -= BLNoTableResponse;
                    Link.LinkManager.CLAdapter.AsynchResponseUI         -= AsynchResponseUI;
                    Link.LinkManager.CLAdapter.NoResponseUI             -= NoResponseUI;
                    Link.LinkManager.CLAdapter.MultiRequestsResponse    -= MultiRequestsResponse;
                    Link.LinkManager.CLAdapter.MultiReportProgress      -= MultiReportProgress;
                    Link.LinkManager.CLAdapter.MultiResponseFailureEvent -= MultiResponseFailureEvent;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// handle the table response
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void TableResponse(Object sender, ResponseTableEventArgs<Dictionary<int, SNMPVariables>> e)
        {
            try
            {
                // Only walks started by GetSupportedInterfaces carry GET_TABLE_CPM. Tables for any
                // other stage are left to other subscribers.
                if (e.QueryStage != GlobalConsts.eQueryStages.GET_TABLE_CPM)
                {
                    return;
                }
                
                // An empty walk is ignored completely: no remote walk is chained, and
                // UpdatedInterfacesTableEvent is not raised.
                if (e.MessageData == null || e.MessageData.Count == 0)
                {
                    return;
                }

                // The derived class parses the ifIndex rows into its interface criteria before the
                // next unit is queried or the table event is raised.
                AnalyzeInterfaces(e.MessageData, e.Community);

                // Discovery runs local first and then remote while the link is up. The table event
                // is raised once, after the last unit has answered.
                if (e.Community == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    if (Link.LinkManager.LinkAvailable == true)
                    {
                        GetSupportedInterfaces(GlobalConsts.eCommunityType.RemoteCommunity);
                    }
                    else
                    {
                        // With the link down, remote work is marked aborted, so
                        // IsOperationCancelled blocks remote PM requests until a link-on or TDM
                        // transition clears the flag.
                        m_bRemoteAborted = true;
                        if (UpdatedInterfacesTableEvent != null)
                        {
                            UpdatedInterfacesTableEvent(Link.BasicDataObj.LinkStatus, m_needInterfacesUpdate);
                        }

                        // Reset after the first event, so later events pass false until a
                        // transition sets the flag again.
                        m_needInterfacesUpdate = false;
                    }
                }
                else
                {
                    if (UpdatedInterfacesTableEvent != null)
                    {
                        UpdatedInterfacesTableEvent(Link.BasicDataObj.LinkStatus, m_needInterfacesUpdate);
                    }

                    m_needInterfacesUpdate = false;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// handle the table failure response
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void BLNoTableResponse(object sender, NoResponseEventArgs e)
        {
            if (e.QueryStage != GlobalConsts.eQueryStages.GET_TABLE_CPM)
            {
                return;
            }

            // Failed is raised for both units. Only a remote failure also ends discovery with the
            // table event, because a local failure stops the chain before the remote walk is sent.
            if (Failed != null)
            {
                Failed(e.Community, e.QueryStage);
            }

            // A failed remote walk also aborts remote PM requests until a transition clears the
            // flag.
            if (e.Community == GlobalConsts.eCommunityType.RemoteCommunity)
            {
                m_bRemoteAborted = true;
                if (UpdatedInterfacesTableEvent != null)
                {
                    UpdatedInterfacesTableEvent(Link.BasicDataObj.LinkStatus, m_needInterfacesUpdate);
                }
            }

            // Cleared for either community, so a later successful walk passes false unless a
            // transition sets it first.
            m_needInterfacesUpdate = false;
        }

        /// <summary>
        /// Gets the thresholds.
        /// </summary>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        public void GetThresholds(GlobalConsts.eCommunityType p_community)
        {
            List<String> list = new List<string>();
            try
            {

                // Four thresholds are always read. The two ODU thresholds follow only for
                // supporting products, so a response may hold four or six variables.
                list.Add(TxCommonThresh + "|0");
                list.Add(RxCommonThresh1 + "|0");
                list.Add(RxCommonThresh2 + "|0");
                list.Add(BBERCommonThresh1 + "|0");

                // The ODU capacity and traffic thresholds are read only for products that support
                // them. The check uses p_community, the unit being asked.
                if (IsOduPortSupported(p_community))
                {
                    list.Add(ThroughputThresh + "|0");
                    list.Add(HighTrafficThresh + "|0");
                }
                // Tagged CPM_MANAGER, the only stage AsynchResponseUI and NoResponseUI act on. The
                // request carries BLType APM, unlike the PM multi-requests, which carry CPM.
                Link.LinkManager.CLAdapter.GetDataAsynch(new SSNMPCommunication
                    {
                        BLType              = GlobalConsts.eBusinessLogicTypes.BLTypeAPM,
                        CommunityType       = p_community,
                        Variables           = list,
                        QueryStage          = GlobalConsts.eQueryStages.CPM_MANAGER,
                        IsAsinc             = true
                    });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Updates the air table.
        /// </summary>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        private void UpdateAirTable(GlobalConsts.eCommunityType p_community)
        {
            try
            {
                // Relabels columns that CreateAirTable built, appending the text from
                // AnalyzeThresholds: for example RSL_THRESH + " #1" + " ( -70 dBm )". The suffix
                // fields start null, and concatenating null in C# adds nothing, so before any read
                // the bare label is shown. An index outside the columns throws and is logged.
                switch (p_community)
                {
                    case GlobalConsts.eCommunityType.LocalCommunity:
                        m_LvwPM.Columns[4].Text = RSL_THRESH + " #1" + m_TRX1Local;
                        m_LvwPM.Columns[5].Text = RSL_THRESH + " #2" + m_TRX2Local;
                        m_LvwPM.Columns[8].Text = TSL_THRESH + m_TTx1Local;
                        m_LvwPM.Columns[9].Text = BBER_THRESH + m_TBBERLocal;
                        break;

                    case GlobalConsts.eCommunityType.RemoteCommunity:
                        m_LvwPM.Columns[4].Text = RSL_THRESH + " #1" + m_TRX1Remote;
                        m_LvwPM.Columns[5].Text = RSL_THRESH + " #2" + m_TRX2Remote;
                        m_LvwPM.Columns[8].Text = TSL_THRESH + m_TTx1Remote;
                        m_LvwPM.Columns[9].Text = BBER_THRESH + m_TBBERRemote;
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Creates the air table.
        /// </summary>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        private void CreateAirTable(GlobalConsts.eCommunityType p_community)
        {
            try
            {
                // Fourteen columns in this order: 0 integrity, 1 time, 2 and 3 min/max RSL, 4 and
                // 5 RSL threshold counts, 6 and 7 min/max TSL, 8 TSL threshold, 9 BBER threshold,
                // 10 UAS, 11 raw ES, 12 SES, 13 BBE. ComposeItem writes the air tables to these
                // same indices, so the two must change together.
                ColumnHeader[] columnHeaders = new ColumnHeader[14];

                for (int i = 0; i <= 13; i++)
                {
                    columnHeaders[i] = new ColumnHeader();
                    columnHeaders[i].TextAlign = HorizontalAlignment.Left;
                }

                columnHeaders[0].Text = INTEGRITY;
                // itNone matches neither case and leaves the time column header empty.
                switch (m_lastCriteria.Interval)
                {
                    case eIntervalType.itCurrent:
                    case eIntervalType.it15Minutes:
                        columnHeaders[1].Text = DATE_TIME;
                        break;

                    case eIntervalType.itDay:
                        columnHeaders[1].Text = DATE_ONLY;
                        break;
                }

                switch (p_community)
                {
                    case GlobalConsts.eCommunityType.LocalCommunity:
                        columnHeaders[4].Text = RSL_THRESH + " #1" + m_TRX1Local;
                        columnHeaders[5].Text = RSL_THRESH + " #2" + m_TRX2Local;
                        columnHeaders[8].Text = TSL_THRESH + m_TTx1Local;
                        columnHeaders[9].Text = BBER_THRESH + m_TBBERLocal;
                        break;

                    case GlobalConsts.eCommunityType.RemoteCommunity:
                        columnHeaders[4].Text = RSL_THRESH + " #1" + m_TRX1Remote;
                        columnHeaders[5].Text = RSL_THRESH + " #2" + m_TRX2Remote;
                        columnHeaders[8].Text = TSL_THRESH + m_TTx1Remote;
                        columnHeaders[9].Text = BBER_THRESH + m_TBBERRemote;
                        break;
                }

                // Min/max signal levels get a fixed " (dBm)" unit. The threshold columns get their
                // unit from the suffix AnalyzeThresholds built.
                columnHeaders[2].Text = MIN_RSL + " (dBm)";
                columnHeaders[3].Text = MAX_RSL + " (dBm)";
                columnHeaders[6].Text = MIN_TSL + " (dBm)";
                columnHeaders[7].Text = MAX_TSL + " (dBm)";
                columnHeaders[10].Text = UAS;
                columnHeaders[11].Text = RAW_ES;
                columnHeaders[12].Text = SES;
                columnHeaders[13].Text = BBE;

                // AddRange appends to whatever is already there. Callers empty the columns before
                // a new layout: AnalazyGiagnosticsDataByCriteria does so directly, and
                // SendGetPMPacketsRequest builds only when Columns.Count is 0.
                m_LvwPM.Columns.AddRange(columnHeaders);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Updates the eth table.
        /// </summary>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        private void UpdateEthTable(GlobalConsts.eCommunityType p_community)
        {
            try
            {
                // Writes columns 8 and 9, which exist only when CreateEthTable added the two ODU
                // columns. Otherwise the index throws and the exception is logged, leaving the
                // headers unchanged.
                switch (p_community)
                {
                    case GlobalConsts.eCommunityType.LocalCommunity:
                        m_LvwPM.Columns[8].Text = ETH_CAPACITY + m_ThroughputLocal;
                        m_LvwPM.Columns[9].Text = ETH_TRAFFIC + m_TrafficLocal;
                        break;

                    case GlobalConsts.eCommunityType.RemoteCommunity:
                        m_LvwPM.Columns[8].Text = ETH_CAPACITY + m_ThroughputRemote;
                        m_LvwPM.Columns[9].Text = ETH_TRAFFIC + m_TrafficRemote;
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Creates the eth table.
        /// </summary>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        protected virtual void CreateEthTable(GlobalConsts.eCommunityType p_community)
        {

            // Create columns

            try
            {
                // The base Ethernet layout has eight columns: 0 integrity, 1 time, 2 Rx MBytes, 3
                // Tx MBytes, 4 UAS, 5 ES, 6 SES, 7 BBE. These match ComposeItem's Ethernet
                // indices.
                ColumnHeader[] columnHeaders = new ColumnHeader[8];
                for (int i = 0; i <= 7; i++)
                {
                    columnHeaders[i] = new ColumnHeader();
                    columnHeaders[i].TextAlign = HorizontalAlignment.Left;
                }

                columnHeaders[0].Text = INTEGRITY;
                switch (m_lastCriteria.Interval)
                {
                    case eIntervalType.itCurrent:
                    case eIntervalType.it15Minutes:
                        columnHeaders[1].Text = DATE_TIME;
                        break;

                    case eIntervalType.itDay:
                        columnHeaders[1].Text = DATE_ONLY;
                        break;
                }

                columnHeaders[2].Text = RX + " MBytes";
                columnHeaders[3].Text = TX + " MBytes";
                columnHeaders[4].Text = UAS;
                columnHeaders[5].Text = ES;
                columnHeaders[6].Text = SES;
                columnHeaders[7].Text = BBE;
                m_LvwPM.Columns.AddRange(columnHeaders);
                // The ODU port on a supporting product gets two more columns, capacity at 8 and
                // traffic at 9, for ten in all. ComposeItem runs the same test to put active
                // seconds in column 10 in that case and in column 8 otherwise.
                if (IsOduPortSupported(m_lastCriteria.Community) && m_lastCriteria.EthPort == eEthPorts.thpOdu)
                {
                    ColumnHeader[] columnHeaders2 = new ColumnHeader[2];
                    columnHeaders2[0] = new ColumnHeader();
                    columnHeaders2[1] = new ColumnHeader();
                    columnHeaders2[0].TextAlign = HorizontalAlignment.Left;
                    columnHeaders2[1].TextAlign = HorizontalAlignment.Left;
                    switch (p_community)
                    {
                        case GlobalConsts.eCommunityType.LocalCommunity:
                            columnHeaders2[0].Text = ETH_CAPACITY + m_ThroughputLocal;
                            columnHeaders2[1].Text = ETH_TRAFFIC + m_TrafficLocal;
                            break;

                        case GlobalConsts.eCommunityType.RemoteCommunity:
                            columnHeaders2[0].Text = ETH_CAPACITY + m_ThroughputRemote;
                            columnHeaders2[1].Text = ETH_TRAFFIC + m_TrafficRemote;
                            break;
                    }
                    m_LvwPM.Columns.AddRange(columnHeaders2);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Updates the list view.
        /// </summary>
        private void UpdateListView()
        {

            try
            {
                // Returns without touching the view when no rows have been prepared.
                if (m_Items == null)
                {
                    return;
                }

                // Each string array becomes one row, with column 0 holding the integrity value as
                // received and the rest copied as cell text.
                ListViewItem[] listViewItems = new ListViewItem[m_Items.Count];
                int index = 0;

                foreach (String[] arrItem in m_Items)
                {
                    listViewItems[index] = new ListViewItem(arrItem);
                    listViewItems[index].UseItemStyleForSubItems = true;
                    // Integrity "1", or an earlier "Yes", becomes image 0 with Tag "Yes"; anything
                    // else, including "0", becomes image 1 with Tag "No". The cell text is blanked
                    // so only the image shows, which is why AppendAllData reads Tag for this
                    // column. The source array is rewritten as well, so running this again on the
                    // same rows gives the same result.
                    if (arrItem[0] == "1" || arrItem[0] == "Yes")
                    {
                        // Good
                        listViewItems[index].SubItems[0].Text = " ";
                        arrItem[0] = "Yes";
                        listViewItems[index].ImageIndex = 0;
                        listViewItems[index].Tag = "Yes";
                    }
                    else
                    {
                        // Bad
                        listViewItems[index].SubItems[0].Text = "";
                        arrItem[0] = "No";
                        listViewItems[index].ImageIndex = 1;
                        listViewItems[index].Tag = "No";
                    }
                    index++;
                }

                // Rows are added in one AddRange, with layout suspended, rather than one at a
                // time.
                m_LvwPM.SuspendLayout();
                m_LvwPM.Items.AddRange(listViewItems);
                m_LvwPM.ResumeLayout();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Initializes the list view columns by criteria.
        /// </summary>
        /// <param name="p_criteria">
        /// The p_criteria.
        /// </param>
        private void InitListViewColumnsByCriteria(PMCriteriaBase p_criteria)
        {
            try
            {
                Type[] typeArray;
                ListViewSortManager listViewSortManager;
                // The layout is chosen from the table kind. The TDM layout comes from the derived
                // class through CreateTDMTable.
                switch (p_criteria.Table)
                {
                    case eTables.tblAirCurrent:
                    case eTables.tblAirInterval:
                    case eTables.tblAirDay:
                        CreateAirTable(p_criteria.Community);
                        break;

                    case eTables.tblEthCurrent:
                    case eTables.tblEthInterval:
                    case eTables.tblEthDay:
                        CreateEthTable(p_criteria.Community);
                        break;

                    case eTables.tblTDMCurrent:
                    case eTables.tblTDMInterval:
                    case eTables.tblTDMDay:
                        CreateTDMTable();
                        break;

                    default:
                        break;
                }

                // tblNone, or a layout method that threw, leaves the view without columns. Sorting
                // and saved widths are then skipped.
                if (m_LvwPM.Columns.Count == 0)
                {
                    return;
                }

                // In a layout of three or more columns, column 0 sorts as text, column 1 as dates
                // and columns from 2 on as 32-bit integers. The array length must match the column
                // count for ListViewSortManager.
                typeArray = new Type[m_LvwPM.Columns.Count];

                typeArray[m_LvwPM.Columns.Count - 1] = typeof(ListViewTextSort);
                typeArray[0] = typeof(ListViewTextSort);
                typeArray[1] = typeof(ListViewDateSort);
                for (int i = 2; i < m_LvwPM.Columns.Count; i++)
                {
                    typeArray[i] = typeof(ListViewInt32Sort);
                }

                // The manager starts on column 0 ascending, and the list is then sorted on the
                // time column in descending order, so newer periods come first.
                listViewSortManager = new ListViewSortManager(m_LvwPM, typeArray, 0, SortOrder.Ascending);
                listViewSortManager.Sort(1, SortOrder.Descending);
                // Saved widths are applied between BeginUpdate and EndUpdate, so the view repaints
                // once at the end rather than once per column.
                m_LvwPM.BeginUpdate();
                GetPersistencyTable();
                m_LvwPM.EndUpdate();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Composes the item.
        /// </summary>
        /// <param name="VarName">
        /// The var name.
        /// </param>
        /// <param name="VarIndex">
        /// The var index.
        /// </param>
        /// <param name="VarValue">
        /// The var value.
        /// </param>
        private void ComposeItem(string VarName, int VarIndex, string VarValue)
        {
            try
            {
                // VarIndex is the zero-based row from AnalyzePacket, always 0 for current tables.
                // Each table kind maps a variable name to a fixed column. Names not listed for the
                // selected table are ignored. An index beyond m_Items or m_timeIntervals throws
                // inside this method and is logged, so only that one value is lost and
                // AnalyzePacket goes on with the next.
                switch (m_lastCriteria.Table)
                {
                    case eTables.tblAirInterval:
                        switch (VarName)
                        {
                            // Integrity
                            case Air15Integrity:
                                // The integrity value also sets the row's time from the period
                                // list: row k gets m_timeIntervals[k]. In a 15-minute table at
                                // 10:37, OID row 3 becomes row 2, which is labelled 10:00.
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = m_timeIntervals[VarIndex];
                                break;

                            // Min RSL
                            case Air15MinRSL:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // Max RSL
                            case Air15MaxRSL:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            // RX_THRESH 1
                            case Air15RSLThresh1:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            // RX_THRESH 2
                            case Air15RSLThresh2:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            // Min TSL
                            case Air15MinTSL:
                                m_Items[VarIndex][6] = VarValue;
                                break;


                            // Max TSL
                            case Air15MaxTSL:
                                m_Items[VarIndex][7] = VarValue;
                                break;


                            // TX_THRESH
                            case Air15TSLThresh1:
                                m_Items[VarIndex][8] = VarValue;
                                break;


                            // BBERThresh1
                            case Air15BBERThresh1:
                                m_Items[VarIndex][9] = VarValue;
                                break;


                            // UAS
                            case Air15UAS:
                                m_Items[VarIndex][10] = VarValue;
                                break;


                            // RAW_ES
                            case Air15ES:
                                m_Items[VarIndex][11] = VarValue;
                                break;


                            // SES
                            case Air15SES:
                                m_Items[VarIndex][12] = VarValue;
                                break;


                            // BBE
                            case Air15BBE:
                                m_Items[VarIndex][13] = VarValue;
                                break;
                        }

                        break;

                    case eTables.tblAirDay:
                        switch (VarName)
                        {
                            // Daily rows take date labels counting back from yesterday: OID row 1
                            // becomes row 0, labelled one day before today.
                            case DayIntegrity:
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = m_timeIntervals[VarIndex];
                                break;


                            // Min RSL
                            case AirDayMinRSL:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // Max RSL
                            case AirDayMaxRSL:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            // RX_THRESH 1
                            case AirDayRSLThresh1:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            // RX_THRESH 2
                            case AirDayRSLThresh2:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            // Min TSL
                            case AirDayMinTSL:
                                m_Items[VarIndex][6] = VarValue;
                                break;


                            // Max TSL
                            case AirDayMaxTSL:
                                m_Items[VarIndex][7] = VarValue;
                                break;


                            // TX_THRESH
                            case AirDayTSLThresh1:
                                m_Items[VarIndex][8] = VarValue;
                                break;


                            // BBER_THRESH
                            case AirDayBBERThresh1:
                                m_Items[VarIndex][9] = VarValue;
                                break;


                            // UAS
                            case DayUAS:
                                m_Items[VarIndex][10] = VarValue;
                                break;


                            // RAW_ES
                            case DayES:
                                m_Items[VarIndex][11] = VarValue;
                                break;


                            // SES
                            case DaySES:
                                m_Items[VarIndex][12] = VarValue;
                                break;


                            // BBE
                            case DayBBE:
                                m_Items[VarIndex][13] = VarValue;
                                break;
                        }

                        break;

                    case eTables.tblAirCurrent:
                        switch (VarName)
                        {
                            // Integrity
                            case CurrIntegrity:
                                // A current table has one row, stamped with the local time at the
                                // moment its integrity value is parsed.
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = DateTime.Now.ToString();
                                break;


                            // Min RSL
                            case AirCurrMinRSL:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // Max RSL
                            case AirCurrMaxRSL:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            // RX_THRESH 1
                            case AirCurrRSLThresh1:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            // RX_THRESH 2
                            case AirCurrRSLThresh2:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            // Min TSL
                            case AirCurrMinTSL:
                                m_Items[VarIndex][6] = VarValue;
                                break;


                            // Max TSL
                            case AirCurrMaxTSL:
                                m_Items[VarIndex][7] = VarValue;
                                break;


                            // TX_THRESH
                            case AirCurrTSLThresh1:
                                m_Items[VarIndex][8] = VarValue;
                                break;


                            // BBERThresh1
                            case AirCurrBBERThresh1:
                                m_Items[VarIndex][9] = VarValue;
                                break;


                            // UAS
                            case CurrUAS:
                                m_Items[VarIndex][10] = VarValue;
                                break;


                            // RAW_ES
                            case CurrES:
                                m_Items[VarIndex][11] = VarValue;
                                break;


                            // SES
                            case CurrSES:
                                m_Items[VarIndex][12] = VarValue;
                                break;


                            // BBE
                            case CurrBBE:
                                m_Items[VarIndex][13] = VarValue;
                                break;
                        }

                        break;

                    // The Ethernet interval table matches the air integrity name, which is the
                    // same string as IntervalIntegrity.
                    case eTables.tblEthInterval:
                        switch (VarName)
                        {
                            //Integrity
                            case Air15Integrity:
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = m_timeIntervals[VarIndex];
                                break;


                            // RxMBytes 
                            case EthIntervalRxMBytes:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // TxMBytes 
                            case EthIntervalTxMBytes:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            //UAS 
                            case IntervalUAS:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            //ES 
                            case IntervalES:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            //SES 
                            case IntervalSES:
                                m_Items[VarIndex][6] = VarValue;
                                break;


                            //BBE 
                            case IntervalBBE:
                                m_Items[VarIndex][7] = VarValue;
                                break;


                            // Active secands
                            case IntervalEthActiveSeconds:
                                // On the ODU port of a supporting product, active seconds move to
                                // column 10, because columns 8 and 9 then hold the capacity and
                                // traffic counts. Otherwise they take column 8.
                                if (IsOduPortSupported(m_lastCriteria.Community) && m_lastCriteria.EthPort == eEthPorts.thpOdu)
                                {
                                    m_Items[VarIndex][10] = VarValue;
                                }
                                else
                                {
                                    m_Items[VarIndex][8] = VarValue;
                                }

                                break;


                            // EthThreshUnder 
                            case EthIntervalEthThroughputThreshUnder:
                                // The capacity-under-threshold count goes to column 8, under the
                                // ETH_CAPACITY header; the high-traffic count goes to column 9.
                                m_Items[VarIndex][8] = VarValue;
                                break;


                            // HighThrThreshExceed
                            case EthIntervalHighTrafficThreshExceed:
                                m_Items[VarIndex][9] = VarValue;
                                break;
                        }

                        break;

                    case eTables.tblEthDay:
                        switch (VarName)
                        {
                            // Integrity
                            case DayIntegrity:
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = m_timeIntervals[VarIndex];
                                break;


                            // RxMBytes 
                            case EthDayRxMBytes:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // TxMBytes 
                            case EthDayTxMBytes:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            // UAS 
                            case DayUAS:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            // ES 
                            case DayES:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            // SES 
                            case DaySES:
                                m_Items[VarIndex][6] = VarValue;
                                break;


                            // BBE 
                            case DayBBE:
                                m_Items[VarIndex][7] = VarValue;
                                break;


                            // Active secands
                            case DayEthActiveSeconds:
                                if (IsOduPortSupported(m_lastCriteria.Community) && m_lastCriteria.EthPort == eEthPorts.thpOdu)
                                {
                                    m_Items[VarIndex][10] = VarValue;
                                }
                                else
                                {
                                    m_Items[VarIndex][8] = VarValue;
                                }

                                break;


                            // EthThreshUnder 
                            case EthDayEthThroughputThreshUnder:
                                m_Items[VarIndex][8] = VarValue;
                                break;


                            // HighThrThreshExceed
                            case EthDayHighTrafficThreshExceed:
                                m_Items[VarIndex][9] = VarValue;
                                break;
                        }

                        break;

                    case eTables.tblEthCurrent:
                        switch (VarName)
                        {
                            // Integrity
                            case CurrIntegrity:
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = DateTime.Now.ToString();
                                break;


                            // RxMBytes 
                            case EthCurrRxMBytes:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // TxMBytes 
                            case EthCurrTxMBytes:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            // UAS 
                            case CurrUAS:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            // ES 
                            case CurrES:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            // SES 
                            case CurrSES:
                                m_Items[VarIndex][6] = VarValue;
                                break;

                            // BBE 
                            case CurrBBE:
                                m_Items[VarIndex][7] = VarValue;
                                break;


                            // Active secands
                            case CurrEthActiveSeconds:
                                if (IsOduPortSupported(m_lastCriteria.Community) && m_lastCriteria.EthPort == eEthPorts.thpOdu)
                                {
                                    m_Items[VarIndex][10] = VarValue;
                                }
                                else
                                {
                                    m_Items[VarIndex][8] = VarValue;
                                }

                                break;


                            // EthThreshUnder 
                            case EthCurrEthThroughputThreshUnder:
                                m_Items[VarIndex][8] = VarValue;
                                break;


                            // HighThrThreshExceed
                            case EthCurrHighTrafficThreshExceed:
                                m_Items[VarIndex][9] = VarValue;
                                break;
                        }

                        break;

                    // TDM headers from CreateTDMTable line up with these values only if they
                    // follow the same order: integrity, time, UAS, ES, SES, BBE, active seconds.
                    case eTables.tblTDMInterval:
                        switch (VarName)
                        {
                            // Integrity
                            case TDMCommonIntervalIntegrity:
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = m_timeIntervals[VarIndex];
                                break;


                            //UAS 
                            case TDMCommonIntervalUAS:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // ES 
                            case TDMCommonIntervalES:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            // SES 
                            case TDMCommonIntervalSES:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            // BBE 
                            case TDMCommonIntervalBBE:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            // Active secands
                            case TDMCommonIntervalActiveSeconds:
                                m_Items[VarIndex][6] = VarValue;
                                break;
                        }
                        break;

                    case eTables.tblTDMDay:
                        switch (VarName)
                        {
                            // Integrity
                            case TDMCommonDayIntegrity:
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = m_timeIntervals[VarIndex];
                                break;


                            // UAS 
                            case TDMCommonDayUAS:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // ES 
                            case TDMCommonDayES:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            // SES 
                            case TDMCommonDaySES:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            // BBE 
                            case TDMCommonDayBBE:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            // Active secands
                            case TDMCommonDayActiveSeconds:
                                m_Items[VarIndex][6] = VarValue;
                                break;
                        }
                        break;

                    case eTables.tblTDMCurrent:
                        switch (VarName)
                        {
                            // Integrity
                            case TDMCommonCurrIntegrity:
                                m_Items[VarIndex][0] = VarValue;
                                m_Items[VarIndex][1] = DateTime.Now.ToString();
                                break;


                            // UAS 
                            case TDMCommonCurrUAS:
                                m_Items[VarIndex][2] = VarValue;
                                break;


                            // ES 
                            case TDMCommonCurrES:
                                m_Items[VarIndex][3] = VarValue;
                                break;


                            // SES 
                            case TDMCommonCurrSES:
                                m_Items[VarIndex][4] = VarValue;
                                break;


                            // BBE 
                            case TDMCommonCurrBBE:
                                m_Items[VarIndex][5] = VarValue;
                                break;


                            // Active secands
                            case TDMCommonCurrActiveSeconds:
                                m_Items[VarIndex][6] = VarValue;
                                break;
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Gets the time periods.
        /// </summary>
        /// <param name="p_Intervals">
        /// The p_Intervals.
        /// </param>
        /// <returns>
        /// the Time periods
        /// </returns>
        private string[] GetTimePeriods(eIntervalType p_Intervals)
        {
            // Builds the labels that ComposeItem copies into column 1, one per possible row index.
            // All of them come from a single DateTime.Now read, so every label in one call uses
            // the same base time.
            DateTime date = DateTime.Now;
            string[] arrPeriods = null;
            try
            {
                switch (p_Intervals)
                {
                    case eIntervalType.itDay:
                    {
                        // Thirty entries: entry 0 is one day before today and entry 29 is thirty
                        // days before, each in short date format.
                        arrPeriods = new string[30];

                        for (int i = 0; i <= 29; i++)
                        {
                            arrPeriods[i] = date.AddDays(-(i + 1)).ToShortDateString();
                        }
                    }

                        break;
                    case eIntervalType.it15Minutes:
                    {
                        // Minutes past the last quarter hour, e.g. at 10:37:42 this gives 37 - 30
                        // = 7. Subtracting the seconds and those 7 minutes leaves 10:30:00, with
                        // milliseconds kept.
                        int moduloMinutes = date.Minute - (date.Minute / 15) * 15;
                        date = date.AddSeconds(-date.Second);
                        date = date.AddMinutes(-moduloMinutes);
                        arrPeriods = new string[96];

                        for (int i = 0; i <= 95; i++)
                        {
                            arrPeriods[i] = date.AddMinutes(-(i * 15)).ToString();
                        }
                    }

                        break;
                    case eIntervalType.itCurrent:
                    {
                        // A single entry holding the current time. Current rows are actually
                        // stamped with DateTime.Now inside ComposeItem.
                        arrPeriods = new string[1];

                        arrPeriods[0] = date.ToString();
                    }

                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            // Null for itNone and when an exception was logged above.
            return arrPeriods;
        }

        /// <summary>
        /// Analyzes the thresholds.
        /// </summary>
        /// <param name="Vars">
        /// The vars.
        /// </param>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        /// <returns>
        /// analyze true or false
        /// </returns>
        private bool AnalyzeThresholds(SNMPVariables Vars, GlobalConsts.eCommunityType p_community)
        {
            String strThr = null;
            try
            {
                // Formats each known threshold into a header suffix for its community. Unknown
                // names are ignored, and a suffix keeps its previous value when its name is
                // missing from the response.
                switch (p_community)
                {
                    case GlobalConsts.eCommunityType.LocalCommunity:
                        foreach (SNMPVariable item in Vars)
                        {
                            switch (item.Name)
                            {
                                // TX_THRESH
                                case TxCommonThresh:
                                    // RSL and TSL thresholds are shown as received: a value of -80
                                    // becomes " ( -80 dBm )".
                                    m_TTx1Local = " ( " + item.Value + " dBm )";
                                    break;

                                // RX_THRESH 1
                                case RxCommonThresh1:
                                    m_TRX1Local = " ( " + item.Value + " dBm )";
                                    break;

                                //RX_THRESH 2
                                case RxCommonThresh2:
                                    m_TRX2Local = " ( " + item.Value + " dBm )";
                                    break;

                                case BBERCommonThresh1:
                                    // The BBER threshold comes in tenths of a percent, so 25
                                    // becomes 2.5 and the suffix " ( 2.5 % )". A value that isn't
                                    // an integer throws, the rest of the response is skipped and
                                    // false is returned.
                                    strThr = (Convert.ToInt32(item.Value) * 0.1).ToString();
                                    m_TBBERLocal = " ( " + strThr + " % )";
                                    break;

                                case ThroughputThresh:
                                    // Kbps to Mbps with one decimal: 100000 gives " ( 100 Mbps )"
                                    // and 12345 gives " ( 12.3 Mbps )".
                                    strThr = Math.Round(Convert.ToDouble(item.Value) / 1000, 1).ToString();
                                    m_ThroughputLocal = " ( " + strThr + " Mbps )";
                                    break;


                                case HighTrafficThresh:
                                    strThr = Math.Round(Convert.ToDouble(item.Value) / 1000, 1).ToString();
                                    m_TrafficLocal = " ( " + strThr + " Mbps )";
                                    break;
                            }
                        }

                        break;

                    case GlobalConsts.eCommunityType.RemoteCommunity:
                        foreach (SNMPVariable item in Vars)
                        {
                            switch (item.Name)
                            {
                                // TX_THRESH
                                case TxCommonThresh:
                                    m_TTx1Remote = " ( " + item.Value + " dBm )";
                                    break;

                                // RX_THRESH 1
                                case RxCommonThresh1:
                                    m_TRX1Remote = " ( " + item.Value + " dBm )";
                                    break;

                                // RX_THRESH 2
                                case RxCommonThresh2:
                                    m_TRX2Remote = " ( " + item.Value + " dBm )";
                                    break;

                                case BBERCommonThresh1:
                                    strThr = (Convert.ToInt32(item.Value) * 0.1).ToString();
                                    m_TBBERRemote = " ( " + strThr + " % )";
                                    break;


                                case ThroughputThresh:
                                    strThr = Math.Round(Convert.ToDouble(item.Value) / 1000, 1).ToString();
                                    m_ThroughputRemote = " ( " + strThr + " Mbps )";
                                    break;


                                case HighTrafficThresh:
                                    strThr = Math.Round(Convert.ToDouble(item.Value) / 1000, 1).ToString();
                                    m_TrafficRemote = " ( " + strThr + " Mbps )";
                                    break;
                            }
                        }

                        break;
                }

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Analyzes the packet.
        /// </summary>
        /// <param name="Vars">
        /// The vars.
        /// </param>
        private void AnalyzePacket(SNMPVariables Vars)
        {
            int index = 0;
            String tmpStr = null;
            String oid = null;
            try
            {
                // Each response ID is a dotted OID, and its trailing parts are stripped to get the
                // object's OID, which the MIB maps back to a name. index starts at 0 and stays 0
                // for current tables, so all their values go to row 0.
                foreach (SNMPVariable item in Vars)
                {
                    // Extract OID of the contents of the MIB
                    int pos = item.ID.LastIndexOf(".");
                    tmpStr = item.ID.Substring(0, pos);

                    // Interval and day tables carry the row number in the last part, turned into a
                    // zero-based row. For an ID ending ".c.k" the row is k-1, and pos moves back
                    // so that ".c" is stripped too. A current ID loses only its last part.
                    if (m_lastCriteria.Interval != eIntervalType.itCurrent)
                    {
                        // Extracting the index
                        index = Convert.ToInt32(item.ID.Substring(pos + 1, item.ID.Length - pos - 1)) - 1;
                        pos = tmpStr.LastIndexOf(".");
                    }

                    // Extract OID of the MIB
                    tmpStr = tmpStr.Substring(0, pos);

                    // Construct the Items OID
                    oid = Link.LinkManager.CLAdapter.Mib.GetName(tmpStr);
                    // The name compared in ComposeItem comes from the adapter's MIB lookup of the
                    // stripped OID.
                    ComposeItem(oid, index, item.Value);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Refreshes the interfaces.
        /// </summary>
        /// <param name="p_noNeedTocheckNoServices">
        /// The p_no need toCheck No Services.
        /// </param>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        private void RefreshInterfaces(bool p_noNeedTocheckNoServices, GlobalConsts.eCommunityType p_community)
        {
            // in ODU 300L the services field stays odu services until the odu changes the configuration, and till then the system returns
            // no interfaces supported due to that, so the interfaces are refreshed only when no more than the air service is set
            if (p_noNeedTocheckNoServices || (int)m_LocalInterfaces.Services <= (int)eService.SrvAir)
            {
                // Send a request for the supported interfaces of the selected device
                GetSupportedInterfaces(p_community);

            }
            else
            {
                // other services - just update
                if (UpdatedInterfacesTableEvent != null)
                {
                    // Services beyond air: no walk is sent. The subscriber gets the table event
                    // with the stored update flag, which is then cleared.
                    UpdatedInterfacesTableEvent(Link.BasicDataObj.LinkStatus, m_needInterfacesUpdate);
                }

                m_needInterfacesUpdate = false;
            }
        }

        /// <summary>
        /// Gets the supported interfaces.
        /// </summary>
        /// <param name="community">
        /// The community.
        /// </param>
        private void GetSupportedInterfaces(GlobalConsts.eCommunityType community)
        {
            List<String> list = new List<string>();
            try
            {
                // Walks the ifIndex subtree of the given unit. Results arrive in TableResponse and
                // failures in BLNoTableResponse, both under the GET_TABLE_CPM stage.
                list.Add("ifIndex");
                
                Link.LinkManager.CLAdapter.GetSubTreeAsynch(new SSNMPCommunication{
                                                                Variables      = list,
                                                                CommunityType  = community,
                                                                QueryStage     = GlobalConsts.eQueryStages.GET_TABLE_CPM,
                                                                IsAsinc        = true
                                                            });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sends the get PM packets request.
        /// </summary>
        /// <param name="p_criteria">
        /// The p_criteria.
        /// </param>
        private void SendGetPMPacketsRequest(PMCriteriaBase p_criteria)
        {
            try
            {
                // Clears the abort flag of the previous request's community, then the copy
                // switches to the new one, and the check below tests the new community's flag.
                CancelOperation(false);
                // After the copy, every handler that reads m_lastCriteria sees this request's
                // table, interval and community. When called from AsynchResponseUI with
                // m_lastCriteria itself, the copy is onto the same object.
                p_criteria.CopyTo(m_lastCriteria);
                // A request for an aborted community stops here, before the bar is shown or
                // anything is sent.
                if (IsOperationCancelled())
                {
                    return;
                }

                m_pbQuery.Visible = true;
                // Period labels are built before sending, because ComposeItem indexes them by row
                // as soon as responses are parsed.
                m_timeIntervals = GetTimePeriods(p_criteria.Interval);
                ArrayList items = CreatePacket();

                // The variable list from the derived CreatePacket is split into numbered groups
                // using MAX_PACKET_SIZE. Each group is one request in the multi-request, and the
                // group count sets the bar's Maximum.
                Dictionary<int, List<String>> packets = GlobalMethods.GetDevidedPackets(items, MAX_PACKET_SIZE);

                // in case the columns are noe created yet
                if (m_LvwPM.Columns.Count == 0)
                {
                    InitListViewColumnsByCriteria(m_lastCriteria);
                }

                if (!m_fromGetDiagnostics)
                {
                    // One step per packet: MultiReportProgress and MultiResponseFailureEvent each
                    // step the bar once.
                    m_pbQuery.Maximum = packets.Count;
                    m_pbQuery.Step = 1;
                }

                // Reset before sending, so SucceedPM reflects only this batch.
                m_isErrorOccured = false;
                // A false return means the multi-request was not started. A
                // ResponsePMPacketsHandler subscriber then receives null and the diagnostics queue
                // is reset; interactive use gets no callback.
                if (!Link.LinkManager.CLAdapter.GetMultiRequest(new SSNMPMultiCommunication
                {
                    ListOfRequests  = packets,
                    CommunityType   = p_criteria.Community,
                    QueryStage      = GlobalConsts.eQueryStages.GET_PM,
                    BLType          = GlobalConsts.eBusinessLogicTypes.BLTypeCPM
                }))
                {
                    if (ResponsePMPacketsHandler != null)
                    {
                        ResponsePMPacketsHandler(null);
                        m_diagnostincsData = null;
                        if (m_pmPacketsRequests != null)
                        {
                            m_pmPacketsRequests.Clear();
                        }

                        m_pmPacketsRequestsEnumerator.Dispose();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }
        #endregion [ Private ]

        #region [ Public ]

        /// <summary>
        /// Gets the pm packets asynch.
        /// </summary>
        /// <param name="p_criteria">
        /// The p_criteria.
        /// </param>
        public void GetPMPacketsAsynch(PMCriteriaBase p_criteria)
        {
            try
            {
                CancelOperation(false);
                // Computed before CopyTo, because the copy makes the two criteria match. When
                // isSameCrit is true, ListView.Clear removes columns and rows, so
                // SendGetPMPacketsRequest builds the layout again. Otherwise only rows are
                // cleared, and rows of current tables are kept.
                bool isSameCrit = (!m_lastCriteria.CompareTo(p_criteria));
                p_criteria.CopyTo(m_lastCriteria);
                if (isSameCrit)
                {
                    m_LvwPM.Clear();
                }
                else
                {
                    if (m_lastCriteria.Interval != eIntervalType.itCurrent)
                    {
                        m_LvwPM.Items.Clear();
                    }
                }

                  // for TDM packet no need to get the thresholds
                if (p_criteria.Services != eService.SrvTDM)
                {
                    // Non-TDM queries read thresholds first. The PM request then starts from
                    // AsynchResponseUI when they arrive, if no UpdateThreshholdsHandler is
                    // attached. TDM skips straight to the PM request.
                    GetThresholds(p_criteria.Community);
                }
                else
                {
                    SendGetPMPacketsRequest(p_criteria);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Appends the data from last criteria.
        /// </summary>
        /// <param name="p_strBuilder">
        /// The p_str builder.
        /// </param>
        /// <param name="p_separator">
        /// The p_separator.
        /// </param>
        private void AppendDataFromLastCriteria(StringBuilder p_strBuilder, string p_separator)
        {
            int i = 0;
            int k = 0;
            try
            {
                // Writes the column headers and then every m_Items row, each field joined by
                // p_separator and each row ending in a new line. The field count comes from the
                // first row, so every header index up to that count must exist in the view. An
                // empty m_Items throws at m_Items[0] before anything is appended, and the error is
                // logged.
                int rows = m_Items.Count;
                int lentgth = m_Items[0].Length;
                for (k = 0; k < lentgth; k++)
                {
                    p_strBuilder.Append(m_LvwPM.Columns[k].Text);
                    // No separator after the last field: with a tab separator, headers A and B and
                    // a row of "1" and "x" give "A\tB", a new line, then "1\tx".
                    if (k < lentgth - 1)
                    {
                        p_strBuilder.Append(p_separator);
                    }
                }

                p_strBuilder.Append(Environment.NewLine);

                for (i = 0; i < rows; i++)
                {
                    for (k = 0; k < lentgth; k++)
                    {
                        p_strBuilder.Append(m_Items[i][k]);
                        if (k < lentgth - 1)
                        {
                            p_strBuilder.Append(p_separator);
                        }
                    }

                    p_strBuilder.Append(Environment.NewLine);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Appends all data.
        /// </summary>
        /// <param name="p_strBuilder">
        /// The p_str builder.
        /// </param>
        /// <param name="p_separator">
        /// The p_separator.
        /// </param>
        public void AppendAllData(StringBuilder p_strBuilder, string p_separator)
        {
            int i = 0;
            int k = 0;

            try
            {
                // Exports exactly what the view shows: the header row from the column texts, then
                // each row with its Tag ("Yes" or "No" from UpdateListView) in place of the
                // blanked integrity cell, followed by the sub-item texts from column 1 on.
                int rows = m_LvwPM.Items.Count;
                int columns = m_LvwPM.Columns.Count;
                for (k = 0; k < columns; k++)
                {
                    p_strBuilder.Append(m_LvwPM.Columns[k].Text);
                    if (k < columns - 1)
                    {
                        p_strBuilder.Append(p_separator);
                    }
                }

                p_strBuilder.Append(Environment.NewLine);

                for (i = 0; i < rows; i++)
                {
                    // Tag stands in for cell 0, because UpdateListView blanks that text and shows
                    // an image instead.
                    p_strBuilder.Append(m_LvwPM.Items[i].Tag.ToString()).Append(p_separator);
                    for (k = 1; k < columns; k++)
                    {
                        p_strBuilder.Append(m_LvwPM.Items[i].SubItems[k].Text);
                        if (k < columns - 1)
                        {
                            p_strBuilder.Append(p_separator);
                        }
                    }

                    p_strBuilder.Append(Environment.NewLine);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets the thresholds.
        /// </summary>
        /// <param name="Community">
        /// The Community.
        /// </param>
        /// <param name="Variables">
        /// The Variables.
        /// </param>
        public void SetThresholds(GlobalConsts.eCommunityType Community, List<string> Variables)
        {
            try
            {
                // Sends a write request tagged SET_THRESHOLDS_APM. The handlers here act only on
                // CPM_MANAGER, GET_TABLE_CPM and the multi-request events, so this class does
                // nothing with the reply.
                Link.LinkManager.CLAdapter.SetDataAsynch(new SSNMPCommunication
                    {
                        Variables       = Variables, 
                        CommunityType   = Community,
                        QueryStage      = GlobalConsts.eQueryStages.SET_THRESHOLDS_APM,
                        BLType          = GlobalConsts.eBusinessLogicTypes.BLTypeAPM,
                        IsAsinc         = true
                     });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets the persistency table.
        /// </summary>
        /// <returns>
        /// True if set
        /// </returns>
        public bool SetPersistencyTable()
        {
            try
            {
                if (m_LvwPM != null)
                {
                    foreach (ColumnHeader item in m_LvwPM.Columns)
                    {
                        // Each width is stored under a key for the current service, e.g.
                        // "\PM\SrvAir", with the column index as the value name. The first failed
                        // write returns false, and later columns are not saved.
                        if (!GlobalMethods.SetRegistryValues(item.Index.ToString(), item.Width.ToString(), "\\PM\\" + Enum.GetName(typeof(eService), m_lastCriteria.Services)))
                        {
                            return false;
                        }
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Gets the persistency table.
        /// </summary>
        private void GetPersistencyTable()
        {
            string strValue = string.Empty;

            try
            {
                // Restores widths saved by SetPersistencyTable for the current service. A stored
                // value that does not parse becomes 0, because TryParse sets its output to 0 on
                // failure.
                foreach (ColumnHeader item in m_LvwPM.Columns)
                {
                    if (GlobalMethods.GetRegistryValues(item.Index.ToString(), ref strValue, "\\PM\\" + Enum.GetName(typeof(eService), m_lastCriteria.Services)))
                    {
                        int nValue = 0;
                        int.TryParse(strValue, out nValue);
                        item.Width = nValue;
                    }
                    else
                    {
                        // A missing entry resets the columns to defaults: 60 each, then 40 for the
                        // integrity column and 120 for the time column.
                        for (int i = 0; i <= m_LvwPM.Columns.Count - 1; i++)
                        {
                            m_LvwPM.Columns[i].Width = 60;
                        }

                        // defaults
                        m_LvwPM.Columns[0].Width = 40;
                        m_LvwPM.Columns[1].Width = 120;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// append the header info in the text as in the registration file
        /// </summary>
        /// <param name="str">
        /// The str.
        /// </param>
        /// <param name="p_currentCriteria">
        /// The p_current criteria.
        /// </param>
        /// <param name="Title">
        /// The title.
        /// </param>
        private void AppendHeaderByCriteria(StringBuilder str, PMCriteriaBase p_currentCriteria, string Title)
        {
            try
            {
                // Builds one line such as "Title | <period label> 15Minutes | <services label>:
                // Ethernet | <port label> Odu", using enum names with their prefixes removed.
                str.Append(Title).Append(" | ");
                str.Append(GlobalResource.frmOptionsTxt_lblPeriod + " " + p_currentCriteria.Interval.ToString().Replace("it", "")).Append(" | ");
                str.Append(GlobalResource.CPagePanelServicesTxt_lblServices + ": " + p_currentCriteria.Services.ToString().Replace("Srv", "")).Append(" | ");
                switch (p_currentCriteria.Services)
                {
                    case eService.SrvAir:
                        str.Append(" ");
                        break;

                    case eService.SrvEthernet:
                        string port = p_currentCriteria.EthPort.ToString().Replace("thp", "");
                        str.Append(GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 + " " + port).Append(" ");
                        break;

                    case eService.SrvTDM:
                        // The TDM trunk number is the interface index minus 200, so index 203
                        // prints " #3".
                        string tdmNum = " #" + (p_currentCriteria.Index - TDM_INTERFACE_CONST);
                        str.Append(GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 + " " + tdmNum + " ");
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion [ Public ]
        #region [ Protected ]

        /// <summary>
        /// Creates the TDM table.
        /// </summary>
        protected abstract void CreateTDMTable();

        /// <summary>
        /// Creates the packet.
        /// </summary>
        /// <returns>the packet</returns>
        protected abstract ArrayList CreatePacket();


        #endregion [ Protected ]
        #region [ Public abstracts & virtuals ]

        /// <summary>
        /// Requests the retrieve data.
        /// </summary>
        /// <param name="IsCancelled">
        /// The is cancelled.
        /// </param>
        public virtual void RequestRetrieveData(WmuxMVCInterfaces.Cancelled IsCancelled)
        {
            try
            {
                // m_fromGetDiagnostics is private and is set only here. After this call every
                // response handler takes the diagnostics path, and the progress bar is no longer
                // stepped.
                m_fromGetDiagnostics = true;
                m_IsCancelled = IsCancelled;

                // start with the title
                m_diagnostincsData = new StringBuilder();
                // The report starts with the title line, and each criteria appends its own section
                // after it.
                m_diagnostincsData.Append(GlobalResource.frmPerformanceMonitorTitle).Append("\r\n");

                // The queue walked later is m_pmPacketsRequests. GetAll receives the discovered
                // interfaces and trunk lists for each unit after CriteriaSupported has run for it.
                if (m_pmPacketsRequests == null)
                {
                    m_pmPacketsRequests = new List<PMCriteriaBase>();
                }

                // cpm on local device
                if (Link.LinkManager != null && !IsCancelled(false))
                {
                    // The local unit is queued first, then the remote one while the link is up, so
                    // the report lists local tables before remote ones.
                    CriteriaSupported(GlobalConsts.eCommunityType.LocalCommunity, true);
                    GetAll(ref IsCancelled, m_LocalInterfaces, m_localTrunksList);
                }

                if (Link.LinkManager.LinkAvailable && !IsCancelled(false))
                {
                    CriteriaSupported(GlobalConsts.eCommunityType.RemoteCommunity, true);
                    GetAll(ref IsCancelled, m_RemoteInterfaces, m_remoteTrunksList);
                }

                // Taken only after both units have been handled. A List<T> enumerator throws on
                // MoveNext if the list changes afterwards.
                m_pmPacketsRequestsEnumerator = m_pmPacketsRequests.GetEnumerator();

                // here will be invokeed the diagnostics data
                if (!IsCancelled(false))
                {
                    // Starts the chain in AsynchResponseUI: local thresholds, then remote
                    // thresholds, then each queued PM request. If cancelled at this point, nothing
                    // is sent and ResponsePMPacketsHandler is not called.
                    GetThresholds(GlobalConsts.eCommunityType.LocalCommunity);
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Analazies the giagnostics data by criteria.
        /// </summary>
        /// <param name="p_criteria">
        /// The p_criteria.
        /// </param>
        private void AnalazyGiagnosticsDataByCriteria(PMCriteriaBase p_criteria)
        {
            try
            {
                // The section title names the site of the unit the data came from.
                string siteName = string.Empty;
                if (p_criteria.Community == GlobalConsts.eCommunityType.LocalCommunity)
                {
                    siteName = GlobalResource.genTxt_btnSite + " " + Link.LocalSiteReflector.Name;
                }
                else
                {
                    siteName = GlobalResource.genTxt_btnSite + " " + Link.RemoteSiteReflector.Name;
                }

                // The columns are rebuilt for every criteria, since successive criteria can need
                // different layouts. Their texts become the header row in
                // AppendDataFromLastCriteria.
                m_LvwPM.Columns.Clear();
                InitListViewColumnsByCriteria(p_criteria);
                // Threshold suffixes are applied here, because the layout was just rebuilt from
                // the stored values.
                if (p_criteria.Services == eService.SrvAir)
                {
                    UpdateAirTable(p_criteria.Community);
                }
                else if (p_criteria.Services == eService.SrvEthernet && p_criteria.EthPort == eEthPorts.thpOdu)
                {
                    UpdateEthTable(p_criteria.Community);
                }

                StringBuilder str = new StringBuilder();
                AppendHeaderByCriteria(str, p_criteria, siteName);
                str.Append(Environment.NewLine);
                // Each section is a header line, a tab-separated column row, one line per data row
                // and a closing blank line. In this mode the integrity column holds the raw
                // values, because UpdateListView does not run.
                AppendDataFromLastCriteria(str, '\t'.ToString());
                str.Append(Environment.NewLine);
                m_diagnostincsData.Append(str);
                Trace.WriteLine("PM Arrived - dana ");
                // next critreia
                if (m_IsCancelled(false) || (!m_pmPacketsRequestsEnumerator.MoveNext()))
                {
                    // Stops any CPM multi-request still running before the report is handed over
                    // and the queue reset.
                    Link.LinkManager.CLAdapter.StopMultiRequest(GlobalConsts.eBusinessLogicTypes.BLTypeCPM);
                    SendResponseToDiagnostics();
                }
                else
                {
                    SendGetPMPacketsRequest(m_pmPacketsRequestsEnumerator.Current);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Analyzes the interfaces.
        /// </summary>
        /// <param name="p_interfaces">
        /// The p_interfaces.
        /// </param>
        /// <param name="p_communityType">
        /// The p_community type.
        /// </param>
        protected abstract void AnalyzeInterfaces(Dictionary<int, SNMPVariables> p_interfaces, GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Checks whether the criteria can be stored
        /// </summary>
        /// <param name="pSupportedCriteria">
        /// The supported Criteria.
        /// </param>
        /// <param name="p_trunksList">
        /// The p_trunksList.
        /// </param>
        /// <param name="Community">
        /// The community.
        /// </param>
        /// <returns>True if criteria exist</returns>
        public abstract bool SupportedCriteria(
            ref PMCriteriaBase pSupportedCriteria, ref List<PMTrunk> p_trunksList, GlobalConsts.eCommunityType Community);

        /// <summary>
        /// Gets all.
        /// </summary>
        /// <param name="IsCancelled">
        /// The is cancelled.
        /// </param>
        /// <param name="p_supportedCriteria">
        /// The p_supported criteria.
        /// </param>
        /// <param name="p_localTrunksList">
        /// The p_local trunks list.
        /// </param>
        protected abstract void GetAll(ref WmuxMVCInterfaces.Cancelled IsCancelled, PMCriteriaBase p_supportedCriteria, List<PMTrunk> p_localTrunksList);

        /// <summary>
        /// Criterias the supported.
        /// </summary>
        /// <param name="Community">
        /// The community.
        /// </param>
        /// <param name="bUI">
        /// The b UI.
        /// </param>
        /// <returns>
        /// True if supported
        /// </returns>
        protected abstract bool CriteriaSupported(GlobalConsts.eCommunityType Community, bool bUI);
        #endregion [Public abstracts & virtuals]

        #region [ Tranision Handler ]

        /// <summary>
        /// The Transitions when Tranisition Completed.
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void TransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            try
            {
                // Link-state events from the state machine. Only outside diagnostics mode is the
                // interface table re-read.
                switch ((CBLStateMachine.EventID)e.EventID)
                {
                    // Link off: local work goes on, remote work is aborted and reported through
                    // Failed, and a multi-request for the remote unit is stopped.
                    case CBLStateMachine.EventID.EIDLinkOff:
                        if (m_fromGetDiagnostics == false)
                        {
                            RefreshInterfaces(false, GlobalConsts.eCommunityType.LocalCommunity);
                        }

                        // false here means the walk is sent again only when the local unit reports
                        // no services beyond air, as RefreshInterfaces decides.
                        m_bLocalAborted = false;
                        m_bRemoteAborted = true;
                        if (Failed != null)
                        {
                            Failed(GlobalConsts.eCommunityType.RemoteCommunity, GlobalConsts.eQueryStages.APM_MANAGER);
                        }

                        if (m_lastCriteria.Community == GlobalConsts.eCommunityType.RemoteCommunity)
                        {
                            Link.LinkManager.CLAdapter.StopMultiRequest(GlobalConsts.eBusinessLogicTypes.BLTypeCPM);
                        }

                        break;
                    // Link, Ethernet or install on: both aborts are cleared, a fresh walk is
                    // forced, and the next table event is marked as needing an update.
                    case CBLStateMachine.EventID.EIDLinkOn:
                    case CBLStateMachine.EventID.EIDEthernetOn:
                    case CBLStateMachine.EventID.EIDInstallOn:
                        m_bLocalAborted = false;
                        m_bRemoteAborted = false;
                        if (m_fromGetDiagnostics == false)
                        {
                            RefreshInterfaces(true, GlobalConsts.eCommunityType.LocalCommunity);
                        }

                        m_needInterfacesUpdate = true;
                        break;
                    // Connection off aborts both units, reports Failed for the local one and
                    // disposes the model. Handlers are then detached, so this instance receives no
                    // further events.
                    case CBLStateMachine.EventID.EIDConnectionOff:
                        // just say it does not supported, no need for dialog notification
                        m_bLocalAborted = true;
                        m_bRemoteAborted = true;
                        if (Failed != null)
                        {
                            Failed(GlobalConsts.eCommunityType.LocalCommunity, GlobalConsts.eQueryStages.APM_MANAGER);
                        }

                        Dispose();
                        Link.LinkManager.CLAdapter.StopMultiRequest(GlobalConsts.eBusinessLogicTypes.BLTypeCPM);
                        break;
                    // No services: the remote side is aborted, and the interface walk runs again
                    // only if RefreshInterfaces allows it.
                    case CBLStateMachine.EventID.EIDNoServices:
                        if (m_fromGetDiagnostics == false)
                        {
                            RefreshInterfaces(false, GlobalConsts.eCommunityType.LocalCommunity);
                        }

                        m_bLocalAborted = false;
                        m_bRemoteAborted = true;
                        m_needInterfacesUpdate = true;
                        break;
                    // TDM on or changed clears both aborts and forces a fresh walk, as link-on
                    // does.
                    case CBLStateMachine.EventID.EIDTDMOn:
                    case CBLStateMachine.EventID.EIDTDMChanged:
                        m_bLocalAborted = false;
                        m_bRemoteAborted = false;
                        if (m_fromGetDiagnostics == false)
                        {
                            RefreshInterfaces(true, GlobalConsts.eCommunityType.LocalCommunity);
                        }

                        m_needInterfacesUpdate = true;
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // On any exception the update flag is dropped, so the next table event passes
                // false.
                m_needInterfacesUpdate = false;
            }
        }

        /// <summary>
        /// Determines whether [is odu port supported] [the specified p_community].
        /// </summary>
        /// <param name="p_community">
        /// The p_community.
        /// </param>
        /// <returns>
        /// True if odu
        /// </returns>
        public bool IsOduPortSupported(GlobalConsts.eCommunityType p_community)
        {
            // Reads the product capability flag of the unit asked about; any community other than
            // Local uses the remote product.
            if (p_community == GlobalConsts.eCommunityType.LocalCommunity)
            {
                return Link.LocalProductId.NewRfpSupported;
            }
            else
            {
                return Link.RemoteProductId.NewRfpSupported;
            }
        }

        #endregion [ Tranision Handler ]
        #endregion [ Methods ]
    }
}
