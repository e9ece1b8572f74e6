using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;

using WmuxCommonCS;

using WmuxBusinessLogic;

namespace BraveRo
{
    /// <summary>
    /// HSS RFP Table Control
    /// </summary>
    public class ctlHSSRFPStatus : UserControl
    {
        #region Member Variables

        /// <summary>
        /// The minimum height difference between the ListView's total items height and listview's height.
        /// This will enable the listview's vertical scroll bar with up/down buttons to not appear.
        /// </summary>
        private const int LIST_HEIGHT_OFFSET = 20;

        /// <summary>
        /// The height difference between the embedded contol (group and panel) and total controls' height.
        /// This will prevent the selected item from being highlighted outside the panel
        /// </summary>
        private const int PANEL_HEIGHT_OFFSET = 2;

        /// <summary>
        /// The extra space (in items' height) that we add when setting a controls' height.
        /// </summary>
        private const float LIST_ITEMS_HEIGHT_OFFSET = 1.7f;

        /// <summary>
        /// The font name for the RFP table items
        /// </summary>
        private const string FONT_NAME = "Tahoma";

        /// <summary>
        /// The font size for the items if the screen font is  'smaller'
        /// </summary>
        private const float FONT_ITEM_NORMAL_SIZE = 8;

        /// <summary>
        /// The font size for the items if the screen font is 'larger'
        /// </summary>
        private const float FONT_ITEM_SMALL_SIZE = 7;

        /// <summary>
        /// the maximum size on RFP table:
        /// when one of the size is 40 there is 15 rows (the max on fructure rows is 9)
        /// </summary>
        private const int MAX_RFP_TABLE_SIZE = 15;

        /// <summary>
        /// A list of available Channel Bandwiths to be shown in the table
        /// </summary>
        private List<CCBWItemWrapper> m_CBWArray = null;

        /// <summary>
        /// was Dispose() called
        /// </summary>
        private bool m_Disposed;

        /// <summary>
        /// A reference to the device reflection class that holds HSS element.
        /// If the user control is for the current ODU then there is no need to hold a pointer to the ODU reflection
        /// because Link already holds one. If this user control is for non-active ODU (called by performance monitoring form)
        /// then a reference to that ODU must be kept here.
        /// </summary>
        private CDeviceReflection m_ODUReflectionObj = null;

        /// <summary>
        /// Is the BRS 10/20 supported, this flag will indicate to what the header caption will be added
        /// </summary>
        private bool m_isBRSSupported = false;

        /// <summary>
        /// The site to which this instance will belong, where 1 is the local and 2 is the remote site
        /// </summary>
        private GlobalConsts.eSites m_displayedSites = 0;

        /// <summary>
        /// Is the CBW of 40MHz is displayed in the user control. If it is displayed we must take 40MHz into account
        /// when calculating colunm sizes and color highlight
        /// </summary>
        private bool m_isCbw40displayed;

        /// <summary>
        /// The header caption of the TDM columns
        /// </summary>
        private readonly string HSS_TDM_HEADER = GlobalResource.frmPerformanceMonitorMsg_TDM;

        /// <summary>
        /// The header caption of the Ethernet columns
        /// </summary>
        private readonly string HSS_EDO_HEADER = GlobalResource.ctlHSSRFPStatusMsg_Eth;

        /// <summary>
        /// The header caption of the RFP column
        /// </summary>
        private readonly string HSS_RFP_HEADER = GlobalResource.frmInventoryMsg_Rfp;

        /// <summary>
        /// This event fires if a the user control invokes child control event 
        /// </summary>
        public event ChangeSelectedEventHandler ChangeSelected;
        /// <summary>
        /// This is the signature used to pass on the table's ChangeSelected events.
        /// </summary>
        public delegate void ChangeSelectedEventHandler(object sender, EventArgs e);

        #endregion //Member Variables

        #region Constructors and Destructor
        /// <summary>
        /// Create an instance of the class
        /// </summary>
        public ctlHSSRFPStatus()
        {
            InitializeComponent();
            m_Disposed = false;
            // Child table events are passed on to subscribers through ChangeSelected. The handler
            // is removed in Dispose.
            m_lwHSSRFPTable.ChangeSelected += new CListViewRadio.ChangeSelectedEventHandler(HssRfpTableChangeSelectedHandler);
        }

        #endregion //Constructors and Destructor

        #region Private Methods

