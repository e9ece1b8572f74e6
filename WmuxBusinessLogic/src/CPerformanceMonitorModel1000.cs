/*
 * Turns the SNMP interface table of each link end into performance-monitoring criteria, then into
 * lists of SNMP variable names to poll. AnalyzeInterfaces sorts interface indices into air,
 * Ethernet and TDM trunk bits and stores them per community in m_LocalInterfaces or
 * m_RemoteInterfaces, together with a trunk list. SupportedCriteria hands those bits out when they
 * differ from what the caller holds. GetAll expands them into one single-service request per
 * interval and interface. CreatePacket, run against m_lastCriteria, sets the table index,
 * preallocates m_Items rows and returns the names suffixed with "|index.row".
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Collections;
using WmuxCommonCS;
using WmuxMVCInterfaces;

namespace WmuxBusinessLogic
{

    public class CPerformanceMonitorModel1000 : CPMModelBase, IGetDiagnosticsPMModel
    {

        /// <summary>
        /// Each trunk is a distinct power of two, so several trunks can be ORed or summed into one
        /// Trunks field, as AnalyzeInterfaces does. CreatePacket maps a value to an index only when
        /// exactly one bit is set.
        /// </summary>
        public enum eTrunks
        {
            tdmNone = 0,            
            tdmFirst = 1,            //!< Trunk table index: 201
            tdmSecond = 2,            //!< Trunk table index: 202
            tdmThird = 4,            //!< Trunk table index: 203
            tdmFourth = 8,            //!< Trunk table index: 204
            tdmFifth = 16,           //!< Trunk table index: 205
            tdmSixth = 32,          //!< Trunk table index: 206
            tdmSeventh = 64,         //!< Trunk table index: 207
            tdmEighth = 128          //!< Trunk table index: 208
        }

        #region Method Implemantation

        /// <summary>
        /// Starts m_lastCriteria on the private community and creates empty capability holders for
        /// both link ends. All three must be PMCriteria1000, because CopyTo and CompareTo cast
        /// their argument with "as" and read its Trunks field.
        /// </summary>
        public CPerformanceMonitorModel1000(ListView LvwPM, ProgressBar PBar, Form p_pmForm) :
            base(LvwPM, PBar, p_pmForm)
        {
            // A criteria object of any other type would make the "as" cast in CopyTo yield null;
            // the resulting exception is caught and logged, and the copy returns false.
            m_lastCriteria = new PMCriteria1000();

            m_lastCriteria.Community = GlobalConsts.eCommunityType.communityPrivate;

            m_LocalInterfaces = new PMCriteria1000();
            m_RemoteInterfaces = new PMCriteria1000();
        }

        
        /// <summary>
        /// Builds a model with no list view, progress bar or form; the criteria set-up of the main
        /// constructor still runs through the chained call.
        /// </summary>
        public CPerformanceMonitorModel1000() :
            this(null, null, null)
        {
        }


        /// <summary>
        /// Classifies each interface table key by range: 1–100 is Ethernet, 101–200 is air, and
        /// 201–300 is a TDM trunk, but only when DesiredTrunks is non-zero. Ports and trunks are
        /// numbered by the order in which the dictionary yields its keys, not by the key values.
        /// The result is written to the local or remote holder only at the end, so an exception
        /// leaves the previously stored capabilities untouched.
        /// </summary>
        protected override void AnalyzeInterfaces(Dictionary<int, SNMPVariables> p_interfaces, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                PMCriteria1000 c = new PMCriteria1000();
                List<PMTrunk> trunksList = null;
                int availableTrunksBits = 0;
                int trunksIterator = 0;
                int ethPortIterator = 0;

                // The community is stored in the criteria itself, so the CopyTo at the end carries
                // it into the holder, and CompareTo later includes it in the comparison.
                c.Community = p_communityType;
                //create the trunks list according to DesiredTrunks
                if (Link.MasterSiteReflector.DesiredTrunks > 0)
                {
                    // The count taken from the DesiredTrunks mask caps how many trunk keys are
                    // recorded. When DesiredTrunks is zero, this stays 0, every 201–300 key is
                    // skipped and the stored trunk list is null.
                    availableTrunksBits = GlobalMethods.bitmaskToTrueCount(Link.MasterSiteReflector.DesiredTrunks);
                    trunksList = new List<PMTrunk>(availableTrunksBits);
                }

                // The guard on the Services bits below matters because Services is built with +=
                // rather than |=. Adding a bit that is already set would carry into a different
                // bit instead of leaving the value unchanged.
                foreach (int nTableIndex in p_interfaces.Keys)
                {
                    if (nTableIndex >= 101 && nTableIndex <= 200)
                    {
                        if (!GlobalMethods.BitCompare((int)c.Services, (int)eService.SrvAir))
                        {
                            c.Services += (int)eService.SrvAir;
                        }
                    }
                    else if (nTableIndex >= 1 && nTableIndex <= 100)
                    {
                        // Counts Ethernet keys in enumeration order. The first one becomes the ODU
                        // port only if IsOduPortSupported holds; the second, third and fourth
                        // become thpFirst, thpSecond and thpSfp; any later ones set no port bit.
                        ethPortIterator++;

                        // If the first port is not an ODU port, it does not enable the Ethernet
                        // service, and the second port does. Example: keys 1, 2, 3 with no ODU
                        // support give Services with SrvEthernet and EthPort = thpFirst +
                        // thpSecond, while key 1 contributes nothing.
                        if (!GlobalMethods.BitCompare((int)c.Services, (int)eService.SrvEthernet))
                        {
                            if (ethPortIterator == 1 && IsOduPortSupported(p_communityType))
                                c.Services += (int)eService.SrvEthernet;
                            else if (ethPortIterator != 1)
                                c.Services += (int)eService.SrvEthernet;
                        }

                        // Each iterator value occurs once per call, so each port bit is added at
                        // most once even though this += is not guarded.
                        if (ethPortIterator == 1 && IsOduPortSupported(p_communityType))
                            c.EthPort += (int)eEthPorts.thpOdu;
                        else if (ethPortIterator == 2)
                            c.EthPort += (int)eEthPorts.thpFirst;
                        else if (ethPortIterator == 3)
                            c.EthPort += (int)eEthPorts.thpSecond;
                        else if (ethPortIterator == 4)
                            c.EthPort += (int)eEthPorts.thpSfp;
                    }
                    else if (nTableIndex >= 201 && nTableIndex <= 300 && availableTrunksBits > 0)
                    {
                        // Reached only when at least one trunk is desired; the service bit is
                        // added once, however many trunk keys follow.
                        if (!GlobalMethods.BitCompare((int)c.Services, (int)eService.SrvTDM))
                        {
                            c.Services += (int)eService.SrvTDM;
                        }

                        // A trunk's bit depends on its position among trunk keys, not on its key.
                        // Example: with two desired trunks and keys 203, 205, 207, the list gets
                        // PMTrunk(203) and PMTrunk(205), Trunks becomes 1 + 2 = 3, and 207 is
                        // dropped. A ninth trunk can still enter the list when more than eight are
                        // desired, but it adds no bit.
                        trunksIterator++;
                        if (trunksIterator <= availableTrunksBits)
                            trunksList.Add(new PMTrunk(nTableIndex));

                        if (trunksIterator == 1)
                        {
                            if (trunksIterator <= availableTrunksBits)
                                c.Trunks += (int)eTrunks.tdmFirst;
                        }
                        else if (trunksIterator == 2)
                        {
                            if (trunksIterator <= availableTrunksBits)
                                c.Trunks += (int)eTrunks.tdmSecond;
                        }
                        else if (trunksIterator == 3)
                        {
                            if (trunksIterator <= availableTrunksBits)
                                c.Trunks += (int)eTrunks.tdmThird;
                        }
                        else if (trunksIterator == 4)
                        {
                            if (trunksIterator <= availableTrunksBits)
                                c.Trunks += (int)eTrunks.tdmFourth;
                        }
                        else if (trunksIterator == 5)
                        {
                            if (trunksIterator <= availableTrunksBits)
                                c.Trunks += (int)eTrunks.tdmFifth;
                        }
                        else if (trunksIterator == 6)
                        {
                            if (trunksIterator <= availableTrunksBits)
                                c.Trunks += (int)eTrunks.tdmSixth;
                        }
                        else if (trunksIterator == 7)
                        {
                            if (trunksIterator <= availableTrunksBits)
                                c.Trunks += (int)eTrunks.tdmSeventh;
                        }
                        else if (trunksIterator == 8)
                        {
                            if (trunksIterator <= availableTrunksBits)
                                c.Trunks += (int)eTrunks.tdmEighth;
                        }
                    }
                }

                // Private-community results describe the local end and public-community results
                // the remote end. Any other community type computes the criteria and then discards
                // them.
                switch (p_communityType)
                {
                    case GlobalConsts.eCommunityType.communityPrivate:
                        c.CopyTo(m_LocalInterfaces);
                        m_localTrunksList = trunksList;
                        break;
                    case GlobalConsts.eCommunityType.communityPublic:
                        c.CopyTo(m_RemoteInterfaces);
                        m_remoteTrunksList = trunksList;
                        break;
                }
            }
            catch (Exception ex)
            {
                // The stack trace and message are logged and the exception is not rethrown, so
                // callers see no failure; the stored capabilities simply keep their earlier
                // values.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Stamps the requested community on the caller's criteria, then compares it with the
        /// stored capabilities for that end. Only when they differ is the stored copy written into
        /// the caller's object, and true is returned; an identical object yields false. Any other
        /// community returns true without touching the object. p_trunksList is passed by reference
        /// but left as it came in.
        /// </summary>
        public override bool SupportedCriteria(ref PMCriteriaBase pSupportedCriteria, ref List<PMTrunk> p_trunksList, GlobalConsts.eCommunityType Community)
        {
            try
            {
                switch (Community)
                {
                    case GlobalConsts.eCommunityType.communityPrivate:
                        {
                            pSupportedCriteria.Community = GlobalConsts.eCommunityType.communityPrivate;
                            // CompareTo looks at Services, Interval, Community, Trunks and EthPort
                            // only. A difference in Index, Table or Threshold alone counts as
                            // nothing new.
                            if (!m_LocalInterfaces.CompareTo(pSupportedCriteria)) //found something new							
                            {
                                m_LocalInterfaces.CopyTo(pSupportedCriteria);
                                return true;
                            }
                        }
                        break;
                    case GlobalConsts.eCommunityType.communityPublic:
                        {
                            pSupportedCriteria.Community = GlobalConsts.eCommunityType.communityPublic;
                            if (!m_RemoteInterfaces.CompareTo(pSupportedCriteria)) //found something new							
                            {
                                m_RemoteInterfaces.CopyTo(pSupportedCriteria);
                                return true;
                            }
                        }
                        break;
                    // Community values other than private and public report true, with no criteria
                    // copied.
                    default:
                        return true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }

            return false;
        }

        //inserts packets to be sent for m_lastCriteria
        protected override ArrayList CreatePacket()
        {
            // Builds the poll list for the single request in m_lastCriteria. It sets Index and
            // Table, replaces m_Items with one preallocated row per result, and adds one name per
            // value for each row. The 15-minute table has 96 rows, the day table 30 rows, and the
            // current table 1 row, whose suffix has no row number (e.g. "|101" rather than
            // "|101.5"). An exception returns the names gathered so far.
            ArrayList pkts = new ArrayList();
            try
            {
                string suffix = null;
                // Number of Ethernet values per row before the extra threshold counters. It rises
                // to 9 only for the ODU port, which adds two names per row, and each row array is
                // sized at thress + 1.
                int thress = 7;

                // Only a single service value matches a case, as GetAll builds each request. A
                // combined Services value falls through, returns no names and leaves m_Items
                // unchanged.
                switch (m_lastCriteria.Services)
                {
                    case eService.SrvAir:
                        m_lastCriteria.Index = 101;
                        switch (m_lastCriteria.Interval)
                        {
                            case eIntervalType.it15Minutes:
                                m_lastCriteria.Table = eTables.tblAirInterval;
                                m_Items = new List<string[]>(96);
                                // Air rows poll 13 names into 14-slot arrays. Example: row 5 of
                                // the 15-minute air table gets the suffix "|101.5".
                                for (int i = 1; i <= 96; i++)
                                {
                                    suffix = "|" + m_lastCriteria.Index.ToString() + "." + i;
                                    m_Items.Add(new string[14]);

                                    pkts.Add("winlink1000OduPerfMonIntervalIntegrity" + suffix);
                                    pkts.Add(Air15MinRSL + suffix);
                                    pkts.Add(Air15MaxRSL + suffix);
                                    pkts.Add(Air15RSLThresh1 + suffix);
                                    pkts.Add(Air15RSLThresh2 + suffix);
                                    pkts.Add(Air15MinTSL + suffix);
                                    pkts.Add(Air15MaxTSL + suffix);
                                    pkts.Add(Air15TSLThresh1 + suffix);
                                    pkts.Add(Air15BBERThresh1 + suffix);

                                    pkts.Add("winlink1000OduPerfMonIntervalUAS" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalSES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalBBE" + suffix);
                                }
                                break;
                            case eIntervalType.itDay:
                                m_lastCriteria.Table = eTables.tblAirDay;
                                m_Items = new List<string[]>(30);
                                for (int i = 1; i <= 30; i++)
                                {
                                    suffix = "|" + m_lastCriteria.Index.ToString() + "." + i;
                                    m_Items.Add(new string[14]);

                                    pkts.Add("winlink1000OduPerfMonDayIntegrity" + suffix);
                                    pkts.Add(AirDayMinRSL + suffix);
                                    pkts.Add(AirDayMaxRSL + suffix);
                                    pkts.Add(AirDayRSLThresh1 + suffix);
                                    pkts.Add(AirDayRSLThresh2 + suffix);
                                    pkts.Add(AirDayMinTSL + suffix);
                                    pkts.Add(AirDayMaxTSL + suffix);
                                    pkts.Add(AirDayTSLThresh1 + suffix);
                                    pkts.Add(AirDayBBERThresh1 + suffix);
                                    pkts.Add("winlink1000OduPerfMonDayUAS" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDayES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDaySES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDayBBE" + suffix);
                                }
                                break;
                            case eIntervalType.itCurrent:
                                m_lastCriteria.Table = eTables.tblAirCurrent;
                                m_Items = new List<string[]>(1);
                                suffix = "|" + m_lastCriteria.Index.ToString();
                                m_Items.Add(new string[14]);

                                pkts.Add("winlink1000OduPerfMonCurrIntegrity" + suffix);
                                pkts.Add(AirCurrMinRSL + suffix);
                                pkts.Add(AirCurrMaxRSL + suffix);
                                pkts.Add(AirCurrRSLThresh1 + suffix);
                                pkts.Add(AirCurrRSLThresh2 + suffix);
                                pkts.Add(AirCurrMinTSL + suffix);
                                pkts.Add(AirCurrMaxTSL + suffix);
                                pkts.Add(AirCurrTSLThresh1 + suffix);
                                pkts.Add(AirCurrBBERThresh1 + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrUAS" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrES" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrSES" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrBBE" + suffix);
                                break;
                            // No interval: the table is cleared and no names are added; m_Items
                            // keeps whatever the previous request left in it.
                            case eIntervalType.itNone:
                                m_lastCriteria.Table = eTables.tblNone;
                                break;
                        }
                        break;
                    case eService.SrvEthernet:
                        // EthPort must hold exactly one port bit. Any other value leaves Index at
                        // its previous value, and that value then goes into every suffix. The SFP
                        // port uses table index 10 rather than the next number in sequence.
                        switch (m_lastCriteria.EthPort)
                        {
                            case eEthPorts.thpOdu:
                                m_lastCriteria.Index = 1;
                                thress = 9;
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
                                for (int i = 1; i <= 96; i++)
                                {
                                    suffix = "|" + m_lastCriteria.Index.ToString() + "." + i;
                                    m_Items.Add(new string[thress + 1]);

                                    pkts.Add("winlink1000OduPerfMonIntervalIntegrity" + suffix);
                                    pkts.Add(EthIntervalRxMBytes + suffix);
                                    pkts.Add(EthIntervalTxMBytes + suffix);

                                    pkts.Add("winlink1000OduPerfMonIntervalUAS" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalSES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalBBE" + suffix);

                                    // Only the ODU port, where thress was raised to 9, polls the
                                    // two throughput and high-traffic threshold counters. That
                                    // gives 9 names per row into 10-slot arrays, against 7 names
                                    // into 8 slots for the other ports.
                                    if (thress == 9)
                                    {
                                        pkts.Add(EthIntervalEthThroughputThreshUnder + suffix);
                                        pkts.Add(EthIntervalHighTrafficThreshExceed + suffix);
                                    }
                                }
                                break;
                            case eIntervalType.itDay:
                                m_lastCriteria.Table = eTables.tblEthDay;
                                m_Items = new List<string[]>(30);
                                for (int i = 1; i <= 30; i++)
                                {
                                    suffix = "|" + m_lastCriteria.Index.ToString() + "." + i;
                                    m_Items.Add(new string[thress + 1]);

                                    pkts.Add("winlink1000OduPerfMonDayIntegrity" + suffix);
                                    pkts.Add(EthDayRxMBytes + suffix);
                                    pkts.Add(EthDayTxMBytes + suffix);

                                    pkts.Add("winlink1000OduPerfMonDayUAS" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDayES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDaySES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDayBBE" + suffix);

                                    if (thress == 9)
                                    {
                                        pkts.Add(EthDayEthThroughputThreshUnder + suffix);
                                        pkts.Add(EthDayHighTrafficThreshExceed + suffix);
                                    }
                                }
                                break;
                            case eIntervalType.itCurrent:
                                m_lastCriteria.Table = eTables.tblEthCurrent;
                                m_Items = new List<string[]>(1);
                                suffix = "|" + m_lastCriteria.Index.ToString();
                                m_Items.Add(new string[thress + 1]);

                                pkts.Add("winlink1000OduPerfMonCurrIntegrity" + suffix);
                                pkts.Add(EthCurrRxMBytes + suffix);
                                pkts.Add(EthCurrTxMBytes + suffix);

                                pkts.Add("winlink1000OduPerfMonCurrUAS" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrES" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrSES" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrBBE" + suffix);

                                if (thress == 9)
                                {
                                    pkts.Add(EthCurrEthThroughputThreshUnder + suffix);
                                    pkts.Add(EthCurrHighTrafficThreshExceed + suffix);
                                }
                                break;
                            case eIntervalType.itNone:
                                m_lastCriteria.Table = eTables.tblNone;
                                break;
                        }
                        break;
                    case eService.SrvTDM:
                        // The type test guards the read of Trunks, which exists only on
                        // PMCriteria1000. Otherwise, or when Trunks has no single known bit, Index
                        // keeps its previous value. Example: tdmThird (4) selects table index 203.
                        if (m_lastCriteria is PMCriteria1000)
                        {
                            switch ((m_lastCriteria as PMCriteria1000).Trunks)
                            {
                                case eTrunks.tdmFirst:
                                    m_lastCriteria.Index = 201;
                                    break;
                                case eTrunks.tdmSecond:
                                    m_lastCriteria.Index = 202;
                                    break;
                                case eTrunks.tdmThird:
                                    m_lastCriteria.Index = 203;
                                    break;
                                case eTrunks.tdmFourth:
                                    m_lastCriteria.Index = 204;
                                    break;
                                case eTrunks.tdmFifth:
                                    m_lastCriteria.Index = 205;
                                    break;
                                case eTrunks.tdmSixth:
                                    m_lastCriteria.Index = 206;
                                    break;
                                case eTrunks.tdmSeventh:
                                    m_lastCriteria.Index = 207;
                                    break;
                                case eTrunks.tdmEighth:
                                    m_lastCriteria.Index = 208;
                                    break;
                            }
                        }


                        // TDM rows poll 5 names into 7-slot arrays; CreateTDMTable builds six
                        // columns for these rows. This switch has no itNone case, so a None
                        // interval leaves Table unchanged and produces no names.
                        switch (m_lastCriteria.Interval)
                        {
                            case eIntervalType.it15Minutes:
                                m_lastCriteria.Table = eTables.tblTDMInterval;
                                m_Items = new List<string[]>(96);
                                for (int i = 1; i <= 96; i++)
                                {
                                    suffix = "|" + m_lastCriteria.Index.ToString() + "." + i;
                                    m_Items.Add(new string[7]);

                                    pkts.Add("winlink1000OduPerfMonIntervalIntegrity" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalUAS" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalSES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonIntervalBBE" + suffix);
                                }
                                break;
                            case eIntervalType.itDay:
                                m_lastCriteria.Table = eTables.tblTDMDay;
                                m_Items = new List<string[]>(30);
                                for (int i = 1; i <= 30; i++)
                                {
                                    suffix = "|" + m_lastCriteria.Index.ToString() + "." + i;
                                    m_Items.Add(new string[7]);

                                    pkts.Add("winlink1000OduPerfMonDayIntegrity" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDayUAS" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDayES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDaySES" + suffix);
                                    pkts.Add("winlink1000OduPerfMonDayBBE" + suffix);
                                }
                                break;
                            case eIntervalType.itCurrent:
                                m_lastCriteria.Table = eTables.tblTDMCurrent;
                                m_Items = new List<string[]>(1);
                                suffix = "|" + m_lastCriteria.Index.ToString();
                                m_Items.Add(new string[7]);

                                pkts.Add("winlink1000OduPerfMonCurrIntegrity" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrUAS" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrES" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrSES" + suffix);
                                pkts.Add("winlink1000OduPerfMonCurrBBE" + suffix);
                                break;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and not rethrown; the caller receives the partially filled
                // list.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return pkts;
        }

        /// <summary>
        /// Fetches the current capabilities of the given end into a fresh PMCriteria1000 through
        /// SupportedCriteria, then reads the service and port bits from it. The return value is
        /// false only when an exception is caught; bUI is not read here.
        /// </summary>
        protected override bool CriteriaSupported(GlobalConsts.eCommunityType Community, bool bUI)
        {
            try
            {
                bool bAir = false, bEth = false, bTDM = false, bOduEth = false, bFirstEth = false, bSecondEth = false, bSfpEth = false;
                PMCriteriaBase pSupportedCriteria = new PMCriteria1000();
                List<PMTrunk> m_trunksList = new List<PMTrunk>();

                // SupportedCriteria returns true when the fresh object differs from the stored
                // capabilities; the bits are read only in that case.
                if (SupportedCriteria(ref pSupportedCriteria, ref m_trunksList, Community))
                {
                    bAir = GlobalMethods.BitCompare((int)pSupportedCriteria.Services, (int)eService.SrvAir);
                    bEth = GlobalMethods.BitCompare((int)pSupportedCriteria.Services, (int)eService.SrvEthernet);
                    bTDM = GlobalMethods.BitCompare((int)pSupportedCriteria.Services, (int)eService.SrvTDM);

                    // Port bits are examined only when the Ethernet service bit is present.
                    if (bEth)
                    {
                        bFirstEth = GlobalMethods.BitCompare((int)pSupportedCriteria.EthPort, (int)eEthPorts.thpFirst);
                        bSecondEth = GlobalMethods.BitCompare((int)pSupportedCriteria.EthPort, (int)eEthPorts.thpSecond);
                        bSfpEth = GlobalMethods.BitCompare((int)pSupportedCriteria.EthPort, (int)eEthPorts.thpSfp);
                        bOduEth = GlobalMethods.BitCompare((int)pSupportedCriteria.EthPort, (int)eEthPorts.thpOdu);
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
        /// Expands the supported criteria into requests appended to m_pmPacketsRequests. Each
        /// request carries one interval, one service and at most one port or trunk, which is the
        /// shape CreatePacket's switches expect. Per interval the order is air, then Ethernet ports
        /// ODU, first, second and SFP, then each trunk in list order. Example: air plus Ethernet
        /// ODU and first port, with no TDM, queues 3 requests per interval, 9 in all.
        /// </summary>
        protected override void GetAll(ref Cancelled IsCancelled, PMCriteriaBase p_supportedCriteria, List<PMTrunk> p_localTrunksList)
        {
            try
            {
                PMCriteriaBase pCriteria;

                // The loop variable is cast straight to eIntervalType, so the intervals requested
                // are the enum values numbered 1, 2 and 3, in that numeric order.
                for (int i = 1; i <= 3; i++)
                {
                    // Cancellation is polled between each request; returning keeps any requests
                    // already appended.
                    if (IsCancelled(false)) return;
                    // With no service bits there is nothing to request, and the method returns
                    // before adding anything.
                    if (p_supportedCriteria.Services == eService.SrvNone) return;

                    if ((p_supportedCriteria.Services & eService.SrvAir) == eService.SrvAir) //always first
                    {
                        pCriteria = new PMCriteria1000();
                        pCriteria.Interval = (eIntervalType)i;
                        pCriteria.Community = p_supportedCriteria.Community;
                        pCriteria.Services = eService.SrvAir;
                        m_pmPacketsRequests.Add(pCriteria);
                    }

                    if (IsCancelled(false)) return;
                    if ((p_supportedCriteria.Services & eService.SrvEthernet) == eService.SrvEthernet)
                    {
                        if ((p_supportedCriteria.EthPort & eEthPorts.thpOdu) == eEthPorts.thpOdu)
                        {
                            pCriteria = new PMCriteria1000();
                            pCriteria.Interval = (eIntervalType)i;
                            pCriteria.Community = p_supportedCriteria.Community;
                            pCriteria.Services = eService.SrvEthernet;
                            pCriteria.EthPort = eEthPorts.thpOdu;
                            m_pmPacketsRequests.Add(pCriteria);
                        }

                        if (IsCancelled(false)) return;
                        if ((p_supportedCriteria.EthPort & eEthPorts.thpFirst) == eEthPorts.thpFirst)
                        {
                            pCriteria = new PMCriteria1000();
                            pCriteria.Interval = (eIntervalType)i;
                            pCriteria.Community = p_supportedCriteria.Community;
                            pCriteria.Services = eService.SrvEthernet;
                            pCriteria.EthPort = eEthPorts.thpFirst;
                            m_pmPacketsRequests.Add(pCriteria);
                        }

                        if (IsCancelled(false)) return;
                        if ((p_supportedCriteria.EthPort & eEthPorts.thpSecond) == eEthPorts.thpSecond)
                        {
                            pCriteria = new PMCriteria1000();
                            pCriteria.Interval = (eIntervalType)i;
                            pCriteria.Community = p_supportedCriteria.Community;
                            pCriteria.Services = eService.SrvEthernet;
                            pCriteria.EthPort = eEthPorts.thpSecond;
                            m_pmPacketsRequests.Add(pCriteria);
                        }

                        if (IsCancelled(false)) return;
                        if ((p_supportedCriteria.EthPort & eEthPorts.thpSfp) == eEthPorts.thpSfp)
                        {
                            pCriteria = new PMCriteria1000();
                            pCriteria.Interval = (eIntervalType)i;
                            pCriteria.Community = p_supportedCriteria.Community;
                            pCriteria.Services = eService.SrvEthernet;
                            pCriteria.EthPort = eEthPorts.thpSfp;
                            m_pmPacketsRequests.Add(pCriteria);
                        }
                    }

                    if (IsCancelled(false)) return;
                    // TDM requests need both the service bit and a non-null trunk list.
                    // AnalyzeInterfaces stores a null list when no trunks are desired.
                    if ((p_supportedCriteria.Services & eService.SrvTDM) == eService.SrvTDM && p_localTrunksList != null)
                    {
                        foreach (PMTrunk el in p_localTrunksList)
                        {
                            // The trunk bit for each request comes from the trunk's
                            // TrunkIndex1000, not from the Trunks mask of the supported criteria.
                            pCriteria = new PMCriteria1000();
                            pCriteria.Interval = (eIntervalType)i;
                            pCriteria.Community = p_supportedCriteria.Community;
                            pCriteria.Services = eService.SrvTDM;
                            (pCriteria as PMCriteria1000).Trunks = el.TrunkIndex1000;
                            m_pmPacketsRequests.Add(pCriteria);

                            if (IsCancelled(false)) return;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        
        /// <summary>
        /// Adds six left-aligned headers to the list view for TDM results: integrity, a time
        /// column, then UAS, ES, SES and BBE. The headers are added only after all six are set up,
        /// so an exception adds none of them.
        /// </summary>
        protected override void CreateTDMTable()
        {
            try
            {
                ColumnHeader[] cols = new ColumnHeader[6];
                for (int i = 0; i <= 5; i++)
                {
                    cols[i] = new ColumnHeader();
                    cols[i].TextAlign = HorizontalAlignment.Left;
                }

                cols[0].Text = INTEGRITY;

                // Current and 15-minute rows show date and time, while day rows show only the
                // date. For any other interval, column 1 keeps its default text.
                switch (m_lastCriteria.Interval)
                {
                    case eIntervalType.itCurrent:
                    case eIntervalType.it15Minutes:
                        cols[1].Text = DATE_TIME;
                        break;
                    case eIntervalType.itDay:
                        cols[1].Text = DATE_ONLY;
                        break;
                }

                cols[2].Text = UAS;
                cols[3].Text = ES;
                cols[4].Text = SES;
                cols[5].Text = BBE;
                m_LvwPM.Columns.AddRange(cols);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion Method Implemantation
    }

    /// <summary>
    /// Criteria for this model, adding to the base fields a trunk bitmask and a threshold flag.
    /// Threshold is copied by CopyTo but is neither compared by CompareTo nor reset by Clear.
    /// </summary>
    public class PMCriteria1000 : PMCriteriaBase
    {
        /// <summary>
        /// A single trunk bit in a request, or a sum of bits when it describes the capabilities of
        /// one link end.
        /// </summary>
        public CPerformanceMonitorModel1000.eTrunks Trunks;
        public bool Threshold;

        /// <summary>
        /// Returns true only when Services, Interval, Community, Trunks and EthPort all match. An
        /// argument that is not a PMCriteria1000 casts to null; the resulting exception is logged
        /// and the method returns false.
        /// </summary>
        public override bool CompareTo(PMCriteriaBase NewCriteria)
        {
            try
            {
                PMCriteria1000 newCriteria = NewCriteria as PMCriteria1000;

                if (newCriteria.Services != Services) return false;
                if (newCriteria.Interval != Interval) return false;
                if (newCriteria.Community != Community) return false;
                if (newCriteria.Trunks != Trunks) return false;
                if (NewCriteria.EthPort != EthPort) return false;

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Writes every field of this object into the argument, which the caller owns and which is
        /// changed in place. The method returns false, after logging, when the argument is not a
        /// PMCriteria1000.
        /// </summary>
        public override bool CopyTo(PMCriteriaBase NewCriteria)
        {
            try
            {
                PMCriteria1000 newCriteria = NewCriteria as PMCriteria1000;

                newCriteria.Services = Services;
                newCriteria.Trunks = Trunks;

                newCriteria.Index = Index;
                newCriteria.EthPort = EthPort;
                newCriteria.Interval = Interval;
                newCriteria.Table = Table;
                newCriteria.Community = Community;
                newCriteria.Threshold = Threshold;

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Resets everything but Community and Threshold to its "none" value, with Index set to -1.
        /// A cleared object therefore still compares on its community.
        /// </summary>
        public override void Clear()
        {
            try
            {
                Services = CPMModelBase.eService.SrvNone;
                Trunks = CPerformanceMonitorModel1000.eTrunks.tdmNone;
                Index = -1;
                EthPort = CPMModelBase.eEthPorts.thpNone;
                Interval = CPMModelBase.eIntervalType.itNone;
                Table = CPMModelBase.eTables.tblNone;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
