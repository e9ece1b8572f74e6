/*
 * Fills a details ListView with equipment inventory in one of two layouts. The wizard layout has
 * three columns and compares the local and remote sites, read from the static Link object. The
 * site layout has two columns and describes one device, using the device reflection and product ID
 * passed to the constructor. Helper methods work out product types and revisions, show empty or
 * unknown values as "--", and mark undetected IDUs as detection-disabled when the detection mode
 * says so. The site layout also copies each shown value into a dictionary keyed by row tag;
 * Refresh compares fresh readings against it and rewrites only changed rows, so
 * InitSiteInventoryList must run before Refresh. Public methods log any exception and return
 * false.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo
{
    /// <summary>
    /// The control keeps two pieces of state between calls. m_indoorSites is set by
    /// CheckIndoorSites and read by the wizard-layout methods. m_inventoryItems is filled by
    /// InitSiteInventoryList and read and updated by Refresh and RefreshSfpData.
    /// </summary>
    public class ctlInventory : System.Windows.Forms.UserControl
    {
        #region Private Consts

        /// <summary>
        /// Pixel widths of the first, label column. The small width is used when
        /// GlobalMethods.IsScreenFontSmall is true, the large one otherwise. The value columns
        /// share whatever control width is left.
        /// </summary>
        private const int TEXT_COLUMN_WIDTH_SMALL = 93;
        private const int TEXT_COLUMN_WIDTH_LARGE = 108;

        #endregion

        #region Private Parameters

        /// <summary>
        /// Used only to turn an IDU name into its display key through GetKey, and only when
        /// CheckAndReplaceIduProductName returns an empty string. Callers replace a null key with
        /// an empty string.
        /// </summary>
        private Info m_info;
        /// <summary>
        /// Classifies which sites count as indoor, based on the "AIND" test in IsIndoor. It is
        /// valid only after CheckIndoorSites has run in the same wizard build, because
        /// InitProductType and InitWizardInventoryList both branch on it.
        /// </summary>
        private GlobalConsts.eSites m_indoorSites;
        /// <summary>
        /// Source of the site layout's ODU values. Several places cast it to CODUReflectionObj to
        /// reach IDU, SFP and detection-mode data; if that cast fails, the exception is caught and
        /// logged.
        /// </summary>
        private CDeviceReflection m_deviceReflectionObj;
        /// <summary>
        /// Product data for the single site. It supplies the inventory name, feature support,
        /// serial-number support and agent version. When it or the device reflection is null, the
        /// site methods return early.
        /// </summary>
        private CProductID m_productID;
        /// <summary>
        /// Holds the last shown text for each tagged row in the site layout. It is null until the
        /// first InitSiteInventoryList call and cleared on each later one. Refresh needs it to
        /// exist, and only updates keys already present in it.
        /// </summary>
        private Dictionary<eInventoryItems, string> m_inventoryItems;
        
        #endregion


        /// <summary>
        /// Section labels, set in the constructor from resources. They are used as the text of
        /// header rows that have no value and the tag eiiNone.
        /// </summary>
        readonly string ODU;
        readonly string IDU;
        readonly string SFP;
        readonly string INVENTORY_PRODUCT_TYPE_TITLE;
        readonly string INVENTORY_HW_VERSION_TITLE;
        readonly string INVENTORY_SW_VERSION_TITLE;
        /// <summary>
        /// Row titles taken from resources. Each gets a leading space in the constructor, which the
        /// section labels ODU, IDU and SFP do not.
        /// </summary>
        readonly string MAC_ADDRESS_TITLE;
        readonly string SERIAL_NUM_TITLE;
        readonly string AGGREGATE_CAPACITY_TITLE;
        readonly string SFP_VENDOR_NAME;
        readonly string SFP_VENDOR_PN;
        readonly string SFP_VERSION;

        /// <summary>
        /// Matching values and the replacement product name used by CheckAndReplaceIduProductName.
        /// The name is substituted only when both the product type and the hardware revision match
        /// exactly.
        /// </summary>
        readonly string IDU_PRODUCT_TYPE_FOR_REPLACEMENT = "IDU_EMC_2";
        readonly string IDU_HW_REVISION_FOR_REPLACEMENT = "8";
        readonly string IDU_PRODUCT_NAME_FOR_REPLACEMENT = "48-IDU-AL-2FE-2TDM-VL";

        #region Constructor/Destructor

        /// <summary>
        /// Only stores the data sources and builds the text labels. No rows are created until
        /// InitWizardInventoryList or InitSiteInventoryList is called.
        /// </summary>
        public ctlInventory(Info p_info, CDeviceReflection p_deviceReflectionObj, CProductID p_productID)
        {    
            // Must run first, because it creates lvwInventory, the control every later method
            // fills.
            InitializeComponent();
            
            this.ODU = GlobalResource.frmCnfgMilRTTxt_lblPort3;
            this.IDU = GlobalResource.ctlInventoryMsg_IDU;
            this.SFP = GlobalResource.frmPerformanceMonitorMsg_SFP;
            MAC_ADDRESS_TITLE = " " + GlobalResource.ctlInventoryMsg_MACAddress;
            SERIAL_NUM_TITLE = " " + GlobalResource.ctlInventoryMsg_SerialNumber;
            AGGREGATE_CAPACITY_TITLE = " " + GlobalResource.ctlInventoryMsg_AggregateCapacity;
            SFP_VENDOR_NAME = " " + GlobalResource.ctlInventoryMsg_VendorName;
            SFP_VENDOR_PN = " " + GlobalResource.ctlInventoryMsg_VendorPn;
            SFP_VERSION = " " + GlobalResource.frmInventoryMsg_Version;
            INVENTORY_PRODUCT_TYPE_TITLE = " " + GlobalResource.frmInventoryMsg_Product;
            INVENTORY_HW_VERSION_TITLE = " " + GlobalResource.ctlInventoryMsg_HwVer;
            INVENTORY_SW_VERSION_TITLE = " " + GlobalResource.ctlInventoryMsg_SwVer;
            // These references serve the site layout only. The wizard layout reads everything
            // through Link.
            this.m_info = p_info;
            this.m_productID = p_productID;
            this.m_deviceReflectionObj = p_deviceReflectionObj;
        }

        #endregion
        
        #region ListView Treatment
       
        /// <summary>
        /// Adds one row whose tag is the given key, so Refresh can later find its value cell. With
        /// values, each value becomes a sub-item in order. With no values, the row becomes a
        /// section header: a Control-colored row with one empty sub-item. Every row therefore has
        /// at least two cells, which Refresh relies on when it writes SubItems[1].
        /// </summary>
        private void ListViewMakeRow(string item_title, eInventoryItems l_itemKey, params string[] subitem_titles)
        {
            try
            {
                ListViewItem row;

                row = lvwInventory.Items.Add(item_title);
                row.Tag = l_itemKey;
                // Turned off so that sub-item colors here, and the per-cell fonts set in
                // FontAndSizeTreatment, take effect instead of the row style.
                row.UseItemStyleForSubItems = false;

                // A params array is never null when called with loose arguments, so the length
                // test alone tells header rows from value rows.
                if (subitem_titles.Length != 0)
                {
                    for (int col = subitem_titles.GetLowerBound(0); col <= subitem_titles.GetUpperBound(0); col++)
                    {
                        row.SubItems.Add(subitem_titles[col]);
                    }
                }
                else
                {
                    // The empty sub-item is given the same back color explicitly, so the whole
                    // header row looks shaded across the second column too.
                    row.BackColor = SystemColors.Control;
                    row.SubItems.Add(String.Empty, SystemColors.WindowText, SystemColors.Control, null);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Expects the arguments in triples of header text, width and alignment. For example, nine
        /// arguments produce three columns. Columns are recreated from scratch, and then every
        /// column after the first gets its header text shortened to fit.
        /// </summary>
        private void ListViewMakeColumnHeaders(params object[] header_info)
        {
            int col;
            try
            {
                this.lvwInventory.Columns.Clear();
                // Stepping by 3 moves from one triple to the next. A count that is not a multiple
                // of three would index past the end; that exception is caught and logged, and the
                // columns added so far remain.
                for (col = header_info.GetLowerBound(0); col <= header_info.GetUpperBound(0); col += 3)
                {                    
                    this.lvwInventory.Columns.Add((string)header_info[col], (int)header_info[col + 1], (HorizontalAlignment)header_info[col + 2]);
                }
                // j starts at 3, the text of the second triple, because column 0 is skipped below.
                // It advances by 3 in step with the column index, so column 2 gets header_info[6].
                int j = 3;
                foreach (ColumnHeader column in lvwInventory.Columns)
                {
                    if (column.Index > 0)
                    {
                        SetHeaderText((string)header_info[j], column.Index);
                        j = j + 3;
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Shortens a header to fit its column. The text is kept whole if it fits with one "W"
        /// width of margin to spare. Otherwise characters are dropped from the end until the rest
        /// plus "...W" fits, and "..." is appended. Example: a 100-pixel column, text measuring 130
        /// and "...W" measuring 25 means trimming until the text measures 75 or less.
        /// </summary>
        private void SetHeaderText(string Text, int p_column)
        {
            // The Graphics object is used only for measuring and is always disposed in the finally
            // block.
            Graphics g = this.CreateGraphics();
            System.Text.StringBuilder str =new System.Text.StringBuilder(Text);

            try
            {
                // if the text will entirly fit into the header size, keep it
                if (lvwInventory.Columns[p_column].Width >= g.MeasureString(Text, lvwInventory.Font).Width + g.MeasureString("W", lvwInventory.Font).Width)
                    return;

                // calculate the size of the 3 dots
                float dotsWidth = g.MeasureString("...W", lvwInventory.Font).Width;

                // remove char by char until it fits
                while (lvwInventory.Columns[p_column].Width < g.MeasureString(str.ToString(), lvwInventory.Font).Width + dotsWidth)
                    str.Remove(str.Length - 1, 1);

                // add the 3 dots and set the header text
                str.Append("...");
                // Only reached when the text was too wide. Headers that fit keep the text given to
                // Columns.Add.
                lvwInventory.Columns[p_column].Text = str.ToString();
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // If trimming fails, for example when even an empty string plus the dots is too
                // wide and Remove is asked for index -1, the header falls back to the full
                // untrimmed text.
                lvwInventory.Columns[p_column].Text = Text;
            }
            finally
            {
                // Disposing here covers all three exits: the early return, normal completion and
                // the catch.
                g.Dispose();
                g = null;
                str = null;
            }            
        }
				
        #endregion

        #region Private Methods (Wizard)

        /// <summary>
        /// Returns true when a site's product inventory name, ODU name or IDU name contains "AIND".
        /// Community1 reads the local site and Community2 the remote site. Any other community, or
        /// any exception, gives false.
        /// </summary>
        private bool IsIndoor(GlobalConsts.eCommunityType Community)
        {
            try
            {
                // A single-site-small link is never treated as indoor, so the later checks are
                // skipped for it.
                if (Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteSmall)
                   return false;
            
                switch (Community)
                {
                    case GlobalConsts.eCommunityType.ctCommunity1:
                        // The name test needs both the ODU and the IDU objects. If either is
                        // missing, the site counts as not indoor, even when the product inventory
                        // name alone would match.
                        if (Link.LocalSiteReflector.ODUObj != null && Link.LocalSiteReflector.IDUObj != null)
                        {
                            if (Link.LocalProductId.InventoryName.IndexOf("AIND") != -1
                                || Link.LocalSiteReflector.ODUObj.Name.IndexOf("AIND") != -1
                                || Link.LocalSiteReflector.IDUObj.Name.IndexOf("AIND") != -1)
                                return true;
                        }
                        break;
                    case GlobalConsts.eCommunityType.ctCommunity2:
                        if (Link.RemoteSiteReflector.ODUObj != null && Link.RemoteSiteReflector.IDUObj != null)
                        {
                            if (Link.RemoteProductId.InventoryName.IndexOf("AIND") != -1
                                || Link.RemoteSiteReflector.ODUObj.Name.IndexOf("AIND") != -1
                                || Link.RemoteSiteReflector.IDUObj.Name.IndexOf("AIND") != -1)
                                return true;    
                        }
                        break;
                    default:
                        break;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Turns the two IsIndoor results into one m_indoorSites value. Local only gives esLocal,
        /// remote only gives esRemote, both give esBoth, and neither gives esNone.
        /// </summary>
        private void CheckIndoorSites()
        {
            try
            {
                // IsIndoor is called again in each branch rather than cached, so each test reads
                // the current Link state. The four branches together cover every combination of
                // the two results.
                if (!IsIndoor(GlobalConsts.eCommunityType.ctCommunity1) && !IsIndoor(GlobalConsts.eCommunityType.ctCommunity2))
                    m_indoorSites = GlobalConsts.eSites.esNone;
                else if (IsIndoor(GlobalConsts.eCommunityType.ctCommunity1) && IsIndoor(GlobalConsts.eCommunityType.ctCommunity2))
                    m_indoorSites = GlobalConsts.eSites.esBoth;
                else if (IsIndoor(GlobalConsts.eCommunityType.ctCommunity1))
                    m_indoorSites = GlobalConsts.eSites.esLocal;
                else if (IsIndoor(GlobalConsts.eCommunityType.ctCommunity2))
                    m_indoorSites = GlobalConsts.eSites.esRemote;
            }
             catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Works out the wizard's product-type text for each site according to m_indoorSites, which
        /// must already be set by CheckIndoorSites. For an indoor site the type is the product
        /// inventory name, provided an ODU object exists. For any other site it comes from the IDU
        /// name through CheckAndReplaceIduProductName, falling back to m_info.GetKey. A site with
        /// no usable IDU name gets WmuxNotIdentified.
        /// </summary>
        private void InitProductType(ref string p_localType, ref string p_remoteType)
        {
            try
            {
                switch (m_indoorSites)
                {
                    // In this branch neither site is indoor, so both types come from IDU names. An
                    // IDU counts as usable only when it is non-null and its name is neither empty
                    // nor WmuxUnknown.
                    case GlobalConsts.eSites.esNone:
                        if (Link.LocalSiteReflector.IDUObj != null && (!Link.LocalSiteReflector.IDUObj.Name.Equals(string.Empty)) && (!Link.LocalSiteReflector.IDUObj.Name.Equals(GlobalConsts.WmuxUnknown)))
                        {
                            // An empty result means no replacement applies, so the next step looks
                            // up the name in m_info instead.
                            CheckAndReplaceIduProductName(Link.LocalSiteReflector.IDUObj.Name, Link.LocalSiteReflector.IDUObj.IDUHWRevision, out p_localType); // if p_localType=="" => it is not a indoor IDU
                            if (p_localType.Equals(string.Empty))
                            {
                                p_localType = m_info.GetKey(Link.LocalSiteReflector.IDUObj.Name);
                            }
                            // GetKey can return null here, for example when the name is not
                            // mapped. It is turned into an empty string, which leaves the product
                            // cell blank rather than "--".
                            if (p_localType == null)
                            {
                                p_localType = string.Empty;
                            }
                        }
                        else
                        {
                            // The IDU is missing or its name is empty or unknown. The value may be
                            // changed to IduDetectionDisabled after the switch.
                            p_localType = GlobalConsts.WmuxNotIdentified;
                        }
                        if (Link.RemoteSiteReflector.IDUObj != null && (!Link.RemoteSiteReflector.IDUObj.Name.Equals(string.Empty)) && (!Link.RemoteSiteReflector.IDUObj.Name.Equals(GlobalConsts.WmuxUnknown)))
                        {
                            CheckAndReplaceIduProductName(Link.RemoteSiteReflector.IDUObj.Name, Link.RemoteSiteReflector.IDUObj.IDUHWRevision, out p_remoteType); // if p_localType=="" => it is not a indoor IDU
                            if (p_remoteType.Equals(string.Empty))
                            {
                                p_remoteType = m_info.GetKey(Link.RemoteSiteReflector.IDUObj.Name);
                            }
                            if (p_remoteType == null)
                            {
                                p_remoteType = string.Empty;
                            }
                        }
                        else
                        {
                            p_remoteType = GlobalConsts.WmuxNotIdentified;
                        }
                        break;
                    // Local indoor: the local type comes from the product ID, while the remote
                    // type follows the same IDU-name path as in esNone.
                    case GlobalConsts.eSites.esLocal:
                        // local indoor
                        if (Link.LocalSiteReflector.ODUObj != null)
                    {
                            // For an indoor site, the product inventory name is used as the type,
                            // and the IDU name is not consulted.
                            p_localType = Link.LocalProductId.InventoryName;
                        }
                        else
                        {
                            p_localType = GlobalConsts.WmuxNotIdentified;
                        }
                        if (Link.RemoteSiteReflector.IDUObj != null && (!Link.RemoteSiteReflector.IDUObj.Name.Equals(string.Empty)) && (!Link.RemoteSiteReflector.IDUObj.Name.Equals(GlobalConsts.WmuxUnknown)))
                        {
                            CheckAndReplaceIduProductName(Link.RemoteSiteReflector.IDUObj.Name, Link.RemoteSiteReflector.IDUObj.IDUHWRevision, out p_remoteType); // if p_localType=="" => it is not a indoor IDU
                            if (p_remoteType.Equals(string.Empty))
                            {
                            p_remoteType = m_info.GetKey(Link.RemoteSiteReflector.IDUObj.Name);
                        }
                            if (p_remoteType == null)
                            {
                                p_remoteType = string.Empty;
                            }
                        }
                        else
                        {
                            p_remoteType = GlobalConsts.WmuxNotIdentified;
                        }
                        break;
                    case GlobalConsts.eSites.esRemote:
                        if (Link.LocalSiteReflector.IDUObj != null && (!Link.LocalSiteReflector.IDUObj.Name.Equals(string.Empty)) && (!Link.LocalSiteReflector.IDUObj.Name.Equals(GlobalConsts.WmuxUnknown)))
                        {
                            CheckAndReplaceIduProductName(Link.LocalSiteReflector.IDUObj.Name, Link.LocalSiteReflector.IDUObj.IDUHWRevision, out p_localType); // if p_localType=="" => it is not a indoor IDU
                            if (p_localType.Equals(string.Empty))
                            {
                                p_localType = m_info.GetKey(Link.LocalSiteReflector.IDUObj.Name);
                            }
                            if (p_localType == null)
                            {
                                p_localType = string.Empty;
                            }
                        }
                        else
                        {
                            p_localType = GlobalConsts.WmuxNotIdentified;
                        }
                        // remote indoor
                        if (Link.RemoteSiteReflector.ODUObj != null)
                    {
                            p_remoteType = Link.RemoteProductId.InventoryName;
                        }
                        else
                        {
                            p_remoteType = GlobalConsts.WmuxNotIdentified;
                        }
                        break;
                    case GlobalConsts.eSites.esBoth:
                        // indoor both
                        if (Link.LocalSiteReflector.ODUObj != null)
                    {
                            p_localType = Link.LocalProductId.InventoryName;
                        }
                        else
                        {
                            p_localType = GlobalConsts.WmuxNotIdentified;
                        }
                        if (Link.RemoteSiteReflector.ODUObj != null)
                    {
                            p_remoteType = Link.RemoteProductId.InventoryName;
                        }
                        else
                        {
                            p_remoteType = GlobalConsts.WmuxNotIdentified;
                        }
                        break;
                }

                // Runs after every branch. A site still marked WmuxNotIdentified is relabelled
                // IduDetectionDisabled when its IDU detection mode is 1 or 3. The null checks
                // guard ref values the caller may have passed in as null.
                if (p_localType != null && p_localType.Equals(GlobalConsts.WmuxNotIdentified))
                {
                    // This test is also applied to indoor sites whose ODU object was missing,
                    // since they also end up as WmuxNotIdentified.
                    if (Link.LocalSiteReflector.IDUDetectionMode == 1 || Link.LocalSiteReflector.IDUDetectionMode == 3)
            {
                        p_localType = GlobalConsts.IduDetectionDisabled;
                    }
                }

                if (p_remoteType != null && p_remoteType.Equals(GlobalConsts.WmuxNotIdentified))
                {
                    if (Link.RemoteSiteReflector.IDUDetectionMode == 1 || Link.RemoteSiteReflector.IDUDetectionMode == 3)
                {
                        p_remoteType = GlobalConsts.IduDetectionDisabled;
                    }
                }

            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        
        /// <summary>
        /// Sizes the wizard layout: a fixed label column, then two equal columns for local and
        /// remote that split the remaining control width.
        /// </summary>
        private void GetColumnSize(ref int p_textColumnWidth, ref int p_columnWidth)
        {
            try
            {
                if (GlobalMethods.IsScreenFontSmall())
        {
                    p_textColumnWidth = ctlInventory.TEXT_COLUMN_WIDTH_SMALL;
        }
        else
        {
                    p_textColumnWidth = ctlInventory.TEXT_COLUMN_WIDTH_LARGE;
        }
                // Example with Width 440 and a small font: (440 - 93) / 2 = 173.5. Math.Round
                // rounds halves to even, giving 174. With a large font, (440 - 108) / 2 gives
                // exactly 166.
                p_columnWidth = Convert.ToInt32(Math.Round((double)(this.Width - p_textColumnWidth) / 2));
                    }
            catch (System.Exception ex)
                    {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    }
        }
        #endregion

        #region Private Methods (Site)

        /// <summary>
        /// Site-layout version of the product-type logic, based on this control's own device
        /// reflection and product ID. p_community only decides whether IsIndoor applies. Both
        /// outputs start empty, so they are assigned even on an early return or an exception. An
        /// IDU type is produced only for a site that is not indoor, on a link that is not
        /// single-site-small.
        /// </summary>
        private void InitProductsType(out string p_oduType, out string p_iduType, GlobalConsts.eCommunityType p_community)
        {
            p_oduType = string.Empty;
            p_iduType = string.Empty;
            try
            {
                // With no device or product data, both types stay empty. InitSiteInventoryList and
                // Refresh check the same condition themselves first.
                if (m_deviceReflectionObj == null || m_productID == null)
                    return;

                // The ODU type comes from the product inventory name in both branches, as long as
                // an ODU object exists and the name is non-empty.
                if (!IsIndoor(p_community))
                {
                    // get the outdoor type

                    if (m_deviceReflectionObj.ODUObj != null && (!m_productID.InventoryName.Equals(string.Empty)))
                    {
                        p_oduType = m_productID.InventoryName;
                    }
                    else
                    {
                        p_oduType = GlobalConsts.WmuxNotIdentified;
                    }

                    // Single-site-small links have no IDU section, so iduType stays empty there.
                    // That also skips the detection-mode check at the end.
                    if (Link.LinkType != GlobalConsts.eProjectType.eptSingleSiteSmall)
                    {
                        // get the indoor type
                        if (((CODUReflectionObj)m_deviceReflectionObj).IDUObj != null && ((CODUReflectionObj)m_deviceReflectionObj).IDUObj.Name != String.Empty && ((CODUReflectionObj)m_deviceReflectionObj).IDUObj.Name != GlobalConsts.WmuxUnknown)
                        {
                            // Same lookup order as in InitProductType: the replacement name first,
                            // then m_info.GetKey, then an empty string if the key is null.
                            CheckAndReplaceIduProductName(((CODUReflectionObj)m_deviceReflectionObj).IDUObj.Name, ((CODUReflectionObj)m_deviceReflectionObj).IDUObj.IDUHWRevision, out p_iduType); // if p_localType=="" => it is not a indoor IDU
                            if (p_iduType.Equals(string.Empty))
                            {
                                p_iduType = m_info.GetKey(((CODUReflectionObj)m_deviceReflectionObj).IDUObj.Name);
                            }
                            if (p_iduType == null)
                            {
                                p_iduType = string.Empty;
                            }
                        }
                        else
                        {
                            // The IDU is missing or its name is empty or unknown. This is the only
                            // way the detection-mode relabel below can apply.
                            p_iduType = GlobalConsts.WmuxNotIdentified;
                        }
                    }
                }
                else
                {
                    // get the indoor type
                    if (m_deviceReflectionObj.ODUObj != null && (!m_productID.InventoryName.Equals(string.Empty)))
                    {
                        // Indoor sites show only an ODU type here; iduType stays empty and no IDU
                        // rows are built for them.
                        p_oduType = m_productID.InventoryName;
                }
                else
                {
                        p_oduType = GlobalConsts.WmuxNotIdentified;
                    }
                }

                //If iduType is Not Identified and the idu detection mode is disabled (with or without attributes)
                //the iduType will have the value "Idu Detection Disabled". If the detection is enabled the iduType
                //will have the value Not identified.
                if (p_iduType != null && p_iduType.Equals(GlobalConsts.WmuxNotIdentified))
                {
                    // Modes 1 and 3 are the values checked for this relabel, matching the remote
                    // and local checks in InitProductType.
                    if (((CODUReflectionObj)m_deviceReflectionObj).IDUDetectionMode == 1 || ((CODUReflectionObj)m_deviceReflectionObj).IDUDetectionMode == 3)
                {
                        p_iduType = GlobalConsts.IduDetectionDisabled;
                }
            }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads the ODU and IDU hardware and software revisions from the device reflection. Any
        /// value left empty or equal to WmuxUnknown becomes "--". IDU revisions are read only when
        /// the link is not single-site-small and an IDU object exists.
        /// </summary>
        private void InitHwSwVersions(out string p_oduHwRev, out string p_oduSwRev, out string p_iduHwRev, out string p_iduSwRev)
        {
            p_oduHwRev = string.Empty;
            p_oduSwRev = string.Empty;
            p_iduHwRev = string.Empty;
            p_iduSwRev = string.Empty;
            try
            {
                // An early return leaves all four outputs as empty strings rather than "--",
                // because the normalizing step below is skipped.
                if (m_deviceReflectionObj == null)
                    return;

                if (m_deviceReflectionObj.ODUObj != null)
                {
                    // set the outdoor hw rev and sw rev               
                    p_oduHwRev = m_deviceReflectionObj.ODUObj.ODUHWRevision;
                    p_oduSwRev = m_deviceReflectionObj.ODUObj.ODUSWRevision;
                }

                // The cast to CODUReflectionObj is only reached on link types that can have an
                // IDU.
                if (Link.LinkType != GlobalConsts.eProjectType.eptSingleSiteSmall)
                {
                    if (((CODUReflectionObj)m_deviceReflectionObj).IDUObj != null)
                    {
                        // set the indoor hw rev and sw rev               
                        p_iduHwRev = ((CODUReflectionObj)m_deviceReflectionObj).IDUObj.IDUHWRevision;
                        p_iduSwRev = ((CODUReflectionObj)m_deviceReflectionObj).IDUObj.IDUSWRevision;
                    }
                }

                // Normalizing all four values means callers never see an empty string after a
                // normal run. The indoor HW row joins the ODU and IDU revisions with a dot, for
                // example "--.3" when the ODU revision is unknown.
                if (p_oduHwRev.Equals(string.Empty) || p_oduHwRev.Equals(GlobalConsts.WmuxUnknown))
                {
                    p_oduHwRev = "--";
            }

                if (p_oduSwRev.Equals(string.Empty) || p_oduSwRev.Equals(GlobalConsts.WmuxUnknown))
                {
                    p_oduSwRev = "--";
        }

                if (p_iduHwRev.Equals(string.Empty) || p_iduHwRev.Equals(GlobalConsts.WmuxUnknown))
                {
                    p_iduHwRev = "--";
                }

                if (p_iduSwRev.Equals(string.Empty) || p_iduSwRev.Equals(GlobalConsts.WmuxUnknown))
                {
                    p_iduSwRev = "--";
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sizes the site layout: a fixed label column plus one value column that takes the rest of
        /// the control width.
        /// </summary>
        private void GetSiteColumnsSize(ref int p_textColumnWidth, ref int p_columnWidth)
        {
            try
            {
                if (GlobalMethods.IsScreenFontSmall())
                {
                    p_textColumnWidth = ctlInventory.TEXT_COLUMN_WIDTH_SMALL;
                }
                else
                {
                    p_textColumnWidth = ctlInventory.TEXT_COLUMN_WIDTH_LARGE;
                }
                // Example with Width 440 and a small font: 440 - 93 gives a value column of 347.
                // No rounding is needed because only one column shares the remainder.
                p_columnWidth = this.Width-p_textColumnWidth;
                    }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);    
            }
        }



        #endregion

        #region General Private Methods

        /// <summary>
        /// Sets cell fonts on every row and then resizes the list and its parent to fit all rows.
        /// It needs at least one row, because the height is taken from the first row's bounds; an
        /// empty list would throw inside the caller's try block.
        /// </summary>
        private void FontAndSizeTreatment()
        {
            foreach (ListViewItem row in lvwInventory.Items)
            {
                // New Font objects are assigned each time this runs, so the first cell always uses
                // the 9-point font.
                row.SubItems[0].Font = new Font("Tahoma", 9);

                // Value cells get the slightly smaller 8.75-point font. With two cells, the value
                // is at index 1; with three cells (the wizard layout), only index 2 is set here.
                if (row.SubItems.Count == 2)
                {
                    row.SubItems[1].Font = new Font("Tahoma", (float)8.75);
                }

                if (row.SubItems.Count == 3)
                {
                    row.SubItems[2].Font = new Font("Tahoma", (float)8.75);
                }
            }

            {
                Graphics g = this.CreateGraphics();
                g.MeasureString(lvwInventory.Font.Name, lvwInventory.Font);
                // The height is the first row's height times the row count plus 1.5. For example,
                // five rows of 17 pixels give 17 × 6.5 = 110.5, which is truncated to 110. The
                // parent is this control, since InitializeComponent adds the list to Controls; the
                // list is then matched to that height.
                lvwInventory.Parent.Height = (int)(lvwInventory.Items[0].Bounds.Height * (lvwInventory.Items.Count + 1.5));
                lvwInventory.Height        = lvwInventory.Parent.Height;
                g.Dispose();
            }
        }

        /// <summary>
        /// Formats a MAC string as six colon-separated pairs, for example "001122334455" becomes
        /// "00:11:22:33:44:55". It returns "--" when UIMethods.IsMACAddressValid rejects the input
        /// or when formatting throws.
        /// </summary>
        private string GetODUMacAddress(string p_MACAddress)
        {
            string macAddress = "--";
            try
            {
                if (UIMethods.IsMACAddressValid(p_MACAddress))
                {
                    // The six Substring calls need at least 12 characters. A shorter string that
                    // still passes the validity check would throw, be logged, and leave "--".
                    macAddress = p_MACAddress.Substring(0, 2) + ":" + p_MACAddress.Substring(2, 2) + ":" + p_MACAddress.Substring(4, 2) + ":" + p_MACAddress.Substring(6, 2) + ":" + p_MACAddress.Substring(8, 2) + ":" + p_MACAddress.Substring(10, 2);
                }
                return macAddress;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return macAddress;
        }

        /// <summary>
        /// Returns the fixed replacement product name for one specific IDU model, and an empty
        /// string otherwise. Callers treat an empty result as "look the name up in m_info instead".
        /// </summary>
        private void CheckAndReplaceIduProductName(string p_iduProductType, string p_iduHwRev, out string p_iduProductName)
        {
            p_iduProductName = string.Empty;

            // Null or empty input always gives an empty result, so the callers fall through to the
            // GetKey lookup.
            if (String.IsNullOrEmpty(p_iduProductType) ||
                String.IsNullOrEmpty(p_iduHwRev))
                return;

            // All three conditions must hold: the OEM name must match one particular value, and
            // both the product type and the HW revision must equal the replacement constants. All
            // comparisons are exact and case-sensitive.
            if (GlobalConsts.WmuxOEMName.Equals("Lanvoro") &&
                p_iduProductType.Equals(IDU_PRODUCT_TYPE_FOR_REPLACEMENT) &&
                p_iduHwRev.Equals(IDU_HW_REVISION_FOR_REPLACEMENT))
            {
                p_iduProductName = IDU_PRODUCT_NAME_FOR_REPLACEMENT;
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Builds the three-column wizard layout, with the IDU title column plus local and remote
        /// site columns. Steps run in order: classify the indoor sites, work out the product types,
        /// clear the rows, size and create the columns, add the rows, then fix fonts and height.
        /// Unlike the site layout, this one records nothing in m_inventoryItems, so Refresh has
        /// nothing to compare against after it.
        /// </summary>
        public bool InitWizardInventoryList()
        {
            try
            {
                string localNetworkConfigProductType = string.Empty;
                string remoteNetworkConfigProductType = string.Empty;
                string localNetworkConfigProductVersion = string.Empty;
                string remoteNetworkConfigProductVersion = string.Empty;
                string localNetworkConfigSoftwareVersion = string.Empty;
                string remoteNetworkConfigSoftwareVersion = string.Empty;
                int tempColumnWidth = 0;
                int columnWidth = 0;

                // Must run before InitProductType, which branches on the m_indoorSites value set
                // here.
                CheckIndoorSites();
                InitProductType(ref localNetworkConfigProductType, ref remoteNetworkConfigProductType);
                // Rows are cleared before the columns are rebuilt, so repeated calls do not stack
                // rows.
                if (lvwInventory.Items.Count > 0)
                {
                    lvwInventory.Items.Clear();
                }
                // tempColumnWidth receives the label-column width and columnWidth the width of
                // each site column.
                GetColumnSize(ref tempColumnWidth, ref columnWidth);
                
                // set the header
                ListViewMakeColumnHeaders(
                                      this.IDU, tempColumnWidth, HorizontalAlignment.Center,
                                      Link.LocalSiteReflector.Name, columnWidth, HorizontalAlignment.Center,
                                      Link.RemoteSiteReflector.Name, columnWidth, HorizontalAlignment.Center);

                // add the network configuration titles
                ListViewMakeRow(INVENTORY_PRODUCT_TYPE_TITLE, eInventoryItems.eiiIduProduct, localNetworkConfigProductType, remoteNetworkConfigProductType);

                // The version strings start empty, so any site whose IDU data is not read here
                // falls to "--" in the normalizing steps below.
                if (Link.LocalSiteReflector.IDUObj != null)
        {
                    localNetworkConfigProductVersion = Link.LocalSiteReflector.IDUObj.IDUHWRevision;
                    localNetworkConfigSoftwareVersion = Link.LocalSiteReflector.IDUObj.IDUSWRevision;
                    if (Link.RemoteSiteReflector.IDUObj != null)
                    {
                        remoteNetworkConfigProductVersion = Link.RemoteSiteReflector.IDUObj.IDUHWRevision;
                        remoteNetworkConfigSoftwareVersion = Link.RemoteSiteReflector.IDUObj.IDUSWRevision;
                    }
                }

                // As in InitHwSwVersions, an empty or WmuxUnknown revision is shown as "--".
                if (localNetworkConfigProductVersion.Equals(String.Empty) || localNetworkConfigProductVersion.Equals(GlobalConsts.WmuxUnknown))
                {
                    localNetworkConfigProductVersion = "--";
                }

                if (remoteNetworkConfigProductVersion.Equals(String.Empty) || remoteNetworkConfigProductVersion.Equals(GlobalConsts.WmuxUnknown))
                {
                    remoteNetworkConfigProductVersion = "--";
                }

                if (localNetworkConfigSoftwareVersion.Equals(String.Empty) || localNetworkConfigSoftwareVersion.Equals(GlobalConsts.WmuxUnknown))
                {
                    localNetworkConfigSoftwareVersion = "--";
                }

                if (remoteNetworkConfigSoftwareVersion.Equals(String.Empty) || remoteNetworkConfigSoftwareVersion.Equals(GlobalConsts.WmuxUnknown))
                {
                    remoteNetworkConfigSoftwareVersion = "--";
                }

                // For an indoor site, the HW cell joins the ODU and IDU hardware revisions with a
                // dot, for example "2.--". The SW cell shows the ODU software revision. A
                // non-indoor site shows its IDU revisions. Each of these branches reads ODUObj
                // directly, which the IsIndoor test behind m_indoorSites already required to be
                // non-null.
                switch (m_indoorSites)
                {
                    case GlobalConsts.eSites.esNone:
                        ListViewMakeRow(INVENTORY_HW_VERSION_TITLE, eInventoryItems.eiiIduHwRev, localNetworkConfigProductVersion, remoteNetworkConfigProductVersion);
                        ListViewMakeRow(INVENTORY_SW_VERSION_TITLE, eInventoryItems.eiiIduSwRev, localNetworkConfigSoftwareVersion, remoteNetworkConfigSoftwareVersion);
                        break;
                    case GlobalConsts.eSites.esLocal:
                        // Local indoor only: the local column uses the combined ODU.IDU hardware
                        // revision, and the remote column keeps the plain IDU revision.
                        ListViewMakeRow(INVENTORY_HW_VERSION_TITLE, eInventoryItems.eiiIduHwRev, (Link.LocalSiteReflector.ODUObj.ODUHWRevision + "." + localNetworkConfigProductVersion), remoteNetworkConfigProductVersion);
                        ListViewMakeRow(INVENTORY_SW_VERSION_TITLE, eInventoryItems.eiiIduSwRev, Link.LocalSiteReflector.ODUObj.ODUSWRevision, remoteNetworkConfigSoftwareVersion);
                        break;
                    case GlobalConsts.eSites.esRemote:
                        ListViewMakeRow(INVENTORY_HW_VERSION_TITLE, eInventoryItems.eiiIduHwRev, localNetworkConfigProductVersion, (Link.RemoteSiteReflector.ODUObj.ODUHWRevision + "." + remoteNetworkConfigProductVersion));
                        ListViewMakeRow(INVENTORY_SW_VERSION_TITLE, eInventoryItems.eiiIduSwRev, localNetworkConfigSoftwareVersion, Link.RemoteSiteReflector.ODUObj.ODUSWRevision);
                        break;
                    case GlobalConsts.eSites.esBoth:
                        ListViewMakeRow(INVENTORY_HW_VERSION_TITLE, eInventoryItems.eiiIduHwRev, (Link.LocalSiteReflector.ODUObj.ODUHWRevision + "." + localNetworkConfigProductVersion), (Link.RemoteSiteReflector.ODUObj.ODUHWRevision + "." + remoteNetworkConfigProductVersion));
                        ListViewMakeRow(INVENTORY_SW_VERSION_TITLE, eInventoryItems.eiiIduSwRev, Link.LocalSiteReflector.ODUObj.ODUSWRevision, Link.RemoteSiteReflector.ODUObj.ODUSWRevision);
                        break;

                }

                // Runs last so that fonts and height match the final row count.
                FontAndSizeTreatment();

                return true;
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Builds the two-column site layout for this control's device. It adds an ODU section (or
        /// only ODU rows for an indoor site), then an IDU section when the link type allows, then
        /// an SFP section when SFPSupported is true. Each tagged row's value is also stored in
        /// m_inventoryItems under the same key. Refresh later compares against those entries, and a
        /// key is never added twice because the dictionary is cleared first.
        /// </summary>
        public bool InitSiteInventoryList(GlobalConsts.eCommunityType p_community)
        {
            try
            {
                string localNetworkConfigProductVersion = string.Empty;
                string localNetworkConfigSoftwareVersion = string.Empty;
                string macAddress = string.Empty;
                string oduType;
                string iduType;
                string iduHwRev;
                string iduSwRev;
                string serialNumber;
                string sfpVendorName;
                string sfpVendorPn;
                string sfpVersion;
                int tempColumnWidth = 0;
                int columnWidth = 0;

                // With either data source missing, nothing is drawn and the existing rows stay as
                // they are.
                if (m_deviceReflectionObj == null || m_productID == null)
                {
                    return false;
                }

                // The dictionary is created lazily on first use and reused afterwards. Clearing it
                // keeps the Add calls below from hitting duplicate keys on a rebuild.
                if (m_inventoryItems == null)
                {
                    m_inventoryItems = new Dictionary<eInventoryItems, string>();
                }
                else
                {
                    m_inventoryItems.Clear();
                }

                // Both helpers assign their outputs even on failure, so every value passed to the
                // rows below is defined.
                InitProductsType(out oduType, out iduType, p_community);
                InitHwSwVersions(out localNetworkConfigProductVersion, out localNetworkConfigSoftwareVersion, out iduHwRev, out iduSwRev);

                // ODUObj is dereferenced without a null check here. If it is null, the exception
                // is caught below and the method returns false before any rows are cleared.
                macAddress = GetODUMacAddress(m_deviceReflectionObj.ODUObj.ODUMacAddress);

                if (lvwInventory.Items.Count > 0)
        {
                    lvwInventory.Items.Clear();
                }
                // Two columns: tempColumnWidth for the labels and columnWidth for the values.
                GetSiteColumnsSize(ref tempColumnWidth, ref columnWidth);

                ListViewMakeColumnHeaders(
                                      GlobalResource.frmCnfgMilRTTxt_ColumnHeader1, tempColumnWidth, HorizontalAlignment.Left,
                                      GlobalResource.frmCnfgMilRTTxt_ColumnHeader2, columnWidth, HorizontalAlignment.Center);

                // The two branches differ in three ways. The non-indoor branch adds ODU and IDU
                // section headers, shows the serial row on single-site-small links as well, and
                // lists the IDU rows separately. The indoor branch merges the IDU HW revision into
                // the ODU HW row instead.
                if ((!IsIndoor(p_community)))
                {
                    // initialize the outdoor inventory
                    ListViewMakeRow(this.ODU, eInventoryItems.eiiNone);

                    // Each row and its dictionary entry share a key and a value, so a later
                    // Refresh can match them one to one.
                    ListViewMakeRow(INVENTORY_PRODUCT_TYPE_TITLE, eInventoryItems.eiiOduProduct, oduType);
                    m_inventoryItems.Add(eInventoryItems.eiiOduProduct, oduType);

                    ListViewMakeRow(INVENTORY_HW_VERSION_TITLE, eInventoryItems.eiiOduHwRev, localNetworkConfigProductVersion);
                    m_inventoryItems.Add(eInventoryItems.eiiOduHwRev, localNetworkConfigProductVersion);

                    ListViewMakeRow(INVENTORY_SW_VERSION_TITLE, eInventoryItems.eiiOduSwRev, localNetworkConfigSoftwareVersion);
                    m_inventoryItems.Add(eInventoryItems.eiiOduSwRev, localNetworkConfigSoftwareVersion);

                    ListViewMakeRow(MAC_ADDRESS_TITLE, eInventoryItems.eiiOduMacAddr, macAddress);
                    m_inventoryItems.Add(eInventoryItems.eiiOduMacAddr, macAddress);

                    // Serial numbers are shown for large and small single-site links, and for
                    // medium ones only if the product supports serial numbers.
                    if ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteLarge) ||
                        (Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteSmall) ||
                        (Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteMedium && m_productID.SerialNumberSupported))
            {
                        ListViewMakeRow(SERIAL_NUM_TITLE, eInventoryItems.eiiOduSerial, m_deviceReflectionObj.ODUObj.ODUSerialNumber);
                        m_inventoryItems.Add(eInventoryItems.eiiOduSerial, m_deviceReflectionObj.ODUObj.ODUSerialNumber);
                    }

                    // The aggregate-capacity row appears only on large single-site links whose
                    // product reports HSS-over-Ethernet support. Refresh applies the same rule.
                    if ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteLarge) && (m_productID.HssOverTheEthernetSupported))
                    {
                        ListViewMakeRow(AGGREGATE_CAPACITY_TITLE, eInventoryItems.eiiOduAggregateCapacity, m_deviceReflectionObj.ODUObj.ODUAggregatedCapacity);
                        m_inventoryItems.Add(eInventoryItems.eiiOduAggregateCapacity, m_deviceReflectionObj.ODUObj.ODUAggregatedCapacity);
                    }

                    // The IDU section is skipped on single-site-small links, matching
                    // InitProductsType and InitHwSwVersions, which leave the IDU values empty
                    // there.
                    if (Link.LinkType != GlobalConsts.eProjectType.eptSingleSiteSmall)
                    {
                        // initialize the indoor inventory
                        ListViewMakeRow(this.IDU, eInventoryItems.eiiNone);
                        ListViewMakeRow(INVENTORY_PRODUCT_TYPE_TITLE, eInventoryItems.eiiIduProduct, iduType);
                        m_inventoryItems.Add(eInventoryItems.eiiIduProduct, iduType);
                        ListViewMakeRow(INVENTORY_HW_VERSION_TITLE, eInventoryItems.eiiIduHwRev, iduHwRev);
                        m_inventoryItems.Add(eInventoryItems.eiiIduHwRev, iduHwRev);
                        ListViewMakeRow(INVENTORY_SW_VERSION_TITLE, eInventoryItems.eiiIduSwRev, iduSwRev);
                        m_inventoryItems.Add(eInventoryItems.eiiIduSwRev, iduSwRev);

                        // Unlike the ODU serial rule above, the IDU serial row is never shown on
                        // single-site-small links. This branch is already limited to other link
                        // types.
                        if ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteLarge) ||
                            ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteMedium) && m_productID.SerialNumberSupported))
                        {
                            // A missing IDU object shows "--", the same value Refresh uses, so a
                            // refresh does not report a false change.
                            if (((CODUReflectionObj)m_deviceReflectionObj).IDUObj == null)
                            {
                                serialNumber = "--";
                    }
                    else
                    {
                                serialNumber = ((CODUReflectionObj)m_deviceReflectionObj).IDUObj.IDUSerialNumber;
                            }
                            ListViewMakeRow(SERIAL_NUM_TITLE, eInventoryItems.eiiIduSerial, serialNumber);
                            m_inventoryItems.Add(eInventoryItems.eiiIduSerial, serialNumber);
                    }
                }
                }
                else
                {
                    // initialize the outdoor inventory
                    ListViewMakeRow(INVENTORY_PRODUCT_TYPE_TITLE, eInventoryItems.eiiOduProduct, oduType);
                    m_inventoryItems.Add(eInventoryItems.eiiOduProduct, oduType);
                    // An indoor site shows both hardware revisions in one cell, for example "4.2".
                    // Refresh rebuilds the same combined string for its comparison.
                    ListViewMakeRow(INVENTORY_HW_VERSION_TITLE, eInventoryItems.eiiOduHwRev, localNetworkConfigProductVersion + "." + iduHwRev);
                    m_inventoryItems.Add(eInventoryItems.eiiOduHwRev, localNetworkConfigProductVersion + "." + iduHwRev);
                    ListViewMakeRow(INVENTORY_SW_VERSION_TITLE, eInventoryItems.eiiOduSwRev, localNetworkConfigSoftwareVersion);
                    m_inventoryItems.Add(eInventoryItems.eiiOduSwRev, localNetworkConfigSoftwareVersion);
                    ListViewMakeRow(MAC_ADDRESS_TITLE, eInventoryItems.eiiOduMacAddr, macAddress);
                    m_inventoryItems.Add(eInventoryItems.eiiOduMacAddr, macAddress);

                    // Single-site-small is left out of this serial rule, unlike the non-indoor
                    // branch.
                    if ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteLarge) ||
                        (Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteMedium && m_productID.SerialNumberSupported))
                    {
                        ListViewMakeRow(SERIAL_NUM_TITLE, eInventoryItems.eiiOduSerial, m_deviceReflectionObj.ODUObj.ODUSerialNumber);
                        m_inventoryItems.Add(eInventoryItems.eiiOduSerial, m_deviceReflectionObj.ODUObj.ODUSerialNumber);
                    }

                    if ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteLarge) && (m_productID.HssOverTheEthernetSupported))
                    {
                        ListViewMakeRow(AGGREGATE_CAPACITY_TITLE, eInventoryItems.eiiOduAggregateCapacity, m_deviceReflectionObj.ODUObj.ODUAggregatedCapacity);
                        m_inventoryItems.Add(eInventoryItems.eiiOduAggregateCapacity, m_deviceReflectionObj.ODUObj.ODUAggregatedCapacity);
                    }
                }

                // initialize the SFP inventory
                if (SFPSupported)
                {
                    // The SFP section is built from the device's SfpProperties. The three texts
                    // come back through out parameters from GlobalMethods.GetSfpParameters.
                    GlobalMethods.GetSfpParameters(((CODUReflectionObj)m_deviceReflectionObj).SfpProperties, out sfpVendorName, out sfpVendorPn, out sfpVersion);

                    // These SFP rows are added after the ODU and IDU rows. RefreshSfpData adds
                    // them the same way when they are missing, checking for the eiiSfpName key.
                    ListViewMakeRow(SFP, eInventoryItems.eiiNone);
                    ListViewMakeRow(SFP_VENDOR_NAME, eInventoryItems.eiiSfpName, sfpVendorName);
                    m_inventoryItems.Add(eInventoryItems.eiiSfpName, sfpVendorName);
                    ListViewMakeRow(SFP_VENDOR_PN, eInventoryItems.eiiSfpPn, sfpVendorPn);
                    m_inventoryItems.Add(eInventoryItems.eiiSfpPn, sfpVendorPn);
                    ListViewMakeRow(SFP_VERSION, eInventoryItems.eiiSfpVersion, sfpVersion);
                    m_inventoryItems.Add(eInventoryItems.eiiSfpVersion, sfpVersion);
                }
                // Always runs after the rows are added. At least the ODU product and HW rows exist
                // in both branches, so the first-row height used there is available.
                FontAndSizeTreatment();
                    return true;
                }
            catch (System.Exception ex)
                {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            return false;
                }
                
        /// <summary>
        /// Re-reads the device values, compares each with the entry InitSiteInventoryList stored in
        /// m_inventoryItems, and updates only entries that already exist. It redraws only when
        /// something changed. It writes into SubItems[1], so it fits the two-column site layout. If
        /// the dictionary was never created, the first ContainsKey throws, is logged, and the
        /// method returns false.
        /// </summary>
        public bool Refresh(GlobalConsts.eCommunityType p_community)
            {
            try
                {
                bool refreshChanged = false;
                string newIduType;
                string newOduType;
                string newOduHwRev;
                string newOduSwRev;
                string newIuhHwRev;
                string newIduSwRev;
                string macAddress = string.Empty;
                
                // Same guard as InitSiteInventoryList. When it fails, nothing is changed and false
                // is returned.
                if (m_deviceReflectionObj == null || m_productID == null)
                    {
                    return false;
                    }
                // Update setting information              
                InitProductsType(out newOduType, out newIduType, p_community);
                // newIuhHwRev is the IDU hardware revision. In the indoor case it is joined to the
                // ODU revision below, just as at build time.
                InitHwSwVersions(out newOduHwRev, out newOduSwRev, out newIuhHwRev, out newIduSwRev);
                                     
                // Get MAC Address
                macAddress = GetODUMacAddress(m_deviceReflectionObj.ODUObj.ODUMacAddress);

                // Refresh if necesary
                if (m_inventoryItems.ContainsKey(eInventoryItems.eiiOduProduct))
                {
                    // The comparison is by string value, so an unchanged reading leaves
                    // refreshChanged false and avoids a redraw.
                    if (!m_inventoryItems[eInventoryItems.eiiOduProduct].Equals(newOduType))
                    {
                        m_inventoryItems[eInventoryItems.eiiOduProduct] = newOduType;
                        refreshChanged = true;
                    }
                }

                // The HW row key is the same for both site kinds, but the stored text differs: a
                // plain ODU revision for non-indoor sites, and "ODU.IDU" for indoor ones. The
                // comparison must rebuild the matching form.
                if (!IsIndoor(p_community))
                {
                    if (m_inventoryItems.ContainsKey(eInventoryItems.eiiOduHwRev))
                    {
                        if (!m_inventoryItems[eInventoryItems.eiiOduHwRev].Equals(newOduHwRev))
                    {
                            m_inventoryItems[eInventoryItems.eiiOduHwRev] = newOduHwRev;
                        refreshChanged = true;
                    }
                }
                }
                else
                {
                    if (m_inventoryItems.ContainsKey(eInventoryItems.eiiOduHwRev))
                    {
                        // indoor
                        if (!m_inventoryItems[eInventoryItems.eiiOduHwRev].Equals(newOduHwRev + "." + newIuhHwRev))
                    {
                            m_inventoryItems[eInventoryItems.eiiOduHwRev] = newOduHwRev + "." + newIuhHwRev;
                        refreshChanged = true;
                    }
                }
                }

                if (m_inventoryItems.ContainsKey(eInventoryItems.eiiOduSwRev))
                {
                    if (!m_inventoryItems[eInventoryItems.eiiOduSwRev].Equals(newOduSwRev))
                    {
                        m_inventoryItems[eInventoryItems.eiiOduSwRev] = newOduSwRev;
                    refreshChanged = true;
                }
                }

                if (m_inventoryItems.ContainsKey(eInventoryItems.eiiOduMacAddr))
                {
                    if (!m_inventoryItems[eInventoryItems.eiiOduMacAddr].Equals(macAddress))
                    {
                        m_inventoryItems[eInventoryItems.eiiOduMacAddr] = macAddress;
                        refreshChanged = true;
                    }
                }

                // The serial check follows the build rule for large and medium link types. A
                // single-site-small serial entry, stored only by the non-indoor build branch, is
                // not re-checked here.
                if ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteLarge) ||
                   (Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteMedium && m_productID.SerialNumberSupported))
                {
                    if (m_inventoryItems.ContainsKey(eInventoryItems.eiiOduSerial))
                    {
                        if (!m_inventoryItems[eInventoryItems.eiiOduSerial].Equals(m_deviceReflectionObj.ODUObj.ODUSerialNumber))
                        {
                            m_inventoryItems[eInventoryItems.eiiOduSerial] = m_deviceReflectionObj.ODUObj.ODUSerialNumber;
                            refreshChanged = true;
                        }
                    }
                }

                if ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteLarge) && (m_productID.HssOverTheEthernetSupported))
                {
                    if (m_inventoryItems.ContainsKey(eInventoryItems.eiiOduAggregateCapacity))
                    {
                        if (!m_inventoryItems[eInventoryItems.eiiOduAggregateCapacity].Equals(m_deviceReflectionObj.ODUObj.ODUAggregatedCapacity))
                        {
                            m_inventoryItems[eInventoryItems.eiiOduAggregateCapacity] = m_deviceReflectionObj.ODUObj.ODUAggregatedCapacity;
                            refreshChanged = true;
                        }
                    }
                }
                                
                string tmpSerialNum;
                eInventoryItems item;

                // IDU entries are checked only on link types that can have them. On
                // single-site-small links the keys were never added.
                if (Link.LinkType != GlobalConsts.eProjectType.eptSingleSiteSmall)
                {
                    if (m_inventoryItems.ContainsKey(eInventoryItems.eiiIduProduct))
                    {
                    // A stored null product type is left as it is, which avoids calling Equals on
                    // null.
                    if (m_inventoryItems[eInventoryItems.eiiIduProduct] != null)
                    {
                        if (!m_inventoryItems[eInventoryItems.eiiIduProduct].Equals(newIduType))
                        {
                            m_inventoryItems[eInventoryItems.eiiIduProduct] = newIduType;
                            refreshChanged = true;
                        }
                    }  
                }
                    if (m_inventoryItems.ContainsKey(eInventoryItems.eiiIduHwRev))
                    {
                    if (!m_inventoryItems[eInventoryItems.eiiIduHwRev].Equals(newIuhHwRev))
                    {
                            m_inventoryItems[eInventoryItems.eiiIduHwRev] = newIuhHwRev;
                        refreshChanged = true;
                    }
                }
                    if (m_inventoryItems.ContainsKey(eInventoryItems.eiiIduSwRev))
                    {
                    if (!m_inventoryItems[eInventoryItems.eiiIduSwRev].Equals(newIduSwRev))
                    {
                            m_inventoryItems[eInventoryItems.eiiIduSwRev] = newIduSwRev;
                        refreshChanged = true;
                    }
                }

                    if ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteLarge) || ((Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteMedium) && m_productID.SerialNumberSupported))
                {
                    // Rebuilds the IDU serial value exactly as InitSiteInventoryList does, with
                    // "--" when no IDU object exists.
                    if (((CODUReflectionObj)m_deviceReflectionObj).IDUObj == null)
                    {
                        tmpSerialNum = "--";
                    }
                    else
                    {
                        tmpSerialNum = ((CODUReflectionObj)m_deviceReflectionObj).IDUObj.IDUSerialNumber;
                        }

                        if (m_inventoryItems.ContainsKey(eInventoryItems.eiiIduSerial))
                        {
                            if (!m_inventoryItems[eInventoryItems.eiiIduSerial].Equals(tmpSerialNum))
                        {
                                m_inventoryItems[eInventoryItems.eiiIduSerial] = tmpSerialNum;
                            refreshChanged = true;
                        }
                    }
                }

                }

                    // refresh SFP
                    if (RefreshSfpData())
                    {
                        // RefreshSfpData may also append SFP rows and keys that were not there at
                        // build time. Its true result forces the redraw below.
                        refreshChanged = true;
                    }

                    //refresh the display with the new data
                    if (refreshChanged)
                    {
                        // Every tagged row gets its value rewritten, not only the changed ones.
                        // Header rows tagged eiiNone, and tags with no dictionary entry, are
                        // skipped.
                        if (m_inventoryItems != null && m_inventoryItems.Count > 0)
                        {
                            foreach (ListViewItem row in lvwInventory.Items)
                            {
                                // Every row gets a tag in ListViewMakeRow, so this cast relies on
                                // all rows having been added through it.
                                item = (eInventoryItems)row.Tag;
                                if (item != eInventoryItems.eiiNone && m_inventoryItems.ContainsKey(item))
                                    row.SubItems[1].Text = m_inventoryItems[item];
                            }                            
                            FontAndSizeTreatment();
                        }
                    }
                    // Returns true on a successful pass whether or not anything changed. Callers
                    // cannot tell a redraw from a no-op by this value.
                    return true;
                }
            catch (System.Exception ex)
                {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
                return false;
                }

        #endregion

        #region Private Methods

        /// <summary>
        /// Brings the SFP entries up to date and reports whether anything changed. When SFP is not
        /// supported, it returns false and leaves any existing SFP rows as they are.
        /// </summary>
        private bool RefreshSfpData()
        {
            try
            {
                // The same check that gates the SFP section in InitSiteInventoryList, read again
                // here because support may have changed since the build.
                if (!SFPSupported)
                    return false;
                string newSfpVendorName;
                string newSfpVendorPn;
                string newSfpVersion;
                bool refreshChanged = false;
                                
                GlobalMethods.GetSfpParameters(((CODUReflectionObj)m_deviceReflectionObj).SfpProperties, out newSfpVendorName, out newSfpVendorPn, out newSfpVersion);

                // The eiiSfpName key stands for all three SFP entries, since they are always added
                // together. If it is missing, the header and three rows are appended at the end of
                // the list and their keys added, which counts as a change.
                if (!m_inventoryItems.ContainsKey(eInventoryItems.eiiSfpName))
                {
                    ListViewMakeRow(SFP, eInventoryItems.eiiNone);
                    ListViewMakeRow(SFP_VENDOR_NAME, eInventoryItems.eiiSfpName, newSfpVendorName);
                    m_inventoryItems.Add(eInventoryItems.eiiSfpName, newSfpVendorName);
                    ListViewMakeRow(SFP_VENDOR_PN, eInventoryItems.eiiSfpPn, newSfpVendorPn);
                    m_inventoryItems.Add(eInventoryItems.eiiSfpPn, newSfpVendorPn);
                    ListViewMakeRow(SFP_VERSION, eInventoryItems.eiiSfpVersion, newSfpVersion);
                    m_inventoryItems.Add(eInventoryItems.eiiSfpVersion, newSfpVersion);
                    refreshChanged = true;
                }
                else
                {
                    // Each SFP value is compared and replaced on its own, so one change is enough
                    // to trigger the redraw.
                    if (!m_inventoryItems[eInventoryItems.eiiSfpName].Equals(newSfpVendorName))
                    {
                        m_inventoryItems[eInventoryItems.eiiSfpName] = newSfpVendorName;
                        refreshChanged = true;
                    }
                    if (!m_inventoryItems[eInventoryItems.eiiSfpPn].Equals(newSfpVendorPn))
                    {
                        m_inventoryItems[eInventoryItems.eiiSfpPn] = newSfpVendorPn;
                        refreshChanged = true;
                    }
                    if (!m_inventoryItems[eInventoryItems.eiiSfpVersion].Equals(newSfpVersion))
                    {
                        m_inventoryItems[eInventoryItems.eiiSfpVersion] = newSfpVersion;
                        refreshChanged = true;
                    }
                }
                // False when all three values matched. True when rows were appended or any value
                // differed.
                return refreshChanged;
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }
        
        #endregion
        
        #region Wizard Properties

        /// <summary>
        /// True only when every condition holds: the link is not single-site-small, both data
        /// sources exist, the product reports its site features for its agent version, the SFP
        /// feature flag is set, and the device reports at least one SFP port.
        /// </summary>
        private bool SFPSupported
        {
            get
            {
                try
                {
                    // Checked first so that single-site-small links never reach the
                    // CODUReflectionObj cast below.
                    if (Link.LinkType == GlobalConsts.eProjectType.eptSingleSiteSmall)
                        return false;

                    // Filled through ref by SiteSupportedFeatures. Its SFP flag is read only if
                    // that call returns true, because the short-circuit || stops at the first
                    // failing condition.
                    CProductID.Features feat = new CProductID.Features();
                    // The conditions are evaluated left to right, so the null checks protect the
                    // product calls and the cast that follow them.
                    if (m_deviceReflectionObj == null || m_productID == null ||
                        (!m_productID.SiteSupportedFeatures(m_productID.AgentVersion, ref feat)) ||
                        (!feat.SFP) ||
                        (((CODUReflectionObj)m_deviceReflectionObj).NumOfSfpPorts <= 0))
                        return false;

                    return true;
                }
                catch (System.Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }

        #endregion

        #region Enums
        /// <summary>
        /// Keys shared by row tags and m_inventoryItems. They tie each displayed value cell to its
        /// stored text, so Refresh can find the row to update.
        /// </summary>
        private enum eInventoryItems
        {
            /// <summary>
            /// Marks section header rows. Refresh skips these, and they are never stored in the
            /// dictionary.
            /// </summary>
            eiiNone = 0,
            eiiOduProduct,
            eiiOduHwRev,
            eiiOduSwRev,
            eiiOduMacAddr,
            eiiOduSerial,
            eiiOduAggregateCapacity,
            eiiIduProduct,
            eiiIduHwRev,
            eiiIduSwRev,
            eiiIduSerial,
            eiiSfpName,
            eiiSfpPn,
            eiiSfpVersion
        }
        #endregion

        #region auto-generated code
        
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases designer components only on an explicit Dispose. The base class then
            // disposes the child controls, including lvwInventory.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// The only child control. InitializeComponent sets it to fill the control in Details view
        /// with scrolling turned off, which is why FontAndSizeTreatment resizes the parent to show
        /// every row.
        /// </summary>
        public System.Windows.Forms.ListView lvwInventory;

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvwInventory = new System.Windows.Forms.ListView();
            this.SuspendLayout();
            // 
            // lvwInventory
            // 
            this.lvwInventory.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvwInventory.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.lvwInventory.FullRowSelect = true;
            this.lvwInventory.GridLines = true;
            this.lvwInventory.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvwInventory.Location = new System.Drawing.Point(0, 0);
            this.lvwInventory.Name = "lvwInventory";
            this.lvwInventory.Scrollable = false;
            this.lvwInventory.Size = new System.Drawing.Size(440, 72);
            this.lvwInventory.TabIndex = 1;
            this.lvwInventory.UseCompatibleStateImageBehavior = false;
            this.lvwInventory.View = System.Windows.Forms.View.Details;
            // 
            // ctlInventory
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.Controls.Add(this.lvwInventory);
            this.Name = "ctlInventory";
            this.Size = new System.Drawing.Size(440, 72);
            this.ResumeLayout(false);

        }
        #endregion

        #endregion

    }
}