        /// <summary>
        /// Clears all items and columns from a listView.
        /// </summary>
        /// <param name="p_listview">The listview to clear</param>
        private void ClearListView(ListView p_listview)
        {
            try
            {
                // A null list, or null item or column collections, are skipped without error.
                if (p_listview != null)
                {
                    if (p_listview.Items != null)
                    {
                        p_listview.Items.Clear();
                    }
                    if (p_listview.Columns != null)
                    {
                        p_listview.Columns.Clear();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Handle colors for RFP table.
        /// Columns with either BEST FIT or NON_OPTIONAL are colored green and yellow respectively 
        /// </summary>
        /// <param name="table">The RFP table</param>
        private void HandleHssColorTable(ListView table)
        {
            try
            {
                foreach (ListViewItem item in table.Items)
                {
                    foreach (ListViewItem.ListViewSubItem subItem in item.SubItems)
                    {
                        // Every cell is compared, including the pulse name column. Any other text
                        // keeps the default color.
                        if (subItem.Text.Equals(GlobalConsts.HSS_RFP_TABLE_BEST_FIT))
                        {
                            subItem.ForeColor = Color.Green;
                        }
                        else if (subItem.Text.Equals(GlobalConsts.HSS_RFP_TABLE_NON_OPTIONAL))
                        {
                            subItem.ForeColor = Color.DarkGoldenrod;
                        }
                        else if (subItem.Text.Equals("--"))
                        {
                            subItem.ForeColor = Color.Red;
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
        /// Handle disabled rows for RFP table.
        /// Rows with EMPTY value in all columns are disabled (for BAND-D there is at least one other option)
        /// </summary>
        /// <param name="channelBw">The current channel bandwidth to determine which column to check</param>
        private void HandleHssDisableRows(int channelBw)
        {
            try
            {
                // On ePT7000 every bandwidth column counts. A row is disabled only when all cells
                // after the pulse name column read "--". The method returns here so that the
                // per-bandwidth checks below never run for this link type.
                if (Link.LinkType == GlobalConsts.eProjectType.ePT7000)
                {
                    foreach (ListViewItem row in m_lwHSSRFPTable.Items)
                    {
                        bool isDisabled = true;
                        for (int i = 1; i < row.SubItems.Count; ++i)
                        {
                            if (row.SubItems[i].Text.Equals("--") == false)
                            {
                                isDisabled = false;
                                break;
                            }
                        }

                        if (isDisabled)
                        {
                            m_lwHSSRFPTable.AddRowsForDisabling(row.Index);
                        }
                    }

                    return;
                }

                if (m_displayedSites != GlobalConsts.eSites.eBoth)
                {
                    foreach (ListViewItem row in m_lwHSSRFPTable.Items)
                    {
                        // Row N of the table shows pulse type N + 2, because BuildHssRfpList
                        // starts its rows at pulse type 2. Row 0 is pulse type 2 and row 3 is
                        // pulse type 5.
                        string strTdmValue = m_ODUReflectionObj.HSSState.GetRFPTableValue((GlobalConsts.eHSSExtPulseTypes)(row.Index + 2), channelBw).TDMStateDisplayValue;
                        string strEdoValue = m_ODUReflectionObj.HSSState.GetRFPTableValue((GlobalConsts.eHSSExtPulseTypes)(row.Index + 2), channelBw).EDOStateDisplayValue;

                        // Only the current channel bandwidth is checked here. A row is disabled
                        // when both its TDM and Ethernet cells for that bandwidth read "--".
                        if (strTdmValue.Equals(strEdoValue) &&
                            strEdoValue.Equals("--"))
                        {
                            m_lwHSSRFPTable.AddRowsForDisabling(row.Index);
                        }
                    }
                }
                else //m_displayedSites == GlobalConsts.eSites.eBoth
                {
                    // With both sites shown, the values come from the table that
                    // BuildCommonRfpTable builds from the local and remote lists, not from one
                    // site's own list.
                    SortedList<string, RFPTableValue> tableList = CHSSState.BuildCommonRfpTable(Link.LocalSiteReflector.HSSState.RFPTableList, Link.RemoteSiteReflector.HSSState.RFPTableList);

                    foreach (ListViewItem row in m_lwHSSRFPTable.Items)
                    {
                        string strTdmValue = m_ODUReflectionObj.HSSState.GetRFPTableValue((GlobalConsts.eHSSExtPulseTypes)(row.Index + 2), channelBw, tableList).TDMStateDisplayValue;
                        string strEdoValue = m_ODUReflectionObj.HSSState.GetRFPTableValue((GlobalConsts.eHSSExtPulseTypes)(row.Index + 2), channelBw, tableList).EDOStateDisplayValue;

                        if (strTdmValue.Equals(strEdoValue) &&
                            strEdoValue.Equals("--"))
                        {
                            m_lwHSSRFPTable.AddRowsForDisabling(row.Index);
                        }
                        else if (Link.LinkType == GlobalConsts.eProjectType.ePT9000E7_MD1_BandD &&
                            !IsRfpAvilableInCurrentRange(row.Index, Link.MasterSiteReflector.CurrentChannelBandwidthValue / 1000))
                        {
                            m_lwHSSRFPTable.AddRowsForDisabling(row.Index);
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
        /// Builds the RFP Status ListView
        /// </summary>
        /// <param name="rfpStatus">The rfp status</param>
        /// <param name="currentCbw">The current CBW to get the values for</param>
        private void BuildRfpStatus(GlobalConsts.eHSSExtPulseTypes rfpStatus, int currentCbw)
        {
            try
            {
                if (Link.LinkType == GlobalConsts.eProjectType.ePT7000)
                {
                    return;
                }

                // For an invalid pulse type, the status list keeps whatever it showed before.
                if (rfpStatus == GlobalConsts.eHSSExtPulseTypes.eHSS_SIP_INVALID)
                {
                    return;
                }

                Graphics gra = this.CreateGraphics();
                int wisthRfp, wisthItems;

                SizeF sz = gra.MeasureString(HSS_RFP_HEADER, m_lwHSSRFPTable.Font);

                // The pulse name column is twice the width of its header text. The TDM and
                // Ethernet columns split what is left, minus 2 pixels each.
                wisthRfp = (int)(sz.Width * 2);
                wisthItems = ((m_lwRFPStatus.Width - wisthRfp) / 2) - 2;

                // The status list is emptied and given its headers before the null check below.
                // With no reflection object, it is left with headers and no row.
                ClearListView(m_lwRFPStatus);

                // A zero-width first column is used because a Windows Forms ListView always
                // left-aligns its first column. The visible columns after it can then be centered.
                m_lwRFPStatus.Columns.Add("", 0, System.Windows.Forms.HorizontalAlignment.Center);
                m_lwRFPStatus.Columns.Add(HSS_RFP_HEADER, wisthRfp, System.Windows.Forms.HorizontalAlignment.Center);
                m_lwRFPStatus.Columns.Add(HSS_TDM_HEADER, wisthItems, System.Windows.Forms.HorizontalAlignment.Center);
                m_lwRFPStatus.Columns.Add(HSS_EDO_HEADER, wisthItems, System.Windows.Forms.HorizontalAlignment.Center);

                string strTdmValue = string.Empty;
                string strEdoValue = string.Empty;

                if (m_ODUReflectionObj == null)
                {
                    return;
                }

                if (m_displayedSites != GlobalConsts.eSites.eBoth)
                {
                    strTdmValue = m_ODUReflectionObj.HSSState.GetRFPTableValue(rfpStatus, currentCbw).TDMStateDisplayValue;
                    strEdoValue = m_ODUReflectionObj.HSSState.GetRFPTableValue(rfpStatus, currentCbw).EDOStateDisplayValue;
                }
                else
                {
                    SortedList<string, RFPTableValue> tableList = CHSSState.BuildCommonRfpTable(Link.LocalSiteReflector.HSSState.RFPTableList, Link.RemoteSiteReflector.HSSState.RFPTableList);
                    strTdmValue = m_ODUReflectionObj.HSSState.GetRFPTableValue(rfpStatus, currentCbw, tableList).TDMStateDisplayValue;
                    strEdoValue = m_ODUReflectionObj.HSSState.GetRFPTableValue(rfpStatus, currentCbw, tableList).EDOStateDisplayValue;
                }

                string[] rfpStatusItems = new string[]{"", GlobalConsts.PulseTypeNames[(int)rfpStatus],
                    strTdmValue, strEdoValue};

                // Each cell needs its own style so that HandleHssColorTable can color the TDM and
                // Ethernet cells separately.
                m_lwRFPStatus.Items.Add(new ListViewItem(rfpStatusItems)).UseItemStyleForSubItems = false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Handle the UI (size and font) of a listview
        /// </summary>
        /// <param name="listview">The listview to handle</param>
        private void HandleListViewUI(ListView listview)
        {
            try
            {
                listview.Font = GlobalMethods.IsScreenFontSmall() ? new Font(FONT_NAME, FONT_ITEM_NORMAL_SIZE) : new Font(FONT_NAME, FONT_ITEM_SMALL_SIZE);

                // An empty list keeps its current height.
                if (listview.Items.Count > 0)
                {
                    // The height is the item height times (rows + 1.7), which leaves room for the
                    // header without showing a scroll bar. Example: four rows of 15 pixels give 15
                    // * 5.7 = 85.5, which rounds to 86.
                    listview.Height = Convert.ToInt32(listview.Items[0].Bounds.Height * (listview.Items.Count + LIST_ITEMS_HEIGHT_OFFSET));
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Handle the user control size according to its two listviews sizes (height of these 2 arranged together),
        /// and the embedded control size (add 2 pixels of height so the selected row in the RFP table remote listview),
        /// and reloacte the rfp table accodingly
        /// </summary>
        private void HandleListViewSize()
        {
            try
            {
                // The control's height is the sum of the two list heights, so HandleListViewUI
                // must have set them first.
                this.Size = new Size(m_lwHSSRFPTable.Width, m_lwHSSRFPTable.Height + m_lwHSSRFPChannels.Height);
                // The table is placed PANEL_HEIGHT_OFFSET pixels above the bottom of the bandwidth
                // header list, so the two lists overlap slightly.
                m_lwHSSRFPTable.Location = new Point(m_lwHSSRFPTable.Location.X, m_lwHSSRFPChannels.Size.Height + m_lwHSSRFPChannels.Location.Y - PANEL_HEIGHT_OFFSET);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Highlight the columns that must be highlighted according to given cbw by calculating the column index
        /// </summary>
        /// <param name="currentCbw">THe CBW value to highlight</param>
        private void AddColumnsForHighLigthing(int currentCbw)
        {
            try
            {
                if (Link.LinkType == GlobalConsts.eProjectType.ePT7000)
                {
                    return;
                }

                // The table holds no columns of its own for 40, because 40 shares the 20 columns.
                // So it is taken out of the count used to find column positions.
                int numOfCbws = m_CBWArray.Count;

                if (currentCbw.Equals(40))
                {
                    currentCbw = LIST_HEIGHT_OFFSET;
                    --numOfCbws;
                }
                else if (CCBWItemWrapper.IfContainsCbw(40, m_CBWArray))
                {
                    --numOfCbws;
                }

                // Bandwidths were added right to left and column 0 is the pulse name. So bandwidth
                // i owns the column pair (n - i - 1) * 2 + 1 and + 2. With n = 3, i = 0 gives
                // columns 5 and 6, and i = 2 gives columns 1 and 2.
                for (int i = 0; i < numOfCbws; ++i)
                {
                    //Each two columns hold two options per cbw - therefore the '- 1', and the + 1 is for highlighting the second column that the
                    //fixed 'i' holds
                    if (currentCbw == m_CBWArray[i].CBWValue)
                    {
                        m_lwHSSRFPTable.AddColumnForHighlighting(((numOfCbws - i - 1) * 2) + 1);
                        m_lwHSSRFPTable.AddColumnForHighlighting(((numOfCbws - i - 1) * 2) + 2);
                        // Only one bandwidth is highlighted. If no entry matches, nothing is
                        // highlighted.
                        return;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Get the current ODU's channel bandwidth according to which ODU holds the HSS. (If IDU then 0, but we assume that nothing
        /// happens, because we allow interface only for the local and remote ODU)
        /// </summary>
        /// <returns>The current ODU's channel bandwidth</returns>
        private int GetCurrentCbwValue()
        {
            try
            {
                if (m_ODUReflectionObj == null)
                {
                    return 0;
                }

                if (Link.LinkType == GlobalConsts.eProjectType.ePT9000E7_MD1_BandD ||
                    Link.LinkType == GlobalConsts.eProjectType.ePT9000E3)
                {
                    // The device value is divided by 1000 to get the number used as the table key.
                    // For example, 20000 becomes 20. Link types not listed here get 0.
                    return ((CODUReflectionObj)m_ODUReflectionObj).CurrentChannelBandwidthValue / 1000;
                }

                return 0;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return 0;
            }
        }

        /// <summary>
        /// Init the RFP value acoording to the value of the RFP type
        /// </summary>
        private void InitRfpValue()
        {
            try
            {
                GlobalConsts.eHSSExtPulseTypes tmpEnum = m_ODUReflectionObj.HSSState.ExternalPulseType;

                // NONE leaves the current radio button choice as it is.
                if (tmpEnum != GlobalConsts.eHSSExtPulseTypes.eHSS_SIP_NONE)
                {
                    RFPStatus = m_ODUReflectionObj.HSSState.ExternalPulseType;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Build and update the list of CBWs to be displayed
        /// </summary>
        /// <param name="rfpWidth">The base (minimum) size for the cbw column, according to the texts width in the rfp table</param>
        private void BuildCbwsList(int rfpWidth)
        {
            try
            {
                int cbwWidth = 0;
                string tmpColumnStr = null;

                // For both sites, only the bandwidths that both sides offer are shown.
                m_CBWArray = (m_displayedSites != GlobalConsts.eSites.eBoth) ?
                                m_ODUReflectionObj.AvailableChannelBandwidths :
                                ((CODUReflectionObj)m_ODUReflectionObj).intersectCBWArrays(Link.LocalSiteReflector.AvailableChannelBandwidths,
                                                                                          Link.RemoteSiteReflector.AvailableChannelBandwidths);

                m_isCbw40displayed = false;
                if (CCBWItemWrapper.IfContainsCbw(40, m_CBWArray))
                {
                    m_isCbw40displayed = true;
                    // When 40 is present it shares the 20 column, so one fewer column is laid out.
                    // Example: width 424, rfpWidth 60 and four bandwidths including 40 give (424 -
                    // 60 - 3) / 3 = 120 pixels per column.
                    cbwWidth = (m_lwHSSRFPChannels.Width - rfpWidth - (m_CBWArray.Count - 1)) / (m_CBWArray.Count - 1);
                }
                else
                {
                    cbwWidth = (m_lwHSSRFPChannels.Width - rfpWidth - m_CBWArray.Count) / (m_CBWArray.Count);
                }

                m_lwHSSRFPChannels.Columns.Add("", rfpWidth, System.Windows.Forms.HorizontalAlignment.Center);
                // Columns are added from the last bandwidth in the list to the first.
                // AddColumnsForHighLigthing and BuildHssRfpList both depend on this order.
                for (int i = m_CBWArray.Count - 1; i >= 0; i--)
                {
                    if (m_isBRSSupported)
                    {
                        tmpColumnStr = m_CBWArray[i].CBWBRSName;
                    }
                    else
                    {
                        tmpColumnStr = m_CBWArray[i].CBWName;

                        if (m_isCbw40displayed)
                        {
                            if (m_CBWArray[i].CBWName.Equals("20"))
                            {
                                // The 20 heading also stands for 40, and the 40 entry itself is
                                // skipped just below. The BRS captions are used as they are, with
                                // neither change.
                                tmpColumnStr = string.Format("{0}/{1}", tmpColumnStr, "40");
                            }

                            if (m_CBWArray[i].CBWName.Equals("40"))
                            {
                                continue;
                            }
                        }
                    }
                    m_lwHSSRFPChannels.Columns.Add(tmpColumnStr, cbwWidth, System.Windows.Forms.HorizontalAlignment.Center);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Build the RFP table list - each row for each extPulse, and TDM and EDO columns for each CBW
        /// </summary>
        /// <param name="rfpWidth">The base (minimum) size for the rfp column, according to the texts width in the rfp table</param>
        private void BuildHssRfpList(int rfpWidth)
        {
            try
            {
                System.Windows.Forms.ListViewItem tmpRow = null;
                int tmpCbwValue = 0;
                string tmpKey = string.Empty;
                RFPTableValue tmpRfpValue;
                float fontSize = 0;
                int cbwItemWidth = 0;
                System.Windows.Forms.ListViewItem.ListViewSubItem tmpItem;
                SortedList<string, RFPTableValue> tableList = null;
                // Rows run from pulse type 2 up to this value. The default 5 gives four rows. A
                // table with MAX_RFP_TABLE_SIZE or more entries adds a fifth row.
                int tableSize = 5;

                fontSize = GlobalMethods.IsScreenFontSmall() ? FONT_ITEM_NORMAL_SIZE : FONT_ITEM_SMALL_SIZE;
                tableList = (m_displayedSites != GlobalConsts.eSites.eBoth) ?
                                m_ODUReflectionObj.HSSState.RFPTableList :
                                CHSSState.BuildCommonRfpTable(Link.LocalSiteReflector.HSSState.RFPTableList, Link.RemoteSiteReflector.HSSState.RFPTableList);

                if (tableList.Count >= MAX_RFP_TABLE_SIZE)
                {
                    tableSize++;
                }

                //For each CBW two columns (TDM and EDO) are depicted
                cbwItemWidth = (m_isCbw40displayed) ?
                    (m_lwHSSRFPTable.Width - rfpWidth - (m_CBWArray.Count - 1)) / ((m_CBWArray.Count - 1) * 2) :
                    (m_lwHSSRFPTable.Width - rfpWidth - m_CBWArray.Count) / (m_CBWArray.Count * 2);

                //This is a strange adjusment to the width of the columns on the ListView. Because when displaying BRS_20 rfp table it seam that
                //the 40 CBW interferes with the 20.
                if ((m_CBWArray.Count == 1) ||
                    (m_isCbw40displayed && (m_CBWArray.Count == 2)))
                {
                    --cbwItemWidth;
                }

                m_lwHSSRFPTable.Columns.Add(HSS_RFP_HEADER, rfpWidth, HorizontalAlignment.Center);

                // The header columns are added only while the first row is built, so every later
                // row must follow the same bandwidth order.
                for (int i = 2; i <= tableSize; ++i) //from 2, beacause eHSS_PTP + 2 = first pulse, and so on
                {
                    tmpRow = new ListViewItem(GlobalConsts.PulseTypeNames[i]);
                    // Each cell sets its own font and color, so the row style must not override
                    // them.
                    tmpRow.UseItemStyleForSubItems = false;
                    
                    // This loop runs in reverse order to match the header order in BuildCbwsList,
                    // which keeps each cell under its own bandwidth heading.
                    for (int j = m_CBWArray.Count - 1; j >= 0; --j)
                    {
                        // A 40 bandwidth gets no cells here. Its values are shown under the shared
                        // "20/40" heading.
                        if (m_CBWArray[j].CBWValue != 40)
                        {
                            if (i == 2)
                            {
                                m_lwHSSRFPTable.Columns.Add(HSS_TDM_HEADER, cbwItemWidth - 1, System.Windows.Forms.HorizontalAlignment.Center);
                                m_lwHSSRFPTable.Columns.Add(HSS_EDO_HEADER, cbwItemWidth, System.Windows.Forms.HorizontalAlignment.Center);
                            }

                            tmpCbwValue = m_CBWArray[j].CBWValue;
                            // The lookup key is the pulse type enum name followed by the bandwidth
                            // number, such as the enum name plus "20". A missing key throws. The
                            // catch below then logs it, and the table keeps only the rows added so
                            // far.
                            tmpKey = ((GlobalConsts.eHSSExtPulseTypes)i).ToString() + tmpCbwValue.ToString();
                            tmpRfpValue = tableList[tmpKey];
                            tmpItem = new ListViewItem.ListViewSubItem(tmpRow, tmpRfpValue.TDMStateDisplayValue);
                            tmpItem.Font = new Font(FONT_NAME, fontSize);
                            tmpRow.SubItems.Add(tmpItem);
                            tmpItem = new ListViewItem.ListViewSubItem(tmpRow, tmpRfpValue.EDOStateDisplayValue);
                            tmpItem.Font = new Font(FONT_NAME, fontSize);
                            tmpRow.SubItems.Add(tmpItem);
                        }
                    }

                    m_lwHSSRFPTable.Items.Add(tmpRow);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Check if given rfp is avilable according to the CBW and the current project type
        /// </summary>
        /// <param name="rfpIndex">The RFP (SIP type )to check for</param>
        /// <param name="currentCbw">The currentCbw</param>
        /// <returns>True if the rfp is available and false otherwise</returns>
        private bool IsRfpAvilableInCurrentRange(int rfpIndex, int currentCbw)
        {
            bool isAvailable = true;
            GlobalConsts.eSites site = GlobalConsts.eSites.eNoSites;
            // The same row-to-pulse mapping applies here: the row index plus 2.
            GlobalConsts.eHSSExtPulseTypes tmpRPType = (GlobalConsts.eHSSExtPulseTypes)(rfpIndex + 2);

            // If a product ID is not a CProductID2000, the "as" cast gives null and this line
            // throws. The exception reaches the caller's catch.
            if ((Link.LocalProductId as CProductID2000).Enchance5MHzSupported && (Link.RemoteProductId as CProductID2000).Enchance5MHzSupported)
            {
                site = GlobalConsts.eSites.eBoth;
            }
            else if ((Link.LocalProductId as CProductID2000).Enchance5MHzSupported)
            {
                site = GlobalConsts.eSites.eLocalSite;
            }
            else if ((Link.RemoteProductId as CProductID2000).Enchance5MHzSupported)
            {
                site = GlobalConsts.eSites.eRemoteSite;
            }

            // When neither site supports it, every pulse type counts as available.
            switch (site)
            {
                case GlobalConsts.eSites.eNoSites:
                    {
                        isAvailable = true;
                    }
                    break;

                case GlobalConsts.eSites.eLocalSite:
                    {
                        isAvailable = Link.LocalSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(currentCbw, tmpRPType);
                    }
                    break;

                case GlobalConsts.eSites.eRemoteSite:
                    {
                        isAvailable = Link.RemoteSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(currentCbw, tmpRPType);
                    }
                    break;

                case GlobalConsts.eSites.eBoth:
                    {
                        // The non-short-circuit "&" queries both sites every time. The pulse type
                        // is available only if both sites allow it.
                        isAvailable = Link.RemoteSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(currentCbw, tmpRPType) &
                                        Link.LocalSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(currentCbw, tmpRPType);
                    }
                    break;
            }


            return isAvailable;
        }
        #endregion //Private Methods

        #region Public Methods

        /// <summary>
        /// Initialize the HSS & RFP control, buldind the lists, removing historical data, enabling the radio Buttons
        /// </summary>
        /// <param name="displayedSites">The site to display the rfp table</param>
        /// <param name="isBrsSupported">Is the BRS (10/20) supported - this information will be displayed in the header</param>
        /// <returns>True if the initialization process was successful and false otherwise</returns>
        public bool InitHSSRFP(GlobalConsts.eSites displayedSites, bool isBrsSupported)
        {
            try
            {
                int rfpWidth;
                Graphics gra = this.CreateGraphics();

                m_displayedSites = displayedSites;
                m_isBRSSupported = isBrsSupported;

                // Any other site value leaves the previous reflection object in place.
                switch (m_displayedSites)
                {
                    case GlobalConsts.eSites.eBoth:
                        m_ODUReflectionObj = Link.MasterSiteReflector;
                        break;

                    case GlobalConsts.eSites.eLocalSite:
                        m_ODUReflectionObj = Link.LocalDeviceReflector;
                        break;

                    case GlobalConsts.eSites.eRemoteSite:
                        m_ODUReflectionObj = Link.RemoteDeviceReflector;
                        break;
                }

                // Without a reflection object or an RFP table, nothing is built and the caller
                // gets false.
                if (m_ODUReflectionObj == null ||
                    m_ODUReflectionObj.HSSState.RFPTableList == null)
                {
                    return false;
                }

                m_lwHSSRFPTable.Width = this.Width;
                m_lwHSSRFPChannels.Width = this.Width;
                rfpWidth = (int)(gra.MeasureString(HSS_RFP_HEADER, m_lwHSSRFPTable.Font).Width * 2); //* 2 is for leaving a margin

                ClearListView(m_lwHSSRFPTable);
                ClearListView(m_lwHSSRFPChannels);

                // This must run before BuildHssRfpList, which reads m_CBWArray and
                // m_isCbw40displayed, both set here.
                BuildCbwsList(rfpWidth); //Prior to activating the BuildHssRfpList()

                GetCurrentCbwValue();

                BuildHssRfpList(rfpWidth);

                // The radio buttons are added after the rows exist, because they are placed per
                // row.
                m_lwHSSRFPTable.HighlightChecked = true;
                m_lwHSSRFPTable.AddRadioButtons();
                m_lwHSSRFPTable.LockColumnSize = true;

                m_lwHSSRFPChannels.Enabled = false; //disable clicking on the cbw column header

                // RefreshRFP fills the status row before HandleListViewUI below. The status list
                // height is computed from its rows, so the order matters.
                RefreshRFP();

                HandleListViewUI(m_lwHSSRFPTable);
                HandleListViewUI(m_lwRFPStatus);

                // This runs last, because it depends on the list heights that HandleListViewUI has
                // just set.
                HandleListViewSize();

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);

                return false;
            }
        }

        /// <summary>
        /// Refresh the RFP table (colors for the table and disabling rows) by the newly obtained bw
        /// </summary>
        public void RefreshRFP()
        {
            try
            {
                if (m_ODUReflectionObj == null)
                {
                    return;
                }

                // Highlighting, disabling and the status row all use this single bandwidth value.
                int currentCbw = GetCurrentCbwValue();

                BuildRfpStatus(m_ODUReflectionObj.HSSState.ExternalPulseType, currentCbw);

                // The old highlight and disabled sets are cleared before they are refilled, so
                // entries do not pile up across refreshes.
                m_lwHSSRFPTable.ClearColumnForHighlighting();
                m_lwHSSRFPTable.ClearRowsForDisabling();

                AddColumnsForHighLigthing(currentCbw);

                HandleHssColorTable(m_lwHSSRFPTable);
                // The status list is colored after BuildRfpStatus has rebuilt it. Coloring it
                // earlier would be lost when its items are replaced.
                HandleHssColorTable(m_lwRFPStatus);

                HandleHssDisableRows(currentCbw);

                // This runs last, so the device's current pulse type is selected once the disabled
                // rows are known.
                InitRfpValue();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion //Public Methods

        #region Event Handlers

        /// <summary>
        /// A chide control event handler. This methos finds out from which child control the event was raized.
        /// This method is present to be able to handle each type of the HSS&RFP table expantion 
        /// ( for example when Radio Button is selected then one action and when the row is selected - somethig else).
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void HssRfpTableChangeSelectedHandler(object sender, EventArgs e)
        {
            try
            {
                // Subscribers are told first. The tooltip below is only shown in addition to this.
                if (ChangeSelected != null)
                {
                    ChangeSelected(sender, e);
                }

                // The tooltip appears only for the button labelled "E", and only when the family
                // name is not empty. It stays for 30000 ms.
                if (sender is CRadioButton && ((CRadioButton)sender).Text == "E" && !string.IsNullOrEmpty(Link.LocalProductId.FamilyNames.EVNELIA2000))
                {
                    ((CRadioButton)sender).ShowTooltip(String.Format(GlobalResource.genMsg_RFP_E_TOOLTIP, Link.LocalProductId.FamilyNames.EVNELIA2000), 30000);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion //Event Handlers

        #region Properties
        /// <summary>
        /// Set visible property of the RFP status control
        /// </summary>
        public bool VisibleRFPStatus
        {
            get
            {
                return m_lwRFPStatus.Visible;
            }

            set
            {
                m_lwRFPStatus.Visible = value;
            }
        }

        /// <summary>
        /// Get the height of the RFP status control
        /// </summary>
        public int RFPStatusHeight
        {
            get
            {
                return m_lwRFPStatus.Height;
            }
        }

        /// <summary>
        /// Set or get visibility of the RFP table control
        /// </summary>
        public bool VisibleRFPTable
        {
            get
            {
                return m_lwHSSRFPTable.Visible;
            }

            set
            {
                m_lwHSSRFPTable.Visible = value;
                m_lwHSSRFPChannels.Visible = value;
            }
        }

        /// <summary>
        /// Get or set the checked page of the RFP table
        /// </summary>
        public GlobalConsts.eHSSExtPulseTypes RFPStatus
        {
            get
            {
                // The table state is a row index, and pulse types start 2 rows higher. The initial
                // CurrentState of -1 reads as pulse value 1.
                return (GlobalConsts.eHSSExtPulseTypes)(m_lwHSSRFPTable.CurrentState + 2);
            }

            set
            {
                try
                {
                    // Selecting a pulse type also rebuilds and recolors the status row, so the
                    // status summary always matches the chosen row.
                    m_lwHSSRFPTable.CurrentState = (int)value - 2;

                    BuildRfpStatus(value, GetCurrentCbwValue());
                    HandleHssColorTable(m_lwRFPStatus);
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
        }

        /// <summary>
        /// Get the information wether the rfp state was modified
        /// </summary>
        public bool IsDirty
        {
            get
            {
                return m_lwHSSRFPTable.IsDirty;
            }
        }

        /// <summary>
        /// Get the information wether the state is enabled.
        /// </summary>
        public bool IsRFPCurrentEnabled
        {
            get
            {
                return m_lwHSSRFPTable.IsCurrentStateEnable;
            }
        }

        /// <summary>
        /// Only the radio button in column 0 is switched. Rows whose back color is the system
        /// Control color are left as they are.
        /// </summary>
        public bool EnableRFPTable
        {
            set
            {
                foreach (ListViewItem item in m_lwHSSRFPTable.Items)
                {
                    // This compares the row's back color with SystemColors.Control.
                    if (item.BackColor != System.Drawing.SystemColors.Control)
                    {
                        this.m_lwHSSRFPTable.GetEmbeddedControl(0, item.Index).Enabled = value;
                    }
                }
            }
        }

        #endregion //Properties

        #region Dispose UC

        protected override void Dispose(bool disposing)
        {
            // The handler is removed and the reference dropped only once, even if Dispose runs
            // again. The base Dispose is called every time.
            if (!m_Disposed)
            {
                this.m_lwHSSRFPTable.ChangeSelected -= new CListViewRadio.ChangeSelectedEventHandler(HssRfpTableChangeSelectedHandler);
                m_ODUReflectionObj = null;
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
            }

            m_Disposed = true;

            base.Dispose(disposing);
        }
        
        #endregion

        #region System Generated Code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.m_lwRFPStatus = new System.Windows.Forms.ListView();
            this.m_lwHSSRFPChannels = new System.Windows.Forms.ListView();
            this.m_lwHSSRFPTable = new BraveRo.CListViewRadio(components);
            this.SuspendLayout();
            // 
            // m_lwRFPStatus
            // 
            this.m_lwRFPStatus.AutoArrange = false;
            this.m_lwRFPStatus.BackColor = System.Drawing.SystemColors.Window;
            this.m_lwRFPStatus.Enabled = false;
            this.m_lwRFPStatus.Font = new System.Drawing.Font("Tahoma", (float)(8F), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.m_lwRFPStatus.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.m_lwRFPStatus.Location = new System.Drawing.Point(0, 0);
            this.m_lwRFPStatus.Name = "m_lwRFPStatus";
            this.m_lwRFPStatus.Scrollable = false;
            this.m_lwRFPStatus.Size = new System.Drawing.Size(420, 48);
            this.m_lwRFPStatus.TabIndex = 10;
            this.m_lwRFPStatus.UseCompatibleStateImageBehavior = false;
            this.m_lwRFPStatus.View = System.Windows.Forms.View.Details;
            this.m_lwRFPStatus.Visible = false;
            // 
            // m_lwHSSRFPChannels
            // 
            this.m_lwHSSRFPChannels.Font = new System.Drawing.Font("Tahoma", (float)(8F), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.m_lwHSSRFPChannels.GridLines = true;
            this.m_lwHSSRFPChannels.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.m_lwHSSRFPChannels.Location = new System.Drawing.Point(0, 0);
            this.m_lwHSSRFPChannels.MultiSelect = false;
            this.m_lwHSSRFPChannels.Name = "m_lwHSSRFPChannels";
            this.m_lwHSSRFPChannels.Scrollable = false;
            this.m_lwHSSRFPChannels.Size = new System.Drawing.Size(424, 24);
            this.m_lwHSSRFPChannels.TabIndex = 12;
            this.m_lwHSSRFPChannels.UseCompatibleStateImageBehavior = false;
            this.m_lwHSSRFPChannels.View = System.Windows.Forms.View.Details;
            // 
            // m_lwHSSRFPTable
            // 
            this.m_lwHSSRFPTable.BackColor = System.Drawing.SystemColors.Window;
            this.m_lwHSSRFPTable.CurrentState = -1;
            this.m_lwHSSRFPTable.Font = new System.Drawing.Font("Tahoma", (float)(8F), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.m_lwHSSRFPTable.GridLines = true;
            this.m_lwHSSRFPTable.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.m_lwHSSRFPTable.Location = new System.Drawing.Point(0, 22);
            this.m_lwHSSRFPTable.LockColumnSize = false;
            this.m_lwHSSRFPTable.Margin = new System.Windows.Forms.Padding(0);
            this.m_lwHSSRFPTable.MultiSelect = false;
            this.m_lwHSSRFPTable.Name = "m_lwHSSRFPTable";
            this.m_lwHSSRFPTable.Scrollable = false;
            this.m_lwHSSRFPTable.Size = new System.Drawing.Size(424, 117);
            this.m_lwHSSRFPTable.TabIndex = 11;
            this.m_lwHSSRFPTable.UseCompatibleStateImageBehavior = false;
            this.m_lwHSSRFPTable.View = System.Windows.Forms.View.Details;
            // 
            // ctlHSSRFPStatus
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.m_lwHSSRFPChannels);
            this.Controls.Add(this.m_lwHSSRFPTable);
            this.Controls.Add(this.m_lwRFPStatus);
            this.Font = new System.Drawing.Font("Tahoma", (float)(8.25F), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.Name = "ctlHSSRFPStatus";
            this.Size = new System.Drawing.Size(424, 139);
            this.ResumeLayout(false);

        }
        protected CListViewRadio m_lwHSSRFPTable;
        protected ListView m_lwRFPStatus;
        private ListView m_lwHSSRFPChannels;

        #endregion
    }
}
