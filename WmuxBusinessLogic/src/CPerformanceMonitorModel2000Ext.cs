/*
 * Adds an active-seconds field to the Ethernet performance view when the selected site's ring
 * object is supported and in RPL link mode. CreateEthTable appends an active-seconds column after
 * the base columns. CreatePacket discards the base request and builds a list of object names for
 * each row of the 15-minute, daily or current table, with active seconds last in every row. Both
 * read the shared m_lastCriteria. CreatePacket also writes its Index and Table and replaces
 * m_Items, so the criteria must be set before either override runs.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;
using System.Windows.Forms;

using WmuxBusinessLogic;

namespace WmuxBusinessLogic
{
    public class CPerformanceMonitorModel2000Ext:CPerformanceMonitorModel2000
    {
        /// <summary>
        /// Passes the list view, progress bar and owning form straight to the base constructor.
        /// </summary>
        public CPerformanceMonitorModel2000Ext(ListView LvwPM, ProgressBar PBar, Form p_form)
            :base(LvwPM,PBar,p_form)
        {
        }

        /// <summary>
        /// Chains to the main constructor with null for all three controls.
        /// </summary>
        public CPerformanceMonitorModel2000Ext()
            :this(null, null, null)
        {
        }

        /// <summary>
        /// Runs the base column setup first, so the active-seconds column lands after every base
        /// column. The support check reads m_lastCriteria.Community, not p_community.
        /// </summary>
        protected override void CreateEthTable(GlobalConsts.eCommunityType p_community)
        {
            try 
            {
                base.CreateEthTable(p_community);

                if (EthernetActiveSecondsSupported)
                {
                    ColumnHeader l_col = new ColumnHeader();
                    l_col.Text = ACTIVE_SECONDS;
                    l_col.TextAlign = HorizontalAlignment.Left;
                    m_LvwPM.Columns.Add(l_col);
                }
            }
            catch (System.Exception ex)
            {
                // Exceptions from the base setup or the column add are logged and swallowed, so
                // the list view may hold only part of its columns.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        protected override System.Collections.ArrayList CreatePacket()
        {
            // The base packet is returned unchanged unless the Ethernet service is selected and
            // active seconds are supported; only then is it cleared and rebuilt below.
            ArrayList l_PaCkEt = base.CreatePacket();

            try 
            {
                string l_AA_OiD = null;
                // l_Columns counts the names requested per row: seven base fields plus active
                // seconds gives 8, and the ODU port adds the two threshold fields for 10.
                int l_Columns = 8;
                int l_MaxColumns = 10;

                switch (m_lastCriteria.Services)  
                    {
                        case eService.SrvEthernet: 
                            if (EthernetActiveSecondsSupported)
                            {
                                // Clearing drops the base request so the rows below replace it
                                // rather than follow it.
                                l_PaCkEt.Clear();

                                // Maps the port to the table index used in each name suffix; any
                                // other port value leaves Index as it was before this call.
                                switch (m_lastCriteria.EthPort)
                                {
                                    // Only the ODU port switches to the wider layout with the
                                    // throughput-under-threshold and high-traffic fields.
                                    case eEthPorts.thpOdu: m_lastCriteria.Index = 1; l_Columns = l_MaxColumns; break;
                                    case eEthPorts.thpFirst: m_lastCriteria.Index = 2; break;
                                    case eEthPorts.thpSecond: m_lastCriteria.Index = 3; break;
                                    case eEthPorts.thpSfp: m_lastCriteria.Index = 10; break;
                                }

                                eIntervalType l_int = m_lastCriteria.Interval;
                                switch (l_int)
                                {
                                    case eIntervalType.it15Minutes: //screen of intervals
                                        m_lastCriteria.Table = eTables.tblEthInterval;
                                        // 96 rows of 15 minutes cover 24 hours. Each row's suffix
                                        // is "|" plus the index, a dot and the row number, so
                                        // index 2 and row 5 give "|2.5".
                                        m_Items = new List<string[]>(96);
                                        for (int i = 1; i <= 96; i++)
                                        {
                                            l_AA_OiD = "|" + m_lastCriteria.Index.ToString() + "." + (i);

                                            // Each row array has l_Columns + 1 slots, one more
                                            // than the names requested for that row, e.g. 11 slots
                                            // for the 10 ODU names.
                                            m_Items.Add(new string[l_Columns + 1]);
                                            l_PaCkEt.Add("winlink1000OduPerfMonIntervalIntegrity" + l_AA_OiD);
                                            l_PaCkEt.Add(EthIntervalRxMBytes + l_AA_OiD);
                                            l_PaCkEt.Add(EthIntervalTxMBytes + l_AA_OiD);
                                            l_PaCkEt.Add("winlink1000OduPerfMonIntervalUAS" + l_AA_OiD);
                                            l_PaCkEt.Add("winlink1000OduPerfMonIntervalES" + l_AA_OiD);
                                            l_PaCkEt.Add("winlink1000OduPerfMonIntervalSES" + l_AA_OiD);
                                            l_PaCkEt.Add("winlink1000OduPerfMonIntervalBBE" + l_AA_OiD);
                                            if (l_Columns == l_MaxColumns)
                                            {
                                                l_PaCkEt.Add(EthIntervalEthThroughputThreshUnder + l_AA_OiD);
                                                l_PaCkEt.Add(EthIntervalHighTrafficThreshExceed + l_AA_OiD);
                                            }
                                            // Active seconds is appended last in each row, in step
                                            // with the column CreateEthTable adds after the base
                                            // columns; keep the two orders matched when changing
                                            // either.
                                            l_PaCkEt.Add(IntervalEthActiveSeconds + l_AA_OiD);
                                        }
                                        break;

                                    case eIntervalType.itDay: //screen of days
                                        m_lastCriteria.Table = eTables.tblEthDay;
                                        // Thirty daily rows follow the same name layout as the
                                        // interval rows, using the day field names.
                                        m_Items = new List<string[]>(30);
                                        for (int i = 1; i <= 30; i++)
                                        {
                                            l_AA_OiD = "|" + m_lastCriteria.Index.ToString() + "." + (i);

                                            m_Items.Add(new string[l_Columns + 1]);
                                            l_PaCkEt.Add("winlink1000OduPerfMonDayIntegrity" + l_AA_OiD);
                                            l_PaCkEt.Add(EthDayRxMBytes + l_AA_OiD);
                                            l_PaCkEt.Add(EthDayTxMBytes + l_AA_OiD);
                                            l_PaCkEt.Add("winlink1000OduPerfMonDayUAS" + l_AA_OiD);
                                            l_PaCkEt.Add("winlink1000OduPerfMonDayES" + l_AA_OiD);
                                            l_PaCkEt.Add("winlink1000OduPerfMonDaySES" + l_AA_OiD);
                                            l_PaCkEt.Add("winlink1000OduPerfMonDayBBE" + l_AA_OiD);
                                            if (l_Columns == l_MaxColumns)
                                            {
                                                l_PaCkEt.Add(EthDayEthThroughputThreshUnder + l_AA_OiD);
                                                l_PaCkEt.Add(EthDayHighTrafficThreshExceed + l_AA_OiD);
                                            }
                                            l_PaCkEt.Add(DayEthActiveSeconds + l_AA_OiD);
                                        }
                                        break;


                                    case eIntervalType.itCurrent: //summary interval 
                                        m_lastCriteria.Table = eTables.tblEthCurrent;
                                        // A single row whose suffix carries no row number, e.g.
                                        // "|1" for the ODU port.
                                        m_Items = new List<string[]>(1);
                                        l_AA_OiD = "|" + m_lastCriteria.Index.ToString();

                                        m_Items.Add(new string[l_Columns + 1]);
                                        l_PaCkEt.Add("winlink1000OduPerfMonCurrIntegrity" + l_AA_OiD);
                                        l_PaCkEt.Add(EthCurrRxMBytes + l_AA_OiD);
                                        l_PaCkEt.Add(EthCurrTxMBytes + l_AA_OiD);
                                        l_PaCkEt.Add("winlink1000OduPerfMonCurrUAS" + l_AA_OiD);
                                        l_PaCkEt.Add("winlink1000OduPerfMonCurrES" + l_AA_OiD);
                                        l_PaCkEt.Add("winlink1000OduPerfMonCurrSES" + l_AA_OiD);
                                        l_PaCkEt.Add("winlink1000OduPerfMonCurrBBE" + l_AA_OiD);
                                        if (l_Columns == l_MaxColumns)
                                        {
                                            l_PaCkEt.Add(EthCurrEthThroughputThreshUnder + l_AA_OiD);
                                            l_PaCkEt.Add(EthCurrHighTrafficThreshExceed + l_AA_OiD);
                                        }
                                        l_PaCkEt.Add(CurrEthActiveSeconds + l_AA_OiD);
                                        break;
                                    // With no interval the packet stays empty after the clear, and
                                    // m_Items keeps its previous rows.
                                    case eIntervalType.itNone:
                                        m_lastCriteria.Table = eTables.tblNone;
                                        break;
                                    // An unlisted interval also returns an empty packet and leaves
                                    // Table and m_Items unchanged.
                                    default:
                                        break;
                                }//eIntervall
                            }
                            break;
                        case eService.SrvAir:
                        case eService.SrvTDM:
                        case eService.SrvNone:
                        default: break;
                    }//eService
            }
            catch (System.Exception ex)
            {
                // On failure, whatever part of the packet was already built is returned as it
                // stands.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            
            return l_PaCkEt;
        }



        /// <summary>
        /// True only when the selected side's ring object exists, reports Supported and runs in RPL
        /// link mode. ODU1 checks the local site reflector and ODU2 the remote one.
        /// </summary>
        private bool EthernetActiveSecondsSupported
        {
            get
            {
                switch (m_lastCriteria.Community)
                {
                    case GlobalConsts.eCommunityType.comOdu1:
                        if (Link.LocalSiteReflector != null && Link.LocalSiteReflector.RingObj != null)
                        {
                            return Link.LocalSiteReflector.RingObj.Supported && 
                                Link.LocalSiteReflector.RingObj.LinkMode == CRingDataObj.eRingLinkMode.RPL;
                        }
                        break;

                    case GlobalConsts.eCommunityType.comOdu2:
                        if (Link.RemoteSiteReflector != null && Link.RemoteSiteReflector.RingObj != null)
                        {
                            return Link.RemoteSiteReflector.RingObj.Supported && 
                                Link.RemoteSiteReflector.RingObj.LinkMode == CRingDataObj.eRingLinkMode.RPL;
                        }
                        break;

                }
                // Any other community, or a missing reflector or ring object, falls through to
                // false.
                return false;
            }
        }

    }
}
