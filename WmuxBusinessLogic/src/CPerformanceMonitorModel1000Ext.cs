/*
 * Extends the model-1000 performance monitor so that, when the selected site reports support, the
 * Ethernet and TDM list views gain an extra active-seconds column and the list of variable names
 * to read is rebuilt to include the matching active-seconds counter. Each table builder and
 * CreatePacket runs the base version first and then adds to or replaces its result, so the base
 * layout stays in effect whenever support is absent. Support is decided on each call by two
 * private properties that read the community (local or remote) from m_lastCriteria and inspect
 * that side's Link data. CreatePacket also writes Index and Table back into m_lastCriteria and
 * replaces m_Items with one row array per expected result row, so the caller sees these as side
 * effects. Every override catches all exceptions and sends them to ErrorLogger instead of
 * throwing.
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections;
    using System.Windows.Forms;
    using WmuxCommonCS;

    /// <summary>
    /// Declares no fields of its own; the state it reads and writes, such as m_LvwPM,
    /// m_lastCriteria and m_Items, is declared outside this class.
    /// </summary>
    public class CPerformanceMonitorModel1000Ext:CPerformanceMonitorModel1000
    {
        #region						constructos
        //---------------------------------------------------------------------------
        public CPerformanceMonitorModel1000Ext(ListView LvwPM, ProgressBar PBar, Form p_form)
            : base(LvwPM, PBar, p_form)
        {
        }
        //--------------------------------------------------------------------------
		public CPerformanceMonitorModel1000Ext() : this(null , null , null)
		{
		}
        //--------------------------------------------------------------------------

        #endregion					constructos

        #region						private, protected - common methods
        //--------------------------------------------------------------------------
        protected override void CreateTDMTable()
        {
            // Any failure, including a null m_LvwPM or m_lastCriteria, is logged and swallowed,
            // leaving whatever columns were already added.
            try
            {
                // The base columns must exist first so that the active-seconds header lands after
                // them as the last column.
                base.CreateTDMTable();	
				
                // Evaluated again on each call, so the column appears only when the current
                // community's product reports TDM backup support.
                if (TDMActiveSecondsSupported)
                {
					ColumnHeader Header = null;
					Header = new ColumnHeader();
					Header.Text = ACTIVE_SECONDS;
					Header.TextAlign = HorizontalAlignment.Left;
					// Appended after the base columns; CreatePacket puts the TDM active-seconds
					// variable last in each row, in the same position.
					m_LvwPM.Columns.Add(Header);
				}
		
			}
			catch (Exception e)
			{
				// Only the stack trace and message are recorded; the caller gets no signal that
				// the header was not added.
				ErrorLogger.addToLog(e.StackTrace,e.Message);
			}

		}
        //--------------------------------------------------------------------------
        /// <summary>
        /// this method create variables list to read from table
        /// variables list contains relevant columns, by him we can create 
        ///	relevant query that support only the relevant columns for the
        /// system selected
        /// </summary>
        /// <returns>ArrayList with relevant columns names</returns>
		protected override ArrayList CreatePacket()
		{
            // This base list is returned unchanged for any service other than Ethernet or TDM, or
            // when the selected site lacks active-seconds support.
            ArrayList l_List = base.CreatePacket();
			try
			{
				// l_key suffixes every variable name with the row's address, built as "|" + Index
				// + "." + row number, or "|" + Index alone for the current row.
				string	l_key = null;
				// l_Columns is the per-row field count for Ethernet ports: 8 by default, raised to
				// l_Char (10) only for thpOdu, which reads two extra threshold counters.
				int		l_Columns = 8 , l_Char = 10;
				
                // Only the Ethernet and TDM services are rebuilt here; other values fall to the
                // default and keep the base list.
                switch (m_lastCriteria.Services)
				{
                    case eService.SrvEthernet:
                        if (EthernetActiveSecondsSupported)
                        {
                            // The base names are discarded and the whole list is rebuilt, so list
                            // order now comes only from the loops below.
                            l_List.Clear();
                            // Maps the port to the table index used in every key: thpOdu 1,
                            // thpFirst 2, thpSecond 3, thpSfp 10; an unmatched port keeps whatever
                            // Index was already set.
                            switch (m_lastCriteria.EthPort)
                            {
                                case eEthPorts.thpOdu						: m_lastCriteria.Index = 1;l_Columns = l_Char;break;
                                case eEthPorts.thpFirst						: m_lastCriteria.Index = 2;break;
                                case eEthPorts.thpSecond					: m_lastCriteria.Index = 3;break;
                                case eEthPorts.thpSfp                       : m_lastCriteria.Index = 10;break;
                                default										: break;
                            }

                            // Each interval type picks the target table, sizes m_Items to the
                            // number of rows and appends the names row by row, so row n of m_Items
                            // lines up with the nth block of names.
                            switch (m_lastCriteria.Interval)
                            {
                                // The 15-minute history covers rows 1 to 96. For thpFirst, Index 2
                                // and row 5 give the key "|2.5", and each row adds 8 names, 768 in
                                // all; for thpOdu each row adds 10, 960 in all.
                                case eIntervalType.it15Minutes				:	m_lastCriteria.Table = eTables.tblEthInterval;m_Items = new System.Collections.Generic.List<String[]>(96);
                                                                                for (int l_interval=1 ; l_interval <= 96 ; l_interval++)
                                                                                {
                                                                                    l_key    = "|" + m_lastCriteria.Index.ToString() + "." + l_interval;
                                                                                    // Each row array has l_Columns + 1 slots, so 9 for
                                                                                    // most ports and 11 for thpOdu; its entries start as
                                                                                    // null.
                                                                                    m_Items.Add(new string[l_Columns + 1]);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalIntegrity" + l_key);
                                                                                    l_List.Add(EthIntervalRxMBytes + l_key);
                                                                                    l_List.Add(EthIntervalTxMBytes + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalUAS" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalES" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalSES" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalBBE" + l_key);
                                                                                    // True only when the port was thpOdu, because only
                                                                                    // that case set l_Columns to l_Char.
                                                                                    if (l_Columns == l_Char) //update for ethernet throughput and high traffic on current , interval , day modes.
                                                                                    {
                                                                                        l_List.Add(EthIntervalEthThroughputThreshUnder + l_key);
                                                                                        l_List.Add(EthIntervalHighTrafficThreshExceed + l_key);
                                                                                    }
                                                                                    // The active-seconds name comes last in each row,
                                                                                    // matching the header CreateEthTable appends after
                                                                                    // the base columns.
                                                                                    l_List.Add(IntervalEthActiveSeconds + l_key);
                                                                                }
                                                                                break;
                                // The daily history covers rows 1 to 30, with the same per-row
                                // names as the 15-minute case but from the day counters, e.g. key
                                // "|3.30" for thpSecond on day 30.
                                case eIntervalType.itDay					:	m_lastCriteria.Table = eTables.tblEthDay;m_Items = new System.Collections.Generic.List<String[]>(30);
                                                                                for (int l_day=1 ; l_day <= 30 ; l_day++)
                                                                                {
                                                                                    l_key    = "|" + m_lastCriteria.Index.ToString() + "." + l_day;
                                                                                    m_Items.Add(new string[l_Columns + 1]);
                                                                                    l_List.Add("winlink1000OduPerfMonDayIntegrity" + l_key);
                                                                                    l_List.Add(EthDayRxMBytes + l_key);
                                                                                    l_List.Add(EthDayTxMBytes + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonDayUAS" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonDayES" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonDaySES" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonDayBBE" + l_key);
                                                                                    if (l_Columns == l_Char) //update for ethernet throughput and high traffic on current , interval , day modes.
                                                                                    {
                                                                                        l_List.Add(EthDayEthThroughputThreshUnder + l_key);
                                                                                        l_List.Add(EthDayHighTrafficThreshExceed  + l_key);
                                                                                    }
                                                                                    l_List.Add(DayEthActiveSeconds + l_key);
                                                                                }
                                                                                break;
                                // The current period is a single row keyed by the index alone,
                                // e.g. "|1" for thpOdu, giving 10 names for that port and 8 for
                                // the others.
                                case eIntervalType.itCurrent				:	m_lastCriteria.Table = eTables.tblEthCurrent;m_Items = new System.Collections.Generic.List<String[]>(1);
                                                                                l_key = "|" + m_lastCriteria.Index.ToString();
                                                                                m_Items.Add(new string[l_Columns + 1]);
                                                                                l_List.Add("winlink1000OduPerfMonCurrIntegrity" + l_key);
                                                                                l_List.Add(EthCurrRxMBytes + l_key); 
                                                                                l_List.Add(EthCurrTxMBytes + l_key); 
                                                                                l_List.Add("winlink1000OduPerfMonCurrUAS" + l_key); 
                                                                                l_List.Add("winlink1000OduPerfMonCurrES" + l_key); 
                                                                                l_List.Add("winlink1000OduPerfMonCurrSES" + l_key); 
                                                                                l_List.Add("winlink1000OduPerfMonCurrBBE" + l_key);
                                                                                if (l_Columns == l_Char) //update for ethernet throughput and high traffic on current , interval , day modes.
                                                                                {
                                                                                    l_List.Add(EthCurrEthThroughputThreshUnder + l_key);
                                                                                    l_List.Add(EthCurrHighTrafficThreshExceed + l_key);
                                                                                }
                                                                                l_List.Add(CurrEthActiveSeconds + l_key);
                                                                                break;
                                // With no interval, only the table is set to tblNone; the list
                                // stays empty because it was already cleared, and m_Items keeps
                                // its previous contents.
                                case eIntervalType.itNone					:	m_lastCriteria.Table = eTables.tblNone;break;
					            // An unknown interval also returns an empty list and leaves Table
					            // and m_Items as they were.
					            default										:	break;
                            }
                        }
						break;

                    // TDM rows always carry five counters plus active seconds, with no per-trunk
                    // column variation.
                    case eService.SrvTDM:
                        if (TDMActiveSecondsSupported)
                        {
                            // As with Ethernet, the base names are dropped before the
                            // trunk-specific list is built.
                            l_List.Clear();
                            // The cast assumes the criteria object is a PMCriteria1000; if it is
                            // not, the InvalidCastException is caught below and the already
                            // cleared, empty list is returned.
                            switch (((PMCriteria1000)m_lastCriteria).Trunks)
                            {
                                // Trunks map to indexes 201 to 204; an unmatched trunk leaves
                                // Index unchanged.
                                case eTrunks.tdmFirst						:	m_lastCriteria.Index = 201;break;
                                case eTrunks.tdmSecond						:	m_lastCriteria.Index = 202;break;
                                case eTrunks.tdmThird						:	m_lastCriteria.Index = 203;break;
                                case eTrunks.tdmFourth						:	m_lastCriteria.Index = 204;break;
                                default										:	break;
                            }

                            switch (m_lastCriteria.Interval)
                            {
                                // 96 rows of six names each, 576 in all; trunk tdmFirst on row 12
                                // gives the key "|201.12".
                                case eIntervalType.it15Minutes				:	m_lastCriteria.Table = eTables.tblTDMInterval;m_Items = new System.Collections.Generic.List<String[]>(96);
                                                                                for (int l_interval=1 ; l_interval <= 96 ; l_interval++)
                                                                                {
                                                                                    l_key    = "|" + m_lastCriteria.Index.ToString() + "." + l_interval;
                                                                                    // TDM row arrays are fixed at seven slots regardless
                                                                                    // of trunk.
                                                                                    m_Items.Add(new string[7]);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalIntegrity" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalUAS" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalES" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalSES" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonIntervalBBE" + l_key);
                                                                                    // Active seconds is the sixth and last name of the
                                                                                    // row, lining up with the header CreateTDMTable
                                                                                    // appends last.
                                                                                    l_List.Add(TDMCommonIntervalActiveSeconds + l_key);//TDM active seconds
                                                                                }
                                                                                break;
                                // 30 daily rows of six names, 180 in all, keyed like the 15-minute
                                // rows, e.g. "|202.30" for tdmSecond on day 30.
                                case eIntervalType.itDay					:	m_lastCriteria.Table = eTables.tblTDMDay;m_Items = new System.Collections.Generic.List<String[]>(30);
                                                                                for (int l_day=1 ; l_day <= 30 ; l_day++)
                                                                                {
                                                                                    l_key    = "|" + m_lastCriteria.Index.ToString() + "." + l_day;
                                                                                    m_Items.Add(new string[7]);
                                                                                    l_List.Add("winlink1000OduPerfMonDayIntegrity" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonDayUAS" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonDayES" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonDaySES" + l_key);
                                                                                    l_List.Add("winlink1000OduPerfMonDayBBE" + l_key);
                                                                                    l_List.Add(TDMCommonDayActiveSeconds + l_key);//TDM active seconds
                                                                                }
                                                                                break;
                                // A single current row keyed by the trunk index alone, such as
                                // "|204" for tdmFourth.
                                case eIntervalType.itCurrent				:	m_lastCriteria.Table = eTables.tblTDMCurrent;m_Items = new System.Collections.Generic.List<String[]>(1);
                                                                                l_key = "|" + m_lastCriteria.Index.ToString();
                                                                                m_Items.Add(new string[7]);
                                                                                l_List.Add("winlink1000OduPerfMonCurrIntegrity" + l_key);
                                                                                l_List.Add("winlink1000OduPerfMonCurrUAS" + l_key);
                                                                                l_List.Add("winlink1000OduPerfMonCurrES" + l_key);
                                                                                l_List.Add("winlink1000OduPerfMonCurrSES" + l_key);
                                                                                l_List.Add("winlink1000OduPerfMonCurrBBE" + l_key);
                                                                                l_List.Add(TDMCommonCurrActiveSeconds + l_key);//TDM active seconds
                                                                                break;
					            // There is no itNone case here, so a TDM request with no interval
					            // returns an empty list and leaves Table unchanged.
					            default										:	break;
                            }
                        }
                        break;
                    default													:	break;
                }
			}
			catch (Exception e)
			{
				// If the failure happens before a Clear, the base list is returned intact; after
				// it, the partly built list is returned as it stands.
				ErrorLogger.addToLog(e.StackTrace,e.Message);
			}
			// The same list object from the base call is returned, cleared and refilled only when
			// a rebuild ran.
			return(l_List);
		}
        //--------------------------------------------------------------------------
        protected override void CreateEthTable(GlobalConsts.eCommunityType p_community)
		{
            // Failures, such as a null m_LvwPM when the parameterless constructor was used, are
            // logged and swallowed here.
            try
            {
				// The base builder receives the community and lays out the standard Ethernet
				// columns before the optional one is added.
				base.CreateEthTable(p_community);
			
				//add new relevant columns to exist table
				if (EthernetActiveSecondsSupported)
				{
					// Added only when the selected side's ring object is supported and in RPL link
					// mode, the same condition CreatePacket uses to append the Ethernet
					// active-seconds name.
					ColumnHeader	Header = new ColumnHeader();
					Header.Text = ACTIVE_SECONDS;
					Header.TextAlign = HorizontalAlignment.Left;
					m_LvwPM.Columns.Add(Header);
				}
			}
			catch (Exception e)
			{
				ErrorLogger.addToLog(e.StackTrace,e.Message);
			}

		}
        #endregion					private, protected - common methods

        #region						private properties
        //--------------------------------------------------------------------------
        private bool TDMActiveSecondsSupported
        {
            // Reads m_lastCriteria.Community on each call, so the answer follows whichever side
            // was last selected; a community other than local or remote yields false.
            get
            {
                bool retVal = false;
                // SiteSupportedFeatures fills this struct by ref; its TDMBackup flag is read only
                // after the call returns true, since && stops at the first false operand.
                CProductID.Features features = default(CProductID.Features);

                switch (m_lastCriteria.Community)
                {
                    case GlobalConsts.eCommunityType.ctrLocal:
                        {
                            // Three checks must all pass: a product ID exists, its features for
                            // the reported agent version are found, and TDM backup is among them.
                            if ((Link.LocalProductId != null) && Link.LocalProductId.SiteSupportedFeatures(Link.LocalProductId.AgentVersion, ref features) && features.TDMBackup)
                            {
                                retVal = true;
                            }
                            break;
                        }
                    case GlobalConsts.eCommunityType.ctrRemote:
                        {
                            // Same test against the remote site's product ID and agent version.
                            if ((Link.RemoteProductId != null) && Link.RemoteProductId.SiteSupportedFeatures(Link.RemoteProductId.AgentVersion, ref features) && features.TDMBackup)
                            {
                                retVal = true;
                            }
                            break;
                        }
                }
                return retVal;
            }
        }
        //--------------------------------------------------------------------------
        private bool EthernetActiveSecondsSupported
        {
            // Unlike the TDM check, this looks at the site reflector's ring object rather than at
            // product features.
            get
            {
                switch (m_lastCriteria.Community)
                {
                    case GlobalConsts.eCommunityType.ctrLocal:
                        {
                            // A missing reflector or ring object breaks out of the switch and
                            // falls through to false instead of throwing.
                            if ((Link.LocalSiteReflector != null) && (Link.LocalSiteReflector.RingObj != null))
                            {
                                // Both conditions are needed: the ring feature must be supported
                                // and the link mode must be RPL; any other mode returns false.
                                return (Link.LocalSiteReflector.RingObj.Supported &&
                                    (Link.LocalSiteReflector.RingObj.LinkMode == CRingDataObj.eRingLinkMode.RPL));
                            }
                            break;
                        }
                    case GlobalConsts.eCommunityType.ctrRemote:
                        {
                            if ((Link.RemoteSiteReflector != null) && (Link.RemoteSiteReflector.RingObj != null))
                            {
                                // Same rule applied to the remote site's reflector.
                                return (Link.RemoteSiteReflector.RingObj.Supported &&
                                    (Link.RemoteSiteReflector.RingObj.LinkMode == CRingDataObj.eRingLinkMode.RPL));
                            }
                            break;
                        }
                }
                // Reached for unknown communities and for missing reflector or ring data.
                return false;
            }
        }
        #endregion					private properties
    }
}
