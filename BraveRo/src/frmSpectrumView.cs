/*
 * Shows spectrum analysis results for a link as up to four ZedGraph panes, one for each pairing of
 * site (local or remote) and antenna (A or B). The constructor builds channel data for each site
 * and a disabled poll timer. Form1_Load creates the panes, restores layout from the registry,
 * subscribes to link events and raises the interrupts that start analysis and ask for the first
 * data. Spectrum data arrives through the site reflectors' DataUpdated events, which are re-posted
 * to the UI thread, folded into one CSpectrumData per site and handed to curves found by tag
 * strings built from enum names. m_panes mirrors which panes exist, and each toolbar site or
 * antenna item is kept in step with its twin in the menu. Closing asks whether to stop the
 * analysis, then saves the layout and unsubscribes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.IO;
using System.Text;
using System.Windows.Forms;

using WmuxCommonCS;
using ZedGraph;
using WmuxBusinessLogic;
using Link = WmuxBusinessLogic.Link; // ZedGraph has a Link class too

namespace BraveRo
{
    public partial class frmSpectrumView : FormEx
    {               
        #region Constants

        /// <summary>
        /// UpdateTimeStamp searches the X axis title for this text to tell whether a time stamp is
        /// already shown, so it must also appear in X_AXIS_TITLE_WITH_TIME_STAMP.
        /// </summary>
        private static readonly string TIME_STAMP = GlobalResource.frmSpectrumViewMsg_TimeStamp;
        private static readonly string X_AXIS_TITLE_WITHOUT_TIME_STAMP = GlobalResource.frmSpectrumViewMsg_XAxisTitle;
        
        /// <summary>
        /// UpdateTimeStamp treats the text between the first ':' in the title and the last ')' as
        /// the current time and replaces it. It relies on this exact layout: title, newline, "(",
        /// TIME_STAMP, " )".
        /// </summary>
        private static readonly string X_AXIS_TITLE_WITH_TIME_STAMP = X_AXIS_TITLE_WITHOUT_TIME_STAMP + Environment.NewLine +
                                                                      "(" + TIME_STAMP + " )";

        /// <summary>
        /// Two sites times two antennas. This matches the four ePanes members and is used as the
        /// initial capacity of m_panes.
        /// </summary>
        private const int MAX_NUM_OF_PANES = 4;
        /// <summary>
        /// Number of ZedGraph default context-menu items that must be present before the first four
        /// are relabelled by position in zedGraphControl1_ContextMenuBuilder.
        /// </summary>
        private const int DEFAULT_MENU_ITEMS_NUM = 4;
        /// <summary>
        /// X axis base tic used when the default center frequency is not a multiple of 5.
        /// CreateGraph compares against this exact value to pick the tighter -0.05 grace.
        /// </summary>
        private const double BASIC_TIC_2_4 = 2;
        /// <summary>
        /// The bandwidth values recognised by GetCbwArrayDouble. CBW_INDEX_10 and CBW_INDEX_20 are
        /// also reused by SetSize as a pixel offset and a pixel margin.
        /// </summary>
        private const int CBW_INDEX_5 = 5;
        private const int CBW_INDEX_10 = 10;
        private const int CBW_INDEX_20 = 20;
        private const int CBW_INDEX_40 = 40;
   
        // Y axis data
        public const double Y_BASE = -100;
        public const double Y_BARRED = -95;
        public const double Y_NOT_SCANNED = -95;
        public const double Y_ACS = -99;
        /// <summary>
        /// Starting Y axis maximum and the floor of m_yMax. CalcYAxisMax ignores any curve maximum
        /// that is not strictly between this value and 0.
        /// </summary>
        public const double Y_DEFAULT_MAX = -50;
        /// <summary>
        /// Headroom added above the highest point. For example, a highest point of -42 gives an
        /// axis maximum of -37.
        /// </summary>
        public const double Y_MAX_OFFSET = 5;
        public const double Y_AVG_WIDTH = 0.5;

        //placement of graph objects
        private const double TITLE_0 = 0;
        /// <summary>
        /// Pane-fraction positions for the antenna and site labels. Two visible labels sit at 0.25
        /// and 0.75, and a single one is centred at 0.5.
        /// </summary>
        private const double TITLE_25 = 0.25;
        private const double TITLE_50 = 0.5;
        private const double TITLE_75 = 0.75;

        /// <summary>
        /// Floor, in milliseconds, for the poll timer interval computed in the constructor.
        /// </summary>
        private const int    INTERVAL  = 5000;     //in milleseconds

        private const string REPORT_FILE_NAME        = "Spectrum View";
        private const string REPORT_FILE_EXTENSION   = "csv";
        /// <summary>
        /// The filter order matters: mnuSave_Click writes with ',' when FilterIndex is 1 (CSV) and
        /// with a tab otherwise.
        /// </summary>
        private const string REPORT_FILTER           = "CSV (Comma delimited) (*.csv)|*.csv|Text (Tab delimited) (*.txt)|*.txt";

        private const FormWindowState DEFUALT_FORM_WINDOW_STATE = FormWindowState.Normal;
        /// <summary>
        /// Width and height applied by the Restore Window Defaults menu handler.
        /// </summary>
        private const int DEFUALT_FORM_WIDTH = 800;
        private const int DEFUALT_FORM_HEIGHT = 600;
        private const bool SHOW_MAX = true;
        private const bool SHOW_AVG = true;
        private const bool SHOW_DFS = true;

        /// <summary>
        /// Last subkey of the layout path HKCU\SOFTWARE\&lt;m_LanmeraCompany&gt;\&lt;m_SeltaVelName
        /// without spaces&gt;\SpectrumView, used for both reading and writing.
        /// </summary>
        private const string REG_FORM_SUB_DIR = "SpectrumView";
        #endregion

        #region Local structs

        /// <summary>
        /// Container for site information used by the local class
        /// </summary>
        internal struct SSiteData
        {
            /// <summary>
            /// Channel frequency list from FrequencyManager. In high-resolution mode only
            /// CbwFreqList is filled, with the lower and upper edge, and the other lists stay null.
            /// SSiteData is a struct, so passing it copies the fields, but the lists inside stay
            /// shared references.
            /// </summary>
            internal List<double> FreqList;
            internal List<double> CbwFreqList;
            internal List<double> AcsFreqList;
            internal SortedList<int, bool> AdminStateList;
            /// <summary>
            /// Last received RX power for each antenna. The DataUpdated handlers refresh these, and
            /// BuildSiteData carries them over on a rebuild, so a channel change does not reset
            /// them.
            /// </summary>
            internal double RssAntA;
            internal double RssAntB;
            internal bool IsValid;
            /// <summary>
            /// True when the site's community equals its reflector's MasterCommunityType. In
            /// standard resolution this decides whether one site's data is used to update the other
            /// site's DFS bars.
            /// </summary>
            internal bool IsMaster;
        }

        #endregion

        #region Local Enums
        /// <summary>
        /// Bars titles - the order of the bars in the legend
        /// </summary>
        enum eBars
        {
            /// <summary>
            /// In this file these members are used only through ToString(), as curve tags looked up
            /// with CurveList.IndexOfTag. Renaming a member changes the tag. Curve order comes from
            /// the call order in AddBars, not from these numbers.
            /// </summary>
            eCbwBar1 = 1,
            eCbwBar2 = 2,
            eBarredBar = 3,
            eNotScannedBar = 4,
            eAcsBar = 5,
            eMaxBar = 6,
            eChannelBar = 7,
            eRadarBar= 8,
            eDfsAvailable = 9,
            eAverageBar= 10
        }
        
        /// <summary>
        /// Panes order
        /// </summary>
        enum ePanes
        {
            /// <summary>
            /// The numeric values double as insertion indexes into PaneList in the site and antenna
            /// click handlers. The members are also stored in menu item Tags and, as strings, in
            /// pane Tags, so the order must stay local A, local B, remote A, remote B.
            /// </summary>
            eLocalAntA = 0,
            eLocalAntB = 1,
            eRemoteAntA = 2,
            eRemoteAntB = 3
        }

        /// <summary>
        /// Tags of the TextObj labels: four site and antenna labels in the master pane's
        /// GraphObjList, plus the per-pane "No Data" text. They are fetched with the GraphObjList
        /// string indexer.
        /// </summary>
        enum eGraphObjects
        {
            eAntennaA = 0,
            eAntennaB = 1, 
            eLocal = 2,
            eRemote = 3,
            eEmptyText = 4
        }

        /// <summary>
        /// The User variants change only m_isShowCurrentChannel and the App variants change only
        /// m_isCurrentChannelEnabled. The current-channel bar is drawn only while both are true.
        /// </summary>
        enum eCbwVisibility
        {
            eShowUser = 0,
            eShowApp = 1,
            eHideUser = 2,
            eHideApp = 3
        }
        #endregion
        
        #region Data Members
        // identify panes that should be visible on View menu selection
        private bool m_isShowAvg = false;
        /// <summary>
        /// Restored from the registry only while the DFS menu item is enabled, and saved back on
        /// close.
        /// </summary>
        private bool m_isShowDFSInfo = false;
        private bool m_isShowMax = false;
        private bool m_isShowCurrentChannel = true;    // if the user wants to hide it, otherwise it will be displayed in all graphs - unless the next condition is not met
        private bool m_isCurrentChannelEnabled = true; // if the link disconnects or if the application doesn't support LM, we disable CBW showing.

        /// <summary>
        /// Which pane kinds are currently in m_masterPane.PaneList. Every insert or remove in the
        /// click handlers updates both, and the handlers test this list to decide whether a pane
        /// must be created or removed.
        /// </summary>
        private List<ePanes> m_panes;
        /// <summary>
        /// Set in InitMasterPane to zedGraphControl1.MasterPane; Form1_Load stops early if it is
        /// null.
        /// </summary>
        private MasterPane m_masterPane;

        /// <summary>
        /// Starts at the user's Personal folder and is replaced by the directory of each saved
        /// report, so the next save dialog opens there.
        /// </summary>
        private string m_initialSaveDirectory = "";

        // identify panes that should not be created due to user input
        private bool m_localOff = false;
        /// <summary>
        /// Set on load when a site is unavailable and toggled by the site items. A true value makes
        /// the antenna handlers insert panes only for the other site.
        /// </summary>
        private bool m_remoteOff = false;
        private bool m_antAOff = false;
        private bool m_antBOff = false;

        /// <summary>
        /// One object per site accumulates parsed samples. UpdateBars gives their point lists to
        /// the curves. The local object also supplies the not-scanned points and, via
        /// UpdateCurrentChannelVisibility, the CBW points for every pane.
        /// </summary>
        private CSpectrumData m_spectrumLocalDataObj;
        private CSpectrumData m_spectrumRemoteDataObj;

        /// <summary>
        /// Built in the constructor and rebuilt by FrequencyManager_ChannelsDataUpdated, with the
        /// RSS values preserved.
        /// </summary>
        private SSiteData m_localSiteData;
        private SSiteData m_remoteSiteData;
        
        /// <summary>
        /// Created disabled. It is enabled when analysis starts, after a link-off event, or when
        /// local data arrives while Start is enabled and the link is connected. AddHandlers
        /// attaches its Tick handler.
        /// </summary>
        private Timer m_timer;
        private readonly bool m_startEnabled; // Should be enabled by the application according to the Security rules
        /// <summary>
        /// Highest Y value among all panes, recomputed by FixAllYAxisMax. The zoom handler resets
        /// every Y axis maximum to this value.
        /// </summary>
        private double m_yMax;
        /// <summary>
        /// Set after a successful restart. The next tick while connected skips one data request and
        /// clears the flag.
        /// </summary>
        private bool m_restarted;

        /// <summary>
        /// First folder name under HKCU\SOFTWARE for the layout keys. m_SeltaVelName, with its
        /// spaces removed, is the second, and it also prefixes the help menu text.
        /// </summary>
        private string m_LanmeraCompany;
        private string m_SeltaVelName;
        
        /// <summary>
        /// Stays 0 unless Form1_Load finds a start frequency that is not a multiple of 5.
        /// CreateGraph also reads it to choose the X grace, and ClearGraph resets each pane's tic
        /// to 0.
        /// </summary>
        private double m_baseTicForXAxis = 0;
        /// <summary>
        /// Used as the X major step, as the basis of the cluster bar width and as the divisor in
        /// the constructor's sample count.
        /// </summary>
        private double m_freqResolution;

        /// <summary>
        /// High resolution drops the ACS, DFS, radar and barred bars, takes the CBW range from the
        /// current air frequency and skips the FrequencyManager subscription.
        /// </summary>
        private bool m_isHighResolution;
        /// <summary>
        /// Confirmation texts chosen in the constructor; the start text depends on the resolution
        /// mode.
        /// </summary>
        private readonly string START_SPECTRUM;
        private readonly string CLOSE_SPECTRUM;
        private readonly string REPORT_TITLE;
        #endregion

        #region Public members

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="p_enableStart">Disable execution of commands that require permissions for increase spectrum analysis privilege</param>
        /// /// <param name="p_LanmeraCompany"></param>
        /// /// <param name="p_SeltaVelName"></param>
        public frmSpectrumView(bool p_enableStart, string p_LanmeraCompany, string p_SeltaVelName)
        {
            // Runs before the Tag assignments below, which replace the designer's string Tags on
            // the site and antenna items with ePanes values.
            this.InitializeComponent();

            UIMethods.ApplyCultureToForm(this);
           
            // Stays 0 for an unavailable site, so that site does not lengthen the timer interval.
            int numSamplesLocal = 0;
            int numSamplesRemote = 0;
            m_panes = new List<ePanes>(MAX_NUM_OF_PANES);
            m_spectrumLocalDataObj = new CSpectrumData();
            m_spectrumRemoteDataObj = new CSpectrumData();

            m_localSiteData = new SSiteData();
            m_remoteSiteData = new SSiteData();

            m_startEnabled = p_enableStart;
            m_yMax = Y_DEFAULT_MAX;

            m_LanmeraCompany = p_LanmeraCompany;
            m_SeltaVelName = p_SeltaVelName;

            // The click handlers cast these Tags back to ePanes. Antenna items carry eLocalAntA or
            // eLocalAntB, and site items carry the antenna A pane of their site, which is how a
            // handler tells which item it got.
            tlsAntennaA.Tag = ePanes.eLocalAntA;
            mnuAntennaA.Tag = ePanes.eLocalAntA;

            tlsAntennaB.Tag = ePanes.eLocalAntB;
            mnuAntennaB.Tag = ePanes.eLocalAntB;

            tlsSiteLocal.Tag = ePanes.eLocalAntA;
            mnuSiteLocal.Tag = ePanes.eLocalAntA;

            tlsSiteRemote.Tag = ePanes.eRemoteAntA;
            mnuSiteRemote.Tag = ePanes.eRemoteAntA;

            // Read from the device first; high-resolution mode overrides it just below.
            m_freqResolution = Link.LocalSiteReflector.AirFrequencyResolution;
            m_isHighResolution = Link.LocalProductId.IsHighResolution;
            
            //In case of high resolution we clacultes only the cbw bar and this is why we changed the message
            if (m_isHighResolution == true)
            {
                m_freqResolution = 5; // In order to prevent any 0 value in the interval calc leaving the resolution at the previuos calculated value                
                START_SPECTRUM = GlobalResource.frmSpectrumViewMsg_LinkWillDropHr + "\n" + GlobalResource.genMsg_IF_CONTINUE;
            }
            else
            {
                START_SPECTRUM = GlobalResource.frmSpectrumViewMsg_LinkWillDrop + "\n" + GlobalResource.genMsg_IF_CONTINUE;
            }
            
            CLOSE_SPECTRUM = GlobalResource.frmSpectrumViewMsg_StopSpectrum + "\n" + GlobalResource.genMsg_IF_CONTINUE;
            REPORT_TITLE = GlobalResource.frmSpectrumViewMsg_SaveReport;

             if (LocalAvailable)
            {
                // The builder depends on the mode: the high-resolution builder fills only the CBW
                // edges taken from the current air frequency.
                m_localSiteData = m_isHighResolution ? BuildSiteDataHR(GlobalConsts.eCommunityType.ELeft) : BuildSiteData(GlobalConsts.eCommunityType.ELeft);
                // Integer sample count across the air frequency span. For example, min 5700, max
                // 5900 and resolution 5 give 200 / 5 + 1 = 41.
                numSamplesLocal = (Link.LocalSiteReflector.AirMaxfreq - Link.LocalSiteReflector.AirMinfreq) / (int)m_freqResolution + 1;
            }
            if (RemoteAvailable)
            {
                m_remoteSiteData = m_isHighResolution ? BuildSiteDataHR(GlobalConsts.eCommunityType.ERight) : BuildSiteData(GlobalConsts.eCommunityType.ERight);
                numSamplesRemote = (Link.RemoteSiteReflector.AirMaxfreq - Link.RemoteSiteReflector.AirMinfreq) / (int)m_freqResolution + 1;
            }
            
            // For example, 41 samples give (41 + 1 + 2) * 300 = 13200 ms. With no site available,
            // (0 + 3) * 300 = 900 ms, which the next line raises to the 5000 ms floor.
            int interval = ((Math.Max(numSamplesLocal, numSamplesRemote) + 1) + 2) * 300;
            // Kept disabled until analysis is started or local data shows it has begun.
            m_timer = new Timer{Interval = interval < INTERVAL ? INTERVAL : interval, Enabled = false};				     
            m_initialSaveDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

            // Init the Help menu in the Manager level
            InitHelpMenu();  

            // Remove the sync loss button if current product doesn't support it
            if (!Link.LocalProductId.OduSyncLossSupported) 
            {             
                // Only the toolbar has a Timeout item, so removing it here hides the feature
                // completely.
                toolStripMain.Items.Remove(tlsTimeout);
            }
        }		                                                                                    

        #endregion               
 
        #region Events

        /// <summary>
        /// Form initialization
        /// </summary>
        private void Form1_Load(object sender, EventArgs e)
        {            
            // Clears any old panes and adds the four site and antenna labels. CreateGraph and
            // SetSiteName look those labels up, so this must run first.
            InitMasterPane();
            
            if (m_masterPane == null)
            {
                // Leaving here skips handler subscription and the start interrupts, so the form
                // stays inert.
                return ;
            }

            // In standard resolution the DFS item is disabled whenever a FrequencyManager exists
            // and is not in hot standby. zedGraphControl1_ContextMenuBuilder applies the same test
            // to its DFS item.
            if(m_isHighResolution == false)
            {
                if (Link.FrequencyManager != null && Link.FrequencyManager.State != CFrequencyManager.eStates.EHotStandby)
                {
                    mnuShowDfs.Enabled = false;

                    // If manual frequency set is used for channel init and 
                    // the Center Frequency is not % 5, base tic of 2 should be used for X axis.
                    int[] cent = Link.FrequencyManager.GetDefaultFrequenciesValues(GlobalConsts.eCommunityType.ELeft);
                    // For example, a default center of 5742 gives 5742 % 5 = 2, so the fixed tic
                    // of 2 is used. Any nonzero remainder selects that same tic.
                    if (cent != null && (cent[0] % 5) != 0)
                    {
                        m_baseTicForXAxis = BASIC_TIC_2_4;
                    }
                }
            }
            else
            {
                // Here the tic is the remainder itself: 5742 gives 2, which equals BASIC_TIC_2_4
                // and so gets the -0.05 grace. Remainders 1, 3 and 4 get -0.025 / -0.015 in
                // CreateGraph.
                if ((Link.LocalSiteReflector.AirMinfreq % 5) != 0)
                {
                    m_baseTicForXAxis = Link.LocalSiteReflector.AirMinfreq % 5;
                }
            }

            // Must follow the DFS enable decision, because the saved showdfs flag is applied only
            // while that item is enabled. Must precede CreateGraph, which reads the show flags for
            // initial curve visibility.
            GetLayoutFromRegistry();

            if (m_startEnabled == false)
            {
                DisableActions();
            }
            else
            {
                EnableActions(false);
            }

            // Both local antenna panes are added at first. The local B pane is removed further
            // down if antenna B ends up off everywhere.
            if (LocalAvailable)
            {
                m_masterPane.Add(CreateGraph(ePanes.eLocalAntA));
                m_panes.Add(ePanes.eLocalAntA);
                mnuSiteLocal.Checked = true;
                mnuAntennaA.Checked  = true;
                tlsSiteLocal.Checked = true;
                tlsAntennaA.Checked = true;

                m_masterPane.Add(CreateGraph(ePanes.eLocalAntB));
                m_panes.Add(ePanes.eLocalAntB);
                mnuAntennaB.Checked = true;
                tlsAntennaB.Checked = true;

                // Only eTwoAntennas counts here. AntennaBEnabled also accepts eBoth.
                m_antBOff = !AntennaBEnabledOnLoad(true);
            }
            else
            {
                m_localOff = true;
                m_antBOff = true;
            }

            if (RemoteAvailable)
            {
                m_masterPane.Add(CreateGraph(ePanes.eRemoteAntA));
                m_panes.Add(ePanes.eRemoteAntA);
                mnuAntennaA.Checked = true;
                tlsAntennaA.Checked = true;
                mnuSiteRemote.Checked = true;
                tlsSiteRemote.Checked = true;

                // The remote B pane is added when the remote site has two antennas or local
                // antenna B is still on. Adding it clears m_antBOff, so the local B pane survives
                // the removal below. Example: local single and remote dual keeps both B panes.
                if (AntennaBEnabledOnLoad(false) || !m_antBOff)
                {
                    m_masterPane.Add(CreateGraph(ePanes.eRemoteAntB));
                    m_panes.Add(ePanes.eRemoteAntB);
                    mnuAntennaB.Checked = true;
                    tlsAntennaB.Checked = true;
                    m_antBOff = false;
                }
                else
                {
                    mnuAntennaB.Checked = false;
                    tlsAntennaB.Checked = false;
                }
            }
            else
            {
                m_remoteOff = true;
            }

            // Drops the local B pane only when the local site is shown and antenna B is off for
            // every site.
            if ((!m_localOff && m_antBOff) == true)
            {
                m_masterPane.PaneList.RemoveAt(m_masterPane.PaneList.IndexOfTag(ePanes.eLocalAntB.ToString()));
                m_panes.Remove(ePanes.eLocalAntB);
            }

            // Runs after the panes exist, because it writes the label text objects and the site
            // item texts.
            SetSiteName(GlobalConsts.eCommunityType.ELeft);
            SetSiteName(GlobalConsts.eCommunityType.ERight);
            
            using (Graphics g = zedGraphControl1.CreateGraphics())
            {
                // With both sites and both antennas, SquareColPreferred gives a 2x2 grid. One
                // antenna gives a single column with one pane per site, and one site gives a
                // single row with one pane per antenna.
                if (m_antBOff)
                    m_masterPane.SetLayout(g, PaneLayout.SingleColumn);
                else if (m_remoteOff || m_localOff)
                    m_masterPane.SetLayout(g, PaneLayout.SingleRow);
                else
                    m_masterPane.SetLayout(g, PaneLayout.SquareColPreferred);

                m_masterPane.IsCommonScaleFactor = true;
            }

            // The zoom handler added below pins the Y range, so zooming and the scroll bar act
            // only along X.
            zedGraphControl1.IsAutoScrollRange = true;
            zedGraphControl1.IsShowHScrollBar = true;
            zedGraphControl1.IsSynchronizeXAxes = true;
            zedGraphControl1.ZoomEvent += new ZedGraphControl.ZoomEventHandler(zedGraphControl1_ZoomEvent);
            zedGraphControl1.ContextMenuBuilder += new ZedGraphControl.ContextMenuBuilderEventHandler(zedGraphControl1_ContextMenuBuilder);
            // ShowBarLabels depends on each curve's IsVisible, which CreateGraph set from the
            // restored flags, so it must follow pane creation.
            ShowBarLabels();
            InitMenus();
            ShowAntennaAndSiteLabels();
            SetSize();
            zedGraphControl1.AxisChange();
            zedGraphControl1.Invalidate();           
            // Subscribed only after all panes exist, because the handlers index into
            // m_masterPane.PaneList.
            AddHandlers();

            if (LocalAvailable)
            {
                // Starts analysis and requests the first data for each available site; the results
                // return through the reflectors' DataUpdated events.
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.EBLInterrupt_StartSpectrumAnalysis, 
                                                  null, GlobalConsts.eCommunityType.ELeft);
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.EBLInterrupt_GetSpectrumData,
                                                  null, GlobalConsts.eCommunityType.ELeft);
            }
            if (RemoteAvailable)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.EBLInterrupt_StartSpectrumAnalysis,
                                                  null, GlobalConsts.eCommunityType.ERight);
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.EBLInterrupt_GetSpectrumData,
                                                  null, GlobalConsts.eCommunityType.ERight);
            }
        }

        /// <summary>
        /// Disable activities specified by eSpectrumAnalysisEnable in NETSEC file
        /// </summary>
        private void DisableActions()
        {
            // Mirrors EnableActions but turns all three commands off. It is used when the user may
            // not start analysis.
            tlsStart.Enabled = false;
            tlsStop.Enabled = false;
            tlsRestart.Enabled = false;

            mnuStart.Enabled = false;
            mnuStop.Enabled = false;
            mnuRestart.Enabled = false;
        }

        /// <summary>
        /// Resize/Move
        /// </summary>
        private void Form1_Resize(object sender, EventArgs e)
        {
            SetSize();
        }

        /// <summary>
        /// Checks/Unchecks a chain/site menu/tool item, notifies graph update
        /// </summary>
        /// <param name="sender">chain menu/tool item</param>
        private void tlsChain_Click(object sender, EventArgs e)
        {
            // Shared by the toolbar and menu antenna items. The Tag says whether antenna A
            // (eLocalAntA) or antenna B (eLocalAntB) was clicked.
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem == null)
            {
                return;
            }           

            // Detected from the designer name prefix "mnu". It decides which twin item gets its
            // Checked state copied, so renaming the items breaks the syncing.
            bool fromMenu = false;
            ePanes antLocation = (ePanes)menuItem.Tag;
            ePanes antLocationRemote;

            // Maps the clicked antenna to the remote pane for the same antenna.
            if (antLocation == ePanes.eLocalAntA)
            {
                antLocationRemote = ePanes.eRemoteAntA;
            }
            else
            {
                antLocationRemote = ePanes.eRemoteAntB;
            }

            GraphPane paneAdd = null;
            bool isOkToProceed = false;

            // When the local site is off its two panes are absent, so a remote pane's enum index
            // minus 2 is its list position. For example, eRemoteAntB (3) goes to index 1, after
            // remote A at index 0.
            int diff = 2;

            if (menuItem.Name.StartsWith("mnu"))
            {
                fromMenu = true;
            }
            // With CheckOnClick, Checked already holds the new state when Click fires, so true
            // means the antenna was just turned on.
            if (menuItem.Checked)
            {
                // The pane already exists, so only the labels and layout are refreshed below.
                if (m_panes.Contains(antLocation))
                {
                    isOkToProceed = true;
                }
                else
                {
                    using (Graphics g = zedGraphControl1.CreateGraphics())
                    {
                        // Both sites shown: each pane is inserted at its enum index. Re-adding
                        // antenna B inserts at 1, then at 3, restoring local A, local B, remote A,
                        // remote B.
                        if ((!m_localOff) && (!m_remoteOff))
                        {
                            paneAdd = CreateGraph(antLocation);
                            m_masterPane.PaneList.Insert((int)antLocation, paneAdd);
                            m_panes.Add(antLocation);

                            paneAdd = CreateGraph(antLocationRemote);
                            m_masterPane.PaneList.Insert((int)antLocationRemote, paneAdd);
                            m_panes.Add(antLocationRemote);
                            
                            m_masterPane.SetLayout(g, PaneLayout.SquareColPreferred);
                            isOkToProceed = true;
                        }
                        else if (m_localOff)
                        {
                               // Only the remote pane is created, because the local site is
                               // switched off.
                               paneAdd = CreateGraph(antLocationRemote);
                               m_masterPane.PaneList.Insert((int)antLocationRemote - diff, paneAdd);
                               m_panes.Add(antLocationRemote);

                               m_masterPane.SetLayout(g, PaneLayout.SingleRow);
                               isOkToProceed = true;
                        }
                        else if (m_remoteOff)
                        {
                            // Only the local pane is created, because the remote site is switched
                            // off.
                            paneAdd = CreateGraph(antLocation);
                            m_masterPane.PaneList.Insert((int)antLocation, paneAdd);

                            m_panes.Add(antLocation);
                            
                            m_masterPane.SetLayout(g, PaneLayout.SingleRow);
                            isOkToProceed = true;
                        }
                    }
                }
            }
            else
            {
                using (Graphics g = zedGraphControl1.CreateGraphics())
                {
                    // Turning an antenna off removes its remote pane, then its local pane, leaving
                    // one antenna column with a pane per site.
                    if ((m_panes.Contains(antLocation)) || (m_panes.Contains(antLocationRemote)))
                    {
                        if (m_panes.Contains(antLocationRemote))
                        {
                            m_masterPane.PaneList.RemoveAt(m_masterPane.PaneList.IndexOfTag(antLocationRemote.ToString()));                        
                            m_panes.Remove(antLocationRemote);
                        }
                        if (m_panes.Contains(antLocation))
                        {
                            m_masterPane.PaneList.RemoveAt(m_masterPane.PaneList.IndexOfTag(antLocation.ToString()));
                            m_panes.Remove(antLocation);                        
                        }

                        m_masterPane.SetLayout(g, PaneLayout.SingleColumn);
                        isOkToProceed = true;                    
                    }
                }
            }

            // While one antenna is off, the other antenna's items are disabled so both cannot be
            // off together. The twin item of the clicked one receives the same Checked state.
            if (isOkToProceed)
            {
                if (antLocation == ePanes.eLocalAntA)
                {
                    tlsAntennaB.Enabled = menuItem.Checked;
                    mnuAntennaB.Enabled = menuItem.Checked;
                    m_antAOff = !menuItem.Checked;

                    if (fromMenu)
                    {
                        tlsAntennaA.Checked = !m_antAOff;
                    }                        
                    else
                    {
                        mnuAntennaA.Checked = !m_antAOff;
                    }
                }
                else
                {
                    tlsAntennaA.Enabled = menuItem.Checked;
                    mnuAntennaA.Enabled = menuItem.Checked;
                    m_antBOff = !menuItem.Checked;
                   
                    if (fromMenu)
                    {
                        tlsAntennaB.Checked = !m_antBOff;
                    }                        
                    else
                    {
                        mnuAntennaB.Checked = !m_antBOff;
                    }
                }
                
                // Labels, size and axes must be recomputed after any pane insert or remove.
                ShowBarLabels();
                ShowAntennaAndSiteLabels();
                SetSize();
                zedGraphControl1.AxisChange();
                zedGraphControl1.Refresh();
            }
        }

        /// <summary>
        /// Checks/UnChecks a chain/site menu/tool item, notifies graph update
        /// </summary>
        /// <param name="sender">chain menu/tool item</param>
        private void tlsSite_Click(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem == null)
            {
                return;
            }           

            // panel is the site's antenna A pane and location is that site's antenna B pane.
            ePanes panel = (ePanes)menuItem.Tag;
            ePanes location;
            bool fromMenu = false;
            bool isOkToProceed = false;
            int diff;

            if (((ePanes)menuItem.Tag) == ePanes.eLocalAntA)
            {
                location = ePanes.eLocalAntB;
                // Used when antenna A is off and only B panes exist: local B (1) minus 1 gives
                // position 0, and remote B (3) minus 2 gives position 1.
                diff = 1;
            }
            else
            {
                location = ePanes.eRemoteAntB;
                diff = 2;
            }

            if (menuItem.Name.StartsWith("mnu"))
            {
                fromMenu = true;
            }

            if (menuItem.Checked)
            {
                if (m_panes.Contains(panel))
                {
                    isOkToProceed = true;
                }
                else
                {
                    using (Graphics g = zedGraphControl1.CreateGraphics())
                    {
                        // Both antennas on: the site's A and B panes go back at their enum
                        // indexes.
                        if ((!m_antAOff) && (!m_antBOff))
                        {
                            m_masterPane.PaneList.Insert((int)panel, CreateGraph(panel));
                            m_panes.Add(panel);
                            m_masterPane.PaneList.Insert((int)location, CreateGraph(location));
                            m_panes.Add(location);
                            m_masterPane.SetLayout(g, PaneLayout.SquareColPreferred);
                            isOkToProceed = true;
                        }
                        else if (m_antAOff)
                        {
                            m_masterPane.PaneList.Insert((int)location - diff, CreateGraph(location));
                            m_panes.Add(location);
                            m_masterPane.SetLayout(g, PaneLayout.SingleColumn);
                            isOkToProceed = true;
                        }
                        else if (m_antBOff)
                        {
                            // Antenna B off: local A goes to index 0 and remote A (2) goes to
                            // index 1, after the local pane.
                            if (panel ==  ePanes.eLocalAntA)
                                m_masterPane.PaneList.Insert((int)panel, CreateGraph(panel));
                            else
                                m_masterPane.PaneList.Insert((int)panel - 1, CreateGraph(panel));
                            m_panes.Add(panel);
                            m_masterPane.SetLayout(g, PaneLayout.SingleColumn);
                            isOkToProceed = true;
                        }
                    }
                }
            }
            else
            {
                // Turning a site off removes both of its panes, leaving one site row with a pane
                // per antenna.
                using (Graphics g = zedGraphControl1.CreateGraphics())
                {
                    if ((m_panes.Contains(panel)) || (m_panes.Contains(location)))
                    {
                        if (m_panes.Contains(location))
                        {
                            m_masterPane.PaneList.RemoveAt(m_masterPane.PaneList.IndexOfTag(location.ToString()));
                            m_panes.Remove(location);
                        }
                        if (m_panes.Contains(panel))
                        {
                            m_masterPane.PaneList.RemoveAt(m_masterPane.PaneList.IndexOfTag(panel.ToString()));
                            m_panes.Remove(panel);
                        }
                        m_masterPane.SetLayout(g, PaneLayout.SingleRow);
                        isOkToProceed = true;
                    }
                }
            }

            // While one site is off, the other site's items are disabled so both sites cannot be
            // off together. The twin item is synced.
            if (isOkToProceed)
            {
                if (panel == ePanes.eLocalAntA)
                {
                    tlsSiteRemote.Enabled = menuItem.Checked;
                    mnuSiteRemote.Enabled = menuItem.Checked;
                    m_localOff = !menuItem.Checked;
                    if (fromMenu)
                    {
                        tlsSiteLocal.Checked = !m_localOff;
                    }                        
                    else
                    {
                        mnuSiteLocal.Checked = !m_localOff;
                    }
                }
                else
                {
                    tlsSiteLocal.Enabled = menuItem.Checked;
                    mnuSiteLocal.Enabled = menuItem.Checked;
                    m_remoteOff = !menuItem.Checked;
                    if (fromMenu)
                    {
                        tlsSiteRemote.Checked = !m_remoteOff;
                    }                        
                    else
                    {
                        mnuSiteRemote.Checked = !m_remoteOff;
                    }
                }
                
                ShowBarLabels();
                ShowAntennaAndSiteLabels();
                SetSize();
                zedGraphControl1.AxisChange();
                zedGraphControl1.Refresh();
            }
        }

        /// <summary>
        /// Close btn
        /// </summary>
        private void tslClose_Click(object sender, EventArgs e)
        {
            // Raises FormClosing, which may ask the user and cancel the close.
            Close();
        }

        /// <summary>
        /// Checks show max and notifies graph about changes
        /// </summary>
        /// <param name="sender">show max menu item</param>
        private void MenuClick_ShowMax(object sender, EventArgs e)
        {
            // Serves both the View menu item and the context-menu item, which is built anew each
            // time. The sender's Checked value is the new state.
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem == null)
            {
                return;
            }            

            // Every pane has a Max curve, because AddBars adds it in both resolution modes.
            foreach (GraphPane myPanech in zedGraphControl1.MasterPane.PaneList)
            {
                myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eMaxBar.ToString())].IsVisible = menuItem.Checked;
            }
            // Only the first pane's curves carry visible legend labels (see ShowBarLabels), so
            // only that label follows the check.
            m_masterPane.PaneList[0].CurveList[m_masterPane.PaneList[0].CurveList.IndexOfTag(eBars.eMaxBar.ToString())].Label.IsVisible = menuItem.Checked;
            SetSize();
            zedGraphControl1.Refresh();

            // Stores the state and copies it to the View menu item, which matters when the click
            // came from the context menu.
            m_isShowMax = menuItem.Checked;
            mnuShowMax.Checked = IsShowMax;
        }

        /// <summary>
        /// Checks show average and notifies graph about changes
        /// </summary>
        /// <param name="sender">show average menu item</param>
        private void MenuClick_ShowAverage(object sender, EventArgs e)
        {           
            // Same pattern as MenuClick_ShowMax, but for the Average curve present in every pane.
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem == null)
            {
                return;
            }

            foreach (GraphPane myPanech in zedGraphControl1.MasterPane.PaneList)
            {
                myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eAverageBar.ToString())].IsVisible = menuItem.Checked;
            }
            m_masterPane.PaneList[0].CurveList[m_masterPane.PaneList[0].CurveList.IndexOfTag(eBars.eAverageBar.ToString())].Label.IsVisible = menuItem.Checked;
            SetSize();
            zedGraphControl1.Refresh();

            m_isShowAvg = menuItem.Checked;
            mnuShowAvg.Checked = IsShowAvg;
        }

        /// <summary>
        /// Checks/Unchecks show DFS info and notifies graph update
        /// </summary>
        /// <param name="sender">show DFS menu item</param>
        private void MenuClick_ShowDFSInfo(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem == null)
            {
                return;
            }

            foreach (GraphPane myPanech in zedGraphControl1.MasterPane.PaneList)
            {
                // The DFS items exist only in standard-resolution panes, so high-resolution panes
                // are skipped.
                if (m_isHighResolution)
                {
                    break;
                }
                // Turns the DFS-available and radar bars on or off together.
                if (menuItem.Checked)
                {                    
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eDfsAvailable.ToString())].IsVisible = true;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eRadarBar.ToString())].IsVisible = true;
                }
                else
                {
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eDfsAvailable.ToString())].IsVisible = false;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eRadarBar.ToString())].IsVisible = false;
                }
            }
            // The DFS and radar legend labels exist only in standard resolution.
            if (m_isHighResolution == false)
            {
                m_masterPane.PaneList[0].CurveList[m_masterPane.PaneList[0].CurveList.IndexOfTag(eBars.eDfsAvailable.ToString())].Label.IsVisible = menuItem.Checked;
                m_masterPane.PaneList[0].CurveList[m_masterPane.PaneList[0].CurveList.IndexOfTag(eBars.eRadarBar.ToString())].Label.IsVisible = menuItem.Checked;
            }

            SetSize();
            zedGraphControl1.Refresh();

            m_isShowDFSInfo = menuItem.Checked;
            mnuShowDfs.Checked = IsShowDFSInfo;
        }

        /// <summary>
        /// Checks/Unchecks the Show cbw and notifies graph update
        /// </summary>
        /// <param name="sender">show DFS menu item</param>
        private void MenuClick_ShowCurrentChannel(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem == null)
            {
                return;
            }            
            
            // Records the user's choice. The bar shows only if the application also allows it.
            UpdateCurrentChannelVisibility(menuItem.Checked ? eCbwVisibility.eShowUser : eCbwVisibility.eHideUser);
        }

        /// <summary>
        /// Save image btn
        /// </summary>
        private void mnuSaveImage_Click(object sender, EventArgs e)
        {
            // Opens ZedGraph's own save-image dialog for the whole control.
            zedGraphControl1.SaveAs();            
        }

        /// <summary>
        /// Start analysis btn. 
        /// Local and remote Antenna A and B (where supported) spectrum analysis activity will be started.
        /// </summary>
        private void tlsStart_Click(object sender, EventArgs e)
        {
            try
            {
                bool ok = true;
                if (Link.LinkManager == null)
                {
                    return;
                }

                // Asks for confirmation only when the link is available; answering No leaves
                // everything unchanged.
                if (Link.LinkManager.LinkAvailable)
                {
                    if (MessageBox.Show(START_SPECTRUM, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                    {
                        return;
                    }
                }

                // Start is disabled before the device is set. A failure re-enables it through
                // EnableActions(false).
                tlsStart.Enabled = false;
                mnuStart.Enabled = false;
             
                // Clears device tables and accumulated samples so data from before the start is
                // not mixed in.
                Link.LocalSiteReflector.SpectrumAnalysis.SpectrumDataTable.Clear();
                m_spectrumLocalDataObj.Clear();
                m_spectrumRemoteDataObj.Clear();

                if (RemoteAvailable)
                {                    
                    Link.RemoteSiteReflector.SpectrumAnalysis.SpectrumDataTable.Clear(); 
                }
                
                // Stages the local state and mode, then the remote mode, and pushes each with
                // setObjData. The remote is pushed first, and the non-short-circuit & still pushes
                // the local site when the remote push failed.
                Link.LocalSiteReflector.SpectrumOperationState = CSpectrumAnalysis.eSpectrumOperStates.Init;
                Link.LocalSiteReflector.OduSetMode = GlobalConsts.eOduSetModes.eOperational;

                if (RemoteAvailable)
                {
                    Link.RemoteSiteReflector.OduSetMode = GlobalConsts.eOduSetModes.eOperational;
                    ok = Link.RemoteSiteReflector.setObjData();  
                }
                ok = ok & Link.LocalSiteReflector.setObjData();                
    
                // On success every pane is emptied, polling begins and Stop/Restart are enabled.
                if (ok)
                {
                    foreach (GraphPane myPanech in m_masterPane.PaneList)
                    {
                        ClearGraph(myPanech);
                    }

                    m_timer.Enabled = true;
                    EnableActions(true);
                }
                else
                {
                    MessageBox.Show(GlobalResource.frmSpectrumViewMsg_FailedStart, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    EnableActions(false);
                    ErrorLogger.addToLog("Set operation failed.", "Failed to start Spectrum analysis", LogLevel.Error);
                }
            }
            catch (Exception ex)
            {
                // Exceptions are only logged; button states stay as they were at the throw.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Stop analysis btn
        /// </summary>
        private void tlsStop_Click(object sender, EventArgs e)
        {
            bool ok = true;
            // Stop and Restart are disabled before the device call. Only a failure re-enables
            // them.
            tlsStop.Enabled = false;
            mnuStop.Enabled = false;

            tlsRestart.Enabled = false;
            mnuRestart.Enabled = false;

            // Only the local site receives the stop: config mode and eStop state are staged, then
            // pushed.
            Link.LocalSiteReflector.OduSetMode = GlobalConsts.eOduSetModes.eConfig;
            Link.LocalSiteReflector.SpectrumOperationState = CSpectrumAnalysis.eSpectrumOperStates.eStop;
            ok = Link.LocalSiteReflector.setObjData();
            
            if (ok)
            {
                return;
            }

            // On failure the started state is restored and the error is logged.
            MessageBox.Show(GlobalResource.frmSpectrumViewMsg_FailedStop, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            EnableActions(true);
            ErrorLogger.addToLog("Set operation failed.", "Failed to stop Spectrum analysis", LogLevel.Error);
        }

        /// <summary>
        /// Restart btn
        /// </summary>
        private void tlsRestart_Click(object sender, EventArgs e)
        {            
            try
            {
                bool ok = true;
                tlsStop.Enabled = false;
                mnuStop.Enabled = false;

                tlsRestart.Enabled = false;
                mnuRestart.Enabled = false;

                // Stages config mode, the ERestart state, then operational mode; a single
                // setObjData then pushes the final values.
                Link.LocalSiteReflector.OduSetMode = GlobalConsts.eOduSetModes.eConfig;
                Link.LocalSiteReflector.SpectrumOperationState = CSpectrumAnalysis.eSpectrumOperStates.ERestart;
                Link.LocalSiteReflector.OduSetMode = GlobalConsts.eOduSetModes.eOperational;
                ok = Link.LocalSiteReflector.setObjData();
                
                if (ok)
                {
                    foreach (GraphPane myPanech in m_masterPane.PaneList)
                    {
                        ClearGraph(myPanech);
                    }
                    EnableActions(true);
                    // Makes the next connected tick skip one data request.
                    m_restarted = true;
                }
                else
                {
                    MessageBox.Show(GlobalResource.frmSpectrumViewMsg_FailedRestart, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    EnableActions(false);
                    ErrorLogger.addToLog("Set operation failed.", "Failed to start Spectrum analysis", LogLevel.Error);
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Timer event
        /// </summary>
        private void m_timer_Tick(object sender, EventArgs e)
        {
            // While connected each tick requests local data. Otherwise polling stops and the
            // buttons return to the not-started state.
            if (Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.Connected)
            {
                if (!m_restarted)
                {
                    if (Link.LinkManager != null)
                    {
                        Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.EBLInterrupt_GetSpectrumData, 
                                                          null, GlobalConsts.eCommunityType.ELeft);	                   
                    }
                }
                else
                {
                    m_restarted = false;
                }
            }
            else
            {
                m_timer.Enabled = false;
                EnableActions(false);                
            }            
        }

        /// <summary>
        /// Save btn - open CSV (comma delimited) file and write collected spectrum data
        /// </summary>
        private void mnuSave_Click(object sender, EventArgs e)
        {
            StringBuilder sb = null;
            try
            {
                saveFileDialog.Title = REPORT_TITLE;
                saveFileDialog.CheckFileExists = false;
                saveFileDialog.Filter = REPORT_FILTER;
                // The default name is passed through SanitizeFilename with "_" as the replacement.
                saveFileDialog.FileName = GlobalMethods.SanitizeFilename(REPORT_FILE_NAME,"_");
                saveFileDialog.DefaultExt = REPORT_FILE_EXTENSION;
                saveFileDialog.AddExtension = true;
                saveFileDialog.InitialDirectory = m_initialSaveDirectory;
                saveFileDialog.RestoreDirectory = true;
                
                DialogResult res = saveFileDialog.ShowDialog();
                if (res != DialogResult.OK)
                {
                    return;
                }
                if (saveFileDialog.FileName.Equals(string.Empty))
                {
                    MessageBox.Show(GlobalResource.frmHistoryEventsMsg_InvalidFile, Text);
                    return;
                }
                // Remembers the chosen folder for the next save, unless it is empty.
                string dir = Path.GetDirectoryName(saveFileDialog.FileName);
                if (!dir.Equals(string.Empty) )
                {
                    m_initialSaveDirectory = dir;
                }


                StreamWriter sw = new StreamWriter(saveFileDialog.FileName);
                // FilterIndex is 1-based, and index 1 is the CSV entry of REPORT_FILTER.
                string delimiter = saveFileDialog.FilterIndex == 1 ? "," : "\t";
                
                // Local data is written first and remote data appended after it in the same file.
                if (Link.LocalProductId.SpectrumSupported)
                {
                    sb = Link.LocalSiteReflector.CollectSpectrumData(delimiter);
                    sw.Write(sb.ToString());    
                    // Setting Length and then Capacity to 0 releases the builder's buffer before
                    // it is reused for the remote site.
                    sb.Length = 0;
                    sb.Capacity = 0;
                }

                // Remote data is written only when the link is available and the remote product
                // supports spectrum.
                if (Link.LinkManager.LinkAvailable && Link.RemoteProductId.SpectrumSupported)
                {
                    sb = Link.RemoteSiteReflector.CollectSpectrumData(delimiter);
                    sw.Write(sb.ToString());    
                    sb.Length = 0;
                    sb.Capacity = 0;
                }
                
                sw.Close();

                // Clear current directory so current file can be deleted
                Directory.SetCurrentDirectory("C:\\");
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Menu item that shows context help
        /// </summary>
        private void mnuAppHelp_Click(object sender, EventArgs e)    
        {
            try
            {
                // Any exception from the help viewer is swallowed.
                HelpUtility.ShowContextHelp(this, false);
            }
            catch (Exception)
            {
                
            }
        }

        /// <summary>
        /// Menu item that restores the form size to be the default size.
        /// </summary>        
        private void restoreWindowDefaultsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                this.Width = DEFUALT_FORM_WIDTH;
                this.Height = DEFUALT_FORM_HEIGHT;

                // Each item is set checked and then clicked. CheckOnClick flips it back to false
                // before Click fires, so the handlers hide Max, Average and DFS. Example: Max
                // true, click, false, so m_isShowMax becomes false.
                mnuShowMax.Checked = true;
                mnuShowMax.PerformClick();
                mnuShowAvg.Checked = true;
                mnuShowAvg.PerformClick();
                // DFS is touched only while its item is enabled, matching the registry restore.
                if (mnuShowDfs.Enabled)
                {
                    mnuShowDfs.Checked = true;
                    mnuShowDfs.PerformClick();
                }                

                // The following code has to be at the end so that the setting will not be overwiten by the changes that occurs during the other checkboxes.
                this.StartPosition = FormStartPosition.CenterParent;
                this.WindowState = FormWindowState.Normal;
                this.CenterToScreen();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }       

        private void frmSpectrumView_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // The prompt appears only while the local analysis object exists, the link is
                // connected and the user may start analysis.
                if (Link.LocalSiteReflector != null &&
                    Link.LocalSiteReflector.SpectrumAnalysis != null &&
                    Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.Connected &&
                    m_startEnabled == true)
                {
                    if (MessageBox.Show(CLOSE_SPECTRUM, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
                    {
                        // Yes stages config mode and eStop on the local site, pushes them, and
                        // lets the close proceed.
                        Link.LocalSiteReflector.OduSetMode = GlobalConsts.eOduSetModes.eConfig;
                        Link.LocalSiteReflector.SpectrumOperationState = CSpectrumAnalysis.eSpectrumOperStates.eStop;
                        Link.LocalSiteReflector.setObjData();
                    }
                    else
                    {
                        // No cancels the close; the layout is not saved and handlers stay
                        // attached.
                        e.Cancel = true;
                        return;
                    }   
                }

                // Saves the layout and drops all event subscriptions. Removing a delegate that was
                // never added does nothing, so this is harmless when some were skipped.
                SetLayoutToRegistry();
                RemoveHandlers();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Open help dialog box
        /// </summary>
        private void mnuHelpPage_Click(object sender, EventArgs e)
        {
            // Shown modally and disposed right after it closes.
            frmSpectrumHelpPage frm = new frmSpectrumHelpPage();
            frm.ShowDialog(this);
            frm.Dispose();
            frm = null;
        }

        /// <summary>
        /// Add 'Show Max', 'Show Avg' and 'Show DFS' menu items to ZedGraph's default context menu
        /// </summary>        
        private void zedGraphControl1_ContextMenuBuilder(ZedGraphControl sender, ContextMenuStrip menuStrip, Point mousePt, ZedGraph.ZedGraphControl.ContextMenuObjectState objState)
        {                      
            // Update the default menu items text
            if (menuStrip.Items.Count >= DEFAULT_MENU_ITEMS_NUM)
            {
                // ZedGraph rebuilds its default menu on every opening, so the texts are reassigned
                // by position each time.
                menuStrip.Items[0].Text = GlobalResource.frmSpectrumViewTxt_mnuSaveImage;
                menuStrip.Items[1].Text = GlobalResource.frmSpectrumViewTxt_mnuShowPoints;
                menuStrip.Items[2].Text = GlobalResource.frmSpectrumViewTxt_mnuUnzoom;
                menuStrip.Items[3].Text = GlobalResource.frmSpectrumViewTxt_mnuUnzoomAll;
            }

            // Inserting at indexes 2 to 5 places the four custom items after the first two default
            // items. Each item's Checked value is taken from the current flags.
            ToolStripMenuItem item = new ToolStripMenuItem(GlobalResource.frmSpectrumViewTxt_mnuShowMax);             
            item.CheckOnClick = true;
            item.Checked = IsShowMax;
            menuStrip.Items.Insert(2, item);
            item.Click += new EventHandler(MenuClick_ShowMax);          

            item = new ToolStripMenuItem(GlobalResource.frmSpectrumViewTxt_mnuShowAvg);             
            item.CheckOnClick = true;
            item.Checked = IsShowAvg;
            menuStrip.Items.Insert(3, item);
            item.Click += new EventHandler(MenuClick_ShowAverage);

            item = new ToolStripMenuItem(GlobalResource.frmSpectrumViewTxt_mnuShowDfs);
            item.CheckOnClick = true;
            item.Checked = IsShowDFSInfo;
            menuStrip.Items.Insert(4, item);
            item.Click += new EventHandler(MenuClick_ShowDFSInfo);
            // Same test as Form1_Load uses to disable the View DFS item.
            if (Link.FrequencyManager != null && Link.FrequencyManager.State != CFrequencyManager.eStates.EHotStandby)
            {
                item.Enabled = false;                
            }

            item = new ToolStripMenuItem(GlobalResource.frmSpectrumViewTxt_mnuShowCurrentChannel);
            item.CheckOnClick = true;
           
            item.Checked = IsShowCurrentChannel;          
            menuStrip.Items.Insert(5, item);
            item.Click += new EventHandler(MenuClick_ShowCurrentChannel);
            // Disabled while the application hides the current channel, for example when the link
            // is off.
            item.Enabled = m_isCurrentChannelEnabled;
        }

        /// <summary>
        /// Event raised just before a zoom-pan change
        /// </summary>        
        private void zedGraphControl1_ZoomEvent(ZedGraphControl sender, ZoomState oldState, ZoomState newState)
        {
            // After any zoom or pan, every Y axis is reset to Y_BASE..m_yMax, so only the X range
            // changes.
            foreach (GraphPane myPanech in sender.MasterPane.PaneList)
            {
                myPanech.YAxis.Scale.Max = m_yMax;
                myPanech.YAxis.Scale.Min = Y_BASE;
            }
        }
        #endregion
                
        #region Event handlers

        /// <summary>
        /// Checks if BL state changed due to link on/off or disconnection
        /// </summary>
        private void BLStateMachine_TransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            try
            {
                // Events may arrive on another thread; BeginInvoke re-posts the call to the UI
                // thread and this call returns immediately.
                if (this.InvokeRequired)
                {
                    this.BeginInvoke(new TransitionCompletedHandler(BLStateMachine_TransitionCompleted), new object[] { sender, e });
                    return;
                }

                CBLStateMachine.EventID evt = (CBLStateMachine.EventID)e.EventID;

                switch (evt)
                {                   
                    // Link up: refresh the remote name, request data from each available site,
                    // restore the remote panes' colours and let the current channel show.
                    case CBLStateMachine.EventID.LinkOnExecuted:
                    case CBLStateMachine.EventID.ReconnectSucceeded:
                        {
                            SetSiteName(GlobalConsts.eCommunityType.ERight);

                            if (LocalAvailable)
                            {
                            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.EBLInterrupt_GetSpectrumData, 
                                                              null, GlobalConsts.eCommunityType.ELeft);
                            }
                            if (RemoteAvailable)
                            {
                                // Unsubscribes before subscribing, so repeated link-on events
                                // leave exactly one remote handler.
                                AddRemoteSiteHandlers();
                                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.EBLInterrupt_GetSpectrumData, 
                                                                  null, GlobalConsts.eCommunityType.ERight);
                            }

                            ApplyLinkOnOff(true);                            
                            UpdateCurrentChannelVisibility(eCbwVisibility.eShowApp);
                            // Keeps Start disabled for users without the right. This also stops
                            // the local data handler and the link-off branch from enabling
                            // polling, because both test tlsStart.Enabled.
                            if (m_startEnabled == false)
                            {
                                DisableActions();
                            }
                        }
                        break;

                    case CBLStateMachine.EventID.LinkOffExecuted:
                            // Link down: the remote panes are greyed and the current channel is
                            // hidden. If Start is still enabled while connected, polling starts
                            // and accumulated data is cleared.
                            ApplyLinkOnOff(false);
                            UpdateCurrentChannelVisibility(eCbwVisibility.eHideApp);
                            if (tlsStart.Enabled && Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.Connected)
                            {
                                m_timer.Enabled = true;
                                EnableActions(true);
                                m_spectrumLocalDataObj.Clear();
                                m_spectrumRemoteDataObj.Clear();
                            }    
                        break;

                    case CBLStateMachine.EventID.DisconnectionDetected:
                        // Handlers are dropped first so no further updates touch the panes. Then
                        // all panes are greyed and the user is told.
                        RemoveHandlers();
                        ApplyDisconnection();                                 
                        MessageBox.Show(GlobalResource.genMsgLinkDisconnectionDetected + "\r\n" + GlobalResource.frmSpectrumViewMsg_LinkDisconnection, Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Checks if data from remote site was updated
        /// </summary>
        private void RemoteSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    // Re-posted to the UI thread, as in the transition handler.
                    this.BeginInvoke(new SiteReflectorHandler(RemoteSiteReflector_DataUpdated), new object[] { p_queryStage });
                    return;
                }

                ePanes panel;
                bool graphUpdateLocal = false;

                // Only spectrum-stage updates are handled; other query stages are ignored.
                if (p_queryStage == GlobalConsts.eQueryStages.ESpectrum)
                {
                    SetSiteName(GlobalConsts.eCommunityType.ERight); 
                    UpdateMenus();

                    // Invalid data is logged and the panes keep their last content; the name and
                    // menus above were still refreshed.
                    if (!Link.RemoteSiteReflector.SpectrumAnalysis.IsDataValid)
                    {
                        ErrorLogger.addToLog("Invalid data", "Invalid spectrum data on Remote site.", LogLevel.Error);
                        return;
                    }

                    // The RSS values are stored before the update so the data object sees current
                    // readings.
                    m_remoteSiteData.RssAntA = Link.RemoteSiteReflector.SpectrumAnalysis.GetRxPowerAntA;
                    m_remoteSiteData.RssAntB = Link.RemoteSiteReflector.SpectrumAnalysis.GetRxPowerAntB;
                    bool ok;

                    if(m_isHighResolution)
                    {
                        ok = m_spectrumRemoteDataObj.UpdateDataHr(Link.RemoteSiteReflector.SpectrumAnalysis.SpectrumDataTable, m_remoteSiteData, Link.RemoteSiteReflector.SpectrumAnalysis.GetChannelTimestamp);
                    }
                    else
                    {
                        ok = m_spectrumRemoteDataObj.UpdateData(Link.RemoteSiteReflector.SpectrumAnalysis.SpectrumDataTable, m_remoteSiteData, Link.RemoteSiteReflector.SpectrumAnalysis.GetChannelTimestamp);
                    }

                    if (ok)
                    {
                        // In standard resolution, with the DFS item enabled, a master remote
                        // site's table is combined with the local table to refresh the local
                        // site's DFS data.
                        if ((m_isHighResolution == false) && mnuShowDfs.Enabled && m_remoteSiteData.IsMaster && LocalAvailable)
                        {
                            graphUpdateLocal = m_spectrumLocalDataObj.UpdateDfsData(Link.RemoteSiteReflector.SpectrumAnalysis.SpectrumDataTable,
                                                                                    Link.LocalSiteReflector.SpectrumAnalysis.SpectrumDataTable,
                                                                                    m_localSiteData);
                        }                        

                        foreach (GraphPane myPanech in m_masterPane.PaneList)
                        {
                            // Pane tags are enum names set in CreateGraph and are parsed back
                            // here.
                            panel = (ePanes)Enum.Parse(typeof(ePanes), myPanech.Tag.ToString());
                            switch (panel)
                            {
                                // Local panes get only their DFS and radar bars redrawn, and only
                                // when the cross-update above changed them.
                                case ePanes.eLocalAntA:
                                    if (graphUpdateLocal)
                                    {
                                        UpdateGraphWithDfsData(myPanech, panel);
                                    }
                                    break;
                                case ePanes.eLocalAntB:
                                    if (graphUpdateLocal && AntennaBEnabled(true))
                                    {
                                        UpdateGraphWithDfsData(myPanech, panel);
                                    }
                                    break;
                                // Remote A is always redrawn. Remote B is redrawn when the remote
                                // site has antenna B and emptied otherwise.
                                case ePanes.eRemoteAntA:                                    
                                        UpdateGraph(myPanech, panel); 
                                    break;
                                case ePanes.eRemoteAntB:
                                    if (AntennaBEnabled(false))
                                    {
                                        UpdateGraph(myPanech, panel); 
                                    }
                                    else
                                    {
                                        ClearGraph(myPanech); 
                                    }
                                    break;
                            }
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
        /// Checks if data from local site was updated
        /// </summary>
        private void LocalSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    // Re-posted to the UI thread, as in the remote handler.
                    this.BeginInvoke(new SiteReflectorHandler(LocalSiteReflector_DataUpdated), new object[] { p_queryStage });
                    return;
                }
                               
                ePanes panel;
                bool graphUpdateRemote = false;

                if (p_queryStage == GlobalConsts.eQueryStages.ESpectrum)
                {                   
                    // The first local spectrum response after Load or a link-off flips the buttons
                    // to the started state and starts polling, but only if Start is enabled and
                    // the link is connected.
                    if (tlsStart.Enabled && Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.Connected)
                    {
                        m_timer.Enabled = true;
                        EnableActions(true);
                    }

                    if (!Link.LocalSiteReflector.SpectrumAnalysis.IsDataValid)
                    {
                        ErrorLogger.addToLog("Invalid data", "Invalid spectrum data on Local site.", LogLevel.Error);
                        return;
                    }

                    // RSS values are stored before the update, as in the remote handler.
                    m_localSiteData.RssAntA = Link.LocalSiteReflector.SpectrumAnalysis.GetRxPowerAntA;
                    m_localSiteData.RssAntB = Link.LocalSiteReflector.SpectrumAnalysis.GetRxPowerAntB;
                    bool ok;

                    if(m_isHighResolution)
                    {
                        ok = m_spectrumLocalDataObj.UpdateDataHr(Link.LocalSiteReflector.SpectrumAnalysis.SpectrumDataTable, m_localSiteData, Link.LocalSiteReflector.SpectrumAnalysis.GetChannelTimestamp);
                    }
                    else
                    {
                        ok = m_spectrumLocalDataObj.UpdateData(Link.LocalSiteReflector.SpectrumAnalysis.SpectrumDataTable, m_localSiteData, Link.LocalSiteReflector.SpectrumAnalysis.GetChannelTimestamp);
                    }

                    if (ok)
                    {
                        // Mirror of the remote handler: a master local site refreshes the remote
                        // site's DFS data.
                        if ((m_isHighResolution == false) && mnuShowDfs.Enabled && m_localSiteData.IsMaster && RemoteAvailable)
                        {
                            graphUpdateRemote = m_spectrumRemoteDataObj.UpdateDfsData(Link.LocalSiteReflector.SpectrumAnalysis.SpectrumDataTable,
                                                                                      Link.RemoteSiteReflector.SpectrumAnalysis.SpectrumDataTable,
                                                                                      m_remoteSiteData);
                        }

                        foreach (GraphPane myPanech in m_masterPane.PaneList)
                        {
                            panel = (ePanes)Enum.Parse(typeof(ePanes), myPanech.Tag.ToString());
                                switch (panel)
                                {
                                    // Local A is always redrawn; local B is redrawn only if the
                                    // local site has antenna B and is emptied otherwise.
                                    case ePanes.eLocalAntA:
                                            UpdateGraph(myPanech, panel); 
                                        break;
                                    case ePanes.eLocalAntB:
                                        if (AntennaBEnabled(true))
                                        {
                                                UpdateGraph(myPanech, panel); 
                                        }
                                        else
                                        {
                                            ClearGraph(myPanech); 
                                        }
                                        break;
                                    // Remote panes get only their DFS and radar bars, and only
                                    // after a successful cross-update.
                                    case ePanes.eRemoteAntA:
                                        if (graphUpdateRemote)
                                        {
                                            UpdateGraphWithDfsData(myPanech, panel); 
                                        }
                                        break;
                                    case ePanes.eRemoteAntB:
                                        if (graphUpdateRemote && AntennaBEnabled(false))
                                        {
                                            UpdateGraphWithDfsData(myPanech, panel); 
                                        }
                                        break;
                                }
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
        /// Site data was updated by FrequencyManager
        /// </summary>
        private void FrequencyManager_ChannelsDataUpdated(object sender, ChannelsDataUpdatedEventArgs e)
        {
            // Subscribed only in standard resolution. A change for the local community rebuilds
            // local data only.
            if (e.CommunityType == GlobalConsts.eCommunityType.ELeft)
            {
                m_localSiteData = BuildSiteData(e.CommunityType);
            }
            else
            {
                if(m_spectrumLocalDataObj != null)//i.e local site reported spectrum data
                {
                    // A remote-community change also rebuilds the local data and refills the local
                    // CBW point lists, then rebuilds the remote data.
                    m_localSiteData = BuildSiteData(GlobalConsts.eCommunityType.ELeft);

                    // Cleared in place, so the CBW curves already holding these lists see the new
                    // points on the next redraw.
                    m_spectrumLocalDataObj.CbwPointsAntA.Clear();
                    m_spectrumLocalDataObj.CbwPointsAntB.Clear();
                    m_spectrumLocalDataObj.CbwPointsBase.Clear();
                                       
                    //update local site current band data
                    foreach (double cbwFreq in m_localSiteData.CbwFreqList)
                    {
                        double freqMhz = (double)cbwFreq;
                        // Each CBW frequency gets one point at antenna A RSS, one at antenna B RSS
                        // and one at Y_BASE. UpdateBars and UpdateCurrentChannelVisibility pass
                        // these lists to the two CBW curves.
                        m_spectrumLocalDataObj.CbwPointsAntA.Add(freqMhz, m_localSiteData.RssAntA);
                        m_spectrumLocalDataObj.CbwPointsAntB.Add(freqMhz, m_localSiteData.RssAntB);
                        m_spectrumLocalDataObj.CbwPointsBase.Add(freqMhz, Y_BASE);
                    }                    
                }
                m_remoteSiteData = BuildSiteData(e.CommunityType);
            }            
        }
        #endregion

        #region Local Methods

        /// <summary>
        /// Initialize all memebers, used as default by all the graphs
        /// </summary>
        private void InitMasterPane()
        {
            m_masterPane = zedGraphControl1.MasterPane;
            // Cleared so a second run of Load does not keep old panes.
            m_masterPane.PaneList.Clear();

            // Back ground settings for page
            m_masterPane.Fill = new Fill(SystemColors.Control);
            m_masterPane.Margin.Left = 12;
            m_masterPane.Margin.Top = 12;
            m_masterPane.Margin.Bottom = 3;
            m_masterPane.Margin.Right = 3;
            m_masterPane.InnerPaneGap = 7;

            // Initial Legend settings
            m_masterPane.Legend.IsVisible = true;
            m_masterPane.Legend.Position = LegendPos.BottomFlushLeft;
            m_masterPane.Legend.FontSpec.StringAlignment = StringAlignment.Near;
            m_masterPane.Legend.FontSpec.Size = 8;
            m_masterPane.Legend.Gap = 0.2f;

            // Four labels are added once to the master pane, hidden until ShowAntennaAndSiteLabels
            // runs. The antenna labels sit along the top (x 0.25 / 0.75, y 0), and the site labels
            // sit rotated 90° along the left edge (x 0, y 0.25 / 0.75).
            AddTextBox(GlobalResource.frmSpectrumViewTxt_mnuAntennaA, eGraphObjects.eAntennaA, TITLE_25, 0, false);
            AddTextBox(GlobalResource.frmSpectrumViewTxt_mnuAntennaB, eGraphObjects.eAntennaB, TITLE_75, 0, false);
            AddTextBox(GlobalResource.genTxt_LocalSite, eGraphObjects.eLocal, 0, TITLE_25, true);
            AddTextBox(GlobalResource.genTxt_RemoteSite, eGraphObjects.eRemote, 0, TITLE_75, true);                        
        }

        /// <summary>
        /// Creates and returns graph with requested location
        /// </summary>
        private GraphPane CreateGraph(ePanes p_pane)
        {
            // Antenna B panes of a site without antenna B still get every curve but no data, so
            // their "No Data" text stays visible.
            bool noData = false;
            GraphPane gfx = new GraphPane();

            switch (p_pane)
            {
                case ePanes.eLocalAntA:
                    gfx.Tag = ePanes.eLocalAntA.ToString();
                    break;

                case ePanes.eRemoteAntA:
                    gfx.Tag = ePanes.eRemoteAntA.ToString();
                    break;

                case ePanes.eLocalAntB:
                    gfx.Tag = ePanes.eLocalAntB.ToString();
                    noData = !AntennaBEnabled(true);
                    break;

                case ePanes.eRemoteAntB:
                    gfx.Tag = ePanes.eRemoteAntB.ToString();
                    noData = !AntennaBEnabled(false);
                    break;
            }

            // Placeholder rectangle; SetLayout assigns the real one.
            gfx.Rect = new RectangleF(10, 10, 10, 10);
            gfx.XAxis.Title.Text = X_AXIS_TITLE_WITHOUT_TIME_STAMP;
            gfx.YAxis.Title.Text = GlobalResource.frmSpectrumViewMsg_YAxisTitle;
            
            gfx.BaseDimension = 6;
            gfx.Legend.IsVisible = false;
            gfx.BarSettings.Type = BarType.Cluster;

            gfx.XAxis.MajorGrid.IsVisible = false;
            gfx.XAxis.MinorGrid.IsVisible = false;

            // Grace choice: tic 2 gets -0.05 at both ends, another nonzero tic gets -0.025 /
            // -0.015, and tic 0 gets no grace.
            gfx.XAxis.Scale.BaseTic = m_baseTicForXAxis;
	    
            if (m_baseTicForXAxis == BASIC_TIC_2_4)            
            {
                gfx.XAxis.Scale.MinGrace = -0.05;
                gfx.XAxis.Scale.MaxGrace = -0.05;
            }
            else if (m_baseTicForXAxis != 0)
            {                
                gfx.XAxis.Scale.MinGrace = -0.025;
                gfx.XAxis.Scale.MaxGrace = -0.015;
            }
            else
            {
                gfx.XAxis.Scale.MinGrace = 0;
                gfx.XAxis.Scale.MaxGrace = 0;
            }

            // One major tic per frequency step; for example, resolution 5 gives tics every 5.
            gfx.XAxis.Scale.MajorStep      = m_freqResolution;
            gfx.XAxis.MinorTic.IsOpposite  = false;
            gfx.XAxis.MinorTic.IsInside    = false;
            gfx.XAxis.MinorTic.IsOutside   = false;
            gfx.XAxis.Scale.IsSkipFirstLabel = true;
            gfx.XAxis.Scale.IsSkipLastLabel = true;
            // The X axis crosses at -100, so bars rise from the bottom of the Y range.
            gfx.XAxis.Cross = Y_BASE;
            gfx.XAxis.Scale.FontSpec.Angle = 90;            
            gfx.YAxis.Scale.Min         = Y_BASE;
            gfx.YAxis.Scale.Max         = Y_DEFAULT_MAX;
            gfx.YAxis.Scale.MinGrace    = 0;
            gfx.YAxis.Scale.MaxGrace    = 0.2;
            gfx.YAxis.Scale.MajorStep   = 5;
            gfx.YAxis.MajorGrid.IsZeroLine = false;
            gfx.Chart.Fill = new Fill(Color.White, Color.FromArgb(255, 255, 166), 90f);
	        gfx.Fill = new Fill(Color.FromArgb(250, 250, 255));
            // Cluster width is 1.8 times the resolution; a resolution of 5 gives 9.
            gfx.BarSettings.ClusterScaleWidth = (m_freqResolution - m_freqResolution * 0.1) * 2;
            gfx.LineType = LineType.Stack;

            // Curves must exist before UpdateGraph, which finds them by tag.
            AddBars(gfx, p_pane);
            
            if (!noData)
            {
                // Called before the caller inserts the pane into PaneList, so FixAllYAxisMax also
                // receives this pane directly.
                UpdateGraph(gfx, p_pane);
            }

            return gfx;
        }

        /// <summary>
        /// Notifies insides graph bars about updates
        /// </summary>
        /// <param name="myPanech"></param>
        /// <param name="p_pane"></param>
        private void UpdateGraph(GraphPane myPanech, ePanes p_pane)
        {
            try
            {
                // Assigns the data, recomputes the shared Y maximum across panes, then
                // recalculates axes and redraws. Exceptions are only logged.
                UpdateBars(myPanech, p_pane);
                FixAllYAxisMax(myPanech);
                zedGraphControl1.AxisChange();
                zedGraphControl1.Refresh();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Notifies insides graph DFS bars about updates
        /// </summary>             
        private void UpdateGraphWithDfsData(GraphPane myPanech, ePanes p_pane)
        {
            try
            {
                // Replaces only the DFS and radar points and does not refresh; they appear on the
                // next redraw.
                UpdateDfsBars(myPanech, p_pane);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Get max max from all graphs, adjust max values of all Y axis of all the graphs accordingly
        /// </summary>
        private void FixAllYAxisMax(GraphPane myPanech)
        {
            // Resets to the default, then takes the highest curve maximum over every listed pane
            // and over the given pane, which may not be listed yet when called from CreateGraph.
            m_yMax = Y_DEFAULT_MAX;

            foreach (GraphPane pane in m_masterPane.PaneList)
            {
                m_yMax = Math.Max((CalcYAxisMax(pane)), m_yMax);
            }

            m_yMax = Math.Max((CalcYAxisMax(myPanech)), m_yMax);//Just in case there was a point than was below the min (makeing the y max below the interested level)
            // m_yMax is at least -50, so this sets the maximum to m_yMax + 5: no data gives -45,
            // and a highest point of -30 gives -25, applied to every pane.
            if (m_yMax + Y_MAX_OFFSET > Y_DEFAULT_MAX)
            {                
                foreach (GraphPane pane in m_masterPane.PaneList)
                {
                    pane.YAxis.Scale.Max = (m_yMax + Y_MAX_OFFSET);
                }

                myPanech.YAxis.Scale.Max = (m_yMax + Y_MAX_OFFSET);
            }
        }             

        /// <summary>
        /// Remove bars from graph - called when graph should be empty (no data)
        /// </summary>
        private void ClearGraph(GraphPane myPanech)
        {
            // New empty lists are assigned rather than clearing the current ones, so the
            // CSpectrumData lists the curves held stay untouched.
            foreach (CurveItem item in myPanech.CurveList)
            {
                item.Points = new PointPairList();
            }

            myPanech.XAxis.Scale.BaseTic = 0;
            UpdateTimeStamp(myPanech, string.Empty);
            zedGraphControl1.AxisChange();
            zedGraphControl1.Refresh();
        }

        /// <summary>
        /// Gets the visibility status of the Current channel bar. 
        /// The bar will be shown only if the app should show it and if the user wants to as well.
        /// </summary>
        /// <param name="p_visibility"></param>
        private void UpdateCurrentChannelVisibility(eCbwVisibility p_visibility)
        {
            // Each value changes only its own flag, so a user choice survives application
            // hide/show cycles and the reverse.
            bool visibility = false;

            switch (p_visibility)
            {
                case eCbwVisibility.eShowUser:
                    m_isShowCurrentChannel = true;
                    break;

                case eCbwVisibility.eShowApp:
                    m_isCurrentChannelEnabled = true;
                    break;

                case eCbwVisibility.eHideUser:
                    m_isShowCurrentChannel = false;
                    break;

                case eCbwVisibility.eHideApp:
                    m_isCurrentChannelEnabled = false;
                    break;

            }

            visibility = m_isShowCurrentChannel && m_isCurrentChannelEnabled;

            foreach (GraphPane myPanech in m_masterPane.PaneList)
            {
                //we need this check in case we trying to set visibility to true but the link is off, in which case we cannot set the data npoints
                if (visibility == true)
                {
                    // When turning visible, the CBW curves are pointed at the local data object's
                    // lists for every pane. Antenna A panes get antenna A RSS points and the
                    // others antenna B.
                    ePanes panel = (ePanes)Enum.Parse(typeof(ePanes), myPanech.Tag.ToString());
                    if (panel == ePanes.eLocalAntA || panel == ePanes.eRemoteAntA)
                    {
                        myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eCbwBar1.ToString())].Points = m_spectrumLocalDataObj.CbwPointsAntA;
                    }
                    else
                    {
                        myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eCbwBar1.ToString())].Points = m_spectrumLocalDataObj.CbwPointsAntB;
                    }

                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eCbwBar2.ToString())].Points = m_spectrumLocalDataObj.CbwPointsBase; 
                }
                
                // Only the filled second curve is toggled; the first never draws a line.
                myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eCbwBar2.ToString())].IsVisible = visibility;
            }
            // Its label is in the first pane, the only pane whose labels show.
            m_masterPane.PaneList[0].CurveList[m_masterPane.PaneList[0].CurveList.IndexOfTag(eBars.eCbwBar2.ToString())].Label.IsVisible = visibility;

            SetSize();
            zedGraphControl1.Refresh();
            // The item shows the combined state and is disabled while the application hides the
            // bar.
            mnuShowCurrentChannel.Checked = IsShowCurrentChannel;
            mnuShowCurrentChannel.Enabled = m_isCurrentChannelEnabled;
        }
        
        /// <summary>
        /// Adds graph bars
        /// </summary>
        /// <param name="myPanech">current GraphPane</param>
        /// <param name="p_pane">pane identifier</param>
        private void AddBars(GraphPane myPanech, ePanes p_pane)
        {
            try
            {
                // The call order fixes the curve order in CurveList. High-resolution panes lack
                // the ACS, DFS, radar and barred curves, so lookups for those tags return -1 and
                // are guarded.
                AddAvgBar(myPanech, p_pane);
                if (m_isHighResolution == false)
                {
                    AddACSBar(myPanech, p_pane);
                    AddAvailableDFSBar(myPanech, p_pane);                 
                    AddRadarBar(myPanech, p_pane);
                }
                AddChannelsBar(myPanech, p_pane);
                AddMaxBar(myPanech, p_pane);
                if (m_isHighResolution == false)
                {
                    AddBarredBar(myPanech, p_pane);
                }
                AddNotScannedBar(myPanech, p_pane);
                AddEmptyTextBox(myPanech);
                AddCBWBar(myPanech, p_pane);                
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Adds scanned (used CBW) channel bar (HiLowBarItem)
        /// </summary>
        private void AddChannelsBar(GraphPane  myPanech, ePanes p_pane)
        {
            // Empty arrays: points arrive later from UpdateBars.
            HiLowBarItem channels = myPanech.AddHiLowBar(GlobalResource.frmSpectrumViewMsg_Scanned, new double[0], new double[0], new double[0], Color.Gray);
            channels.Bar.Fill = new Fill(Color.Blue, Color.White, Color.Blue);
            channels.Tag = eBars.eChannelBar.ToString();
            channels.Label.IsVisible = false;    
        }

        /// <summary>
        /// Adds Max bar (HiLowBarItem)
        /// </summary>
        private void AddMaxBar(GraphPane myPanech, ePanes p_pane)
        {
            HiLowBarItem maxVal = myPanech.AddHiLowBar(GlobalResource.frmSpectrumViewMsg_Max, new double[0], new double[0], new double[0], Color.Gray);
            maxVal.Bar.Fill = new Fill(Color.PowderBlue, Color.White, Color.PowderBlue);
            // Starts with the stored flag, so a restored registry setting applies to new panes.
            maxVal.IsVisible = IsShowMax;
            maxVal.Tag = eBars.eMaxBar.ToString();
            maxVal.Label.IsVisible = false;    
        }

        /// <summary>
        /// Adds Average bar (HiLowBarItem)
        /// </summary>
        private void AddAvgBar(GraphPane myPanech, ePanes p_pane)
        {
            HiLowBarItem averageVal = myPanech.AddHiLowBar(GlobalResource.frmSpectrumViewMsg_Average, new double[0], new double[0], new double[0], Color.Gray);
            averageVal.Bar.Fill = new Fill(Color.Yellow, Color.White, Color.Yellow);
            // Starts with the stored Average flag.
            averageVal.IsVisible = IsShowAvg;
            averageVal.Tag = eBars.eAverageBar.ToString();
            averageVal.Label.IsVisible = false;
        }

        /// <summary>
        /// Adds bar indicating channels containing radar signals
        /// </summary>
        private void AddRadarBar(GraphPane myPanech, ePanes p_pane)
        {
            HiLowBarItem radar = myPanech.AddHiLowBar(GlobalResource.frmSpectrumViewMsg_Radars, new double[0], new double[0], new double[0], Color.Gray);
            radar.Bar.Fill = new Fill(Color.Red, Color.White, Color.Red);
            // Starts with the DFS flag; the DFS handler toggles this bar together with the
            // DFS-available one.
            radar.IsVisible = IsShowDFSInfo;
            radar.Tag = eBars.eRadarBar.ToString();
            radar.Label.IsVisible = false;
        }

        /// <summary>
        /// Adds bar indicating free channels (Q1, Q2, Q3 - fit DFS definition)
        /// </summary>
        private void AddAvailableDFSBar(GraphPane myPanech, ePanes p_pane)
        {
            HiLowBarItem dfs = myPanech.AddHiLowBar(GlobalResource.frmSpectrumViewMsg_RadarsFree, new double[0], new double[0], new double[0], Color.Gray);
            dfs.Bar.Fill = new Fill(Color.Green, Color.White, Color.Green);
            dfs.IsVisible = IsShowDFSInfo;
            dfs.Tag = eBars.eDfsAvailable.ToString();
            dfs.Label.IsVisible = false;
        }

        /// <summary>
        /// Adds spectrum CBW bar 
        /// </summary>
        private void AddCBWBar(GraphPane myPanech, ePanes p_pane)
        {            
            // Two curves share the current-channel legend text. The first has no line and its
            // label is always hidden by ShowBarLabels, so the text appears once.
            LineItem acsBandBorder = myPanech.AddCurve(GlobalResource.frmSpectrumViewMsg_CurrentChannel, new double[0], new double[0], Color.Gray);
            acsBandBorder.Line.Width = 1.5f;
            acsBandBorder.Symbol.IsVisible = false;            
            acsBandBorder.Line.IsVisible = false;//No line, only bar between the lines
            acsBandBorder.Label.IsVisible = false;
            acsBandBorder.Tag = eBars.eCbwBar1.ToString();

            acsBandBorder = myPanech.AddCurve(GlobalResource.frmSpectrumViewMsg_CurrentChannel, new double[0], new double[0], Color.Gray);
            acsBandBorder.Line.Width = 1.5f;
            acsBandBorder.Symbol.IsVisible = false;
            acsBandBorder.Label.IsVisible = false;
            acsBandBorder.Line.IsVisible = true;
            acsBandBorder.Tag = eBars.eCbwBar2.ToString();
            // Shown only when both the user and the application allow it, via
            // IsShowCurrentChannel.
            acsBandBorder.IsVisible = IsShowCurrentChannel;
            // Semi-transparent solid fill under the second CBW curve's line.
            acsBandBorder.Line.Fill = new Fill(Color.White, Color.FromArgb(80, 70, 130, 180));//Window color
            acsBandBorder.Line.Fill.Type = FillType.Solid;
        }

        /// <summary>
        /// Add a TextObj graph object to all graphs. It will be visible when showSite or ShowLocation menus items are selected
        /// </summary>
        private void AddTextBox(string p_name, eGraphObjects p_title, double p_x, double p_y, bool p_isSite)
        {
            // Takes a pane-fraction position; SetTextParams starts it hidden.
            TextObj text = new TextObj(p_name, p_x, p_y);            
            SetTextParams(ref text);            
            if (p_isSite)
            {
                text.FontSpec.Angle = 90;
            }
            // Tag used by the GraphObjList string indexer in the label and site-name methods.
            text.Tag = p_title.ToString();
            m_masterPane.GraphObjList.Add(text);
        }

        /// <summary>
        /// Add empty (No Data) TextObj graph object
        /// </summary>
        private void AddEmptyTextBox(GraphPane myPanech)
        {
            // Centred horizontally at 0.5 with its top at 0.4 of the pane, visible by default
            // until UpdateBars hides it.
            TextObj text = new TextObj(GlobalResource.frmSpectrumViewMsg_NoData, 0.5, 0.4);
            text.Location.CoordinateFrame = CoordType.PaneFraction;
            text.FontSpec.FontColor = Color.Black;
            text.FontSpec.IsBold    = true;
            text.FontSpec.Size      = 12;
            text.FontSpec.Border.IsVisible = false;
            text.FontSpec.Border.Color = Color.Black;
            text.FontSpec.Fill.IsVisible = false;
            text.Location.AlignH    = AlignH.Center;
            text.Location.AlignV    = AlignV.Top;
            text.IsVisible          = true;
            text.Tag                = eGraphObjects.eEmptyText.ToString();
            myPanech.GraphObjList.Add(text);
        }        

        private void SetTextParams( ref TextObj p_text)
        {
            // Pane-fraction coordinates make the label positions independent of axis scales.
            p_text.Location.CoordinateFrame     = CoordType.PaneFraction;
            p_text.FontSpec.FontColor           = Color.Black;
            p_text.FontSpec.IsBold              = true;
            p_text.FontSpec.Size                = 10;
            p_text.FontSpec.Border.IsVisible    = false;
            p_text.FontSpec.Border.Color        = Color.Black;
            p_text.FontSpec.Fill.IsVisible      = false;
            p_text.Location.AlignH              = AlignH.Center;
            p_text.Location.AlignV              = AlignV.Top;
            p_text.IsVisible                    = false;
        }

        /// <summary>
        /// Adds bar indicating barred channels
        /// </summary>
        private void AddBarredBar(GraphPane myPanech, ePanes p_pane)
        {
            HiLowBarItem barredGraph = myPanech.AddHiLowBar(GlobalResource.frmSpectrumViewMsg_Barred, new double[0], new double[0], new double[0], Color.Gray);
            barredGraph.Bar.Fill = new Fill(Color.Gray, Color.White, Color.Gray);            
            barredGraph.Tag = eBars.eBarredBar.ToString();
            barredGraph.Label.IsVisible = false;    
        }

        /// <summary>
        /// Adds bar indicating not-scanned channels
        /// </summary>
        private void AddNotScannedBar(GraphPane myPanech, ePanes p_pane)
        {
            HiLowBarItem notScannedGraph = myPanech.AddHiLowBar(GlobalResource.frmSpectrumViewMsg_NotScanned, new double[0], new double[0], new double[0], Color.Gray);
            notScannedGraph.Bar.Fill = new Fill(Color.White, Color.White, Color.White);
            notScannedGraph.Bar.Border = new Border();
            notScannedGraph.Tag = eBars.eNotScannedBar.ToString();
            notScannedGraph.Label.IsVisible = false;
        }

        /// <summary>
        /// Adds bar indicating selected ACS channels
        /// </summary>
        private void AddACSBar(GraphPane myPanech, ePanes p_pane)
        {
            HiLowBarItem acsGraph = myPanech.AddHiLowBar(GlobalResource.frmSpectrumViewMsg_SelectedACS, new double[0], new double[0], new double[0], Color.Black);
            acsGraph.Bar.Fill = new Fill(Color.Black, Color.Black, Color.Black);
            acsGraph.Tag = eBars.eAcsBar.ToString();
            acsGraph.Label.IsVisible = false;
        }

        /// <summary>
        /// Sets ZedGraphControl size to the size of external container (PictureBox)
        /// </summary>
        private void SetSize()
        {
            // Places the control 10 px in and 20 px smaller than the client area; a 930x727 client
            // gives 910x707. It is called after every layout or visibility change and on Resize.
            zedGraphControl1.Location = new System.Drawing.Point(CBW_INDEX_10, CBW_INDEX_10);
            zedGraphControl1.Size = new System.Drawing.Size(this.ClientRectangle.Width - CBW_INDEX_20,
                                                            this.ClientRectangle.Height - CBW_INDEX_20);            
        }

        /// <summary>
        /// Hide bar labels
        /// </summary>
        private void ShowBarLabels()
        {
            // Hides every label, then lets only the first pane's labels follow curve visibility.
            // The master legend therefore lists each bar once, and never the first CBW curve.
            foreach (GraphPane myPanech in m_masterPane.PaneList)
            {
                foreach (CurveItem barGraph in myPanech.CurveList)
                {
                    barGraph.Label.IsVisible = false;
                }
            }

            foreach (CurveItem barGraph in m_masterPane.PaneList[0].CurveList)
            {
                barGraph.Label.IsVisible = barGraph.IsVisible;
                if (((String)barGraph.Tag).Equals(eBars.eCbwBar1.ToString()))
                {
                    barGraph.Label.IsVisible = false;
                }
            }
        }

        /// <summary>
        /// Initialize Site and Antenna menus state according to network configuration
        /// </summary>
        private void InitMenus()
        {
            // Site items are enabled only when both sites are available, since turning one off
            // needs the other.
            if (BothAvailable)
            {
                mnuSiteLocal.Enabled = true;
                tlsSiteLocal.Enabled = true;
                mnuSiteRemote.Enabled = true;
                tlsSiteRemote.Enabled = true;
            }
            else
            {
                mnuSiteRemote.Enabled = false;
                tlsSiteRemote.Enabled = false;
                mnuSiteLocal.Enabled = false;
                tlsSiteLocal.Enabled = false;
            }

            // Antenna items are first set from m_antBOff, then enabled if either site reports
            // antenna B by AntennaBEnabled, which also accepts eBoth.
            if (m_antBOff)
            {
                mnuAntennaB.Enabled = false;
                tlsAntennaB.Enabled = false;
                mnuAntennaA.Enabled = false;
                tlsAntennaA.Enabled = false;
            }
            else
            {
                mnuAntennaB.Enabled = true;
                tlsAntennaB.Enabled = true;
                mnuAntennaA.Enabled = true;
                tlsAntennaA.Enabled = true;
            }

            if (AntennaBEnabled(true) || (RemoteAvailable && AntennaBEnabled(false)))
            {
                mnuAntennaB.Enabled = true;
                tlsAntennaB.Enabled = true;
                mnuAntennaA.Enabled = true;
                tlsAntennaA.Enabled = true;
            }

            // If the link is down the current channel is hidden by the application; that call
            // already syncs the menu item.
            if (Link.LinkManager != null)
            {
                if (!Link.LinkManager.LinkAvailable)
                {
                    UpdateCurrentChannelVisibility(eCbwVisibility.eHideApp);
                    return;
                }
            }
            mnuShowCurrentChannel.Checked = IsShowCurrentChannel;
            mnuShowCurrentChannel.Enabled = m_isCurrentChannelEnabled;
        }

        /// <summary>
        /// Updates Site and Antenna menus state according to network configuration
        /// </summary>
        private void UpdateMenus()
        {
            // Runs on each remote spectrum update: the remote site item is enabled while the local
            // site is shown.
            if (!m_localOff)
            {
                mnuSiteRemote.Enabled = true;
                tlsSiteRemote.Enabled = true;
            }
            else
            {
                mnuSiteRemote.Enabled = false;
                tlsSiteRemote.Enabled = false;
            }
        
            // Antenna B items are enabled only while antenna A is shown and either site has
            // antenna B.
            if (!m_antAOff)
            {
                if (AntennaBEnabled(true) || AntennaBEnabled(false))
                {
                    mnuAntennaB.Enabled = true;
                    tlsAntennaB.Enabled = true;
                }                
                else
                {
                    mnuAntennaB.Enabled = false;
                    tlsAntennaB.Enabled = false;
                }
            }
            else
            {
                mnuAntennaB.Enabled = false;
                tlsAntennaB.Enabled = false;
            }

        }

        /// <summary>
        /// Shows site and antenna labels
        /// </summary>
        private void ShowAntennaAndSiteLabels()
        {       
            // A switched-off site or antenna hides its label and centres the other at 0.5. For
            // example, remote off with both antennas puts the local label at y 0.5 and the antenna
            // labels at x 0.25 / 0.75.
            if (m_localOff || m_remoteOff ||
                m_antAOff || m_antBOff)
            {                
                // Only one site can be off at a time, because the site items lock each other out.
                if (m_localOff)
                {
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eLocal.ToString()]).IsVisible = false;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eRemote.ToString()]).IsVisible = true;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eRemote.ToString()]).Location.Y = TITLE_50;
                }
                else if (m_remoteOff)
                {
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eRemote.ToString()]).IsVisible = false;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eLocal.ToString()]).IsVisible = true;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eLocal.ToString()]).Location.Y = TITLE_50;
                }
                else
                {
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eLocal.ToString()]).IsVisible = true;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eLocal.ToString()]).Location.Y = TITLE_25;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eRemote.ToString()]).IsVisible = true;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eRemote.ToString()]).Location.Y = TITLE_75;                
                }

                // Antenna labels are placed along X the same way site labels are placed along Y.
                if (m_antAOff)
                {
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaA.ToString()]).IsVisible = false;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaB.ToString()]).IsVisible = true;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaB.ToString()]).Location.X = TITLE_50;    
                }
                else if (m_antBOff)
                {
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaB.ToString()]).IsVisible = false;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaA.ToString()]).IsVisible = true;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaA.ToString()]).Location.X = TITLE_50;
                }
                else
                {
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaA.ToString()]).IsVisible = true;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaA.ToString()]).Location.X = TITLE_25;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaB.ToString()]).IsVisible = true;
                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaB.ToString()]).Location.X = TITLE_75;
                }
            }
            else
            {
                ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eLocal.ToString()]).IsVisible = true;
                ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eLocal.ToString()]).Location.Y = TITLE_25;
                ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eRemote.ToString()]).IsVisible = true;
                ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eRemote.ToString()]).Location.Y = TITLE_75;

                ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaA.ToString()]).IsVisible = true;
                ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaA.ToString()]).Location.X = TITLE_25;
                ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaB.ToString()]).IsVisible = true;
                ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eAntennaB.ToString()]).Location.X = TITLE_75;
            }
        }

        /// <summary>
        /// Adds bars to the graph
        /// </summary>
        private void UpdateBars(GraphPane myPanech, ePanes p_pane)
        {
            // Picks the data object of the pane's site.
            CSpectrumData spectrumDataObj = null;

            switch (p_pane)
            {
                case ePanes.eLocalAntA:
                case ePanes.eLocalAntB:
                    spectrumDataObj = m_spectrumLocalDataObj;
                    break;

                case ePanes.eRemoteAntA:
                case ePanes.eRemoteAntB:
                    spectrumDataObj = m_spectrumRemoteDataObj;
                    break;
            }

            // Without data the pane is emptied and shows "No Data".
            if (spectrumDataObj == null || !spectrumDataObj.HasData)
            {                                
                ClearGraph(myPanech);
                ShowEmptyText(myPanech, true);
                return;
            }

            // Data present: hide "No Data", restore the base tic cleared by ClearGraph and stamp
            // the time.
            ShowEmptyText(myPanech, false);            

            // Set Base
            myPanech.XAxis.Scale.BaseTic = m_baseTicForXAxis;

            // Update TimeStamp
            UpdateTimeStamp(myPanech, spectrumDataObj.TimeStamp);

            switch (p_pane)
            {
                case ePanes.eLocalAntA:
                case ePanes.eRemoteAntA:
                    // Antenna A panes take the antenna A lists.
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eChannelBar.ToString())].Points = spectrumDataObj.ChannelsPointsAntA;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eMaxBar.ToString())].Points = spectrumDataObj.MaxPointsAntA;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eAverageBar.ToString())].Points = spectrumDataObj.AveragePointsAntA;
                    // DFS and radar curves are absent in high resolution, so they are checked
                    // first.
                    if (myPanech.CurveList.IndexOfTag(eBars.eDfsAvailable.ToString()) != -1)
                    {
                        myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eDfsAvailable.ToString())].Points = spectrumDataObj.DfsAvailablePointsAntA;
                    }
                    if (myPanech.CurveList.IndexOfTag(eBars.eRadarBar.ToString()) != -1)
                    {
                        myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eRadarBar.ToString())].Points = spectrumDataObj.RadarPointsAntA;
                    }
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eCbwBar1.ToString())].Points = spectrumDataObj.CbwPointsAntA;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eCbwBar2.ToString())].Points = spectrumDataObj.CbwPointsBase;
                    break;

                case ePanes.eLocalAntB:
                case ePanes.eRemoteAntB:
                    // Antenna B panes take the antenna B lists.
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eChannelBar.ToString())].Points = spectrumDataObj.ChannelsPointsAntB;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eMaxBar.ToString())].Points = spectrumDataObj.MaxPointsAntB;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eAverageBar.ToString())].Points = spectrumDataObj.AveragePointsAntB;
                    if (myPanech.CurveList.IndexOfTag(eBars.eDfsAvailable.ToString()) != -1)
                    {
                        myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eDfsAvailable.ToString())].Points = spectrumDataObj.DfsAvailablePointsAntB;
                    }
                    if (myPanech.CurveList.IndexOfTag(eBars.eRadarBar.ToString()) != -1)
                    {
                        myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eRadarBar.ToString())].Points = spectrumDataObj.RadarPointsAntB;
                    }
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eCbwBar1.ToString())].Points = spectrumDataObj.CbwPointsAntB;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eCbwBar2.ToString())].Points = spectrumDataObj.CbwPointsBase;
                    break;
            }                       
            
            // ACS and barred lists are shared by both antennas and exist only in standard
            // resolution.
            if (myPanech.CurveList.IndexOfTag(eBars.eAcsBar.ToString()) != -1)
            {
                myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eAcsBar.ToString())].Points = spectrumDataObj.AcsPoints;
            }

            if (myPanech.CurveList.IndexOfTag(eBars.eBarredBar.ToString()) != -1)
            {
                myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eBarredBar.ToString())].Points = spectrumDataObj.BarredPoints;
            }
            // Not-scanned points always come from the local data object, also for remote panes.
            myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eNotScannedBar.ToString())].Points = m_spectrumLocalDataObj.NotScannedPoints;
        }

        /// <summary>
        /// Adds DFS bars to the graph
        /// </summary>
        private void UpdateDfsBars(GraphPane myPanech, ePanes p_pane)
        {
            // Called only from standard-resolution paths, where the DFS and radar curves exist, so
            // there is no -1 check.
            CSpectrumData spectrumDataObj = null;

            switch (p_pane)
            {
                case ePanes.eLocalAntA:
                case ePanes.eLocalAntB:
                    spectrumDataObj = m_spectrumLocalDataObj;
                    break;

                case ePanes.eRemoteAntA:
                case ePanes.eRemoteAntB:
                    spectrumDataObj = m_spectrumRemoteDataObj;
                    break;
            }

            switch (p_pane)
            {
                case ePanes.eLocalAntA:
                case ePanes.eRemoteAntA:
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eDfsAvailable.ToString())].Points = spectrumDataObj.DfsAvailablePointsAntA;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eRadarBar.ToString())].Points = spectrumDataObj.RadarPointsAntA;
                    break;

                case ePanes.eLocalAntB:
                case ePanes.eRemoteAntB:
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eDfsAvailable.ToString())].Points = spectrumDataObj.DfsAvailablePointsAntB;
                    myPanech.CurveList[myPanech.CurveList.IndexOfTag(eBars.eRadarBar.ToString())].Points = spectrumDataObj.RadarPointsAntB;
                    break;
            }
        }

        /// <summary>
        /// Sets site name used by MessageBox
        /// </summary> 
        private void SetSiteName(GlobalConsts.eCommunityType p_community)
        {
            // Names longer than 20 characters become the first 18 plus "...", 21 characters in
            // all. An empty name gets the default constant. Both the pane label and the twin items
            // are updated.
            try
            {
                string siteName = string.Empty;

                if (p_community == GlobalConsts.eCommunityType.ELeft)
                {
                    siteName = Link.LocalSiteReflector.Name;
                    if (string.IsNullOrEmpty(siteName))
                        siteName = GlobalConsts.LOCAL_SITE_NAME;
                    else if (siteName.Length > 20)
                        siteName = siteName.Substring(0, 18) + "...";

                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eLocal.ToString()]).Text = siteName;

                    mnuSiteLocal.Text = siteName;
                    tlsSiteLocal.Text = siteName;
                }
                else
                {    
                    siteName = Link.RemoteSiteReflector.Name;
                    if (string.IsNullOrEmpty(siteName))
                        siteName = GlobalConsts.REMOTE_SITE_NAME;
                    else if (siteName.Length > 20)
                        siteName = siteName.Substring(0, 18) + "...";

                    ((TextObj)m_masterPane.GraphObjList[eGraphObjects.eRemote.ToString()]).Text = siteName;

                    mnuSiteRemote.Text = siteName;
                    tlsSiteRemote.Text = siteName;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Prepares SSiteData struct - used for CBW prints and calculations
        /// </summary>
        private SSiteData BuildSiteData(GlobalConsts.eCommunityType p_community)
        {
            // Starts invalid. Exceptions are logged and the partly filled struct is returned.
            SSiteData data = new SSiteData();
            data.IsValid = false;
            data.IsMaster = false;
            bool isValid = false;

            try
            {
                data.FreqList = new List<double>();
                // IsValid ends up true exactly when this channel list is non-empty; the later "&=
                // true" steps leave it unchanged.
                double[] freqArrray = Link.FrequencyManager.GetChannelsArrayDouble(p_community);
                if (freqArrray != null && freqArrray.Length > 0)
                {
                    data.FreqList.AddRange(freqArrray);
                    isValid = true;
                }

                data.CbwFreqList = new List<double>();
                freqArrray = Link.FrequencyManager.GetCbwArrayDouble(p_community);
                if (freqArrray != null && freqArrray.Length > 0)
                {
                    data.CbwFreqList.AddRange(freqArrray);
                    isValid &= true;
                }

                data.AcsFreqList = new List<double>();
                freqArrray = Link.FrequencyManager.GetAcsChannelsArrayDouble(p_community);
                if (freqArrray != null && freqArrray.Length > 0)
                {
                    data.AcsFreqList.AddRange(freqArrray);
                    isValid &= true;
                }

                // The admin state map is taken as returned, with 0 passed as given.
                data.AdminStateList = Link.FrequencyManager.GetAdminChannelsFreqList(p_community, 0);
                if (data.AdminStateList != null && data.AdminStateList.Count > 0)
                {
                    isValid &= true;
                }

                // The site counts as master when the community equals its reflector's
                // MasterCommunityType.
                if (p_community == GlobalConsts.eCommunityType.ELeft && p_community == Link.LocalSiteReflector.MasterCommunityType)
                {
                    data.IsMaster = true;
                }
                else if (p_community == GlobalConsts.eCommunityType.ERight && p_community == Link.RemoteSiteReflector.MasterCommunityType)
                {
                    data.IsMaster = true;
                }

                // Update RSS
                if (p_community == GlobalConsts.eCommunityType.ELeft)
                {
                    // RSS is copied from the current struct so a rebuild keeps the last readings.
                    data.RssAntA = m_localSiteData.RssAntA;
                    data.RssAntB = m_localSiteData.RssAntB;
                    
                }
                else if (p_community == GlobalConsts.eCommunityType.ERight)
                {
                    data.RssAntA = m_remoteSiteData.RssAntA;
                    data.RssAntB = m_remoteSiteData.RssAntB;
                }

                data.IsValid  = isValid;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return data;
        }

        /// <summary>
        /// Calculates Y axis max of the all points in all curves
        /// </summary>
        private double CalcYAxisMax(GraphPane myPanech)
        {            
            // Only curve maxima strictly between -50 and 0 count. For example, curves topping at
            // -60, -38 and 3 give -38, and no qualifying curve gives -50.
            double min = 0;
            double max = 0;
            double min2 = 0;
            double max2 = 0;
            double yMax = Y_DEFAULT_MAX;

            foreach (CurveItem c in myPanech.CurveList)
            {
                if (c.Points.Count > 0)
                {
                    // GetRange reports the Y range in max2, the value used here.
                    c.GetRange(out min, out max, out min2, out max2, true, true, myPanech);
                    if (max2 < 0 && max2 > Y_DEFAULT_MAX)
                    {
                        yMax = Math.Max(max2, yMax);
                    }
                }
            }

            return yMax;
        }

		/// <summary>
        /// Updates the TimeStamp in the X axis title of the Graph
        /// </summary>
        /// <param name="graph">Specified master pane</param>
        /// <param name="p_timestamp">Time value to show</param>
        private static void UpdateTimeStamp(GraphPane graph, string p_timestamp)
        {
            // An empty stamp strips the stamped title back to the plain one, or does nothing if no
            // stamp is shown.
            if (p_timestamp.Equals(string.Empty))
            {
                if (graph.XAxis.Title.Text.IndexOf(TIME_STAMP) == -1)
                {
                    return;
                }
                graph.XAxis.Title.Text = X_AXIS_TITLE_WITHOUT_TIME_STAMP;  
                
                return;
            }
            // The stamped template is put in first, so the replacement below always has a time
            // field.
            if (graph.XAxis.Title.Text.IndexOf(TIME_STAMP) == -1)
            {
                graph.XAxis.Title.Text = X_AXIS_TITLE_WITH_TIME_STAMP;                 
            }
            // The time field runs from just after the first ':' to just before the last ')'. The
            // Replace matches only if TIME_STAMP ends at that first ':'.
            int index = graph.XAxis.Title.Text.IndexOf(":");
            int end = graph.XAxis.Title.Text.LastIndexOf(")");
            string curTime = graph.XAxis.Title.Text.Substring(index + 1, end - index - 1);

            graph.XAxis.Title.Text = graph.XAxis.Title.Text.Replace((TIME_STAMP + curTime), (TIME_STAMP + " " + p_timestamp)); 
        }

        /// <summary>
        /// Adds Event Handlers required for MVC interaction
        /// </summary>
        private void AddHandlers()
        {
            // Reflector and FrequencyManager handlers are attached only when a link manager
            // exists; the timer handler is always attached.
            if (Link.LinkManager != null)
            {
                Link.LinkManager.BLStateMachine.TransitionCompleted += new TransitionCompletedEventHandler(BLStateMachine_TransitionCompleted);
                
                if (LocalAvailable)
                {
                    Link.LocalSiteReflector.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                }
                if (RemoteAvailable)
                {
                    Link.RemoteSiteReflector.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);
                }
                if (LocalAvailable || RemoteAvailable)
                {
                    if (m_isHighResolution == false)
                    {
                        // Only standard resolution listens for channel data changes.
                        Link.FrequencyManager.ChannelsDataUpdated += FrequencyManager_ChannelsDataUpdated;
                    }
                }
            }
            
            m_timer.Tick += new EventHandler(m_timer_Tick);     
        }
        
        /// <summary>
        /// Removes Event Handlers
        /// </summary>
        private void RemoveHandlers()
        {
            // Unsubscribes every handler regardless of which were added; removing an absent
            // delegate has no effect.
            if (Link.LinkManager != null)
            {
                Link.LinkManager.BLStateMachine.TransitionCompleted -= new TransitionCompletedEventHandler(BLStateMachine_TransitionCompleted);
                Link.LocalSiteReflector.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                Link.RemoteSiteReflector.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);
                Link.FrequencyManager.ChannelsDataUpdated -= FrequencyManager_ChannelsDataUpdated;
            }
            
            // Polling stops before its handler is removed.
            if (m_timer != null)
            {
                m_timer.Enabled = false;
                m_timer.Tick -= new EventHandler(m_timer_Tick); 
            }
        }

        /// <summary>
        /// Add handler to Remote Site Reflector on disconnection detection event
        /// </summary>        
        private void AddRemoteSiteHandlers()
        {
            if (Link.LinkManager != null)
            {
                // Removing first keeps exactly one subscription across repeated link-up events.
                Link.RemoteSiteReflector.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);                
                Link.RemoteSiteReflector.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);
            }
        }

        /// <summary>
        /// Enable/Disable relevant actions
        /// </summary>        
        private void EnableActions(bool p_started)
        {
            // p_started true enables Stop and Restart and disables Start; false does the reverse.
            tlsStart.Enabled = !p_started;
            mnuStart.Enabled = !p_started;
            tlsStop.Enabled = p_started;
            mnuStop.Enabled = p_started;
            tlsRestart.Enabled = p_started;
            mnuRestart.Enabled = p_started;
        }

        /// <summary>
        /// Applies disconnect detection
        /// </summary>         
        private void ApplyDisconnection()
        {
            // Disconnection disables every command and greys every pane.
            tlsStart.Enabled = false;
            tlsStop.Enabled = false;
            tlsRestart.Enabled = false;

            mnuStart.Enabled = false;
            mnuStop.Enabled = false;
            mnuRestart.Enabled = false;

            foreach (GraphPane myPanech in m_masterPane.PaneList)
            {  
                    myPanech.Chart.Fill = new Fill(SystemColors.Control);  
            }
        }

        /// <summary>
        /// Applies link on/off
        /// </summary>        
        private void ApplyLinkOnOff(bool p_isOn)
        {
            foreach (GraphPane myPanech in m_masterPane.PaneList)
            {
                // Only remote panes change. Link on restores the gradient set by CreateGraph.
                if (myPanech.Tag.ToString().Equals(ePanes.eRemoteAntA.ToString()) || myPanech.Tag.ToString().Equals(ePanes.eRemoteAntB.ToString()))
                {
                    if (p_isOn)
                    {
                        myPanech.Chart.Fill = new Fill(Color.White, Color.FromArgb(255, 255, 166), 90f);
                    }
                    else
                    {
                        myPanech.Chart.Fill = new Fill(SystemColors.Control);
                    }
                }
            }
        }              
        
        /// <summary>
        /// Adds Help options menu item at manager level
        /// </summary>        
        private void InitHelpMenu()
        {
            try
            {
                // The manager help item is hidden when its help file is missing.
                if (!File.Exists(HelpUtility.HelpPath))
                {
                    mnuAppHelp.Visible = false;
                }
                else
                {
                    mnuAppHelp.Text = m_SeltaVelName + " " + GlobalResource.genTxt_mnuHelp + "...";                
                    mnuAppHelp.Visible = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Fill layout parameters from registry
        /// </summary>        
        private void GetLayoutFromRegistry()
        {
            try
            {
                // OpenSubKey returns null for a missing key, so on first run a later call in this
                // chain throws. The exception is caught and logged, and no layout is restored.
                Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.
                                            OpenSubKey("SOFTWARE").
                                            OpenSubKey(m_LanmeraCompany).
                                            OpenSubKey(m_SeltaVelName.Replace(" ", "")).
                                            OpenSubKey(REG_FORM_SUB_DIR);

                if (key != null)
                {
                    if (key.GetValue("height") != null)
                        this.Height = Convert.ToInt32(key.GetValue("height"));
                    if (key.GetValue("width") != null)
                        this.Width = Convert.ToInt32(key.GetValue("width"));
                    if (key.GetValue("left") != null)
                        this.Left = Convert.ToInt32(key.GetValue("left"));
                    if (key.GetValue("top") != null)
                        this.Top = Convert.ToInt32(key.GetValue("top"));

                    // Flags are only raised here; a stored "0" leaves the false defaults.
                    if (key.GetValue("showmax") != null && key.GetValue("showmax").ToString().Equals("1"))
                    {
                        m_isShowMax = true;
                        mnuShowMax.Checked = true;
                    }
                    if (key.GetValue("showavg") != null && key.GetValue("showavg").ToString().Equals("1"))
                    {
                        m_isShowAvg = true;
                        mnuShowAvg.Checked = true;
                    }
                    // DFS is restored only while its item is enabled, which Form1_Load decides
                    // first.
                    if (key.GetValue("showdfs") != null && mnuShowDfs.Enabled && key.GetValue("showdfs").ToString().Equals("1"))
                    {
                        m_isShowDFSInfo = true;
                        mnuShowDfs.Checked = true;
                    }
                    // A missing value gives Convert.ToInt32(null) = 0, which is
                    // FormWindowState.Normal.
                    this.WindowState = (System.Windows.Forms.FormWindowState)Convert.ToInt32(key.GetValue("windowstate"));
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Saves layout parameters to registry
        /// </summary>        
        private void SetLayoutToRegistry()
        {
            try
            {
                // CreateSubKey opens or creates each level writable, matching the read path.
                Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE").
                                                     CreateSubKey(m_LanmeraCompany).
                                                     CreateSubKey(m_SeltaVelName.Replace(" ", "")).
                                                     CreateSubKey(REG_FORM_SUB_DIR);

                key.SetValue("height", this.Height, Microsoft.Win32.RegistryValueKind.DWord);
                key.SetValue("width", this.Width);
                key.SetValue("left", this.Left);
                key.SetValue("top", this.Top);
                // Flags are stored as "1"/"0" strings, the form GetLayoutFromRegistry compares
                // against.
                key.SetValue("showmax", (IsShowMax == true)?"1":"0");
                key.SetValue("showavg", (IsShowAvg == true) ? "1" : "0");
                key.SetValue("showdfs", (IsShowDFSInfo == true) ? "1" : "0");
                key.SetValue("windowstate", (int)this.WindowState);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Show No Data Txt
        /// </summary>
        private void ShowEmptyText(GraphPane myPanech, bool p_isShow)
        {
            ((TextObj)myPanech.GraphObjList[eGraphObjects.eEmptyText.ToString()]).IsVisible = p_isShow;               
        }

        #endregion

        #region Local Properties

        /// <summary>
        /// Check if Show Max menu item is checked
        /// </summary>
        private bool IsShowMax
        {
            get
            {
                return m_isShowMax;
            }
        }

        /// <summary>
        /// Check if Show Average menu item is checked
        /// </summary>
        private bool IsShowAvg
        {
            get
            {
                return m_isShowAvg;
            }
        }

        /// <summary>
        /// Check if Show DFS menu item is checked
        /// </summary>
        private bool IsShowDFSInfo
        {
            get
            {               
                return m_isShowDFSInfo;
            }
        }

        /// <summary>
        /// Check if Show Current Channel menu item is checked
        /// </summary>
        private bool IsShowCurrentChannel
        {
            get
            {
                // Both conditions must hold, so the context menu and new panes see false while the
                // application hides the bar.
                return m_isShowCurrentChannel && m_isCurrentChannelEnabled;
            }
        }

        /// <summary>
        /// Check if remote site is connected
        /// </summary>
        private bool RemoteAvailable
        {
            get
            {
                // Needs a link manager, an available link and remote spectrum support.
                return (Link.LinkManager != null) &&
                        (Link.LinkManager.LinkAvailable) &&
                        (Link.RemoteProductId.SpectrumSupported);
            }
        }

        /// <summary>
        /// Check if the MVC Product Id supports spectrum view
        /// </summary>
        private bool LocalAvailable
        {
            get
            {
                // Local availability depends only on product support.
                return (Link.LocalProductId.SpectrumSupported);
            }
        }

        /// <summary>
        /// Check if remote site is connected and both Local and Remote self supports spectrum view
        /// </summary>
        private bool BothAvailable
        {
            get
            {
                return (LocalAvailable && RemoteAvailable);
            }
        }

        /// <summary>
        /// Check if Antenna B menu item is enabled
        /// </summary>
        private bool AntennaBEnabled(bool p_isLocal)
        {
            if (p_isLocal)
            {
                // eTwoAntennas or eBoth counts. A missing reflector or antenna parameters gives
                // false.
                if (Link.LocalSiteReflector != null 
                && (Link.LocalSiteReflector.AntennaParamsObj != null) 
                && ((Link.LocalSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.eTwoAntennas) 
                || (Link.LocalSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.eBoth)))
                {
                    return true;
                }
            }
            else
            {
                if (Link.RemoteSiteReflector != null && (Link.RemoteSiteReflector.AntennaParamsObj != null))
                {
                    if ((Link.RemoteSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.eTwoAntennas) || (Link.RemoteSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.eBoth))
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Check if Antenna B menu item is enabled
        /// (According to single or dual mode not according to current state reported from the odu)
        /// </summary>
        private bool AntennaBEnabledOnLoad(bool p_isLocal)
        {           
            if (p_isLocal)
            {
                // At load only eTwoAntennas counts, unlike AntennaBEnabled.
                if (Link.LocalSiteReflector != null && (Link.LocalSiteReflector.AntennaParamsObj != null) && Link.LocalSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.eTwoAntennas)                                 
                {
                    return true;
                }
            }
            else
            {
                if (Link.RemoteSiteReflector != null && (Link.RemoteSiteReflector.AntennaParamsObj != null) && Link.RemoteSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.eTwoAntennas)
                {
                    return true;
                }
            }

            return false;
        }
        #endregion
        #region UHP_methods

        /// <summary>
        /// Prepares SSiteData struct - used for CBW prints and calculations
        /// </summary>
        private SSiteData BuildSiteDataHR(GlobalConsts.eCommunityType p_community)
        {
            // Fills only the CBW range, taken by GetCbwArrayDouble from the local site for both
            // communities. IsValid is true when that range exists.
            SSiteData data = new SSiteData();
            data.IsValid = false;
            data.IsMaster = false;
            bool isValid = false;

            try
            {
                data.CbwFreqList = new List<double>();
                double[] freqArrray = GetCbwArrayDouble();
                if (freqArrray != null && freqArrray.Length > 0)
                {
                    data.CbwFreqList.AddRange(freqArrray);
                    isValid = true;
                }

                if (p_community == GlobalConsts.eCommunityType.ELeft && p_community == Link.LocalSiteReflector.MasterCommunityType)
                {
                    data.IsMaster = true;
                }
                else if (p_community == GlobalConsts.eCommunityType.ERight && p_community == Link.RemoteSiteReflector.MasterCommunityType)
                {
                    data.IsMaster = true;
                }

                data.IsValid = isValid;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return data;
        }

        /// <summary>
        /// Creates a range containing the Cbw channel limits.
        /// </summary>
        /// <returns>Double array containing the Cbw lower and upper channel limits or null for failure.</returns>
        internal double[] GetCbwArrayDouble()
        {
            double[] freqArray = null;
            double startFreq, stopFreq;
            int centerFreq;
            int bandwidth;

            try
            {
                startFreq = 0;
                stopFreq = 0;
                // Both readings are divided by 1000. The bandwidth goes through Convert.ToInt32,
                // which rounds.
                centerFreq = Link.LocalSiteReflector.CurrentAirFrequency / 1000;
                bandwidth = Convert.ToInt32(Link.LocalSiteReflector.CurrentChannelBandwidthValue / 1000);

                // The range is the center plus and minus half the bandwidth; center 5800 with
                // bandwidth 20 gives [5790, 5810].
                switch (bandwidth)
                {
                    case CBW_INDEX_5:
                        startFreq = centerFreq - 2.5;
                        stopFreq = centerFreq + 2.5;
                        break;

                    case CBW_INDEX_10:
                        startFreq = centerFreq - 5;
                        stopFreq = centerFreq + 5;
                        break;

                    case CBW_INDEX_20:
                        startFreq = centerFreq - 10;
                        stopFreq = centerFreq + 10;
                        break;

                    case CBW_INDEX_40:
                        startFreq = centerFreq - 20;
                        stopFreq = centerFreq + 20;
                        break;
                }

                // An unrecognised bandwidth leaves both at 0, so null is returned. Exceptions also
                // return null.
                if (startFreq < stopFreq)
                {
                    freqArray = new double[2];                       
                    freqArray[0] = startFreq;
                    freqArray[1] = stopFreq;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
            return freqArray;
        }

        #endregion UHP_methods

        /// <summary>
        /// Opens the timeout dialog modally; reachable only when the constructor kept the button.
        /// </summary>
        private void tlsTimeout_Click(object sender, EventArgs e)
        {
            SpectrumTimeout frm = new SpectrumTimeout();
            frm.ShowDialog();
        }
    }    
    
}
