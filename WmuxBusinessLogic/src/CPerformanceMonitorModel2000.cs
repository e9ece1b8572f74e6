/*
 * Builds performance-monitoring requests and list-view columns from the SNMP interface indices of
 * the local and remote sides. AnalyzeInterfaces sorts the reported indices into service bits,
 * Ethernet port bits and a list of desired TDM trunks, and stores the result per side in
 * m_LocalInterfaces or m_RemoteInterfaces with m_localTrunksList or m_remoteTrunksList.
 * SupportedCriteria later copies a stored snapshot and its trunk list back to callers. GetAll
 * expands a supported criteria into one queued request per interval and per service, port or
 * trunk. CreatePacket turns m_lastCriteria into index-suffixed SNMP variable names and sizes
 * m_Items with one row array per expected sample. PMCriteria2000 adds a trunk selection to the
 * base criteria and supplies the comparison, copy and reset that the model relies on.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WmuxCommonCS;
using WmuxMVCInterfaces;
using System.Collections;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Keeps two snapshots of what the device offers, one per community side, which
    /// AnalyzeInterfaces fills and SupportedCriteria reads. m_lastCriteria selects what
    /// CreatePacket and CreateTDMTable build next.
    /// </summary>
    public class CPerformanceMonitorModel2000 : CPMModelBase, IGetDiagnosticsPMModel
    {
        #region Constructors

        #region Overriden Methods

        /// <summary>
        /// Starts with a local-side criteria in m_lastCriteria and empty snapshot objects for both
        /// sides, so SupportedCriteria has objects to compare and copy into before any interface
        /// analysis has run. The trunk lists are not assigned here.
        /// </summary>
        public CPerformanceMonitorModel2000(ListView LvwPM, ProgressBar PBar, Form p_pmForm)
            : base(LvwPM, PBar, p_pmForm)
        {
            m_lastCriteria = new PMCriteria2000();
            m_lastCriteria.Community = GlobalConsts.eCommunityType.ctLocal;
            m_LocalInterfaces = new PMCriteria2000();
            m_RemoteInterfaces = new PMCriteria2000();
       }
        /// <summary>
        /// Passes null for the list view, progress bar and form; the criteria objects are still
        /// created by the main constructor.
        /// </summary>
        public CPerformanceMonitorModel2000() : this(null, null, null)
        {
        }

        /// <summary>
        /// Adds seven left-aligned columns for the TDM view: integrity, a time column, then the
        /// UAS, ES, SES, BBE and active-seconds columns. Exceptions are logged and swallowed.
        /// </summary>
        protected override void CreateTDMTable()
        {
            try
            {
                // The loop fills all seven slots, so each slot holds a header object before its
                // text is set.
                ColumnHeader[] headerArray = new ColumnHeader[7];
                for (int i = 0; i <= 6; i++)
                {
                    headerArray[i] = new ColumnHeader();
                    headerArray[i].TextAlign = HorizontalAlignment.Left;
                }
                headerArray[0].Text = INTEGRITY;
                // Column 1 shows date and time for the current and 15-minute tables and date only
                // for the daily table. For itNone it keeps whatever text a new ColumnHeader has.
                switch (m_lastCriteria.Interval)
                {
                    case eIntervalType.itCurrent:
                    case eIntervalType.it15Minutes:
                        headerArray[1].Text = DATE_TIME;
                        break;
                    case eIntervalType.itDay:
                        headerArray[1].Text = DATE_ONLY;
                        break;
                }
                headerArray[2].Text = UAS;
                headerArray[3].Text = ES;
                headerArray[4].Text = SES;
                headerArray[5].Text = BBE;
                headerArray[6].Text = ACTIVE_SECONDS;

               m_LvwPM.Columns.AddRange(headerArray);
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
        }

        /// <summary>
        /// Classifies the interface indices reported for one side of the link. Keys 101 to 200 add
        /// service bit 1. Keys 1 to 100 add service bit 4 and port bits 8, 16, 32 and 64 for the
        /// first four such keys met. Keys 201 to 300 add service bit 2 and collect the trunks whose
        /// position matches a set bit of the desired-trunk mask. The result replaces the stored
        /// snapshot and trunk list for that side.
        /// </summary>
        protected override void AnalyzeInterfaces(Dictionary<int, SNMPVariables> p_interfaces, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                PMCriteria2000 supportedInterfaces = new PMCriteria2000();
                List<PMTrunk> trunksList = null;
                int numTrunks = 0;  
                int trunkNum = 0;
                int portCount = 0;  
                BitArray desiredTrunksArray = null;
                supportedInterfaces.Community = p_communityType;
                // Without any desired trunk, numTrunks stays 0. The trunk branch below is then
                // skipped entirely, and trunksList stays null, which is what gets stored for this
                // side.
                if (Link.MasterSiteReflector.DesiredTrunks > 0)
				{
                    numTrunks = GlobalMethods.bitmaskToTrueCount(Link.MasterSiteReflector.DesiredTrunks);  // number of user selected trunks
                    trunksList = new List<PMTrunk>(numTrunks);                                                      // create a generic List<> of PMTrunk class
                    desiredTrunksArray = GlobalMethods.convertIntToBitArray(Link.MasterSiteReflector.DesiredTrunks);     // create a bitarray from the int
				} 
                // Get the user modem type to determine if Ethernet port ODU is supported or not
                foreach (int k in p_interfaces.Keys)
                {
                    // Port and trunk positions count keys in the dictionary's enumeration order,
                    // not by key value, so the first Ethernet key met is treated as port 1
                    // whatever its number.
                    if ((k >= 101) & (k <= 200))
                    {
                        // BitCompare guards each service bit, so a range with many keys still adds
                        // its bit only once; repeated addition would otherwise carry into higher
                        // bits.
                        if (!GlobalMethods.BitCompare((int)supportedInterfaces.Services, 1))
                        {
                            supportedInterfaces.Services += 1;
                        }
                    }
                    else if ((k >= 1) & (k <= 100))
                    {
                        // portCount counts every key from 1 to 100, so a fifth or later Ethernet
                        // interface raises the count without adding a port bit.
                        portCount++;
                        // The first port sets bit 4 only when IsOduPortSupported allows it;
                        // otherwise the second port sets it. Example: keys 1, 2, 3 without ODU
                        // support give bit 4 at port 2 and EthPort 16 + 32 = 48. With support,
                        // port 1 adds bit 4 and 8, giving EthPort 56.
                        if (!GlobalMethods.BitCompare((int)supportedInterfaces.Services, 4))
                        {
                            if (portCount == 1 && IsOduPortSupported(p_communityType)) // portCount == 1 is ODU
                            {
                                supportedInterfaces.Services += 4;
                            }
                            else if (portCount != 1)
                            {
                                supportedInterfaces.Services += 4;
                            }
                        }
						// ********************* SELECT CORRECT PORTS *********************
                        if (portCount == 1 && IsOduPortSupported(p_communityType)) //Ethernet port of ODU is supported
                        {
                            // Without ODU support the first Ethernet interface adds no port bit,
                            // so it is never offered as a selectable port.
                            supportedInterfaces.EthPort += 8;
                        }
                        else if (portCount == 2)
                        {
                            supportedInterfaces.EthPort += 16;
                        }
                        else if (portCount == 3)
                        {
                            supportedInterfaces.EthPort += 32;
                        }
						else if (portCount == 4)
						{
							supportedInterfaces.EthPort += 64;
						}
                        // ********************************************************              
                    }
                    else if ((k >= 201) & (k <= 300) && numTrunks > 0)
                    {
                        // Keys 201 to 300 are only examined when at least one trunk is desired.
                        if (!GlobalMethods.BitCompare((int)supportedInterfaces.Services, 2))
                        {
                            supportedInterfaces.Services += 2;
                        }
                        // Each trunk key met raises trunkNum, and trunkNum minus one picks the bit
                        // of the desired mask.
                        trunkNum++;
                        // Example: with mask bits 0 and 2 set and trunk keys met in the order 201,
                        // 202, 203, trunkNum runs from 1 to 3, and PMTrunk(201) and PMTrunk(203)
                        // are kept.
                        if (desiredTrunksArray[trunkNum-1])
                        {
                            trunksList.Add(new PMTrunk(k));
                        }
                    }
                }
                // The snapshot's Trunks field takes the first kept trunk, so criteria copied from
                // the snapshot start on that trunk. With no trunk kept, it stays at whatever a new
                // PMCriteria2000 holds.
                if (trunksList != null && trunksList.Count > 0)
				{
					supportedInterfaces.Trunks = trunksList[0].TrunkIndex2000;
				}
                // Only the local and remote cases store anything; any other community value leaves
                // both snapshots and lists as they were. The list reference itself is stored,
                // while the criteria fields are copied into the existing snapshot object.
                switch (p_communityType)
                {
                    case GlobalConsts.eCommunityType.ctLocal:
                        supportedInterfaces.CopyTo(m_LocalInterfaces);
                        m_localTrunksList = trunksList;
                        break;
                    case GlobalConsts.eCommunityType.ctRemote:
                        supportedInterfaces.CopyTo(m_RemoteInterfaces);
                        m_remoteTrunksList = trunksList;
                        break;
                }
            }

            catch (Exception exception)
            {
                // An exception anywhere in the loop logs and leaves the previous snapshot for this
                // side untouched, because storing happens only after the loop.
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
        }

        /// <summary>
        /// Turns m_lastCriteria into the SNMP variable names to fetch. It also sets the criteria's
        /// Index and Table and replaces m_Items with one empty string array per expected row. A
        /// 15-minute table yields 96 rows, a daily table 30 and the current table 1. For SrvNone,
        /// or for itNone, the returned list is empty and m_Items keeps its previous contents.
        /// </summary>
        protected override ArrayList CreatePacket()
        {
            // Created before the try, so an exception still returns the names added up to that
            // point.
            ArrayList packetArray = new ArrayList();
            try
            {
                string strIndex = null;
                int noEthPorts = 7;  // In any configuration, there are always 7 ports that are applicable (Odu/LOS/SFP) plus the test index. Some modems supports 2 SFP ports.
                switch (m_lastCriteria.Services )
                {
                    case eService.SrvAir:
                        // Air always uses index 101, the start of the 101 to 200 range that
                        // AnalyzeInterfaces maps to service bit 1.
                        m_lastCriteria.Index = 101;
                        switch (m_lastCriteria.Interval)
                        {
                            case eIntervalType.it15Minutes:
                                m_lastCriteria.Table = eTables.tblAirInterval;
                                // Each of the 96 rows requests 13 names: integrity, eight RSL, TSL
                                // and BBER names held in fields, then UAS, ES, SES and BBE. Each
                                // row array has 14 slots.
                                m_Items = new List<string[]>(96);
                                for (int counter = 1; counter <= 96; counter++)
                                {
                                    // Example: row 5 of the air interval table gives the suffix
                                    // |101.5, which is appended to every name of that row.
                                    strIndex = "|" + m_lastCriteria.Index.ToString() + "." + counter;
                                    m_Items.Add(new string[14]);
                                    // The integrity, UAS, ES, SES and BBE names are literal
                                    // strings shared with the Ethernet and TDM tables, while the
                                    // air-specific names come from fields.
                                    packetArray.Add("winlink1000OduPerfMonIntervalIntegrity" + strIndex);
                                    packetArray.Add(Air15MinRSL + strIndex);
                                    packetArray.Add(Air15MaxRSL+ strIndex);
                                    packetArray.Add(Air15RSLThresh1 + strIndex);
                                    packetArray.Add(Air15RSLThresh2 + strIndex);
                                    packetArray.Add(Air15MinTSL + strIndex);
                                    packetArray.Add(Air15MaxTSL + strIndex);
                                    packetArray.Add(Air15TSLThresh1 + strIndex);
                                    packetArray.Add(Air15BBERThresh1 + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalUAS" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalSES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalBBE" + strIndex);
                                }
                                break;
                            case eIntervalType.itDay:
                                m_lastCriteria.Table = eTables.tblAirDay;
                                // Uses the same 13 names per row as the interval case, but over 30
                                // daily rows taken from the Day variables.
                                m_Items = new List<string[]>(30);
                                for (int counter = 1; counter <= 30; counter++)
                                {
                                    strIndex = "|" + m_lastCriteria.Index.ToString() + "." + counter;
                                    m_Items.Add(new string[14]);
                                    packetArray.Add("winlink1000OduPerfMonDayIntegrity" + strIndex);
                                    packetArray.Add(AirDayMinRSL + strIndex);
                                    packetArray.Add(AirDayMaxRSL + strIndex);
                                    packetArray.Add(AirDayRSLThresh1+ strIndex);
                                    packetArray.Add(AirDayRSLThresh2 + strIndex);
                                    packetArray.Add(AirDayMinTSL+ strIndex);
                                    packetArray.Add(AirDayMaxTSL + strIndex);
                                    packetArray.Add(AirDayTSLThresh1 + strIndex);
                                    packetArray.Add(AirDayBBERThresh1 + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayUAS" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDaySES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayBBE" + strIndex);
                                }
                                break;
                            case eIntervalType.itCurrent:
                                m_lastCriteria.Table = eTables.tblAirCurrent;
                                m_Items = new List<string[]>(1);
                                // The current table has a single row, so the suffix carries only
                                // the index, for example |101, with no row number.
                                strIndex = "|" + m_lastCriteria.Index.ToString();
                                m_Items.Add(new string[14]);
                                packetArray.Add("winlink1000OduPerfMonCurrIntegrity" + strIndex);
                                packetArray.Add(AirCurrMinRSL + strIndex);
                                packetArray.Add(AirCurrMaxRSL + strIndex);
                                packetArray.Add(AirCurrRSLThresh1+ strIndex);
                                packetArray.Add(AirCurrRSLThresh2+ strIndex);
                                packetArray.Add(AirCurrMinTSL+ strIndex);
                                packetArray.Add(AirCurrMaxTSL + strIndex);
                                packetArray.Add(AirCurrTSLThresh1 + strIndex);
                                packetArray.Add(AirCurrBBERThresh1+ strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrUAS" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrES" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrSES" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrBBE" + strIndex);
                                break;
                            case eIntervalType.itNone:
                                m_lastCriteria.Table = eTables.tblNone;
                                break;                
                        }
                        break;
                    case eService.SrvEthernet:
                        // Maps the selected port to its SNMP index: ODU 1, first 2, second 3, SFP
                        // 10. For thpNone or another value, Index keeps whatever the criteria held
                        // before.
                        switch (m_lastCriteria.EthPort)
                        {
                            case eEthPorts.thpOdu:
                                m_lastCriteria.Index = 1;
                                noEthPorts = 9; /* In case of ODU Ethernet port, the last two parameters - Eth Througput threshold and Highway Traffic threshold are also applicable */
                                break;
                            case eEthPorts.thpFirst:
                                m_lastCriteria.Index = 2;
                                break;
                            case eEthPorts.thpSecond:
                                m_lastCriteria.Index = 3;
                                break;
                            case eEthPorts.thpSfp:
                                m_lastCriteria.Index = 10;
                                break;
                        }
                        switch (m_lastCriteria.Interval)
                        {
                            case eIntervalType.it15Minutes:
                                m_lastCriteria.Table = eTables.tblEthInterval;
                                m_Items = new List<string[]>(96);
                                for (int counter = 1; counter <= 96; counter++)
                                {
                                    strIndex = "|" + m_lastCriteria.Index.ToString() + "." + counter;
                                    // Example: a non-ODU port gives 7 names per row and row arrays
                                    // of 8, while an ODU port gives 9 names and arrays of 10.
                                    m_Items.Add(new string[noEthPorts + 1]);  // + 1 for test index
                                    packetArray.Add("winlink1000OduPerfMonIntervalIntegrity" + strIndex);
                                    packetArray.Add(EthIntervalRxMBytes + strIndex);
                                    packetArray.Add(EthIntervalTxMBytes + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalUAS" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalSES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalBBE" + strIndex);
                                    // In ODU Eth port, the last two parameters - Eth Througput threshold and Highway Traffic threshold are also applicable
                                    if (noEthPorts == 9) 
                                    {
                                        packetArray.Add(EthIntervalEthThroughputThreshUnder + strIndex);
                                        packetArray.Add(EthIntervalHighTrafficThreshExceed + strIndex);
                                    }
                                }
                                break;
                            case eIntervalType.itDay:
                                m_lastCriteria.Table = eTables.tblEthDay;
                                m_Items = new List<string[]>(30);
                                for (int counter = 1; counter <= 30; counter++)
                                {
                                    strIndex = "|" + m_lastCriteria.Index.ToString() + "." + counter;
                                    m_Items.Add(new string[noEthPorts+1]);  // +1 for test index                                   
                                    packetArray.Add("winlink1000OduPerfMonDayIntegrity" + strIndex);
                                    packetArray.Add(EthDayRxMBytes + strIndex);
                                    packetArray.Add(EthDayTxMBytes + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayUAS" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDaySES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayBBE" + strIndex);
                                    // In ODU Eth port, the last two parameters - Eth Througput threshold and Highway Traffic threshold are also applicable
                                    if (noEthPorts == 9)
                                    {
                                        packetArray.Add(EthDayEthThroughputThreshUnder  + strIndex);
                                        packetArray.Add(EthDayHighTrafficThreshExceed + strIndex);
                                    }
                                }
                                break;
                            case eIntervalType.itCurrent:
                                m_lastCriteria.Table = eTables.tblEthCurrent;
                                m_Items = new List<string[]>(1);
                                strIndex = "|" + m_lastCriteria.Index.ToString();
                                m_Items.Add(new string[noEthPorts+1]);  // + 1 for test index
                                packetArray.Add("winlink1000OduPerfMonCurrIntegrity" + strIndex);
                                packetArray.Add(EthCurrRxMBytes + strIndex);
                                packetArray.Add(EthCurrTxMBytes + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrUAS" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrES" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrSES" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrBBE" + strIndex);
                                // In ODU Eth port, the last two parameters - Eth Througput threshold and Highway Traffic threshold are also applicable
                                if (noEthPorts == 9)
                                {
                                    packetArray.Add(EthCurrEthThroughputThreshUnder  + strIndex);
                                    packetArray.Add(EthCurrHighTrafficThreshExceed + strIndex);
                                }
                                break;  

                            case eIntervalType.itNone:
                                m_lastCriteria.Table = eTables.tblNone;
                                break;
                        }
                        break;
                    case eService.SrvTDM:
                        // Only the Index assignment depends on this type test; the interval switch
                        // below runs either way. Example: Trunks eTrunk1 gives Index 201 and
                        // eTrunk3 gives 203.
                        if (m_lastCriteria is PMCriteria2000)
                            // The number below is the Index of the first TDM trunk (Va) = 201, which we are adding to 
                            // Trunk selection index
                            m_lastCriteria.Index = (int)(((PMCriteria2000)m_lastCriteria).Trunks) + 200;
                        // noEthPorts is still 7 here, so TDM rows get 7-slot arrays for 6 names:
                        // integrity, UAS, ES, SES, BBE and active seconds. For itNone nothing
                        // changes, not even Table.
                        switch (m_lastCriteria.Interval)
                        {
                            case eIntervalType.itNone:
                                break;

                            case eIntervalType.it15Minutes:
                                m_lastCriteria.Table = eTables.tblTDMInterval;                             
                                m_Items = new List<string[]>(96);
                                
                                for (int counter = 1; counter <= 96; counter++)
                                {
                                    strIndex = "|" + m_lastCriteria.Index.ToString() + "." + counter;
                                    m_Items.Add(new string[noEthPorts]);
                                    packetArray.Add("winlink1000OduPerfMonIntervalIntegrity" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalUAS" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalSES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonIntervalBBE" + strIndex);
                                    packetArray.Add(TDMCommonIntervalActiveSeconds + strIndex);
                                }
                                break;
                            case eIntervalType.itDay:
                                m_lastCriteria.Table = eTables.tblTDMDay;
                                m_Items = new List<string[]>(30);
                                for (int s = 1; s <= 30; s++)
                                {
                                    strIndex = "|" + m_lastCriteria.Index.ToString() + "." + s;
                                    m_Items.Add(new string[noEthPorts]);
                                    packetArray.Add("winlink1000OduPerfMonDayIntegrity" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayUAS" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDaySES" + strIndex);
                                    packetArray.Add("winlink1000OduPerfMonDayBBE" + strIndex);
                                    packetArray.Add(TDMCommonDayActiveSeconds + strIndex);
                                }
                                break;
                            case eIntervalType.itCurrent:
                                m_lastCriteria.Table = eTables.tblTDMCurrent;
                                m_Items = new List<string[]>(1);
                                strIndex = "|" + m_lastCriteria.Index.ToString();
                                m_Items.Add(new string[noEthPorts]);
                                packetArray.Add("winlink1000OduPerfMonCurrIntegrity" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrUAS" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrES" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrSES" + strIndex);
                                packetArray.Add("winlink1000OduPerfMonCurrBBE" + strIndex);
                                packetArray.Add(TDMCommonCurrActiveSeconds + strIndex);
                                break;
                        }
                        break;
                    case eService.SrvNone:
                        break;
                }
            }
            catch (Exception exception)
            {
                // On an exception the partly filled list is returned, and m_Items may already hold
                // the new row arrays.
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
            return packetArray;
        }

        /// <summary>
        /// Looks up the stored snapshot for the given side through SupportedCriteria, then tests
        /// the Air, Ethernet and TDM service bits and, when Ethernet is present, the four port
        /// bits, keeping the results in locals. The method returns true whenever no exception
        /// occurs, whatever SupportedCriteria answered; only an exception gives false, after
        /// logging.
        /// </summary>
        protected override bool CriteriaSupported(GlobalConsts.eCommunityType Community, bool bUI)
        {
            try
            {
                bool bAir = false, bEth = false, bOds = false, bOdu = false, bLos = false, bSfp = false, bTDM = false;
                PMCriteriaBase supportedCriteria = new PMCriteria2000();
                List<PMTrunk> localTrunksList = new List<PMTrunk>();
                // The flags are evaluated only when SupportedCriteria reports that it copied a
                // snapshot into supportedCriteria, which happens when the fresh criteria differs
                // from the stored one.
                if (SupportedCriteria(ref supportedCriteria, ref localTrunksList, Community))
                {
                    bAir = GlobalMethods.BitCompare((int)supportedCriteria.Services, (int)eService.SrvAir);
                    bEth = GlobalMethods.BitCompare((int)supportedCriteria.Services, (int)eService.SrvEthernet);
                    bTDM = GlobalMethods.BitCompare((int)supportedCriteria.Services, (int)eService.SrvTDM);

                    if (bEth)
                    {
                        //Ethernet port of ODU is supported
                        bOdu = GlobalMethods.BitCompare((int)supportedCriteria.EthPort, (int)eEthPorts.thpFirst);
                        bLos = GlobalMethods.BitCompare((int)supportedCriteria.EthPort, (int)eEthPorts.thpSecond);
                        bSfp = GlobalMethods.BitCompare((int)supportedCriteria.EthPort, (int)eEthPorts.thpSfp);
                        bOds = GlobalMethods.BitCompare((int)supportedCriteria.EthPort, (int)eEthPorts.thpOdu);
                    }
                }
               return true;
				
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
                return false;
            }
        }

        /// <summary>
        /// Hands the caller the stored snapshot and trunk list for one side. The caller's criteria
        /// is compared with the snapshot on Services, Interval, Community, Trunks and EthPort. If
        /// any field differs, the snapshot, including Index and Table, is copied into it and true
        /// is returned; otherwise the result is false. The trunk list is assigned in both cases. A
        /// community other than local or remote returns true without touching either argument.
        /// </summary>
        public override bool SupportedCriteria(ref PMCriteriaBase pSupportedCriteria, ref List<PMTrunk> p_trunksList, GlobalConsts.eCommunityType Community)
        {
            try
            {
                switch (Community)
                {
                    case GlobalConsts.eCommunityType.ctLocal:
                        p_trunksList = m_localTrunksList;
                        // Setting Community before the comparison keeps a differing community from
                        // counting as a difference.
                        pSupportedCriteria.Community = GlobalConsts.eCommunityType.ctLocal;
                        // pSupportedCriteria itself is never replaced through the ref; only its
                        // fields are overwritten, so the object passed in must be a PMCriteria2000
                        // for CopyTo to fill it.
                        if (!m_LocalInterfaces.CompareTo(pSupportedCriteria))
                        {
                            //The selection arg criteria will be updated to the new one that was supported.
                            m_LocalInterfaces.CopyTo(pSupportedCriteria);
                            return true;
                        }
                        return false;
                    case GlobalConsts.eCommunityType.ctRemote:
                        p_trunksList = m_remoteTrunksList;
                        pSupportedCriteria.Community = GlobalConsts.eCommunityType.ctRemote;
                        if (!m_RemoteInterfaces.CompareTo(pSupportedCriteria))
                        {
                            //The selection arg criteria will be updated to the new one that was supported.
                            m_RemoteInterfaces.CopyTo(pSupportedCriteria);
                            return true;
                        }
                        return false;
                    default:
                        return true;
                }
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
                return false;
            }
        }

        /// <summary>
        /// Queues requests for a full read in m_pmPacketsRequests. Each integer from itCurrent to
        /// itDay, cast back to eIntervalType, gets one air request, one request per set Ethernet
        /// port bit (ODU, first, second, SFP in that order) and one per trunk in the given list.
        /// Every request carries the supported criteria's community. The method returns early,
        /// keeping requests already added, when IsCancelled(false) returns true or the services are
        /// SrvNone.
        /// </summary>
        protected override void GetAll(ref Cancelled IsCancelled, PMCriteriaBase p_supportedCriteria, List<PMTrunk> p_localTrunksList)
        {
            try
            {
                PMCriteriaBase cntrCriteria;
                // Example: with the Air, Ethernet and TDM service bits, EthPort bits for ODU and
                // SFP, and a two-trunk list, each interval value adds 1 + 2 + 2 = 5 requests.
                for (int intervalCntr = (int)(eIntervalType.itCurrent ); intervalCntr <= (int)(eIntervalType.itDay); intervalCntr++)
                {
                    if (IsCancelled(false))
                        return;
                    // Services does not change inside the loop, so this check can only end the
                    // first pass, before anything is queued.
                    if (p_supportedCriteria.Services == eService.SrvNone)
                        return;
                    // Air ---------------------------------------------------------------------------------------------------
                    if ((p_supportedCriteria.Services & eService.SrvAir) == eService.SrvAir)
                    {
                        // A new criteria per request keeps queued entries independent. Only
                        // Interval, Community, Services and the port or trunk field are set; the
                        // rest keeps a new PMCriteria2000's values.
                        cntrCriteria = new PMCriteria2000();
                        cntrCriteria.Interval = (eIntervalType)intervalCntr;
                        cntrCriteria.Community = p_supportedCriteria.Community;
                        cntrCriteria.Services = eService.SrvAir;
                        m_pmPacketsRequests.Add(cntrCriteria);
                    }
                    // --------------------------------------------------------------------------------------------------------
                    if (IsCancelled(false))
                        return;
                    // Ethernet ----------------------------------------------------------------------------------------------
                    if ((p_supportedCriteria.Services & eService.SrvEthernet) == eService.SrvEthernet)
                    {
                        if ((p_supportedCriteria.EthPort & eEthPorts.thpOdu) == eEthPorts.thpOdu)
                        {
                            cntrCriteria = new PMCriteria2000();
                            cntrCriteria.Interval = (eIntervalType)intervalCntr;
                            cntrCriteria.Community = p_supportedCriteria.Community;
                            cntrCriteria.Services = eService.SrvEthernet;
                            cntrCriteria.EthPort = eEthPorts.thpOdu;
                            m_pmPacketsRequests.Add(cntrCriteria);
                        }
                        if (IsCancelled(false))
                            return;
                        if ((p_supportedCriteria.EthPort & eEthPorts.thpFirst) == eEthPorts.thpFirst)
                        {
                            cntrCriteria = new PMCriteria2000();
                            cntrCriteria.Interval = (eIntervalType)intervalCntr;
                            cntrCriteria.Community = p_supportedCriteria.Community;
                            cntrCriteria.Services = eService.SrvEthernet;
                            cntrCriteria.EthPort = eEthPorts.thpFirst;
                            m_pmPacketsRequests.Add(cntrCriteria);
                        }
                        if (IsCancelled(false))
                            return;
                        if ((p_supportedCriteria.EthPort & eEthPorts.thpSecond) == eEthPorts.thpSecond)
                        {
                            cntrCriteria = new PMCriteria2000();
                            cntrCriteria.Interval = (eIntervalType)intervalCntr;
                            cntrCriteria.Community = p_supportedCriteria.Community;
                            cntrCriteria.Services = eService.SrvEthernet;
                            cntrCriteria.EthPort = eEthPorts.thpSecond;
                            m_pmPacketsRequests.Add(cntrCriteria);
                        }
						if (IsCancelled(false))
							return;
						if ((p_supportedCriteria.EthPort & eEthPorts.thpSfp) == eEthPorts.thpSfp)
						{
							cntrCriteria = new PMCriteria2000();
							cntrCriteria.Interval = (eIntervalType)intervalCntr;
							cntrCriteria.Community = p_supportedCriteria.Community;
							cntrCriteria.Services = eService.SrvEthernet;
							cntrCriteria.EthPort = eEthPorts.thpSfp;
							m_pmPacketsRequests.Add(cntrCriteria);
						}
					}
                    // End of Ethernet -----------------------------------------------------------------------------------
                    if (IsCancelled(false))
                        return;
                    // TDM Trunks ----------------------------------------------------------------------------------------
                    if ((p_supportedCriteria.Services & eService.SrvTDM) == eService.SrvTDM)
                    {
                        // A null trunk list, which AnalyzeInterfaces stores when no trunk is
                        // desired, queues no TDM request even when the TDM bit is set.
                        if (p_localTrunksList != null)
                        {
                            foreach (PMTrunk cntrTrunk in p_localTrunksList)
                            {
                                cntrCriteria = new PMCriteria2000();
                                cntrCriteria.Interval = (eIntervalType)intervalCntr;
                                cntrCriteria.Community = p_supportedCriteria.Community;
                                cntrCriteria.Services = eService.SrvTDM;
                                ((PMCriteria2000)cntrCriteria).Trunks = cntrTrunk.TrunkIndex2000;
                                m_pmPacketsRequests.Add(cntrCriteria);
                                // Cancellation is also checked after each trunk, so a long trunk
                                // list can stop midway.
                                if (IsCancelled(false))
                                    return;
                            }
                        }
                    }
                    // End of TDM Trunks --------------------------------------------------------------------------------
                }
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
        }

        /// <summary>
        /// Trunk selections stored in PMCriteria2000.Trunks. eTrunkNone is -1, and eTrunk1 to
        /// eTrunk16 take the values 1 to 16, which CreatePacket adds to 200 to get indices 201 to
        /// 216.
        /// </summary>
        public enum ePMTrunkIndices : int
        {
            eTrunkNone = -1, eTrunk1 = 1, eTrunk2, eTrunk3, eTrunk4, eTrunk5, eTrunk6,
            eTrunk7, eTrunk8, eTrunk9, eTrunk10, eTrunk11, eTrunk12, eTrunk13,
            eTrunk14, eTrunk15, eTrunk16
        }

        #endregion
        #endregion
    }

    /// <summary>
    /// Criteria carrying a TDM trunk selection in addition to the base fields, so the model's
    /// snapshots and queued requests can name one trunk.
    /// </summary>
    public class PMCriteria2000 : PMCriteriaBase
    {
        /// <summary>
        /// Set from PMTrunk.TrunkIndex2000 by the model, and turned into the SNMP index Trunks +
        /// 200 by CreatePacket; Clear sets it to eTrunkNone.
        /// </summary>
        public CPerformanceMonitorModel2000.ePMTrunkIndices Trunks;

        /// <summary>
        /// This method returns true if the two objects are the same according to all its criteria fields.
        /// </summary>
        public override bool CompareTo(PMCriteriaBase p_NewCriteria)
        {
            try
            {
                // The as cast yields null for anything that is not a PMCriteria2000. The resulting
                // exception is logged and reported as false, so SupportedCriteria treats it as a
                // difference. Index and Table are not compared.
                PMCriteria2000 newCriteria = p_NewCriteria as PMCriteria2000;
                return (newCriteria.Services == Services) & (newCriteria.Interval == Interval) & 
                (newCriteria.Community == Community) & (newCriteria.Trunks == Trunks) & (newCriteria.EthPort == EthPort);
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
                return false;
            }
        }

        /// <summary>
        /// This method copy the object's current value to the new one.
        /// </summary>
        public override bool CopyTo(PMCriteriaBase NewCriteria)
        {
            try
            {
                // A target that is not a PMCriteria2000 becomes null here, so the first assignment
                // throws and false is returned after logging, with nothing copied. Unlike
                // CompareTo, this also carries Index and Table.
                PMCriteria2000 newCriteria = NewCriteria as PMCriteria2000;
                
                newCriteria.Services = Services;
                newCriteria.Trunks = Trunks;
                newCriteria.Index = Index;
                newCriteria.EthPort = EthPort;
                newCriteria.Interval = Interval;
                newCriteria.Table = Table;
                newCriteria.Community = Community;
                return true;
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
                return false;
            }
        }

        /// <summary>
        /// This method clears the object.
        /// </summary>
        public override void Clear()
        {
            try
            {
                // Resets every selection to its none value and Index to -1, but leaves Community
                // as it was.
                Services = CPMModelBase.eService.SrvNone;
                Trunks = CPerformanceMonitorModel2000.ePMTrunkIndices.eTrunkNone;
                Index = -1;
                EthPort = CPMModelBase.eEthPorts.thpNone;
                Interval = CPMModelBase.eIntervalType.itNone;
                Table = CPMModelBase.eTables.tblNone;
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
        }
    }
}
