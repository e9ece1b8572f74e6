/*
 * Provides a WinForms control that upgrades device software from a .swu package over SNMP and FTP.
 * A copier BackgroundWorker unpacks the package, then swu.xml sets the project type, release text
 * and version flags. Added addresses are queried through CSNMPHandler, and each reply is grouped
 * into m_SitesForSWUDictionary and redrawn in treeGVJobs as link rows with site children whose Tag
 * holds the SiteForSWU. Starting, either now or from a one-shot timer, hands (link, site) index
 * pairs to a worker pool. Each worker backs up or downloads configuration, generates files,
 * uploads them and can reset the unit, then takes the next pair from a shared cursor.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.IO;

using WmuxTreeGridView;

using WmuxDALCommon;
using WmuxDALIntefaces;
using ZalmeRio;
using WmuxCommonCS;
using BraveRo;
using BraveRo.Events;
using BrireNor.WinForm.Properties;
using WmuxSnmpMng;
using Dart.Snmp;
using Microsoft.Win32;
// System.Net and Dart.Snmp both declare IPEndPoint; this screen means the framework's.
using IPEndPoint = System.Net.IPEndPoint;

using Caliburn.Micro;

using System.Diagnostics;

namespace BrireNor.WinForm
{
    /// <summary>
    /// Two constructors fill the site list directly. The parameterless one leaves setup to the Load
    /// handler, which builds the SNMP handler, dictionaries and workers from BL_CLAdapter when no
    /// handler exists yet.
    /// </summary>
    public class frmSoftwareUpgradeMain : UserControl, IContextHelp, ISectorDialog, ISwuManager, IDisposable
    {
        #region Constants

        /// <summary>
        /// Upper bound on entries in m_IPAddressesDictionary. Single-site and file adds both refuse
        /// new sites once it is reached, and a file add also stops after this many valid lines from
        /// one file.
        /// </summary>
        private const int MAX_NUMBER_OF_SITES_TO_BE_UPGRADED            = 256;
        /// <summary>
        /// Field separator of the site list text file, where one line reads
        /// ip,readCommunity,writeCommunity. SaveSwuConfiguration writes the same shape by swapping
        /// '|' for this character.
        /// </summary>
        private const char IP_PARAMS_SEPARATOR                          = ',';
        private const int MIN_HEIGHT                                    = 620;
        private const int MIN_WIDTH                                     = 940;
        /// <summary>
        /// Upper limit on how far ahead a delayed upgrade may be scheduled. It sets the date picker
        /// MaxDate and the cutoff in ValidateCorrectDate.
        /// </summary>
        private const int MAX_DELAY_DAYS                                = 14;
        /// <summary>
        /// A delayed start must be more than this many seconds away; otherwise StartDelayedSWU
        /// shows a validation error instead of arming the timer.
        /// </summary>
        private const int MIN_DELAY_SEC                                 = 30;

        /// <summary>
        /// Major-version thresholds that UpdateSWUPropertiesFromXML compares, per project type,
        /// with the first number of the package's swu_version. A package above its threshold is
        /// rejected, and other thresholds turn on CPU-id and web-integration support.
        /// </summary>
        private const int SWU_VERSION_MAJOR_1000                        = 3;
        private const int SWU_VERSION_MINOR_1000                        = 0;
        private const int SWU_VERSION_MAJOR_2000_CPU                    = 3;
        private const int SWU_VERSION_MINOR_2000                        = 0;
        private const int SWU_VERSION_MAJOR_2000_WI                     = 4;
        private const int SWU_VERSION_MAJOR_2000_2KTO5K                 = 5;
        private const int SWU_VERSION_MAJOR_3000                        = 1;
        private const int SWU_VERSION_MINOR_3000                        = 0;
        private const int SWU_VERSION_MAJOR_3000_WI                     = 2;
        private const int SWU_VERSION_MAJOR_3000_DOWNGRADE              = 3;
        private const int SWU_VERSION_MAJOR_GPS                         = 1;
        private const int SWU_VERSION_MINOR_GPS                         = 0;
        private const int SWU_VERSION_MAJOR_GPS_WI                      = 2;

        /// <summary>
        /// Returned by WFTitle; WFWidth and WFHeight return the two size constants below.
        /// </summary>
        private const string CURRENT_FORM_TITLE                         = "Software Upgrade Tool";

        private const int CURRENT_FORM_HEIGHT                           = 720;
        private const int CURRENT_FORM_WIDTH                            = 1080;

        #region  Local Log Messages
        
        /// <summary>
        /// Format used when an FTP probe fails: {0} takes the exception message and {1} the target
        /// address.
        /// </summary>
        private const string FTP_CONNECTION_ERROR                       = "{0} BrireNor::IsFTPConnectionAvailable - Error occurred to IP: {1}.";
        private const string FTP_EMPTY_IP_ERROR                         = "Attempt to FTP connection with empty IP Address.\n";
        /// <summary>
        /// Wraps e.Error.Message when a BackgroundWorker completes with an error.
        /// </summary>
        private const string ERROR_OCCURRED                             = "An error occurred: {0}";

        #endregion



        private const string WIN_FORM_TITLE                             = "Software Upgrade Tool";
        private const int WIN_FORM_HEIGHT                               = 720;
        private const int WIN_FORM_WIDTH                                = 1080;

        #endregion

        #region Fields
        /// <summary>
        /// Groups sites for display and processing. The key is "ip_remoteIp" for point-to-point
        /// links, or the sector id for WMUX5000 and WMUX5000_GPS units. Each value is the list of
        /// sites shown as children of one grid row.
        /// </summary>
        private Dictionary<string, List<SiteForSWU>> m_SitesForSWUDictionary;//sort SWU list
        /// <summary>
        /// Maps each added address to "ip|readCommunity|writeCommunity". The third field is the
        /// write community used for SNMP sets and resets. The count drives the 256 limit and the
        /// worker pool size.
        /// </summary>
        private Dictionary<string, string> m_IPAddressesDictionary;//isExist O(1)



        /// <summary>
        /// SNMP mode reported by each site's data, keyed by address. SetModeToODU and ResetDevice
        /// read it, so a site with no entry cannot be switched or reset.
        /// </summary>
        private Dictionary<string, GlobalConsts.SnmpMode> _snmpModeDictionary;//snmpMode


        /// <summary>
        /// Set from the package version in UpdateSWUPropertiesFromXML. m_cpuIdSupported is passed
        /// to CSWUHandler.GenerateNewFiles, and m_webIntSupported feeds ValidateWebIntSupporting.
        /// </summary>
        private bool m_cpuIdSupported = false;
        private bool m_webIntSupported = false;


        /// <summary>
        /// Pool of upgrade workers, grown in StartSWUProcess. Each worker is reused for further
        /// sites from its own RunWorkerCompleted handler.
        /// </summary>
        private List<BackgroundWorker> m_workersList;
        /// <summary>
        /// Unpacks the selected .swu package off the UI thread. While it is busy,
        /// HandleNoSitesStage keeps the start controls disabled and CanClose refuses to close.
        /// </summary>
        private BackgroundWorker m_bworkerCopier;
        private CSNMPHandler m_SNMPHandler;
        private GlobalConsts.eProjectType m_projectType;
        /// <summary>
        /// Default pool size, replaced by the registry value from GetMaxNumOfWorkers when that
        /// value is positive.
        /// </summary>
        private int m_maxNumerberOfWorkers = 10;
        private ICommunicationAdapter m_BL_CLAdapter;
        /// <summary>
        /// Stop flag read by every worker at the start of DoWork. Because it is static, it is
        /// shared by all instances of this control.
        /// </summary>
        private static bool m_wasStoped = false;
        /// <summary>
        /// Dispatch cursor. StartSWUProcess sets it while launching the first batch, and
        /// workerSWU_RunWorkerCompleted advances the link and site indexes to choose the next pair;
        /// -1 means nothing has been dispatched yet.
        /// </summary>
        private int m_currentWorkerIndex = -1;
        private int m_currentSiteIndex = -1;
        private int m_currentLinkIndex = -1;

        /// <summary>
        /// Registry path segments: settings live under
        /// HKCU\SOFTWARE\&lt;m_WmuxCompany&gt;\&lt;m_SeltaVelName without spaces&gt;.
        /// </summary>
        private string m_WmuxCompany = string.Empty;
        private string m_SeltaVelName = string.Empty;

        /// <summary>
        /// _isLoaded makes CreateSwuList add the initial device list only once, and it gates
        /// enabling Save for later manual additions. _isDowngrade comes from swu_type in swu.xml.
        /// </summary>
        private bool _isLoaded;
        private bool _isDowngrade;

        #endregion

        #region Events declarations

        /// <summary>
        /// Raised from CanClose on both the normal and the exception path.
        /// </summary>
        public event Action SoftwareUpgradeMainClosed;
        /// <summary>
        /// Receives trap text, address and severity from SendInternalTrap.
        /// </summary>
        public event Action<string, string, GlobalConsts.eTrapType> SendTrapToLogger;

        #endregion

        #region Properties

        public ICommunicationAdapter BL_CLAdapter
        {
            set { m_BL_CLAdapter = value; }
        }

        public string SeltaVelName
        {
            set { m_SeltaVelName = value; }
        }

        public string WmuxCompany
        {
            set { m_WmuxCompany = value; }
        }

        /// <summary>
        /// Addresses added automatically once a package loads, using LocalRoCommunity and
        /// LocalRwCommunity as their communities.
        /// </summary>
        public List<string> DevicesForSwu
        {
            get;
            set;
        }

        public string LocalRoCommunity
        {
            get;
            set;
        }

        public string LocalRwCommunity
        {
            get;
            set;
        }
        /// <summary>
        /// Write-only from outside; when it is set, SendInternalTrap also adds each trap to it.
        /// </summary>
        public IMpTrapCollection MpTrapCollection
        {
            private get;
            set;
        }
        /// <summary>
        /// Chosen SNMP version. Load copies it to the handler and the radio buttons, and
        /// AddSiteByUser queries with V1 only when it is V1, otherwise with V3.
        /// </summary>
        public GlobalConsts.SnmpMode SwuSnmpVersion
        {
            get;
            set;
        }
        #endregion

        #region Constructor

        /// <summary>
        /// This path only builds the controls. Fields, the SNMP handler and the workers are created
        /// later in frmSoftwareUpgradeMain_Load from BL_CLAdapter. The per-device reset option
        /// stays disabled until a package unpacks successfully.
        /// </summary>
        public frmSoftwareUpgradeMain()
        {
            InitializeComponent();
            chbIsResetNeeded.Enabled = false;


        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="p_SitesForSwu">sites collection</param>
        /// <param name="p_BL_CLAdapter">CL Adapter</param>
        /// <param name="p_projectType">project type</param>
        public frmSoftwareUpgradeMain(Dictionary<string, SiteForSWU> p_SitesForSwu, ICommunicationAdapter p_BL_CLAdapter, GlobalConsts.eProjectType p_projectType, string p_WmuxCompany, string p_SeltaVelName)
        {

            // Order matters here. InitPrivateMembers must create the dictionaries and
            // InitBackGroundWorkers the copier before any site is added or HandleNoSitesStage
            // runs.
            InitializeComponent();
            UIMethods.ApplyCultureToForm(this);

            InitLocalizedStrings();

            InitPrivateMembers(p_WmuxCompany, p_SeltaVelName);

            InitBackGroundWorkers();
            InitHelpMenu();

            // The handler is wired to this form's response methods before any query is issued.
            m_SNMPHandler = new CSNMPHandler(p_BL_CLAdapter);

            AddSNMPHandlers();

            this.m_projectType = p_projectType;


            // Each non-null entry with an address is stored as "ip|ro|rw" and grouped, and a
            // repeated address makes Dictionary.Add throw out of the constructor. No SNMP query is
            // sent, and this constructor does not redraw the grid itself.
            foreach (string key in p_SitesForSwu.Keys)
            {
                if (p_SitesForSwu[key] != null)
                {
                    if (!p_SitesForSwu[key].SiteData.IPAddress.Equals(string.Empty))
                    {
                        SiteDataSwu siteData = p_SitesForSwu[key].SiteData;
                        string newVal = string.Format("{0}|{1}|{2}", siteData.IPAddress, siteData.ReadCommunity, siteData.WriteCommunity);
                        m_IPAddressesDictionary.Add(siteData.IPAddress, newVal);

                        if (!string.IsNullOrEmpty(p_SitesForSwu[key].SiteData.IPAddress))
                        {
                            AddSiteForSWUDictionary(p_SitesForSwu[key]);
                        }
                    }
                }
            }
            // The initial list counts as already saved.
            btSaveIPs.Enabled = false;
        }

        public frmSoftwareUpgradeMain(Dictionary<string, CUnitData> p_sitesList, GlobalConsts.eProjectType p_projectType,
            string p_WmuxCompany, string p_SeltaVelName,string p_prefix,string p_objectID,string p_objectID2K,string p_objectIDGSS)
        {
            InitializeComponent();
            UIMethods.ApplyCultureToForm(this);

            InitLocalizedStrings();

            InitPrivateMembers(p_WmuxCompany, p_SeltaVelName);

            InitBackGroundWorkers();
            InitHelpMenu();

            this.m_projectType = p_projectType;
            // This handler is built from OID prefix strings rather than from an adapter.
            m_SNMPHandler = new CSNMPHandler(p_prefix, p_objectID, p_objectID2K, p_objectIDGSS);
            AddSNMPHandlers();

            StringBuilder errMsg = new StringBuilder();
            int rowNum = 0;

            // Rows are numbered from 1 so each error names its entry. All messages are gathered in
            // errMsg and shown once.
            foreach (CUnitData siteData in p_sitesList.Values)
            {
                if (!siteData.ODUIPENDPoint.Address.Equals(string.Empty))
                {
                    AddSiteByUser(++rowNum, siteData.ODUIPENDPoint.Address.ToString(),siteData.ReadCommunity, siteData.ReadWriteCommunity, ref errMsg);
                }
            }
            if (errMsg.Length > 0)            //adding errors in adding files opration
            {
                MessageBox.Show(errMsg.ToString(), Text);
            }
        }
        #endregion
        #region Events

        /// <summary>
        /// A null handler means the control came from the parameterless constructor, so everything
        /// is built here from BL_CLAdapter. Without an adapter the method returns before unpacking
        /// anything. Otherwise it locks the controls and starts unpacking the default package, and
        /// the copier's completion re-enables them.
        /// </summary>
        private void frmSoftwareUpgradeMain_Load(object sender, EventArgs e)
        {
            try
            {
                if (m_SNMPHandler == null)
                {
                    if (m_BL_CLAdapter != null)
                    {
                        m_SNMPHandler = new CSNMPHandler(m_BL_CLAdapter);
                        m_SNMPHandler.SwuSnmpVersion = SwuSnmpVersion;
                    }
                    else
                    {
                        // Without an adapter nothing is set up, so the rest of Load is skipped.
                        return;
                    }
                    InitSwuSnmpVersion();
                    AddSNMPHandlers();
                    // In this hosted mode the project type comes from the adapter, and the Close
                    // button is hidden.
                    m_projectType = m_BL_CLAdapter.ProjectType;
                    InitLocalizedStrings();

                    InitPrivateMembers(m_WmuxCompany, m_SeltaVelName);

                    InitBackGroundWorkers();
                    InitHelpMenu();
                    btExit.Visible = false;
                }
                GetLayoutFromRegistry();
                // Controls stay locked until m_bworkerCopier_RunWorkerCompleted reopens them.
                OpenControls(false);
                btStopUpgrade.Enabled = false;
                mnuStopSoftwareUpgrade.Enabled = false;

                UpdateDateTimeProperties();

                // The package folder comes from the registry, or defaults to StartupPath\SWU\. The
                // file name is the project's source type followed by .swu.
                string packagePath = GetPackagePathFromRegistry();
                if(packagePath.Equals(string.Empty))
                {
                    packagePath =System.Windows.Forms.Application.StartupPath + "\\SWU\\"; 
                }
                packagePath += CSWUHandler.GetSourceType(m_projectType);
                packagePath += ".swu";

                // The temporary SWU folder must exist before unpacking starts.
                if (!System.IO.Directory.Exists(WmuxCommonCS.GlobalConsts.NmsTempFolderPath + "SWU"))
                    System.IO.Directory.CreateDirectory(WmuxCommonCS.GlobalConsts.NmsTempFolderPath + "SWU");
                m_bworkerCopier.RunWorkerAsync(packagePath);
                // The add-site commands stay hidden for WMUX5000_GPS projects.
                if (m_projectType != GlobalConsts.eProjectType.WMUX5000_GPS)
                {
                    btAddSites.Visible = true;
                    mnuAddSite.Visible = true;
                    addSiteFromFileToolStripMenuItem.Visible = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Mirrors SwuSnmpVersion onto the radio buttons, and unknown values select Auto. Checking
        /// a button raises rbSnmp_CheckedChanged, which returns early when the button text matches
        /// the current mode.
        /// </summary>
        private void InitSwuSnmpVersion()
        {
            switch (SwuSnmpVersion)
            {
                case GlobalConsts.SnmpMode.V1:
                    rbSnmpV1.Checked = true;
                    break;
                case GlobalConsts.SnmpMode.V3:
                    rbSnmpV3.Checked = true;
                    break;
                case GlobalConsts.SnmpMode.Auto:
                    rbSnmpAuto.Checked = true;
                    break;
                default:
                    rbSnmpAuto.Checked = true;
                    break;
            }
        }

        /// <summary>
        /// Adds each non-empty address with the local communities, at most once per load: _isLoaded
        /// is set at the end, and RefreshDeviceForSwu clears it to allow a reload. Because
        /// _isLoaded is still false during the loop, these additions do not enable Save.
        /// </summary>
        private void CreateSwuList(List<string> ipList)
        {
            if (_isLoaded)
            {
                return;
            }

            int rowNum = 0;
            var errMsg = new StringBuilder();
            foreach (var ip in from ip in ipList where !String.IsNullOrEmpty(ip) select ip )
            {
                AddSiteByUser(++rowNum, ip, LocalRoCommunity, LocalRwCommunity, ref errMsg);
            }

            if (errMsg.Length > 0)
            {
                MessageBox.Show(errMsg.ToString(), Text);
            }

            _isLoaded = true;
        }

        /// <summary>
        /// When reset-after-all is chosen and the grid already shows an error, the user must
        /// confirm first, because ResetAllDevices runs only when no site shows an error. The
        /// delayed check box then picks the timer or an immediate start.
        /// </summary>
        private void btStartSWU_Click(object sender, EventArgs e)
        {
            if (chbIsResetNeededAfterAllDone.Checked && IsErrorOcured())
            {
                DialogResult result = MessageBox.Show(WmuxCommonCS.GlobalResource.swuDelayedStartWithError, Text,
                                            MessageBoxButtons.OKCancel, MessageBoxIcon.Information);
                if (result == DialogResult.Cancel)
                {
                    return;
                }
            }
            if (chkIsDelayedSWUEnabled.Checked)
            {
                StartDelayedSWU();
            }
            else
            {
                StartSWUProcess();
            }
        }

        /// <summary>
        /// Empties all three site dictionaries and the grid together so they stay in step, then
        /// recomputes which controls are usable. RefreshDeviceForSwu calls it with null arguments.
        /// </summary>
        private void btClearAll_Click(object sender, EventArgs e)
        {
            try
            {
                m_IPAddressesDictionary.Clear();
                m_SitesForSWUDictionary.Clear();
                _snmpModeDictionary.Clear();
                treeGVJobs.Nodes.Clear();
                HandleNoSitesStage();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Starts from the last folder stored in the registry and saves the new choice back. After
        /// the dialog it sets the process working directory to C:\.
        /// </summary>
        private void btnBackUpFolder_Click(object sender, EventArgs e)
        {
            try
            {
                folderBrowserBackUp.ShowNewFolderButton = true;
                folderBrowserBackUp.Description = WmuxCommonCS.GlobalResource.swuTxtBackupFolder;
                folderBrowserBackUp.RootFolder = Environment.SpecialFolder.Desktop;

                string lastUsed = GetBackupDirFromRegistry();
                if (!lastUsed.Equals(string.Empty))
                {
                    folderBrowserBackUp.SelectedPath = lastUsed;
                }
                else
                {
                    folderBrowserBackUp.RootFolder = Environment.SpecialFolder.Desktop;
                }

                if (folderBrowserBackUp.ShowDialog() == DialogResult.Cancel)
                {
                    return;
                }
                txBackUpFolder.Text = folderBrowserBackUp.SelectedPath;
                SetBackupDirToRegistry(folderBrowserBackUp.SelectedPath);

                System.IO.Directory.SetCurrentDirectory(@"C:\");
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Replacing the package deletes both unpacked folders, reruns the copier on the chosen
        /// file and stores the file's folder in the registry. The folder deletion happens before
        /// the busy check.
        /// </summary>
        private void btChangeSWU_Click(object sender, EventArgs e)
        {
            try
            {
                openFileDialogChangeSWU.CheckFileExists = true;
                openFileDialogChangeSWU.Filter = WmuxCommonCS.GlobalResource.swuTxtFilterSwuFiles + " (*.swu)|*.swu";
                String lastUsed = GetPackagePathFromRegistry();
                if (String.IsNullOrEmpty(lastUsed))
                {
                    openFileDialogChangeSWU.InitialDirectory = Application.StartupPath + @"\SWU\";
                }
                else
                {
                    openFileDialogChangeSWU.InitialDirectory = lastUsed;
                }

                if (openFileDialogChangeSWU.ShowDialog() == DialogResult.Cancel)
                    return;

                if (System.IO.Directory.Exists(CSWUHandler.SwuSourcePath))
                    System.IO.Directory.Delete(CSWUHandler.SwuSourcePath, true);
                if (System.IO.Directory.Exists(CSWUHandler.SwuDestinationPath))
                    System.IO.Directory.Delete(CSWUHandler.SwuDestinationPath, true);

                if (m_bworkerCopier.IsBusy)
                {
                    ErrorLogger.addToLog("bworkerCopier is Busy", "Please try again later - I am busy");
                    return;
                }

                // Controls stay locked until the copier's completion handler runs.
                OpenControls(false);
                btStopUpgrade.Enabled = false;
                mnuStopSoftwareUpgrade.Enabled = false;
                m_bworkerCopier.RunWorkerAsync(openFileDialogChangeSWU.FileName);

                SetPackagePathToRegistry(Path.GetDirectoryName(openFileDialogChangeSWU.FileName));
                System.IO.Directory.SetCurrentDirectory(@"C:\");
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Edits the communities of the current row's address. Only a changed "ip|ro|rw" value
        /// triggers work: the entry is replaced, Save is enabled, the site is dropped from its
        /// group, and a V3 query is sent so the reply re-adds the site and redraws the grid.
        /// </summary>
        private void mnuChangeCommunity_Click(object sender, EventArgs e)
        {
            try
            {
                if (treeGVJobs.CurrentRow == null)
                {
                    return;
                }
                if (treeGVJobs.Nodes.Count == 0)
                {
                    return;
                }

                // Cell 1 holds the address. Link rows leave it empty, so they are ignored.
                string ip = treeGVJobs.CurrentRow.Cells[1].Value.ToString();
                if (ip.Equals(string.Empty))
                {
                    return;
                }
                using (frmAddSiteForSWU l_addSiteForSWU = new frmAddSiteForSWU(ip,"",""))
                {
                    l_addSiteForSWU.ShowDialog();
                    if (l_addSiteForSWU.DialogResult == DialogResult.OK)
                    {
                        string newVal = ip + "|" + l_addSiteForSWU.ReadCommunity + "|" + l_addSiteForSWU.WriteCommunity;
                        if(!m_IPAddressesDictionary.ContainsKey(ip))
                        {
                            m_IPAddressesDictionary.Add(ip, newVal);
                        }
                        if (!m_IPAddressesDictionary[ip].Equals(newVal))
                        {
                            m_IPAddressesDictionary[ip] = newVal;
                            btSaveIPs.Enabled = true;
                            // At most one site per group is removed; the break leaves the inner
                            // foreach right after Remove, before the enumerator would see the
                            // change.
                            foreach (var key in m_SitesForSWUDictionary.Keys)
                            {
                                foreach (SiteForSWU site in m_SitesForSWUDictionary[key])
                                {
                                    if (site.SiteData.IPAddress.Equals(ip))
                                    {
                                        m_SitesForSWUDictionary[key].Remove(site);
                                        break;
                                    }
                                }
                            }
                            m_SNMPHandler.GetSiteDataAsynch(ip, l_addSiteForSWU.WriteCommunity, m_projectType, GlobalConsts.SnmpMode.V3);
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
        /// For WMUX5000 projects the second key is cell 13 (sector id); for others it is cell 8
        /// (remote address). RemoveSite tries both "ip_other" orders and then the bare second key.
        /// Selecting a link row, whose address cell is empty, removes all of its children.
        /// </summary>
        private void tsmRemoveSelectedFromSWU_Click(object sender, EventArgs e)
        {
            try
            {
                string ipAddress = string.Empty;
                string ipAddressOposite = string.Empty;
                string remoteIP = string.Empty;

                if (treeGVJobs.SelectedRows == null)      //test invalid input
                    return;

                if (treeGVJobs.Nodes.Count == 0)      //test invalid input
                    return;

                if (m_projectType == GlobalConsts.eProjectType.WMUX5000)
                {
                    foreach (DataGridViewRow row in treeGVJobs.SelectedRows)
                    {
                        if (row.Cells[13].Value != null)
                        {
                            remoteIP = row.Cells[13].Value.ToString();
                        }
                        ipAddress = row.Cells[1].Value.ToString();
                        if (ipAddress.Equals(string.Empty)) //parent  
                        {
                            foreach (TreeGridNode childNode in ((TreeGridNode)row).Nodes)
                            {
                                ipAddress = childNode.Cells[1].Value.ToString();
                                RemoveSite(ipAddress, remoteIP);
                            }
                        }
                        else//child
                        {
                            RemoveSite(ipAddress, remoteIP);
                        }
                    }
                }
                else
                {
                    foreach (DataGridViewRow row in treeGVJobs.SelectedRows)
                    {
                        ipAddress = row.Cells[1].Value.ToString();
                        if (row.Cells[8].Value != null)
                        {
                            ipAddressOposite = row.Cells[8].Value.ToString();
                        }
                        if (ipAddress.Equals(string.Empty)) //parent  
                        {
                            foreach (TreeGridNode childNode in ((TreeGridNode)row).Nodes)
                            {
                                ipAddress = childNode.Cells[1].Value.ToString();
                                if (childNode.Cells[8].Value != null)
                                {
                                    ipAddressOposite = childNode.Cells[8].Value.ToString();
                                }
                                RemoveSite(ipAddress, ipAddressOposite);
                            }
                        }
                        else//child
                        {
                            RemoveSite(ipAddress, ipAddressOposite);
                        }
                    }
                }

                //Update the grid after removing the node 
                CopySWUDictionatyToGridView();

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// While a delayed start is pending, Stop only disarms the timer and unlocks the controls.
        /// During a run it sets the shared stop flag, so each worker started afterwards returns at
        /// once, while workers already past that check finish their site.
        /// </summary>
        private void btStopUpgrade_Click(object sender, EventArgs e)
        {
            if (tmrDelayedSWUTimer.Enabled)
            {
                StopDelayedSWU(true);
                OpenControls(true);
            }
            else
            {
                m_wasStoped = true;
                btStopUpgrade.Enabled = false;
                mnuStopSoftwareUpgrade.Enabled = false;
            }
        }

        /// <summary>
        /// Adds one site through the dialog. The limit is checked before the dialog opens, so this
        /// add can bring the count to exactly 256.
        /// </summary>
        private void btAddIPToSWU_Click(object sender, EventArgs e)
        {
            try
            {
                if (m_IPAddressesDictionary.Count >= MAX_NUMBER_OF_SITES_TO_BE_UPGRADED)
                {
                    MessageBox.Show(WmuxCommonCS.GlobalResource.ERROR_3012_MaximumNumberAchieved);
                    return;
                }

                using (frmAddSiteForSWU frmAddSiteForSWU = new frmAddSiteForSWU())
                {
                    frmAddSiteForSWU.ShowDialog();
                    if (frmAddSiteForSWU.DialogResult == DialogResult.OK)
                    {
                        StringBuilder errMsg = new StringBuilder();

                        AddSiteByUser(1, frmAddSiteForSWU.IpAddress, frmAddSiteForSWU.ReadCommunity, frmAddSiteForSWU.WriteCommunity, ref errMsg);
                        if (errMsg.Length > 0)
                        {
                            MessageBox.Show(errMsg.ToString(), Text);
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
        /// Reads a text file of ip,read,write lines, skipping without a message any line that does
        /// not split into exactly three fields. Errors from AddSiteByUser are collected and shown
        /// together, and the file's folder is remembered in the registry.
        /// </summary>
        private void btAddSitesFromFile_Click(object sender, EventArgs e)
        {

            try
            {
                if (m_IPAddressesDictionary.Count >= MAX_NUMBER_OF_SITES_TO_BE_UPGRADED)
                {
                    MessageBox.Show(WmuxCommonCS.GlobalResource.ERROR_3012_MaximumNumberAchieved);
                    return;
                }

                //checking for file exist
                openFileDialogAddSites.CheckFileExists = true;

                String lastUsed = GetConfigFilePathFromRegistry();
                if (!lastUsed.Equals(string.Empty))
                {
                    openFileDialogAddSites.InitialDirectory = lastUsed;
                }
                else
                {
                    openFileDialogAddSites.InitialDirectory = GlobalMethods.GetMyDocumentsFolderPath();
                }
                if (openFileDialogAddSites.ShowDialog() == DialogResult.Cancel) //in case user close file dialog or cancel button pressed
                    return;

                OpenControls(false);
                btStopUpgrade.Enabled = false;
                mnuStopSoftwareUpgrade.Enabled = false;


                string currLine;
                string[] separatedLines;
                StringBuilder errMsg = new StringBuilder();
                int rowNum = 0;

                using (StreamReader reader = System.IO.File.OpenText(openFileDialogAddSites.FileName))
                {
                    while ((currLine = reader.ReadLine()) != null)
                    {
                        separatedLines = currLine.Split(IP_PARAMS_SEPARATOR);
                        if (separatedLines.Length == 3)  //valid input
                        {
                            // Checked for each valid line: adding stops once the dictionary holds
                            // 256 entries or 256 lines have been accepted from this file.
                            if (m_IPAddressesDictionary.Count >= MAX_NUMBER_OF_SITES_TO_BE_UPGRADED
                                || rowNum >= MAX_NUMBER_OF_SITES_TO_BE_UPGRADED)//number of sites
                            {
                                MessageBox.Show(WmuxCommonCS.GlobalResource.ERROR_3012_MaximumNumberAchieved, Text);
                                break;
                            }
                            AddSiteByUser(++rowNum,separatedLines[0] ,separatedLines[1],separatedLines[2],ref errMsg);
                        }
                    }
                }

                if (errMsg.Length > 0)            //adding errors in adding files opration
                {
                    // A keyed message box is created, shown and deleted under the same key.
                    BraveRo.MessageBoxEx msgBox = BraveRo.MessageBoxExManager.CreateMessageBox("fff");
                    msgBox.Text = errMsg.ToString();
                    msgBox.Icon = UIConsts.MessageBoxExIcon.EX_SYSTEM_WARNING;			
                    msgBox.Caption = Text;
                    msgBox.Show();
                    BraveRo.MessageBoxExManager.DeleteMessageBox("fff");
                }

                // Reopening the controls and then calling HandleNoSitesStage leaves Start disabled
                // while the grid is still empty, for example while replies are pending.
                OpenControls(true);
                HandleNoSitesStage();

                SetConfigFilePathToRegistry(Path.GetDirectoryName(openFileDialogAddSites.FileName));
                System.IO.Directory.SetCurrentDirectory(@"C:\");
            
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Checking the box with an empty folder box fills it from the registry or My Documents and
        /// enables the browse button. Any other case, including checked with text already present,
        /// clears the folder and disables browse.
        /// </summary>
        private void chbIsBackUpNeeded_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (((CheckBox)sender).Checked && txBackUpFolder.Text.Equals(""))
                {
                    string lastUsed = GetBackupDirFromRegistry();
                    if (!lastUsed.Equals(string.Empty))
                    {
                        txBackUpFolder.Text = lastUsed;
                    }
                    else
                    {
                        txBackUpFolder.Text = GlobalMethods.GetMyDocumentsFolderPath();
                    }
                    btnBackUpFolder.Enabled = true;
                }
                else
                {
                    txBackUpFolder.Text = "";
                    btnBackUpFolder.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //when user want to quit we should clean the build directory in case it's build - such as .. in case of directory with swu_swd_test file
        public bool CanClose()
        {
            // Returns false to keep the control open when the user declines to cancel a pending
            // delayed start, or when the copier or any upgrade worker is busy. Otherwise it
            // deletes both unpacked package folders, offers to save unsaved sites and raises
            // SoftwareUpgradeMainClosed. The finally block runs on every return.
            try
            {
                bool isPosted = false;

                if (tmrDelayedSWUTimer.Enabled)
                {
                    if (MessageBox.Show(WmuxCommonCS.GlobalResource.swuDelayedClosing, Text,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        StopDelayedSWU(true);
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    if (m_bworkerCopier != null)
                    {
                        if (m_bworkerCopier.IsBusy)
                        {
                            isPosted = true;
                        }
                    }
                    if (m_workersList != null && m_workersList.Count > 0)
                    {
                        // Null entries are skipped, and one busy worker is enough to block
                        // closing.
                        if (m_workersList.Any(a => a != null && a.IsBusy))
                        {
                            isPosted = true;
                        }
                    }

                    if (isPosted)
                    {
                        MessageBox.Show(WmuxCommonCS.GlobalResource.ERROR_3013_CannotCloseSWUForm, Text, MessageBoxButtons.OK);
                        return false;
                    }
                }

                if (System.IO.Directory.Exists(CSWUHandler.SwuDestinationPath))
                {
                    System.IO.Directory.Delete(CSWUHandler.SwuDestinationPath, true);
                }

                if (System.IO.Directory.Exists(CSWUHandler.SwuSourcePath))
                {
                    System.IO.Directory.Delete(CSWUHandler.SwuSourcePath, true);
                }
                // Save is enabled only after an unsaved change, so the prompt appears only then.
                if (btSaveIPs.Enabled)
                {
                    DialogResult result = MessageBox.Show(WmuxCommonCS.GlobalResource.swuSaveIPsConfirmation, Text,
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (result == DialogResult.Yes)
                    {
                        SaveSwuConfiguration();
                    }
                }

                if (SoftwareUpgradeMainClosed != null)
                {
                    SoftwareUpgradeMainClosed();
                }

                return true;

            }
            catch (Exception ex)
            {
                // The closed event is raised even when cleanup throws, but the method still
                // reports false.
                if (SoftwareUpgradeMainClosed != null)
                {
                    SoftwareUpgradeMainClosed();
                }
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                SetLayoutToRegistry();
            }
        }
        #endregion

        #region Form Menu
        /// <summary>
        /// Closing proceeds only when CanClose agrees. Handlers are detached first, so later SNMP
        /// replies are not delivered to this control, and then the host is asked to close.
        /// </summary>
        private void btExit_Click(object sender, EventArgs e)
        {
            if (!CanClose())
            {
                return;
            }
            RemoveSNMPHandlers();
            InvokeWinFormMesage(new WinFormMainEventArgs() { IsCloseRequired = true });
        }

        /// <summary>
        /// Toggles between no cell borders and sunken borders, swapping the menu text to match.
        /// </summary>
        private void addGridToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (treeGVJobs.CellBorderStyle == DataGridViewCellBorderStyle.None)
            {
                treeGVJobs.CellBorderStyle = DataGridViewCellBorderStyle.Sunken;
                mnuAddGrid.Text = WmuxCommonCS.GlobalResource.swuTxtRemoveGridMnu;
            }
            else
            {
                treeGVJobs.CellBorderStyle = DataGridViewCellBorderStyle.None;
                mnuAddGrid.Text = WmuxCommonCS.GlobalResource.swuTxtAddGridMnu;
            }
        }

        /// <summary>
        /// WMUX5000 and WMUX5000_GPS projects open the 5K help, and any exception is ignored.
        /// </summary>
        private void mnuAppHelp_Click(object sender, System.EventArgs e)
        {
            try
            {
                WmuxCommonCS.HelpUtility.ShowContextHelp(this, ((m_projectType == GlobalConsts.eProjectType.WMUX5000) || (m_projectType == GlobalConsts.eProjectType.WMUX5000_GPS)));
            }
            catch (System.Exception)
            {
            }
        }
        #endregion

        #region save significant IP
        private void btSaveIPs_Click(object sender, EventArgs e)
        {
            SaveSwuConfiguration();
        }

        private bool SaveSwuConfiguration()
        {
            try
            {
                saveFileDialogSaveConfiguration.CheckPathExists = true;
                saveFileDialogSaveConfiguration.InitialDirectory = WmuxCommonCS.GlobalMethods.GetMyDocumentsFolderPath();
                if (saveFileDialogSaveConfiguration.ShowDialog() == DialogResult.Cancel)
                {
                    return true;
                }

                //delete if file exist
                if (System.IO.File.Exists(saveFileDialogSaveConfiguration.FileName))
                {
                    System.IO.File.Delete(saveFileDialogSaveConfiguration.FileName);
                }

                byte[] bytes;
                using (FileStream fstream = System.IO.File.OpenWrite(saveFileDialogSaveConfiguration.FileName))// Create the file, or overwrite if the file exists.
                {

                    foreach (var entry in m_IPAddressesDictionary.Values)
                    {
                        bytes = new UTF8Encoding(true).GetBytes(entry.Replace("|", IP_PARAMS_SEPARATOR.ToString()) + Environment.NewLine);
                        fstream.Write(bytes, 0, bytes.Length);
                    }
                }
                // Disabling Save marks the list as stored.
                btSaveIPs.Enabled = false;
                System.IO.Directory.SetCurrentDirectory(@"C:\");
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return true;
            }
        }

        #endregion save significant IP

        #region delayed swu
        /// <summary>
        /// A double-click edits communities only while Start is enabled.
        /// </summary>
        private void treeGVJobs_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (btStartSWU.Enabled)
            {
                mnuChangeCommunity_Click(sender, e);
            }
        }

        /// <summary>
        /// Both key handlers forward to UIMethods debug helpers; KeyDown also passes the SNMP
        /// handler.
        /// </summary>
        private void frmSoftwareUpgradeMain_KeyDown(object sender, KeyEventArgs e)
        {
            UIMethods.Debug_KeyDownHandler(this, e, m_SNMPHandler);
        }

        private void frmSoftwareUpgradeMain_KeyUp(object sender, KeyEventArgs e)
        {
            UIMethods.Debug_KeyUpHandler(sender, e);
        }

        /// <summary>
        /// The timer is one-shot: it is stopped and the title restored before the run starts.
        /// </summary>
        private void tmrDelayedSWUTimer_Tick(object sender, EventArgs e)
        {
            StopDelayedSWU(true);
            StartSWUProcess();
        }

        /// <summary>
        /// With delayed mode on, the immediate Start stays disabled until a date or time changes.
        /// Turning delayed mode off re-enables Start and clears the date error.
        /// </summary>
        private void chkIsDelayedSWUEnabled_CheckedChanged(object sender, EventArgs e)
        {
            if (chkIsDelayedSWUEnabled.Checked)
            {
                UpdateDateTimeProperties();
                pnlDelayedSWUDateTime.Enabled = true;
                btStartSWU.Enabled = false;
                mnuStartSoftwareUpgrade.Enabled = false;
            }
            else
            {
                pnlDelayedSWUDateTime.Enabled = false;
                btStartSWU.Enabled = true;
                mnuStartSoftwareUpgrade.Enabled = true;
                epSWUpgrade.Clear();
            }
        }

        /// <summary>
        /// Any change to the date or time clears the validation error and re-enables Start,
        /// provided the delayed check box itself is enabled.
        /// </summary>
        private void DateValuesChanged(object sender, EventArgs e)
        {
            epSWUpgrade.Clear();
            if (chkIsDelayedSWUEnabled.Enabled)
            {
                btStartSWU.Enabled = true;
                mnuStartSoftwareUpgrade.Enabled = true;
            }
        }
        #endregion delayed swu

        #region Snmp responses
        /// <summary>
        /// Reset Card response recived hendler
        /// </summary>
        /// <param name="p_ipEndPoint">End point of the site reseted</param>
        /// <param name="p_snmpStatus">status representing if any error status received</param>
        private void ResetCardResponseArrived(IPEndPoint p_ipEndPoint, GlobalConsts.ErrorStatusSNMP p_snmpStatus)
        {
            // Re-posts itself to the UI thread with BeginInvoke when called from another thread.
            // It finds the grid row of the reset address, then marks the reset as done or failed.
            // For WMUX5000 projects every status is handled as a completed reset.
            if (InvokeRequired)
            {
                BeginInvoke(new Action<IPEndPoint, GlobalConsts.ErrorStatusSNMP>(ResetCardResponseArrived), p_ipEndPoint, p_snmpStatus);
                return;
            }

            int rowNum = 0;
            int childNum = 0;
            string ip = p_ipEndPoint.Address.ToString();
            string ipInGrid = string.Empty;

            //getting the index of the given ip 
            for (rowNum = 0; rowNum < treeGVJobs.Nodes.Count; rowNum++)
            {
                for (childNum = 0; childNum < treeGVJobs.Nodes[rowNum].Nodes.Count; childNum++)
                {
                    ipInGrid = (string)treeGVJobs.Nodes[rowNum].Nodes[childNum].Cells[1].Value;
                    if (ipInGrid.Equals(ip))                                //ip row founded
                        break;
                }
                if (ipInGrid.Equals(ip))                                //ip row founded
                    break;
            }

            if (p_snmpStatus != GlobalConsts.ErrorStatusSNMP.NO_SNMP_ERROR && m_projectType != GlobalConsts.eProjectType.WMUX5000)
            {
                SendInternalTrap(WmuxCommonCS.GlobalResource.ERROR_3006_FailedResetCard, ip, GlobalConsts.eTrapType.TRAP_MAJOR);
                UpdateSWUCell(rowNum, childNum, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                UpdateSWUCell(rowNum, childNum, eColumnNames.Error, WmuxCommonCS.GlobalResource.ERROR_3006_FailedResetCard);
                // Index -1 targets the link row, so the parent row shows the error too.
                UpdateSWUCell(rowNum, -1, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
            }
            else
            {
                UpdateSWUCell(rowNum, childNum, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3010ResetDone);
                SendInternalTrap(WmuxCommonCS.GlobalResource.i3011ResetCompleted, ip, GlobalConsts.eTrapType.TRAP_INFORMATIONAL);
            }

        }

        /// <summary>
        /// process  site data response
        /// </summary>
        /// <param name="siteData">siteData extracted from ODU device</param>
        /// <param name="p_ipEndPoint">end point of site</param>
        /// <param name="p_writeCommunity">write community of site</param>
        private void SiteDataResponseArrived(SiteDataSwu siteData, IPEndPoint p_ipEndPoint, string p_writeCommunity)
        {
            // Turns an SNMP site-data reply into a SiteForSWU on the UI thread. The checks run in
            // order, and the first failure sets Status and Error: no object built, unknown link
            // type, empty write community, then FTP reachability. The site is added to its group
            // even when a check fails, so the grid lists it with the error.
            try
            {
                if (InvokeRequired)
                {
                    BeginInvoke(new Action<SiteDataSwu, IPEndPoint, string>(SiteDataResponseArrived), siteData, p_ipEndPoint, p_writeCommunity);
                    return;
                }

                // Local path of the HighLink tree inside the unpacked package.
                String swuPath = CSWUHandler.SwuSourcePath + @"\SWUpgrade\FlashDisk\HighLink";
                SiteForSWU siteForSWU = CSWUHandler.CreateNewSiteObject(siteData, p_ipEndPoint, p_writeCommunity, swuPath);
                // A null result means the reply could not be used. A placeholder site with default
                // data and the no-link-name title is listed instead, marked as invalid OEM.
                if (siteForSWU == null)
                {
                    SiteDataSwu tempSiteData = new SiteDataSwu();
                    tempSiteData.InitDefaultValues();
                    tempSiteData.LinkName = WmuxCommonCS.GlobalResource.ERROR_3020_NoLinkName;
                    siteForSWU = new SiteForSWU(tempSiteData);
                    siteForSWU.Status = WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured;
                    siteForSWU.Error = WmuxCommonCS.GlobalResource.ERROR_3001_InvalidOEM;
                }
                else if (siteForSWU.SiteData.LinkType == WmuxCommonCS.GlobalConsts.eProjectType.UNIT_UNKNOWN)
                {
                    siteForSWU.Status = WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured;
                    siteForSWU.Error = WmuxCommonCS.GlobalResource.ERROR_3002_NoConnection;
                }
                else if (siteForSWU.SiteData.WriteCommunity.Equals(string.Empty))
                {
                    siteForSWU.Status = WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured;
                    siteForSWU.Error = WmuxCommonCS.GlobalResource.ERROR_3030_WriteCommunityIncorrect;
                }
                else if (!IsFTPConnectionAvailable(p_ipEndPoint.Address.ToString()))
                {
                    siteForSWU.Status = WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured;
                    siteForSWU.Error = WmuxCommonCS.GlobalResource.ERROR_3003_NoFTPConnection;
                }

                // The whole grid is rebuilt from the dictionary after each reply.
                AddSiteForSWUDictionary(siteForSWU);
                CopySWUDictionatyToGridView();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion

        #region backgroundWorkers
        #region bworkerCopier
        /// <summary>
        /// Calls CSWUHandler.OpenSWUPacket on the path. A false result, a cancellation request or
        /// an exception all set e.Cancel, so completion reports each of them as Cancelled rather
        /// than as an Error.
        /// </summary>
        private void m_bworkerCopier_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                BackgroundWorker worker = sender as BackgroundWorker;

                string swuFilePath = (string)e.Argument;

                if (!CSWUHandler.OpenSWUPacket(swuFilePath))
                {
                    e.Cancel = true;
                }

                if (worker.CancellationPending == true)
                {
                    e.Cancel = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Cancelled means the package could not be opened: controls reopen, but Start, delayed
        /// start and the SNMP choices are then disabled again, since OpenControls and
        /// HandleNoSitesStage turn them on. On success, swu.xml decides compatibility, a downgrade
        /// forces backup and shows a warning, and DevicesForSwu is loaded.
        /// </summary>
        private void m_bworkerCopier_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {

                if (e.Cancelled)
                {
                    OpenControls(true);
                    HandleNoSitesStage();
                    txRelease.Text = WmuxCommonCS.GlobalResource.ERROR_3023_NoSWUPackageFound;
                    txRelease.BackColor = Color.White;
                    txRelease.ForeColor = Color.Red;
                    btStartSWU.Enabled = false;
                    chkIsDelayedSWUEnabled.Enabled = false;
                    mnuStartSoftwareUpgrade.Enabled = false;
                    rbSnmpAuto.Enabled = false;
                    rbSnmpV1.Enabled = false;
                    rbSnmpV3.Enabled = false;
                }
                else if (e.Error != null)
                {
                    string msg = string.Format(ERROR_OCCURRED, e.Error.Message);
                    System.Windows.Forms.MessageBox.Show(msg);
                }
                else
                {
                    OpenControls(true);
                    if (m_projectType != GlobalConsts.eProjectType.WMUX5000)
                    {
                        // Per-device reset is offered for every project type except WMUX5000.
                        chbIsResetNeeded.Enabled = true;
                    }
                    HandleNoSitesStage();

                    //Read xml
                    bool compatibleVersion;
                    // A false return disables starting, and the release box shows a
                    // corrupted-package or incompatible-package message depending on the out flag.
                    if(!UpdateSWUPropertiesFromXML(CSWUHandler.SwuSourcePath + @"\swu.xml", out compatibleVersion))
                    {
                        txRelease.Text = compatibleVersion ? WmuxCommonCS.GlobalResource.ERROR_3004_PackageSWUCorrupted : WmuxCommonCS.GlobalResource.ERROR_3024_PackageSWUIncompatibleVersion;
                        txRelease.BackColor = Color.White;
                        txRelease.ForeColor = Color.Red;
                        btStartSWU.Enabled = false;
                        chkIsDelayedSWUEnabled.Enabled = false;
                        mnuStartSoftwareUpgrade.Enabled = false;
                        rbSnmpAuto.Enabled = false;
                        rbSnmpV1.Enabled = false;
                        rbSnmpV3.Enabled = false;
                        return;
                    }
                    txRelease.BackColor = SystemColors.Control;
                    txRelease.ForeColor = SystemColors.WindowText;

                    // Backup is switched on for downgrade packages and off otherwise; a change in
                    // the check state runs chbIsBackUpNeeded_CheckedChanged.
                    chbIsBackUpNeeded.Checked = _isDowngrade;

                    if (_isDowngrade)
                    {
                        MessageBox.Show(string.Format(WmuxCommonCS.GlobalResource.SoftwareDowngradeWarning, txRelease.Text), WmuxCommonCS.GlobalResource.frmOptionsMsg_Warning, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                    // CreateSwuList ignores calls once _isLoaded is set, so reloading a package
                    // does not add these addresses twice.
                    if (DevicesForSwu != null && DevicesForSwu.Count > 0)
                    {
                        CreateSwuList(DevicesForSwu);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                System.Windows.Forms.MessageBox.Show(WmuxCommonCS.GlobalResource.ERROR_3008_InvalidXMLSettingsFile);
            }
        }
        #endregion bworkerCopier
        #region bworkerSWU
        /// <summary>
        /// Every pool worker gets the same three handlers. Progress reporting and cancellation
        /// support are enabled because DoWork uses ReportProgress and CancelAsync.
        /// </summary>
        private void AddNewWorkerToList()
        {
            try
            {
                BackgroundWorker m_worker = new BackgroundWorker();
                m_worker.WorkerReportsProgress = true;
                m_worker.WorkerSupportsCancellation = true;
                m_worker.DoWork += new DoWorkEventHandler(workerSWU_DoWork);
                m_worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(workerSWU_RunWorkerCompleted);
                m_worker.ProgressChanged += new ProgressChangedEventHandler(workerSWU_ProgressChanged);
                m_workersList.Add(m_worker);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Upgrades one site given as {linkIndex, siteIndex}, reading the SiteForSWU from the child
        /// row's Tag. Steps stop at the first failure: type check, package copy, rename, backup or
        /// config download, file generation, SWU mode, upload, normal mode, optional reset. A
        /// failure marks the site and link rows, sends a major trap and calls CancelAsync before
        /// returning. Because e.Cancel stays false, the completion handler still moves on to the
        /// next site.
        /// </summary>
        private void workerSWU_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                BackgroundWorker worker = sender as BackgroundWorker;

                // After Stop, each newly started run returns at once, so the queue drains without
                // doing any work.
                if (m_wasStoped)
                {
                    worker.CancelAsync();
                    return;
                }

                int[] arguments = (int[])e.Argument;

                int LinkIndex = arguments[0];
                int SiteIndex = arguments[1];

                string sourceType = string.Empty;
                //1. generate new swu packet, while updating status for open successful copy   OR error while copy
                sourceType = CSWUHandler.GetSourceType(((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.LinkType);

                // Unknown units are skipped without touching their row.
                if (((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.LinkType == GlobalConsts.eProjectType.UNIT_UNKNOWN)
                {
                    worker.CancelAsync();
                    return;
                }
                #region Unit type against package type
                // A unit of another type is rejected unless it is WMUX5000_GPS or the package is
                // WMUX5000. For example, a WMUX3000 unit with a WMUX2000 package fails as invalid
                // OEM, while a WMUX2000 unit with a WMUX5000 package goes on.
                if (((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.LinkType != m_projectType)
                {
                    if (((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.LinkType != GlobalConsts.eProjectType.WMUX5000_GPS
                        && m_projectType != GlobalConsts.eProjectType.WMUX5000)
                    {
                        //siteData project type isn't compatible with current swuPacket
                        UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                        UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Error, WmuxCommonCS.GlobalResource.ERROR_3001_InvalidOEM);
                        UpdateSWUCell(LinkIndex, -1, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                        SendInternalTrap(WmuxCommonCS.GlobalResource.ERROR_3001_InvalidOEM, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, GlobalConsts.eTrapType.TRAP_MAJOR);
                        worker.CancelAsync();
                        return;
                    }
                }
                #endregion
                string sourceSWUpath = CSWUHandler.SwuSourcePath;
                string destSWUpath = CSWUHandler.SwuDestinationPath;

                // Each site works on its own copy of the unpacked package, in a folder named by
                // its address under SwuDestinationPath.
                CSWUHandler.CopyDirectory(sourceSWUpath, destSWUpath + ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress);// copy from original directory to unit's SWUGenerator directory
                // Fixed one-second pause after the copy.
                System.Threading.Thread.Sleep(1000);
                //Change folder name to the name according to the NMS projectType
                try
                {
                    // A failure here is logged and the upgrade continues.
                    GlobalConsts.eProjectType m_projType = ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.ProjectType;
                    // Renaming applies to WMUX5000 and WMUX5000_GPS units, and to WMUX2000 units
                    // when the package is 2k-to-5k.
                    if (m_projType == GlobalConsts.eProjectType.WMUX5000 ||
                        m_projType == GlobalConsts.eProjectType.WMUX5000_GPS ||
                        (CSWUHandler.Is2kTo5k && m_projType == GlobalConsts.eProjectType.WMUX2000))
                    {
                        CSWUHandler.RenameHighLinkDirectory(m_projType, (SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag);
                    }
                }
                catch (Exception exx)
                {
                    ErrorLogger.addToLog("Problem to extract project Type", exx.Message);
                    Trace.WriteLine("Problem to extract project Type");
                }
                UpdateSWUCell(LinkIndex, -1, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3014StartSWU);
                SendInternalTrap(WmuxCommonCS.GlobalResource.i3014StartSWU, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, GlobalConsts.eTrapType.TRAP_INFORMATIONAL);

                // Either the backup or, without it, a plain configuration download must succeed
                // before files are generated.
                if (chbIsBackUpNeeded.Checked)//backup
                {
                    UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.genMsgBackUpSWU);
                    // The file name is <folder>\<ip>_<day>.<month>.<year>.backup with unpadded day
                    // and month, so a second backup of the same address on the same day gets the
                    // same name.
                    string backupPath = txBackUpFolder.Text + "\\"
                        + ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress
                        + "_" + DateTime.Today.Day + "." + DateTime.Today.Month + "." + DateTime.Today.Year + ".backup";

                    BackUpParameters backupParams = new BackUpParameters { FilePath = backupPath };
                    backupParams.IpAddress = ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress;
                    backupParams.ProjectType = ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.LinkType;
                    backupParams.ReleaseName = ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.ReleaseName;
                    backupParams.MacAddress = ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.MacAddress;
                    backupParams.ProductId = string.Empty;
                    backupParams.HwVersion = string.Empty;
                    backupParams.DeviceObjectId = string.Empty;
                    backupParams.CurrentBandId = string.Empty;
                    // The backup format version follows the unit: the 5K constant for WMUX5000 and
                    // WMUX5000_GPS, the 2K constant otherwise, written with invariant culture.
                    backupParams.BackupVersion = ((((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.LinkType == GlobalConsts.eProjectType.WMUX5000 ||
                        ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.LinkType == GlobalConsts.eProjectType.WMUX5000_GPS) ?
                        WmuxDALCommon.RestoreValidationService5K.BACKUP_VERSION : WmuxDALCommon.RestoreValidationService2K.BACKUP_VERSION)
                        .ToString(CultureInfo.InvariantCulture);
                    backupParams.AggregateCapacity = string.Empty;

                    if (!CSWUHandler.BackUpSoftware(backupParams))
                    {
                        SendInternalTrap(WmuxCommonCS.GlobalResource.genMsgBackUpFailed, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, GlobalConsts.eTrapType.TRAP_MAJOR);
                        UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                        UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Error, WmuxCommonCS.GlobalResource.genMsgBackUpFailed);
                        UpdateSWUCell(LinkIndex, -1, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                        worker.CancelAsync();
                        return;
                    }
                }
                else//just download
                {
                    if (!CSWUHandler.DownloadConfigurationFiles(((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress))
                    {
                        SendInternalTrap(WmuxCommonCS.GlobalResource.ERROR_3026_FailedDownloadConfigFiles, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, GlobalConsts.eTrapType.TRAP_MAJOR);
                        UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                        UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Error, WmuxCommonCS.GlobalResource.ERROR_3026_FailedDownloadConfigFiles);
                        UpdateSWUCell(LinkIndex, -1, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                        worker.CancelAsync();
                        return;
                    }
                }

                string errorMsg = string.Empty;

                // First progress step: 4 points on the site row and 2 on the link row.
                ReportProgressOnSite(e, worker, LinkIndex, SiteIndex, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, errorMsg, 4);

                //2. generate new swu packet
                UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3016GeneratingConfigFiles);
                string copyDelete = string.Empty;
                // GenerateNewFiles returns an empty string on success, otherwise the error text
                // that is shown and trapped. copyDelete receives the path of the copy/delete list
                // file read during the upload. The CPU id is passed as its integer value in text
                // form.
                errorMsg = CSWUHandler.GenerateNewFiles(((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress,
                                                        ((int)((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.CPUId).ToString(), m_cpuIdSupported, out copyDelete);//create the new swuSource directory

                if (!errorMsg.Equals(string.Empty))
                {
                    SendInternalTrap(errorMsg, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, GlobalConsts.eTrapType.TRAP_MAJOR);
                    UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                    UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Error, errorMsg);
                    UpdateSWUCell(LinkIndex, -1, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                    worker.CancelAsync();
                    return;
                }

                // Second progress step: 10 points on the site row and 5 on the link row.
                ReportProgressOnSite(e, worker, LinkIndex, SiteIndex, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, errorMsg, 10);


                // Set the unit to mode 2
                SetModeToODU(
                    ((SiteForSWU) treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress,
                    GlobalConsts.eOduSetModes.SWU_NOW);

                //3. ftp the new swu packet to the unit's folder
                if (!UploadFilesToTarget(e, worker, LinkIndex, SiteIndex, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag), copyDelete))
                {
                    SendInternalTrap(WmuxCommonCS.GlobalResource.ERROR_3005_UploadSWUFailed, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, GlobalConsts.eTrapType.TRAP_MAJOR);
                    UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                    UpdateSWUCell(LinkIndex, SiteIndex, eColumnNames.Error, WmuxCommonCS.GlobalResource.ERROR_3005_UploadSWUFailed);
                    UpdateSWUCell(LinkIndex, -1, eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                    
                    //restore to mode 1 after bad Upload
                    SetModeToODU(
                        ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress,
                        GlobalConsts.eOduSetModes.NORMAL_RUN_NO_UPDATE);

                    worker.CancelAsync();
                    return;
                }

                {
                    // After a good upload the unit is set to NORMAL_RUN_UPDATED. The per-device
                    // reset, if chosen, runs here on this worker, while reset-after-all waits for
                    // the whole pool.
                    SetModeToODU(((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress, GlobalConsts.eOduSetModes.NORMAL_RUN_UPDATED);
                    if (chbIsResetNeeded.Checked) // The reset card performed after device update if needed
                    {
                        ResetDevice(LinkIndex, SiteIndex, ((SiteForSWU)treeGVJobs.Nodes[LinkIndex].Nodes[SiteIndex].Tag).SiteData.IPAddress);
                    }
                }
                //if an CancelAsync signal arrived, quit
                if (worker.CancellationPending == true)
                {
                    e.Cancel = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Extract the copy | delete dictionary from target file
        /// </summary>
        /// <param name="copyDeleteFileName"></param>
        /// <returns></returns>
        private bool ExtractCopyDeleteFile(string copyDeleteFileName, out Dictionary<string, string> dictCopyDelete)
        {
            // Parses the copy/delete list, one "path|value" pair per line, into a dictionary keyed
            // by path. Lines with three fields whose last field is "rename" (any case) are
            // skipped, and any other shape fails the whole file. A missing or empty file, or one
            // with no pairs, returns false.
            dictCopyDelete = new Dictionary<string, string>();

            if (!File.Exists(copyDeleteFileName))
            {
                return false;
            }
            FileInfo copyDeleteFileInfo = new FileInfo(copyDeleteFileName);
            // A zero-length file fails the same way as a missing one.
            if (copyDeleteFileInfo.Length <= 0)
            {
                return false;
            }
            using (StreamReader sr = new StreamReader(copyDeleteFileName))
            {
                while (!sr.EndOfStream)
                {
                    var line = sr.ReadLine();
                    string[] currentLine = line.Split('|');
                    // Normal Command
                    if (currentLine.Length == 2)
                    { 
                        // Backslashes become slashes, and a path containing HighLink loses its
                        // first segment. For example, "HighLink\Bin\app.bin" splits into HighLink,
                        // Bin and app.bin, and becomes "/Bin/app.bin".
                        currentLine[0] = currentLine[0].Trim().Replace('\\', '/');
                        if (currentLine[0].Contains("HighLink")||currentLine[0].Contains("highlink"))
                        {
                            var fixedArray = currentLine[0].Split('/');
                            fixedArray = fixedArray.Skip(1).ToArray();
                            currentLine[0] = string.Format("/{0}", string.Join("/", fixedArray));
                        }
                        // A repeated path makes Add throw. UploadFilesToTarget calls this method
                        // before its try block, so the exception reaches the catch in
                        // workerSWU_DoWork.
                        dictCopyDelete.Add(currentLine[0].Trim(), currentLine[1].Trim());
                    }
                    // Rename Command
                    else if (currentLine.Length != 3 || string.Compare(currentLine[currentLine.Length - 1], "rename", StringComparison.OrdinalIgnoreCase) != 0)
                    {
                        // Bad Command | Bad CopyDelete file
                        return false;
                    }
                }
            }
            // A file holding only rename lines yields an empty dictionary and returns false.
            return dictCopyDelete.Count > 0;

        }

        /// <summary>
        /// Runs on the UI thread after each site. It applies a final error from e.Result, then
        /// reruns the same worker on the next pair: the next site in the current link, otherwise
        /// site 0 of the next link. The closing steps run only when no pool worker is busy,
        /// including the one just restarted, so they happen once, after the last site.
        /// </summary>
        private void workerSWU_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                BackgroundWorker senderCast = sender as BackgroundWorker;

                if (e.Cancelled)
                {
                    // Cancelled is true only when DoWork set e.Cancel, which happens at the end of
                    // a successful run if a cancel request is pending. This branch does not
                    // dispatch a next site.
                    MessageBox.Show(WmuxCommonCS.GlobalResource.OperationCanceled);
                }
                else if (e.Error != null)
                {
                    string msg = string.Format(ERROR_OCCURRED, e.Error.Message);
                    System.Windows.Forms.MessageBox.Show(msg);
                }
                else
                {
                    string[] result = null;
                    if (e.Result != null)
                    {
                        result = (string[])e.Result;
                        // result holds the last site-row states from ReportProgressOnSite: {link,
                        // site, status, address}. An error is written only when the status does
                        // not start with OK and the address slot is empty.
                        if (!result[2].StartsWith("OK") && result[3].Equals(string.Empty))
                        {
                            UpdateSWUCell(Convert.ToInt32(result[0]), Convert.ToInt32(result[1]), eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3021_ErrorOccured);
                            UpdateSWUCell(Convert.ToInt32(result[0]), Convert.ToInt32(result[1]), eColumnNames.Error, result[2]);
                        }
                    }
                    // Example with two links of two sites each and three workers: the first batch
                    // runs (0,0), (0,1) and (1,0), leaving the cursor at link 1, site 0. The first
                    // worker to finish takes (1,1), and later completions find nothing left.
                    if (m_currentLinkIndex < (treeGVJobs.Nodes.Count - 1))
                    {
                        if (m_currentSiteIndex < (treeGVJobs.Nodes[m_currentLinkIndex].Nodes.Count - 1))
                        {
                            m_currentSiteIndex++;
                            senderCast.RunWorkerAsync(new int[] { m_currentLinkIndex, m_currentSiteIndex });
                        }
                        else
                        {
                            m_currentLinkIndex++;
                            m_currentSiteIndex = 0;
                            senderCast.RunWorkerAsync(new int[] { m_currentLinkIndex, m_currentSiteIndex });
                        }
                    }
                    else
                    {
                        if (m_currentSiteIndex < (treeGVJobs.Nodes[m_currentLinkIndex].Nodes.Count - 1))
                        {
                            m_currentSiteIndex++;
                            senderCast.RunWorkerAsync(new int[] { m_currentLinkIndex, m_currentSiteIndex });
                        }
                    }

                    foreach (BackgroundWorker worker in m_workersList)
                    {
                        if (worker.IsBusy)
                        {
                            return;
                        }
                    }

                    // Close the ftp logger after all the workers are done
                    IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().CloseLog(); 

                    // Reset-after-all runs only if no site row has error text. The controls then
                    // reopen, and the security timer started with the run is stopped.
                    if (chbIsResetNeededAfterAllDone.Checked && !IsErrorOcured())
                    {
                        ResetAllDevices();
                    }
                    OpenControls(true);

                    CSWUHandler.StopSecurityTimer();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                System.Windows.Forms.MessageBox.Show(WmuxCommonCS.GlobalResource.ERROR_3008_InvalidXMLSettingsFile);
            }
        }

        /// <summary>
        /// Runs on the UI thread. userState is {link, site, status, address}, where site -1 targets
        /// the link row. The percentage is added to the row's progress, and a status other than
        /// empty or OK marks a warning with the text as detail.
        /// </summary>
        private void workerSWU_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            BackgroundWorker senderCast = sender as BackgroundWorker;
            string[] userStateStringArray = (string[])e.UserState;
            int siteLinkIndex = Convert.ToInt32(userStateStringArray[0]);
            int siteIndex = Convert.ToInt32(userStateStringArray[1]);
            string msgStatus = userStateStringArray[2];

            UpdateSWUCell(siteLinkIndex, Convert.ToInt32(siteIndex), eColumnNames.Progress, e.ProgressPercentage.ToString());
            if (!string.IsNullOrEmpty(msgStatus) && !msgStatus.Equals(@"OK"))
            {
                UpdateSWUCell(siteLinkIndex, Convert.ToInt32(siteIndex), eColumnNames.Status, WmuxCommonCS.GlobalResource.ERROR_3027_WarningOccured);
                UpdateSWUCell(siteLinkIndex, Convert.ToInt32(siteIndex), eColumnNames.Error, msgStatus);
            }
        }

        /// <summary>
        /// Sends each step twice: the full value to the site row and half of it to the link row
        /// (site index -1); for example, 10 gives +10 and +5. The site states are also stored in
        /// e.Result, so the last call before the run ends is what RunWorkerCompleted reads.
        /// </summary>
        private void ReportProgressOnSite(DoWorkEventArgs e, BackgroundWorker p_worker, int p_LinkIndex, int p_SiteIndex, string p_ipAddress, string p_status, int p_value)
        {
            try
            {
                //report progress on site
                var states = new string[] { p_LinkIndex.ToString(), p_SiteIndex.ToString(), p_status, p_ipAddress };
                p_worker.ReportProgress(p_value, states);
                e.Result = states;
                //report progress on link
                states = new string[] { p_LinkIndex.ToString(), @"-1", p_status, p_ipAddress };//@PLS NOTICE - site index is set to -1 that indecate the worker that this report is for the link row and not for the site row
                p_worker.ReportProgress(p_value / 2, states);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets one cell of a site row, or of the link row when p_siteIndex is negative, using a
        /// synchronous Invoke when called from a worker. Progress cells add the new value to the
        /// current one and cap at 99. An empty current or new value replaces the cell instead,
        /// which is how StartSWUProcess resets progress. Errors such as a bad index are logged, not
        /// thrown.
        /// </summary>
        private void UpdateSWUCell(int p_linkIndex, int p_siteIndex, eColumnNames p_column, string p_newString)
        {
            try
            {
                if (InvokeRequired)
                {
                    Invoke(new Action<int, int, eColumnNames, string>(UpdateSWUCell), p_linkIndex, p_siteIndex, p_column, p_newString);
                    return;
                }
                int newValue = 0;
                string valueToAdd = p_newString;
                //setting on link
                if (p_siteIndex < 0)
                {
                    if (p_column == eColumnNames.Progress)
                    {
                        //cant do ++ bcs casting error string -> int
                        if (!treeGVJobs.Nodes[p_linkIndex].Cells[(int)p_column].Value.Equals(@"") && !p_newString.Equals(@""))
                        {
                            newValue = Convert.ToInt32(treeGVJobs.Nodes[p_linkIndex].Cells[(int)p_column].Value) + Convert.ToInt32(p_newString);
                            if (newValue > 99)
                            {
                                newValue = 99;
                            }
                            int numOfLinks = (treeGVJobs.Rows.Count - 1);

                            valueToAdd = Math.Ceiling((decimal)(newValue * (2 / numOfLinks))).ToString();
                        }
                    }
                    treeGVJobs.Nodes[p_linkIndex].Cells[(int)p_column].Value = valueToAdd;
                }
                else
                {
                    if (p_column == eColumnNames.Progress)
                    {
                        //cant do ++ bcs casting error string -> int
                        if (!treeGVJobs.Nodes[p_linkIndex].Nodes[p_siteIndex].Cells[(int)p_column].Value.Equals(@"") && !p_newString.Equals(@""))
                        {
                            // Example: a site at 14 receiving 10 shows 24, and a site at 95
                            // receiving 10 shows 99.
                            newValue = Convert.ToInt32(treeGVJobs.Nodes[p_linkIndex].Nodes[p_siteIndex].Cells[(int)p_column].Value) + Convert.ToInt32(p_newString);
                            if (newValue > 99)
                            {
                                newValue = 99;
                            }
                            valueToAdd = newValue.ToString();//calculation of the already cast int
                        }
                    }

                    treeGVJobs.Nodes[p_linkIndex].Nodes[p_siteIndex].Cells[(int)p_column].Value = valueToAdd;
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Copies one site's generated files to the unit over FTP. It applies the copy/delete list
        /// to the file lists, then creates the HighLink folders and protects the backup file by
        /// renaming it with an Rc suffix. Next it deletes the listed files and uploads the ODU,
        /// IDU, text and config files, dropping the Rc copy after the ODU files. Progress is
        /// reported per file. Returns true after marking the site complete, false on any failure.
        /// </summary>
        private bool UploadFilesToTarget(DoWorkEventArgs e, BackgroundWorker bw, int l_LinkIndex, int l_SiteIndex, SiteForSWU p_site, string l_copyDelete)
        {
            Dictionary<string, string> copyDeleteDictionary = null;
            // No list path means the file lists are left unchanged, while a list that cannot be
            // parsed fails the upload.
            if (!string.IsNullOrEmpty(l_copyDelete))
            {
                if (!ExtractCopyDeleteFile(l_copyDelete, out copyDeleteDictionary))
                {
                    return false;
                }
            }

            if (copyDeleteDictionary != null)
            {
                p_site.UpdateFilesList(copyDeleteDictionary);
            }

            // Local root of this site's generated HighLink files.
            string pathPrefix = CSWUHandler.SwuDestinationPath + p_site.SiteData.IPAddress + @"\SWUpgrade\FlashDisk\HighLink";
            string source, dest, filename;
            SiteForSWU tempSite = null;
            int percentageOfWorkPerFile;
            try
            {
                // When the CPU was not detected, CSWUHandler.InitSiteObject builds the object
                // whose file lists are uploaded; otherwise the site itself is used.
                tempSite = p_site.CPUDetected ? p_site : CSWUHandler.InitSiteObject(p_site, pathPrefix);
                
                // The address is registered before the FTP session, and unregistered after success
                // or in the catch.
                CSWUHandler.AddIPForSecurityRelease(tempSite.SiteData.IPAddress);

                using (FtpClientExt client = new FtpClientExt())
                {
                    client.Host = tempSite.SiteData.IPAddress;                    
                    client.Credentials = new NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD);
                    UpdateSWUCell(l_LinkIndex, l_SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3018UploadFilesToTarget);
                    
                    // Each remote folder is created only if missing, so existing folders are kept.
                    if (!client.DirectoryExists("/flashDisk/HighLink"))
                        client.CreateDirectory("/flashDisk/HighLink");
                    
                    if (!client.DirectoryExists("/flashDisk/HighLink/Bin"))
                        client.CreateDirectory("/flashDisk/HighLink/Bin");

                    if (!client.DirectoryExists("/flashDisk/HighLink/CFG"))
                        client.CreateDirectory("/flashDisk/HighLink/CFG");

                    if (!client.DirectoryExists("/flashDisk/HighLink/MNG"))
                        client.CreateDirectory("/flashDisk/HighLink/MNG");

                    if (!client.DirectoryExists("/flashDisk/HighLink/Config"))
                        client.CreateDirectory("/flashDisk/HighLink/Config");

                    if (!client.DirectoryExists("/flashDisk/HighLink/Config/Odu"))
                        client.CreateDirectory("/flashDisk/HighLink/Config/Odu");

                    if (!client.DirectoryExists("/flashDisk/HighLink/Config/Defaults"))
                        client.CreateDirectory("/flashDisk/HighLink/Config/Defaults");

                    //if there is a need for backup than rename existing binaryFile for avoiding operation failure
                    //and recover to original state if needed 
                    if (!string.IsNullOrEmpty(tempSite.BackupFileName))
                    {
                        // The existing file is renamed to name+Rc only when no Rc copy exists yet
                        // and the original is present. If the rename cannot be confirmed, the
                        // upload fails before anything is deleted.
                        filename = @"/flashDisk/HighLink" + tempSite.BackupFileName;//avoid a lot of server connections
                        if ((!client.FileExists(filename + "Rc")) && (client.FileExists(filename)))
                        {
                            //rename to opsition that we will revert to unsuccesfull operation  
                            client.Rename(filename, filename + @"Rc");
                            if (!client.FileExists(filename + @"Rc"))
                            {
                                //Send a message to the logger that ODU backup file doesn't exist
                                UpdateSWUCell(l_LinkIndex, l_SiteIndex, eColumnNames.Error, WmuxCommonCS.GlobalResource.ERROR_3025_MissingODUFiles);
                                return false;
                            }
                        }
                    }

                    // Each deletion targets /flashDisk/HighLink plus the listed relative name, and
                    // names not present on the unit are skipped.
                    foreach (var fileNameToDelete in tempSite.FilesToDelete.Values)
                    {
                        filename = @"/flashDisk/HighLink" + fileNameToDelete;
                        if (client.FileExists(filename))
                        {
                            // Use Delete file instead of DeleteRenrelorFile - the DeleteRenrelorFile doesn't work when the directory structure is identical to the file structure.
                            client.DeleteFile(filename);
                            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} deleting file. {1}", client.Host, filename);
                        }
                    }

                    //Upload New Odu files
                    foreach (var odu in tempSite.OduBinFiles.Values)
                    {
                        // The remote name is /flashDisk/HighLink plus the relative name. The local
                        // source replaces each / with the two characters \\ (a verbatim string),
                        // so "/Bin/a.bin" is read from pathPrefix followed by "\\Bin\\a.bin".
                        filename = @"/flashDisk/HighLink" + odu;
                        source = pathPrefix + odu.Replace("/", @"\\");
                        client.Upload(source, filename);
                        IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", client.Host, source);

                        // Per-file step: 86 divided by FilesCount, rounded up, then raised to an
                        // even number so the link row's half is whole. FilesCount 10 gives 8, then
                        // 9, then 10; FilesCount 43 gives 2. A FilesCount of zero raises
                        // DivideByZeroException, which the catch turns into a false return.
                        percentageOfWorkPerFile = ((86 / tempSite.FilesCount));
                        if (86 % tempSite.FilesCount != 0)
                            percentageOfWorkPerFile++;
                        if (percentageOfWorkPerFile % 2 != 0)
                            percentageOfWorkPerFile++;

                        ReportProgressOnSite(e, bw, l_LinkIndex, l_SiteIndex, "", "OK", percentageOfWorkPerFile);
                    }

                    //Delete backup file if restoration was needed
                    if (!string.IsNullOrEmpty(tempSite.BackupFileName))
                    {
                        filename = @"/flashDisk/HighLink" + tempSite.BackupFileName;//avoid a lot of server connections
                        // The Rc copy is removed once the new ODU files are uploaded.
                        if (client.FileExists(filename + "Rc"))
                        {
                            client.DeleteFile(filename + @"Rc");
                            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} deleting file. {1}", client.Host, filename + @"Rc");
                        }
                    }

                    //Upload New Idu files
                    foreach (var idu in tempSite.IduBinFiles.Values)
                    {
                        filename = @"/flashDisk/HighLink" + idu;
                        source = pathPrefix + idu.Replace("/", @"\\");
                        client.Upload(source, filename);
                        IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", client.Host, source);

                        percentageOfWorkPerFile = ((86 / tempSite.FilesCount));
                        if (86 % tempSite.FilesCount != 0)
                            percentageOfWorkPerFile++;
                        if (percentageOfWorkPerFile % 2 != 0)
                            percentageOfWorkPerFile++;

                        ReportProgressOnSite(e, bw, l_LinkIndex, l_SiteIndex, "", "OK", percentageOfWorkPerFile);
                    }
                    // Web-integration support needs both the package flag and a CPU id of at least
                    // CPU_ID_2.
                    tempSite.IsWebIntSupported = ValidateWebIntSupporting(tempSite.SiteData.CPUId);

                    //Upload Text files- Software Version, Radio and other
                    foreach (var text in tempSite.TextFiles.Values)
                    {
                        filename = @"/flashDisk/HighLink" + text;
                        source = pathPrefix + text.Replace("/", @"\\");
                        client.Upload(source, filename);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", client.Host, source);

                        percentageOfWorkPerFile = ((86 / tempSite.FilesCount));
                        if (86 % tempSite.FilesCount!=0)
                            percentageOfWorkPerFile++;
                        if (percentageOfWorkPerFile % 2 != 0)
                            percentageOfWorkPerFile++;

                        ReportProgressOnSite(e, bw, l_LinkIndex, l_SiteIndex, "", "OK", percentageOfWorkPerFile);
                    }

                    foreach (var configFile in tempSite.ConfigFiles.Values)
                    {
                        filename = @"/flashDisk/HighLink" + configFile;
                        source = pathPrefix + configFile.Replace("/", @"\\");
                        client.Upload(source, filename);
                        IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", client.Host, source);

                        percentageOfWorkPerFile = ((86 / tempSite.FilesCount));
                        if (86 % tempSite.FilesCount != 0)
                            percentageOfWorkPerFile++;
                        if (percentageOfWorkPerFile % 2 != 0)
                            percentageOfWorkPerFile++;

                        ReportProgressOnSite(e, bw, l_LinkIndex, l_SiteIndex, "", "OK", percentageOfWorkPerFile);
                    }

                    //Upload combo.ini file
                    filename = @"/flashDisk/HighLink/Config/Defaults/ComboBands.ini";
                    // ComboBand4write.ini is uploaded as ComboBands.ini only for WMUX4000
                    // projects, and only if the package contains it.
                    source = pathPrefix + @"\Config\Defaults\ComboBand4write.ini";
                    if (System.IO.File.Exists(source) && m_projectType == WmuxCommonCS.GlobalConsts.eProjectType.WMUX4000)
                    {
                        client.Upload(source, filename);
                        IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", client.Host, source);
                    }

                    UpdateSWUCell(l_LinkIndex, l_SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3019CompletedUpload);

                    // The link row shows completed only when every site row in it reads the
                    // completed-upload status. The completion trap is sent for each site either
                    // way.
                    bool allSitedUpgraded = true;
                    foreach (TreeGridNode site in treeGVJobs.Nodes[l_LinkIndex].Nodes)
                    {
                        if (!site.Cells[(int)eColumnNames.Status].Value.ToString().Equals(WmuxCommonCS.GlobalResource.i3019CompletedUpload))
                        {
                            allSitedUpgraded = false;
                            break;
                        }
                    }
                    if (allSitedUpgraded)
                    {
                        UpdateSWUCell(l_LinkIndex, -1, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3017CompletedSWU);
                    }
                    SendInternalTrap(WmuxCommonCS.GlobalResource.i3017CompletedSWU, tempSite.SiteData.IPAddress, GlobalConsts.eTrapType.TRAP_INFORMATIONAL);
                    CSWUHandler.RemoveIPFromSecurityRelease(tempSite.SiteData.IPAddress);
                    return true;
                }
            }
            catch (Exception ex)
            {
                // Any FTP or file error ends here: it is written to both logs, the address is
                // released from the security window, and false is returned.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                CSWUHandler.RemoveIPFromSecurityRelease(p_site.SiteData.IPAddress);
                IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog(
                    "{0} upload files failed. \n msg {1}, \n trace: {2}",p_site.SiteData.IPAddress, ex.Message, ex.StackTrace);
                return false;
            }
        }
        #endregion workerSWU
        #endregion backgroundWorkers


        /// <summary>
        /// True only when the loaded package supports web integration and the unit's CPU id is
        /// CPU_ID_2 or later.
        /// </summary>
        private bool ValidateWebIntSupporting(GlobalConsts.eCPUId cpuId)
        {
            if (m_webIntSupported && cpuId >= GlobalConsts.eCPUId.CPU_ID_2)//check ability and validate device
                return true;
            return false;
        }

        /// <summary>
        /// Both sinks are optional, and a trap reaches whichever ones are set.
        /// </summary>
        private void SendInternalTrap(string trapText, string ipAddress, GlobalConsts.eTrapType trapSeverity)
        {
            if (SendTrapToLogger != null)
                SendTrapToLogger(trapText, ipAddress, trapSeverity);  
            if(MpTrapCollection!=null)
				MpTrapCollection.AddTrapToList(trapText, trapSeverity, ipAddress, GlobalResource.frmLoggerMsg_Internal, "");
        }
        /// <summary>
        /// Records the site's SNMP mode, overwriting any earlier value for the address. It then
        /// groups WMUX5000 and WMUX5000_GPS units by sector id, and all other units by their link
        /// address pair.
        /// </summary>
        private bool AddSiteForSWUDictionary(SiteForSWU p_siteToAdd)
        {
            //adding to snmpMode dictionary
            if (!_snmpModeDictionary.ContainsKey(p_siteToAdd.SiteData.IPAddress))
            {
                _snmpModeDictionary.Add(p_siteToAdd.SiteData.IPAddress, p_siteToAdd.SiteData.SnmpMode);
            }
            else
            {
                _snmpModeDictionary[p_siteToAdd.SiteData.IPAddress] = p_siteToAdd.SiteData.SnmpMode;
            }

            switch (p_siteToAdd.SiteData.LinkType)
            {
                case GlobalConsts.eProjectType.WMUX5000:
                case GlobalConsts.eProjectType.WMUX5000_GPS:
                    return AddSWUSiteBySectorId(p_siteToAdd);

                default:
                       return AddSWUSiteByIp(p_siteToAdd);
            }
        }

        /// <summary>
        /// All units reporting the same SectorId share one list and one grid row, and a new id
        /// creates a new list. Returns false only when an exception is logged.
        /// </summary>
        private bool AddSWUSiteBySectorId(SiteForSWU p_siteToAdd)
        {
            try
            {
                String key = string.Empty;
                List<SiteForSWU> site = null;
                if (m_SitesForSWUDictionary.ContainsKey(p_siteToAdd.SiteData.SectorId.ToString()))
                {
                    key = p_siteToAdd.SiteData.SectorId.ToString();
                }

                if (key.Equals(string.Empty))
                {
                    site = new List<SiteForSWU>();
                    m_SitesForSWUDictionary.Add(p_siteToAdd.SiteData.SectorId.ToString(), site);
                }
                else
                {
                    site = m_SitesForSWUDictionary[key];
                }
                site.Add(p_siteToAdd);
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        private bool AddSWUSiteByIp(SiteForSWU p_siteToAdd)
        {
            try
            {
                String key = string.Empty;
                List<SiteForSWU> site = null;
                if (m_SitesForSWUDictionary.ContainsKey(p_siteToAdd.SiteData.IPAddress + @"_" + p_siteToAdd.SiteData.RemoteIP))
                {
                    key = p_siteToAdd.SiteData.IPAddress + @"_" + p_siteToAdd.SiteData.RemoteIP;
                }
                if (m_SitesForSWUDictionary.ContainsKey(p_siteToAdd.SiteData.RemoteIP + @"_" + p_siteToAdd.SiteData.IPAddress))
                {
                    key = p_siteToAdd.SiteData.RemoteIP + @"_" + p_siteToAdd.SiteData.IPAddress;
                }

                if (key.Equals(string.Empty))
                {
                    site = new List<SiteForSWU>();
                    m_SitesForSWUDictionary.Add(p_siteToAdd.SiteData.IPAddress + @"_" + p_siteToAdd.SiteData.RemoteIP, site);
                }
                else
                {
                    site = m_SitesForSWUDictionary[key];
                }
                site.Add(p_siteToAdd);
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        private void AddSiteByUser(int p_rowNumber, string p_ipAddress, string p_readCommunity, string p_writeCommunity, ref StringBuilder p_errorMessage)
        {
            //adding parameters to ipAddress dictionary - ErrorCode default is 0 => valid ip
            if (m_IPAddressesDictionary.ContainsKey(p_ipAddress))                                           //NOT valid ip
            {
                p_errorMessage.Append("#" + p_rowNumber + ". " + p_ipAddress + @" - " + WmuxCommonCS.GlobalResource.frmSoftwareUpgradeMainMsg_IPAlreadyExists)
                    .Append(Environment.NewLine);
                return;
            }

            IPAddress test = null;
            IPAddress.TryParse(p_ipAddress, out test);
            if (test == null)                                           //NOT valid ip
            {
                p_errorMessage.Append("#" + p_rowNumber + ". " + p_ipAddress + @" - " + WmuxCommonCS.GlobalResource.frmSoftwareUpgradeMainMsg_IPInvalid)
                    .Append(Environment.NewLine);
                return;
            }

            // Stored as "ip|read|write"; later code takes index 2 of the split as the write
            // community.
            m_IPAddressesDictionary.Add(p_ipAddress, p_ipAddress + @"|" + p_readCommunity + @"|" + p_writeCommunity);
            if (_isLoaded)
            {
                btSaveIPs.Enabled = true;
            }

            // Auto and V3 both query with V3; only an explicit V1 choice queries with V1.
            GlobalConsts.SnmpMode mode = (SwuSnmpVersion == GlobalConsts.SnmpMode.V1) ? GlobalConsts.SnmpMode.V1 : GlobalConsts.SnmpMode.V3;
            //first try snmp v3
            m_SNMPHandler.GetSiteDataAsynch(p_ipAddress, p_writeCommunity, m_projectType, mode);
        }

        /// <summary>
        /// Opens the security window for the address, then connects and disconnects an FTP client
        /// with the package credentials; success means the unit is reachable. An empty address or
        /// any exception is logged and returns false.
        /// </summary>
        private bool IsFTPConnectionAvailable(string p_ipAddress)
        {
            if (string.IsNullOrEmpty(p_ipAddress))
            {
                ErrorLogger.addToLog(Environment.StackTrace, FTP_EMPTY_IP_ERROR);
                return false;
            }
            try
            {
                CSWUHandler.RunOpenSecurity(p_ipAddress);

                using (FtpClientExt client = new FtpClientExt())
                {
                    client.Host = p_ipAddress;                    
                    client.Credentials = new System.Net.NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD);

                    client.Connect();
                    client.Disconnect();

                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, string.Format(FTP_CONNECTION_ERROR, ex.Message, p_ipAddress));
                return false;
            }
        }

        /// <summary>
        /// Rebuilds the grid from m_SitesForSWUDictionary: one bold, expanded link row per
        /// non-empty group, with a child row per site whose Tag holds the SiteForSWU the workers
        /// read. The order of the child values fixes the cell indices used elsewhere: 0 connection
        /// type, 1 address, 5 status, 6 error, 7 link type, 8 remote address, 13 sector id.
        /// </summary>
        private void CopySWUDictionatyToGridView()
        {
            try
            {
                treeGVJobs.Nodes.Clear();
                TreeGridNode node;
                Font boldFont = new Font(treeGVJobs.DefaultCellStyle.Font, FontStyle.Bold);
                string linkName;
                foreach (String key in m_SitesForSWUDictionary.Keys)
                {
                    if (m_SitesForSWUDictionary[key].Count == 0)
                        continue;

                    linkName = m_SitesForSWUDictionary[key][0].SiteData.LinkName;
                    // WMUX5000 rows are titled "Sector: " followed by one of three values. It is
                    // the sector id when the first unit is a BTS, or the BTS link name when
                    // SearchForBTS finds one further down and moves it first. Otherwise it is the
                    // literal Name.
                    if (m_projectType == GlobalConsts.eProjectType.WMUX5000)
                    {
                        linkName = m_SitesForSWUDictionary[key][0].SiteData.SectorId;
                        if (!IsBts(m_SitesForSWUDictionary[key][0]))
                        {
                            if (SearchForBTS(key))
                            {
                                linkName = m_SitesForSWUDictionary[key][0].SiteData.LinkName;
                            }
                            else
                            {
                                linkName = "Name";
                            }
                        }
                        linkName = "Sector: " + linkName;
                    }
                    // Eleven values are passed, the title and ten empty cells, so the link row's
                    // progress cell starts empty.
                    node = treeGVJobs.Nodes.Add(linkName, "", "", "", "", "", "","","","", "");
                    node.DefaultCellStyle.Font = boldFont;

                    foreach (SiteForSWU siteInList in m_SitesForSWUDictionary[key])
                    {
                        // Direct connections get the site_B image, and all others get site_A.
                        Bitmap picToShow = siteInList.SiteData.ConnectionType.Equals(GlobalConsts.DIRECT_CONNECTION) ? Resources.site_B : Resources.site_A;
                        TreeGridNode newSite = node.Nodes.Add(siteInList.SiteData.ConnectionType, siteInList.SiteData.IPAddress, siteInList.SiteData.SiteName, siteInList.SiteData.ReleaseName,
                            siteInList.SiteData.CPUId, siteInList.Status, siteInList.Error, siteInList.SiteData.LinkType, siteInList.SiteData.RemoteIP, siteInList.SiteData.MacAddress, 
                            siteInList.SiteData.AgentVersion, siteInList.SiteData.CPUId, siteInList.SiteData.SessionId, siteInList.SiteData.SectorId);
                        newSite.Image = picToShow;
                        newSite.Tag = siteInList;
                    }
                    node.Expand();
                }
                HandleNoSitesStage();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// True only for WMUX5000_GPS units.
        /// </summary>
        private bool IsCpe(SiteForSWU siteForSWU)
        {
            if (siteForSWU.SiteData.LinkType == GlobalConsts.eProjectType.WMUX5000_GPS)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// A WMUX5000 unit counts as the BTS of its sector group.
        /// </summary>
        private bool IsBts(SiteForSWU siteForSWU)
        {
            if (siteForSWU.SiteData.LinkType == GlobalConsts.eProjectType.WMUX5000)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Moves the first WMUX5000 unit in the group to the front of a new list, keeping the
        /// others in order, and returns true. The loop exits right after Remove, so the enumerator
        /// never advances over the changed list. ResetAllDevices' second pass resets site 0 of
        /// every group.
        /// </summary>
        private bool SearchForBTS(String p_key)
        {
            List<SiteForSWU> newList;

            foreach (SiteForSWU site in m_SitesForSWUDictionary[p_key])
            {
                if (site.SiteData.LinkType == GlobalConsts.eProjectType.WMUX5000)
                {
                    newList = new List<SiteForSWU>();
                    newList.Add(site);
                    m_SitesForSWUDictionary[p_key].Remove(site);
                    if (m_SitesForSWUDictionary[p_key].Count > 0)
                    {
                        newList.AddRange(m_SitesForSWUDictionary[p_key]);
                    }
                    m_SitesForSWUDictionary[p_key] = newList;
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Drops an address from the IP and SNMP dictionaries and from its group list. The group
        /// key is tried as "ip_other", then "other_ip", then the bare other value, which matches
        /// sector-id keys. Nothing happens when neither address is in the IP dictionary, and the
        /// grid is not redrawn here.
        /// </summary>
        private void RemoveSite(string p_ipAddress, string p_ipAddressOposite)
        {
            try
            {
                SiteForSWU siteToRemove = null;
                string searchKey = "";

                if (!m_IPAddressesDictionary.ContainsKey(p_ipAddress) && !m_IPAddressesDictionary.ContainsKey(p_ipAddressOposite))
                {
                    return;
                }

                if (!p_ipAddress.Equals(""))
                {
                    //remove from ipDictionary
                    m_IPAddressesDictionary.Remove(p_ipAddress);
                    //remove from snmpDictionary
                    _snmpModeDictionary.Remove(p_ipAddress);
                    //try to find the site by ipAddress in swuDictionary
                    if (m_SitesForSWUDictionary.ContainsKey(p_ipAddress + @"_" + p_ipAddressOposite)) {
                        searchKey = p_ipAddress + @"_" + p_ipAddressOposite;
                    } else if (m_SitesForSWUDictionary.ContainsKey(p_ipAddressOposite + @"_" + p_ipAddress)) {
                        searchKey = p_ipAddressOposite + @"_" + p_ipAddress;
                    } else if (m_SitesForSWUDictionary.ContainsKey(p_ipAddressOposite)) {
                        searchKey = p_ipAddressOposite;
                    }

                    if (searchKey.Equals(string.Empty))
                        return;

                    // The last matching site is removed, and Save is enabled to flag the change.
                    foreach (var site in m_SitesForSWUDictionary[searchKey])
                    {
                        if (site.SiteData.IPAddress.Equals(p_ipAddress))
                        {
                            siteToRemove = site;
                        }
                    }
                    m_SitesForSWUDictionary[searchKey].Remove(siteToRemove);
                    btSaveIPs.Enabled = true;
                }
                return;
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads the swuwn value under HKCU\SOFTWARE\&lt;company&gt;\&lt;name&gt;\Advanced and
        /// converts it to int. OpenSubKey returns null for a missing key, and the next chained call
        /// then throws; the catch turns that and any other error into -1, as does a missing value.
        /// </summary>
        private int GetMaxNumOfWorkers()
        {
            try
            {
                if (Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(m_WmuxCompany).OpenSubKey(m_SeltaVelName.Replace(" ", "")).OpenSubKey("Advanced") != null)
                {
                    object value = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(m_WmuxCompany).OpenSubKey(m_SeltaVelName.Replace(" ", "")).OpenSubKey("Advanced").GetValue("swuwn");
                    if (value == null)
                    {
                        return -1;
                    }
                    else
                    {
                        return Convert.ToInt32(value);
                    }
                }
                else
                {
                    return -1;
                }
            }
            catch (Exception)
            {
                return -1;
            }
        }

        /// <summary>
        /// Resets one site, and the other end of its link when that address and its SNMP mode are
        /// known. Links with several sites wait until the partner row, at index (site+1)%2, shows
        /// completed upload, unless the project is WMUX5000. So the second end to finish triggers
        /// both resets. Air connections reset the local end first, others the remote end first.
        /// </summary>
        private void ResetDevice(int l_LinkIndex, int l_SiteIndex, string l_ipAddress)
        {
            try
            {
                string remoteWriteCommunity = string.Empty;
                // Cells 0, 8 and 13 hold the connection type, remote address and sector id, as set
                // by CopySWUDictionatyToGridView.
                string sessionType = treeGVJobs.Nodes[l_LinkIndex].Nodes[l_SiteIndex].Cells[0].Value.ToString();
                string ipAfterChange = treeGVJobs.Nodes[l_LinkIndex].Nodes[l_SiteIndex].Cells[8].Value.ToString();
                string sectortId = treeGVJobs.Nodes[l_LinkIndex].Nodes[l_SiteIndex].Cells[13].Value.ToString();

                //extract write community from ODU
                string writeCommunity = m_IPAddressesDictionary[l_ipAddress].Split('|')[2];
                GlobalConsts.SnmpMode siteSnmpMode = _snmpModeDictionary[l_ipAddress];
                //extract write community from ODU at other unit if remote Ip changed also
                
                GlobalConsts.SnmpMode remoteSnmpMode = GlobalConsts.SnmpMode.UNDEFINED;
                if (_snmpModeDictionary.ContainsKey(ipAfterChange))
                {
                    remoteSnmpMode = _snmpModeDictionary[ipAfterChange];
                }

                if (treeGVJobs.Nodes[l_LinkIndex].Nodes.Count > 1)
                {
                    string siteAndRemoteStatus = treeGVJobs.Nodes[l_LinkIndex].Nodes[(l_SiteIndex + 1) % 2].Cells[(int)eColumnNames.Status].Value.ToString();

                    //site And Remote SWU operation arc finished=> time to reset devices
                    if (siteAndRemoteStatus.Equals(WmuxCommonCS.GlobalResource.i3019CompletedUpload) || m_projectType == GlobalConsts.eProjectType.WMUX5000)
                    {
                        // These sleeps run on the calling thread: a worker thread for a per-device
                        // reset, the UI thread for ResetAllDevices.
                        System.Threading.Thread.Sleep(3000);
                        if (sessionType.Equals(WmuxCommonCS.GlobalConsts.AIR_CONNECTION))
                        {
                            UpdateSWUCell(l_LinkIndex, l_SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3009ResetingCard);
                            m_SNMPHandler.Reset_Card(l_ipAddress, writeCommunity, siteSnmpMode, sectortId);
                            System.Threading.Thread.Sleep(1000);
                            if (m_IPAddressesDictionary.ContainsKey(ipAfterChange) && _snmpModeDictionary.ContainsKey(ipAfterChange))
                            {
                                remoteWriteCommunity = m_IPAddressesDictionary[ipAfterChange].Split('|')[2];
                                UpdateSWUCell(l_LinkIndex, (l_SiteIndex + 1) % 2, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3009ResetingCard);
                                m_SNMPHandler.Reset_Card(ipAfterChange, remoteWriteCommunity, remoteSnmpMode, sectortId);
                            }
                        }
                        else
                        {

                            if (m_IPAddressesDictionary.ContainsKey(ipAfterChange) && _snmpModeDictionary.ContainsKey(ipAfterChange))
                            {
                                remoteWriteCommunity = m_IPAddressesDictionary[ipAfterChange].Split('|')[2];
                                UpdateSWUCell(l_LinkIndex, (l_SiteIndex + 1) % 2, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3009ResetingCard);
                                m_SNMPHandler.Reset_Card(ipAfterChange, remoteWriteCommunity, remoteSnmpMode, sectortId);
                            }
                            System.Threading.Thread.Sleep(1000);
                            UpdateSWUCell(l_LinkIndex, l_SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3009ResetingCard);
                            m_SNMPHandler.Reset_Card(l_ipAddress, writeCommunity, siteSnmpMode, sectortId);
                        }
                    }
                }
                else//line of 1
                {
                    // A single-site link is reset after 3 seconds with no partner check.
                    System.Threading.Thread.Sleep(3000);
                    UpdateSWUCell(l_LinkIndex, l_SiteIndex, eColumnNames.Status, WmuxCommonCS.GlobalResource.i3009ResetingCard);
                    m_SNMPHandler.Reset_Card(l_ipAddress, writeCommunity, siteSnmpMode, sectortId);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Loads swu.xml through CSWUHandler.GetDictOfAllSettings and applies it. swu_type sets
        /// downgrade and 2k-to-5k mode, and other values are rejected. Release and description fill
        /// the text boxes, project_type replaces m_projectType, and the major number of swu_version
        /// is checked per type. isVersionCompatible is set true only just before the true return.
        /// </summary>
        private bool UpdateSWUPropertiesFromXML(string p_xmlPath, out bool isVersionCompatible)
        {
            isVersionCompatible = false;

            try
            {
                Dictionary<String, String> xmlSettingsDictionary = CSWUHandler.GetDictOfAllSettings(p_xmlPath);

                if (xmlSettingsDictionary == null)//failed extract settings file to available format
                {
                    return false;
                }

                // Reset before parsing so a previous 2k-to-5k package does not carry over.
                CSWUHandler.Is2kTo5k = false;
                // exstract release, description, source type, swu version
                if (xmlSettingsDictionary["swu_type"].Equals(@"swu"))
                {
                    _isDowngrade = false;
                }
                else if (xmlSettingsDictionary["swu_type"].Equals(@"swDown"))
                {
                    _isDowngrade = true;
                }
                else if (xmlSettingsDictionary["swu_type"].Equals(@"swu2kto5k"))
                {
                    _isDowngrade = false;
                    CSWUHandler.Is2kTo5k = true;
                }
                else
                {
                    return false;
                }

                int swuVersionMajor = 0, swuVersionMinor = 0;
                // swu_version "a.b" gives major a and minor b, and unparsable parts stay 0. A
                // value without a dot throws, and the method returns false. Without the key, both
                // stay 0.
                if (xmlSettingsDictionary.ContainsKey(@"swu_version"))
                {
                    string[] arrSwuVersion = xmlSettingsDictionary["swu_version"].Split('.');
                    int.TryParse(arrSwuVersion[0], out swuVersionMajor);
                    int.TryParse(arrSwuVersion[1], out swuVersionMinor);
                }

                txRelease.Text = xmlSettingsDictionary["release"];
                txDescription.Text = xmlSettingsDictionary["description"];
                // Overwrites the project type that the rest of the form uses; an unknown name
                // throws and returns false.
                m_projectType = (WmuxCommonCS.GlobalConsts.eProjectType)System.Enum.Parse(typeof(WmuxCommonCS.GlobalConsts.eProjectType), xmlSettingsDictionary["project_type"]);

                // Example: WMUX2000 with swu_version "4.0" passes (4 ≤ 5) and gets CPU-id and
                // web-integration support (4 ≥ 3, 4 ≥ 4), while "6.0" is rejected. The support
                // flags are assigned only in some branches, so values from an earlier package can
                // remain.
                switch (m_projectType)
                {
                    case WmuxCommonCS.GlobalConsts.eProjectType.WMUX2000:
                        //validation for currnet SWV
                        if (swuVersionMajor > SWU_VERSION_MAJOR_2000_2KTO5K)
                        {
                            return false;
                        }
                        m_cpuIdSupported = (swuVersionMajor >= SWU_VERSION_MAJOR_2000_CPU);
                        m_webIntSupported = (swuVersionMajor >= SWU_VERSION_MAJOR_2000_WI);
                        break;
                    case WmuxCommonCS.GlobalConsts.eProjectType.WMUX4000:
                        if (swuVersionMajor > SWU_VERSION_MAJOR_3000_DOWNGRADE)
                        {
                            return false;
                        }
                        if (swuVersionMajor == SWU_VERSION_MAJOR_3000_DOWNGRADE)
                        {
                            //webIntegration monitor comet didn't implmented for this swu ;(
                            m_cpuIdSupported = true;
                        }
                        break;
                    case WmuxCommonCS.GlobalConsts.eProjectType.WMUX5000:
                        if (swuVersionMajor > SWU_VERSION_MAJOR_3000_DOWNGRADE)
                        {
                            return false;
                        }
                        m_cpuIdSupported = (swuVersionMajor >= SWU_VERSION_MAJOR_GPS);
                        m_webIntSupported = (swuVersionMajor >= SWU_VERSION_MAJOR_GPS_WI);
                        // For WMUX5000, CPU-id support ends up true whatever the version.
                        m_cpuIdSupported = true;
                        break;
                    case WmuxCommonCS.GlobalConsts.eProjectType.WMUX3000:
                        if (swuVersionMajor > SWU_VERSION_MAJOR_GPS_WI)
                        {
                            return false;
                        }
                        m_cpuIdSupported = true;
                        m_webIntSupported = (swuVersionMajor >= SWU_VERSION_MAJOR_GPS_WI);
                        break;
                    default:
                        break;
                }

                isVersionCompatible = true;
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// One switch for the whole screen: true enables editing and start controls, and false
        /// locks them during a job. Stop is always the opposite. The backup browse button and the
        /// date panel follow only while their check boxes are on, and per-device reset stays off
        /// for WMUX5000.
        /// </summary>
        private void OpenControls(bool p_toOpenControls)
        {
            btChangeSWU.Enabled = p_toOpenControls;
            btStartSWU.Enabled = p_toOpenControls;

            rbSnmpAuto.Enabled = p_toOpenControls;
            rbSnmpV1.Enabled = p_toOpenControls;
            rbSnmpV3.Enabled = p_toOpenControls;
            contextMenuSWUTree.Enabled = p_toOpenControls;
            btAddSites.Enabled = p_toOpenControls;
            btClearAll.Enabled = p_toOpenControls;
            if (chbIsBackUpNeeded.Checked)
            {
                btnBackUpFolder.Enabled = p_toOpenControls;
            }

            btStopUpgrade.Enabled = !p_toOpenControls;
            mnuStopSoftwareUpgrade.Enabled = !p_toOpenControls;

            // Disabling the menu strip makes all its items unusable during a run, the Stop item
            // included. The toolbar Stop button is enabled at that time.
            menuStripMain.Enabled = p_toOpenControls;

            chbIsBackUpNeeded.Enabled = p_toOpenControls;
            chbIsResetNeeded.Enabled = p_toOpenControls & !(m_projectType == GlobalConsts.eProjectType.WMUX5000);
            chbIsResetNeededAfterAllDone.Enabled = p_toOpenControls;
            chbNoResetNeeded.Enabled = p_toOpenControls;
            mnuClearAllSites.Enabled = p_toOpenControls;
            mnuOpenUpgradePackage.Enabled = p_toOpenControls;
            

            if (p_toOpenControls)
            {
                treeGVJobs.Cursor = Cursors.Default;
                this.Cursor = Cursors.Default;
            }
            else
            {
                treeGVJobs.Cursor = Cursors.WaitCursor;
                this.Cursor = Cursors.WaitCursor;
            }
            chkIsDelayedSWUEnabled.Enabled = p_toOpenControls;
            if (chkIsDelayedSWUEnabled.Checked)
            {
                pnlDelayedSWUDateTime.Enabled = p_toOpenControls;
            }
        }

        /// <summary>
        /// Picks the 5K help file for WMUX5000 and WMUX5000_GPS projects, and hides both help menus
        /// when the file is missing. Exceptions are ignored.
        /// </summary>
        private void InitHelpMenu()
        {
            try
            {
                string helpPath = WmuxCommonCS.HelpUtility.HelpPath;
                if (m_projectType == GlobalConsts.eProjectType.WMUX5000 || m_projectType == GlobalConsts.eProjectType.WMUX5000_GPS)
                {
                    helpPath = WmuxCommonCS.HelpUtility.HelpPath5K;
                }
                if (!System.IO.File.Exists(helpPath))
                {
                    mnuAppHelp.Visible = false;
                    mnuHelp.Visible = false;
                    return;
                }

                mnuAppHelp.Text = m_SeltaVelName + " &Help...";
                mnuAppHelp.Visible = true;
                mnuHelp.Visible = true;

            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Enables the start-related controls only when the copier is idle and the grid has rows;
        /// an empty grid also disables Save. Returns at once if InitBackGroundWorkers has not yet
        /// created the copier.
        /// </summary>
        private void HandleNoSitesStage()
        {
            bool itsSafeToGo = true;
            if (m_bworkerCopier == null) return;

            if (m_bworkerCopier.IsBusy)
            {
                itsSafeToGo = false;
            }
            if (treeGVJobs.Nodes.Count == 0)
            {
                itsSafeToGo = false;
                btSaveIPs.Enabled = false;
            }

            btStartSWU.Enabled = itsSafeToGo;

            chbIsBackUpNeeded.Enabled = itsSafeToGo;
            chbIsResetNeeded.Enabled = itsSafeToGo & !(m_projectType == GlobalConsts.eProjectType.WMUX5000);
            chbIsResetNeededAfterAllDone.Enabled = itsSafeToGo;
            chbNoResetNeeded.Enabled = itsSafeToGo;
            rbSnmpAuto.Enabled = itsSafeToGo;
            rbSnmpV1.Enabled = itsSafeToGo;
            rbSnmpV3.Enabled = itsSafeToGo;
            if (chbIsBackUpNeeded.Checked)
            {
                btnBackUpFolder.Enabled = itsSafeToGo;
            }

            mnuStartSoftwareUpgrade.Enabled = itsSafeToGo;
            //button
            btClearAll.Enabled = itsSafeToGo;
            mnuClearAllSites.Enabled = itsSafeToGo;
            //contextMenu
            contextMenuSWUTree.Enabled = itsSafeToGo;
            mnuSaveConfiguration.Enabled = itsSafeToGo;
            chkIsDelayedSWUEnabled.Enabled = itsSafeToGo;
            if (chkIsDelayedSWUEnabled.Checked)
            {
                pnlDelayedSWUDateTime.Enabled = itsSafeToGo;
            }
        }

        /// <summary>
        /// Sets the unit's SWU flag over SNMP, using the stored write community and SNMP mode. An
        /// address missing from either dictionary is logged, and no request is sent.
        /// </summary>
        private void SetModeToODU(string p_ipAddress, GlobalConsts.eOduSetModes p_setMode)
        {
            try
            {
                GlobalConsts.SnmpMode mode = _snmpModeDictionary[p_ipAddress];
                m_SNMPHandler.SetSWUFlag(p_ipAddress, m_IPAddressesDictionary[p_ipAddress].Split('|')[2], p_setMode, "-1", mode);
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void GetLayoutFromRegistry()
        {
        }

        private void SetLayoutToRegistry()
        {
        }

        /// <summary>
        /// Returns the packagePath value under HKCU\SOFTWARE\&lt;company&gt;\&lt;name&gt;\SWU. It
        /// returns empty when the value or any parent key is missing, because the resulting
        /// exception is swallowed.
        /// </summary>
        private string GetPackagePathFromRegistry()
        {
            try
            {
                object value = string.Empty;
                RegistryKey reg = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(m_WmuxCompany).OpenSubKey(m_SeltaVelName.Replace(" ", "")).OpenSubKey("SWU");
                if (reg != null)
                {
                    value = reg.GetValue("packagePath");
                    if (value != null)
                    {
                        return (String)value;
                    }
                }
            }
            catch (Exception)
            {
            }
            return string.Empty;
        }

        /// <summary>
        /// CreateSubKey opens or creates each level, so the path exists after the first save.
        /// </summary>
        private void SetPackagePathToRegistry(string p_packagePath)
        {
            try
            {
                RegistryKey reg = Registry.CurrentUser.CreateSubKey("SOFTWARE").CreateSubKey(m_WmuxCompany).CreateSubKey(m_SeltaVelName.Replace(" ", "")).CreateSubKey("SWU");

                reg.SetValue("packagePath", p_packagePath, RegistryValueKind.String);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Same lookup as the package path, but for backupDir.
        /// </summary>
        private string GetBackupDirFromRegistry()
        {
            try
            {
                object value = string.Empty;

                RegistryKey reg = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(m_WmuxCompany).OpenSubKey(m_SeltaVelName.Replace(" ", "")).OpenSubKey("SWU");

                if (reg != null)
                {
                    value = reg.GetValue("backupDir");
                    if (value != null)
                    {
                        return (String)value;
                    }
                }

            }
            catch (Exception)
            {
            }
            return string.Empty;
        }

        /// <summary>
        /// Stores the last chosen backup folder for the next browse.
        /// </summary>
        private void SetBackupDirToRegistry(string p_backupDir)
        {
            try
            {
                RegistryKey reg = Registry.CurrentUser.CreateSubKey("SOFTWARE").CreateSubKey(m_WmuxCompany).CreateSubKey(m_SeltaVelName.Replace(" ", "")).CreateSubKey("SWU");

                reg.SetValue("backupDir", p_backupDir, RegistryValueKind.String);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Same lookup for configFilePath, the folder of the last site list file.
        /// </summary>
        private string GetConfigFilePathFromRegistry()          //saving and reading from registry 
        {
            try
            {
                object value = string.Empty;

                RegistryKey reg = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(m_WmuxCompany).OpenSubKey(m_SeltaVelName.Replace(" ", "")).OpenSubKey("SWU");

                if (reg != null)
                {
                    value = reg.GetValue("configFilePath");
                    if (value != null)
                    {
                        return (String)value;
                    }
                }

            }
            catch (Exception)
            {
            }
            return string.Empty;
        }

        /// <summary>
        /// Stores the folder of the last site list file loaded.
        /// </summary>
        private void SetConfigFilePathToRegistry(string p_configFilePath)
        {
            try
            {
                RegistryKey reg = Registry.CurrentUser.CreateSubKey("SOFTWARE").CreateSubKey(m_WmuxCompany).CreateSubKey(m_SeltaVelName.Replace(" ", "")).CreateSubKey("SWU");

                reg.SetValue("configFilePath", p_configFilePath, RegistryValueKind.String);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets grid headers, tooltips and menu texts from GlobalResource. A colon is appended to
        /// the date and time labels, so each call adds another one.
        /// </summary>
        private void InitLocalizedStrings()
        {
            //set treegridview columns headers
            treeGVJobs.Columns[colLinkName.Name].HeaderText = GlobalResource.LinkWizTxt_lblLinkName;
            treeGVJobs.Columns[colLinkName.Name].ToolTipText = GlobalResource.swuTxtLinkNameColumnTooltip;//"Local To Remote IP" is use on other tooltip so no need to duplicate - "Link Name"
            treeGVJobs.Columns[colIPAddress.Name].HeaderText = GlobalResource.frmCnfgMilRTTxt_ColumnHeader3;
            treeGVJobs.Columns[colSiteName.Name].HeaderText = GlobalResource.frmHCTWizardTxt_SiteColumn;
            treeGVJobs.Columns[colRelease.Name].HeaderText = GlobalResource.swuTxtCurrentReleaseColumn;
            treeGVJobs.Columns[colRelease.Name].ToolTipText = GlobalResource.swuTxtCurrentReleaseColumnTooltip;
            treeGVJobs.Columns[colProgressBar.Name].HeaderText = GlobalResource.swuTxtProgressColumn;
            treeGVJobs.Columns[colStatus.Name].HeaderText = GlobalResource.ctlHSSStatusListMsg_Status;
            treeGVJobs.Columns[colError.Name].HeaderText = GlobalResource.frmMDIMsg_Details;

            //btChangeSWU
            btChangeSWU.ToolTipText = GlobalResource.swuBtnUpgradePackageTooltip;// "Change the Software Upgrade package";

            // backup
            toolTip1.SetToolTip(btnBackUpFolder, GlobalResource.swuTxtBackupDirTooltip);// "Path to backup directory");

            // Treegridview context menu
            mnuAddGrid.Text = GlobalResource.swuTxtAddGridMnu;
            mnuRemoveSelectedFromSWU.Text = GlobalResource.swuTxtRemoveFromListMnu;
            mnuChangeCommunity.Text = GlobalResource.swuTxtMenuChangeCommunity;



            lblDate.Text += @":";
            lblTime.Text += @":";

        }

        /// <summary>
        /// Subscribes the two response methods; RemoveSNMPHandlers and both Dispose methods undo
        /// this.
        /// </summary>
        void AddSNMPHandlers()
        {
            m_SNMPHandler.SiteDataResponseArrived += new Action<SiteDataSwu, IPEndPoint, string>(SiteDataResponseArrived);
            m_SNMPHandler.ResetCardResponseArrived += new Action<IPEndPoint, GlobalConsts.ErrorStatusSNMP>(ResetCardResponseArrived);

        }
        void RemoveSNMPHandlers()
        {
            if (m_SNMPHandler != null)
            {
                m_SNMPHandler.SiteDataResponseArrived -= SiteDataResponseArrived;
                m_SNMPHandler.ResetCardResponseArrived -= ResetCardResponseArrived;
            }
        }

        /// <summary>
        /// Creates the three site dictionaries; this must run before any site is added or removed.
        /// </summary>
        void InitPrivateMembers(string p_WmuxCompany, string p_SeltaVelName)
        {
            m_WmuxCompany = p_WmuxCompany;
            m_SeltaVelName = p_SeltaVelName;

            m_SitesForSWUDictionary = new Dictionary<string, List<SiteForSWU>>();
            m_IPAddressesDictionary = new Dictionary<string, string>();
            _snmpModeDictionary = new Dictionary<string, GlobalConsts.SnmpMode>();
        }

        /// <summary>
        /// Sets the pool size from the registry when that value is positive, otherwise keeping 10,
        /// and builds the package copier. The list capacity is only a hint, since workers are added
        /// in StartSWUProcess.
        /// </summary>
        void InitBackGroundWorkers()
        {
            int retValue = GetMaxNumOfWorkers();
            m_maxNumerberOfWorkers = (retValue > 0) ? retValue : m_maxNumerberOfWorkers;

            //starting treadManager
            m_workersList = new List<BackgroundWorker>(m_maxNumerberOfWorkers);

            m_bworkerCopier = new BackgroundWorker();
            m_bworkerCopier.WorkerReportsProgress = true;
            m_bworkerCopier.WorkerSupportsCancellation = true;
            m_bworkerCopier.DoWork += new DoWorkEventHandler(m_bworkerCopier_DoWork);
            m_bworkerCopier.RunWorkerCompleted += new RunWorkerCompletedEventHandler(m_bworkerCopier_RunWorkerCompleted);
        }

        /// <summary>
        /// Refresh Devices for SWU
        /// </summary>
        private void RefreshDeviceForSwu()
        {
            // Re-queries every listed address after the SNMP version changes. The keys are copied,
            // everything is cleared, the handler gets the new version, and CreateSwuList re-adds
            // the addresses. Every address comes back with LocalRoCommunity and LocalRwCommunity,
            // not its earlier stored communities.
            if (m_IPAddressesDictionary != null && m_IPAddressesDictionary.Count > 0)
            {
                _isLoaded = false;
                var deviceList = m_IPAddressesDictionary.Keys.ToList();
                btClearAll_Click(null, null);
                m_SNMPHandler.SwuSnmpVersion = SwuSnmpVersion;
                CreateSwuList(deviceList);
            }
        }
        /// <summary>
        /// Arms the one-shot timer for the chosen date and time and adds the scheduled time to the
        /// title. A delay of 30 seconds or less, a past time, or a time beyond 14 days (where
        /// ValidateCorrectDate gives 0 or less) shows an error and disables Start instead.
        /// </summary>
        private void StartDelayedSWU()
        {
            int intServerTime = ValidateCorrectDate();

            if (intServerTime > MIN_DELAY_SEC)
            {
                // Example: 1 h 2 min 5 s ahead gives 3725 s and an interval of 3,725,000 ms. The
                // 14-day maximum, 1,209,600 s, stays within int range after multiplying by 1000.
                tmrDelayedSWUTimer.Interval = intServerTime * 1000;
                OpenControls(false);
                tmrDelayedSWUTimer.Start();
                DateTime scheduledTime = new DateTime(dtpDateDelayedSWU.Value.Year, dtpDateDelayedSWU.Value.Month, dtpDateDelayedSWU.Value.Day,
                    dtpTimeDelayedSWU.Value.Hour, dtpTimeDelayedSWU.Value.Minute, dtpTimeDelayedSWU.Value.Second);
                // The title is extended with the scheduled time, and StopDelayedSWU restores it.
                Text += @" - " + string.Format(WmuxCommonCS.GlobalResource.swuDelayedTitle, string.Format(@"{0:g}", scheduledTime));
            }
            else
            {
                epSWUpgrade.SetIconAlignment(pnlDelayedSWUDateTime, ErrorIconAlignment.MiddleRight);
                epSWUpgrade.SetError(pnlDelayedSWUDateTime, WmuxCommonCS.GlobalResource.swuDelayedDtValidationError);
                btStartSWU.Enabled = false;
                mnuStartSoftwareUpgrade.Enabled = false;
            }
        }

        /// <summary>
        /// True when any site row has a non-empty Error cell, and an exception also counts as an
        /// error. Link rows are not checked.
        /// </summary>
        private bool IsErrorOcured()
        {
            string cellContents = string.Empty;
            try
            {
                for (int linkIndex = 0; linkIndex < treeGVJobs.Nodes.Count; linkIndex++)
                {
                    for (int siteIndex = 0; siteIndex < treeGVJobs.Nodes[linkIndex].Nodes.Count; siteIndex++)
                    {
                        cellContents = (string)treeGVJobs.Nodes[linkIndex].Nodes[siteIndex].Cells[(int)eColumnNames.Error].Value;
                        if (cellContents != null && !cellContents.Equals(string.Empty))
                        {
                            Trace.WriteLine(@"DSWU::ERROR Occurred - " + cellContents);
                            return true;
                        }
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return true;
            }
        }


        /// <summary>
        /// For WMUX5000 projects, first resets every unit that is not WMUX5000, then site 0 of each
        /// group; for other projects, every site in order. Each reset goes through ResetDevice with
        /// its sleeps and partner rules.
        /// </summary>
        private void ResetAllDevices()
        {
            try
            {
                string ipToReset;
                if (m_projectType == GlobalConsts.eProjectType.WMUX5000)
                {
                    for (int linkIndex = 0; linkIndex < treeGVJobs.Nodes.Count; linkIndex++)
                    {
                        for (int siteIndex = 0; siteIndex < treeGVJobs.Nodes[linkIndex].Nodes.Count; siteIndex++)
                        {
                            ipToReset = (string)treeGVJobs.Nodes[linkIndex].Nodes[siteIndex].Cells[1].Value;
                            // Cell 7 holds the link type as an eProjectType value.
                            if ((GlobalConsts.eProjectType)treeGVJobs.Nodes[linkIndex].Nodes[siteIndex].Cells[7].Value != GlobalConsts.eProjectType.WMUX5000)
                            {
                                ResetDevice(linkIndex, siteIndex, ipToReset);
                            }
                        }
                    }
                    //CBH the otherside of the link
                    for (int linkIndex = 0; linkIndex < treeGVJobs.Nodes.Count; linkIndex++)
                    {
                        ipToReset = (string)treeGVJobs.Nodes[linkIndex].Nodes[0].Cells[1].Value;
                        ResetDevice(linkIndex, 0, ipToReset);
                    }

                }
                else
                {
                    for (int linkIndex = 0; linkIndex < treeGVJobs.Nodes.Count; linkIndex++)
                    {
                        for (int siteIndex = 0; siteIndex < treeGVJobs.Nodes[linkIndex].Nodes.Count; siteIndex++)
                        {
                            ipToReset = (string)treeGVJobs.Nodes[linkIndex].Nodes[siteIndex].Cells[1].Value;
                            ResetDevice(linkIndex, siteIndex, ipToReset);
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
        /// The date cannot be earlier than now or later than 14 days from today, and both pickers
        /// start at the current time.
        /// </summary>
        private void UpdateDateTimeProperties()
        {
            dtpDateDelayedSWU.MinDate = DateTime.Now;
            dtpDateDelayedSWU.MaxDate = DateTime.Today.AddDays(MAX_DELAY_DAYS);
            dtpDateDelayedSWU.Value = DateTime.Now;
            dtpTimeDelayedSWU.Value = DateTime.Now;
        }

        /// <summary>
        /// Starts an immediate run. It clears the stop flag, locks the controls, and blanks status,
        /// error and progress on each known site and on every link row. The pool grows to the
        /// worker limit or the address count, whichever is smaller. The FTP log and security timer
        /// start, and workers launch over pairs in grid order until the pool is used;
        /// RunWorkerCompleted dispatches the rest.
        /// </summary>
        private void StartSWUProcess()
        {
            try
            {
                if (treeGVJobs.Nodes.Count <= 0)
                    return;
                m_wasStoped = false;
                OpenControls(false);
                GlobalConsts.eProjectType linkStatus;
                //sets all project types links status from wait to "" 
                for (int linkIndex = 0; linkIndex < treeGVJobs.Nodes.Count; linkIndex++)
                {
                    for (int siteIndex = 0; siteIndex < treeGVJobs.Nodes[linkIndex].Nodes.Count; siteIndex++)
                    {
                        linkStatus = (GlobalConsts.eProjectType)treeGVJobs.Nodes[linkIndex].Nodes[siteIndex].Cells[7].Value;
                        // Unknown units keep their previous status and error text.
                        if (linkStatus != GlobalConsts.eProjectType.UNIT_UNKNOWN)
                        {
                            UpdateSWUCell(linkIndex, siteIndex, eColumnNames.Status, "");
                            UpdateSWUCell(linkIndex, siteIndex, eColumnNames.Error, "");
                            UpdateSWUCell(linkIndex, siteIndex, eColumnNames.Progress, "");
                        }
                    }
                    UpdateSWUCell(linkIndex, -1, eColumnNames.Status, "");
                    UpdateSWUCell(linkIndex, -1, eColumnNames.Error, "");
                    UpdateSWUCell(linkIndex, -1, eColumnNames.Progress, "");
                }

                //sets backgroundWorker process start from linkIndex=0|siteIndex=0
                m_currentWorkerIndex = -1;
                m_currentSiteIndex = -1;
                //make sure the worker start in the following case's
                m_currentLinkIndex = -1;

                // Example: 25 addresses and a limit of 10 give 10 workers, while 3 addresses give
                // 3.
                while (m_workersList.Count < m_maxNumerberOfWorkers && m_workersList.Count < m_IPAddressesDictionary.Count)
                {
                    AddNewWorkerToList();
                }//starting with queue org state 

                CSWUHandler.StartSecurityTimer();
                IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().OpenLog();

                // m_currentLinkIndex counts the links touched and m_currentSiteIndex keeps the
                // last site launched, forming the cursor that RunWorkerCompleted continues from.
                // The half-second pause spaces out the launches.
                for (int linkIndex = 0; linkIndex < treeGVJobs.Nodes.Count && m_currentWorkerIndex < (m_maxNumerberOfWorkers - 1); linkIndex++)
                {
                    m_currentLinkIndex++;//such a hack.. bcs capacity 
                    for (int siteIndex = 0; siteIndex < treeGVJobs.Nodes[linkIndex].Nodes.Count && m_currentWorkerIndex < (m_maxNumerberOfWorkers - 1); siteIndex++)
                    {
                        m_currentWorkerIndex++;
                        m_currentSiteIndex = siteIndex;
                        m_workersList[m_currentWorkerIndex].RunWorkerAsync(new int[] { linkIndex, siteIndex });
                        Thread.Sleep(500);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Seconds from now to the chosen date and time, built from Days, Hours, Minutes and
        /// Seconds, so milliseconds are dropped. Returns 0 beyond 14 days or on error, and a past
        /// time gives a negative number.
        /// </summary>
        private int ValidateCorrectDate()
        {
            int intServerTime = 0;
            try
            {
                DateTime scheduledTime = new DateTime(dtpDateDelayedSWU.Value.Year, dtpDateDelayedSWU.Value.Month, dtpDateDelayedSWU.Value.Day,
                    dtpTimeDelayedSWU.Value.Hour, dtpTimeDelayedSWU.Value.Minute, dtpTimeDelayedSWU.Value.Second);

                TimeSpan maxTS = DateTime.Now.AddDays(MAX_DELAY_DAYS) - DateTime.Now;
                TimeSpan currTS;
                currTS = scheduledTime - DateTime.Now;
                if (currTS.CompareTo(maxTS) > 0)
                {
                    return 0;
                }
                intServerTime += currTS.Days * 3600 * 24;
                intServerTime += currTS.Hours * 3600; 
                intServerTime += currTS.Minutes * 60; 
                intServerTime += currTS.Seconds;

                return intServerTime;

            }
            catch (Exception ex)//invalidate value
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return 0;
            }
        }

        /// <summary>
        /// Stops the timer and, when asked, restores the plain title that StartDelayedSWU extended.
        /// </summary>
        private void StopDelayedSWU(bool p_changeTitle)
        {
            tmrDelayedSWUTimer.Stop();
            if (p_changeTitle)
            {
                Text = WmuxCommonCS.GlobalResource.swuTxtSwuTitle;
            }
        }

        #region Implementation of IContextHelp

        /// <summary>
        /// TCM help file contect ID
        /// </summary>
        public string ContextHelpID
        {
            // WMUX5000 and WMUX5000_GPS projects use the type name with a 5k suffix as the help
            // id.
            get
            {
                if (m_projectType == GlobalConsts.eProjectType.WMUX5000 || m_projectType == GlobalConsts.eProjectType.WMUX5000_GPS)
                {
                    return GetType().FullName + @"5k";
                }
                else
                {
                    return GetType().FullName;
                }
            }
        }

        #endregion

        #region IChildForm Members

        public event Action<IWinFormMainEventArgs> WinFormMesage;

        /// <summary>
        /// Copying the event to a local makes the null check and the call use the same delegate.
        /// </summary>
        public void InvokeWinFormMesage(IWinFormMainEventArgs e)
        {
            var handler = WinFormMesage;
            if (handler != null) handler(e);
        }
        #endregion

        #region IDisposable Members

        /// <summary>
        /// Detaches the SNMP handlers, clears the dictionaries and the worker list, and disposes
        /// the handler. Because the copier and handler are nulled here, the Dispose(bool) override
        /// later skips them.
        /// </summary>
        public void Dispose()
        {
            RemoveSNMPHandlers();
            if (m_SitesForSWUDictionary != null)
            {
                m_SitesForSWUDictionary.Clear();
            }
            if (m_IPAddressesDictionary != null)
            {
                m_IPAddressesDictionary.Clear();
            }
            if (m_workersList != null)
            {
                m_workersList.Clear();
            }
            m_bworkerCopier = null;
            if (m_SNMPHandler != null)
            {
                m_SNMPHandler.Dispose();
                m_SNMPHandler = null;
            }
        }

        #endregion

        #region IChildForm Members


        public string WFTitle
        {
            get
            {
                return CURRENT_FORM_TITLE;
            }
        }

        public int WFWidth
        {
            get { return CURRENT_FORM_WIDTH; }
        }

        public int WFHeight
        {
            get { return CURRENT_FORM_HEIGHT; }
        }

        #endregion
        /// <summary>
        /// Handles both the unchecked and the checked button of each change. The early return drops
        /// events for a button matching SwuSnmpVersion. A newly checked different button asks for
        /// confirmation, then either updates the mode and reloads the list or re-checks the
        /// previous button. Declining Auto to V1 re-checks Auto: the V1-unchecked event does
        /// nothing as V1 is no longer checked, and the Auto-checked event matches and returns.
        /// </summary>
        private void rbSnmp_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton rb = sender as RadioButton;

            if (null != rb)
            {
                switch (rb.Text)
                {
                    case "V1":
                        if (this.SwuSnmpVersion == GlobalConsts.SnmpMode.V1) return;
                        break;

                    case "V3":
                        if (this.SwuSnmpVersion == GlobalConsts.SnmpMode.V3) return;
                        break;

                    case "Auto":
                        if (this.SwuSnmpVersion == GlobalConsts.SnmpMode.Auto) return;
                        break;
                }

                if (rb.Checked)
                {
                    try
                    {
                        DialogResult result = MessageBox.Show(GlobalResource.ChangedSwuSnmpVersion +Environment.NewLine+ GlobalResource.genMsg_IF_CONTINUE, GlobalResource.swuTxtSwuTitle,
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                        if (result == System.Windows.Forms.DialogResult.Yes)
                        {
                            switch (rb.Text)
                            {
                                case "V1":
                                    this.SwuSnmpVersion = GlobalConsts.SnmpMode.V1;
                                    break;

                                case "V3":
                                    this.SwuSnmpVersion = GlobalConsts.SnmpMode.V3;
                                    break;

                                case "Auto":
                                    this.SwuSnmpVersion = GlobalConsts.SnmpMode.Auto;
                                    break;
                            }
                            RefreshDeviceForSwu();
                        }
                        else
                        {
                            switch (this.SwuSnmpVersion)
                            {
                                case GlobalConsts.SnmpMode.V1:
                                    rbSnmpV1.Checked = true;
                                    break;

                                case GlobalConsts.SnmpMode.V3:
                                    rbSnmpV3.Checked = true;
                                    break;

                                case GlobalConsts.SnmpMode.Auto:
                                    rbSnmpAuto.Checked = true;
                                    break;

                               default:
                                    break;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    }
                }
           }
        }

        #region Component Designer generated code

        /// <summary>
        /// components owns the timer, tooltip, context menu and error provider, and Dispose(bool)
        /// disposes it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox gbSWUDetails;
        private System.Windows.Forms.TextBox txRelease;
        private System.Windows.Forms.Label lblRelease;
        private System.Windows.Forms.TextBox txDescription;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.GroupBox gbSWUTree;
        private System.Windows.Forms.OpenFileDialog openFileDialogChangeSWU;
        /// <summary>
        /// Despite the chb prefix, the three reset options are radio buttons sharing
        /// gbResetDetails, so only one applies: reset each device after its upload, reset all after
        /// the run, or no reset.
        /// </summary>
        private System.Windows.Forms.RadioButton chbIsResetNeeded;
        private WmuxTreeGridView.TreeGridView treeGVJobs;
        private System.Windows.Forms.ToolStrip toolStripMain;
        private System.Windows.Forms.ToolStripButton btStartSWU;
        private System.Windows.Forms.MenuStrip menuStripMain;
        private System.Windows.Forms.ToolStripMenuItem mnuFile;
        private System.Windows.Forms.ToolStripMenuItem mnuHelp;
        private System.Windows.Forms.ToolStripButton btStopUpgrade;
        private System.Windows.Forms.ToolStripButton btChangeSWU;
        private System.Windows.Forms.ToolStripButton btClearAll;
        private System.Windows.Forms.ToolStripButton btSaveIPs;
        private System.Windows.Forms.OpenFileDialog openFileDialogAddSites;
        private System.Windows.Forms.CheckBox chbIsBackUpNeeded;
        private System.Windows.Forms.Button btnBackUpFolder;
        private System.Windows.Forms.TextBox txBackUpFolder;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserBackUp;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.ContextMenuStrip contextMenuSWUTree;
        private System.Windows.Forms.ToolStripMenuItem mnuRemoveSelectedFromSWU;
        private System.Windows.Forms.ToolStripButton btExit;
        private System.Windows.Forms.SaveFileDialog saveFileDialogSaveConfiguration;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem mnuActions;
        private System.Windows.Forms.ToolStripMenuItem mnuAddGrid;
        private System.Windows.Forms.ToolStripMenuItem mnuOpenUpgradePackage;
        private System.Windows.Forms.ToolStripMenuItem mnuSaveConfiguration;
        private System.Windows.Forms.ToolStripMenuItem mnuStartSoftwareUpgrade;
        private System.Windows.Forms.ToolStripMenuItem mnuStopSoftwareUpgrade;
        private System.Windows.Forms.ToolStripMenuItem mnuAddSite;
        private System.Windows.Forms.ToolStripMenuItem mnuClearAllSites;
        private System.Windows.Forms.ToolStripMenuItem mnuAppHelp;
        private System.Windows.Forms.ToolStripDropDownButton btAddSites;
        private System.Windows.Forms.ToolStripMenuItem addSingleSiteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem addFromFileToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem addSiteFromFileToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem mnuChangeCommunity;
        private System.Windows.Forms.RadioButton chbIsResetNeededAfterAllDone;
        private System.Windows.Forms.RadioButton chbNoResetNeeded;
        private System.Windows.Forms.GroupBox gbResetDetails;
        private System.Windows.Forms.CheckBox chkIsDelayedSWUEnabled;
        private System.Windows.Forms.Label lblTime;
        private System.Windows.Forms.Label lblDate;
        private System.Windows.Forms.DateTimePicker dtpTimeDelayedSWU;
        /// <summary>
        /// Armed by StartDelayedSWU and stopped on its first tick.
        /// </summary>
        private System.Windows.Forms.Timer tmrDelayedSWUTimer;
        private System.Windows.Forms.Panel pnlDelayedSWUDateTime;
        private System.Windows.Forms.DateTimePicker dtpDateDelayedSWU;
        private System.Windows.Forms.ErrorProvider epSWUpgrade;
        private WmuxTreeGridView.TreeGridColumn colLinkName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colIPAddress;
        private System.Windows.Forms.DataGridViewTextBoxColumn colSiteName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colRelease;
        private WmuxTreeGridView.TreeGridProgressColumn colProgressBar;
        private System.Windows.Forms.DataGridViewTextBoxColumn colStatus;
        private System.Windows.Forms.DataGridViewTextBoxColumn colError;
        private System.Windows.Forms.DataGridViewTextBoxColumn colLinkType;
        private System.Windows.Forms.DataGridViewTextBoxColumn colRemoteIPAddress;
        private System.Windows.Forms.DataGridViewTextBoxColumn colMacAddress;
        private System.Windows.Forms.DataGridViewTextBoxColumn colAgentVersion;
        private System.Windows.Forms.DataGridViewTextBoxColumn colCPUId;
        private System.Windows.Forms.DataGridViewTextBoxColumn colSessionId;
        private System.Windows.Forms.DataGridViewTextBoxColumn colSSID;
        private System.Windows.Forms.Label lblSnmpVersion;
        private System.Windows.Forms.RadioButton rbSnmpV3;
        private System.Windows.Forms.RadioButton rbSnmpV1;
        private System.Windows.Forms.RadioButton rbSnmpAuto;

        /// <summary>
        /// Cleans up only when disposing and components exist. Each worker's handlers are removed
        /// before Dispose; removal matches delegates by target and method, so the new delegate
        /// instances detach the earlier subscriptions. The SNMP handler is then detached and
        /// disposed, and fields already nulled by the public Dispose are skipped.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                if (m_bworkerCopier != null)
                {
                    m_bworkerCopier.DoWork -= new DoWorkEventHandler(m_bworkerCopier_DoWork);
                    m_bworkerCopier.RunWorkerCompleted -= new RunWorkerCompletedEventHandler(m_bworkerCopier_RunWorkerCompleted);
                    m_bworkerCopier.Dispose();
                }
                if (m_workersList != null)
                {
                    foreach (BackgroundWorker worker in m_workersList.ToArray())
                    {
                        if (worker != null)
                        {
                            worker.DoWork -= new DoWorkEventHandler(workerSWU_DoWork);
                            worker.RunWorkerCompleted -= new RunWorkerCompletedEventHandler(workerSWU_RunWorkerCompleted);
                            worker.ProgressChanged -= new ProgressChangedEventHandler(workerSWU_ProgressChanged);
                            worker.Dispose();
                        }
                    }
                    m_workersList.Clear();
                    m_workersList = null;
                }
                if (m_SNMPHandler != null)
                {
                    m_SNMPHandler.SiteDataResponseArrived -= new Action<SiteDataSwu, IPEndPoint, string>(SiteDataResponseArrived);
                    m_SNMPHandler.ResetCardResponseArrived -= new Action<IPEndPoint, GlobalConsts.ErrorStatusSNMP>(ResetCardResponseArrived);
                    m_SNMPHandler.Dispose();
                }
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout. The order of the columns added to treeGVJobs fixes the Cells indices
        /// used by the grid code, and the File and Actions menu items share the toolbar buttons'
        /// click handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSoftwareUpgradeMain));
            this.txRelease = new System.Windows.Forms.TextBox();
            this.txDescription = new System.Windows.Forms.TextBox();
            this.treeGVJobs = new WmuxTreeGridView.TreeGridView();
            this.colLinkName = new WmuxTreeGridView.TreeGridColumn();
            this.colIPAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSiteName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colRelease = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colProgressBar = new WmuxTreeGridView.TreeGridProgressColumn();
            this.colStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colError = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colLinkType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colRemoteIPAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colMacAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colAgentVersion = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colCPUId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSessionId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSSID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.contextMenuSWUTree = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuRemoveSelectedFromSWU = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAddGrid = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuChangeCommunity = new System.Windows.Forms.ToolStripMenuItem();
            this.txBackUpFolder = new System.Windows.Forms.TextBox();
            this.gbSWUDetails = new System.Windows.Forms.GroupBox();
            this.rbSnmpAuto = new System.Windows.Forms.RadioButton();
            this.rbSnmpV3 = new System.Windows.Forms.RadioButton();
            this.rbSnmpV1 = new System.Windows.Forms.RadioButton();
            this.lblSnmpVersion = new System.Windows.Forms.Label();
            this.pnlDelayedSWUDateTime = new System.Windows.Forms.Panel();
            this.dtpDateDelayedSWU = new System.Windows.Forms.DateTimePicker();
            this.dtpTimeDelayedSWU = new System.Windows.Forms.DateTimePicker();
            this.lblTime = new System.Windows.Forms.Label();
            this.lblDate = new System.Windows.Forms.Label();
            this.chkIsDelayedSWUEnabled = new System.Windows.Forms.CheckBox();
            this.btnBackUpFolder = new System.Windows.Forms.Button();
            this.chbIsBackUpNeeded = new System.Windows.Forms.CheckBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblRelease = new System.Windows.Forms.Label();
            this.chbIsResetNeeded = new System.Windows.Forms.RadioButton();
            this.gbSWUTree = new System.Windows.Forms.GroupBox();
            this.openFileDialogChangeSWU = new System.Windows.Forms.OpenFileDialog();
            this.toolStripMain = new System.Windows.Forms.ToolStrip();
            this.btStartSWU = new System.Windows.Forms.ToolStripButton();
            this.btStopUpgrade = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btAddSites = new System.Windows.Forms.ToolStripDropDownButton();
            this.addSingleSiteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.addFromFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.btClearAll = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.btChangeSWU = new System.Windows.Forms.ToolStripButton();
            this.btSaveIPs = new System.Windows.Forms.ToolStripButton();
            this.btExit = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.menuStripMain = new System.Windows.Forms.MenuStrip();
            this.mnuFile = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuOpenUpgradePackage = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuClearAllSites = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSaveConfiguration = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuActions = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuStartSoftwareUpgrade = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuStopSoftwareUpgrade = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAddSite = new System.Windows.Forms.ToolStripMenuItem();
            this.addSiteFromFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAppHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.openFileDialogAddSites = new System.Windows.Forms.OpenFileDialog();
            this.folderBrowserBackUp = new System.Windows.Forms.FolderBrowserDialog();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.saveFileDialogSaveConfiguration = new System.Windows.Forms.SaveFileDialog();
            this.chbIsResetNeededAfterAllDone = new System.Windows.Forms.RadioButton();
            this.chbNoResetNeeded = new System.Windows.Forms.RadioButton();
            this.gbResetDetails = new System.Windows.Forms.GroupBox();
            this.tmrDelayedSWUTimer = new System.Windows.Forms.Timer(this.components);
            this.epSWUpgrade = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.treeGVJobs)).BeginInit();
            this.contextMenuSWUTree.SuspendLayout();
            this.gbSWUDetails.SuspendLayout();
            this.pnlDelayedSWUDateTime.SuspendLayout();
            this.gbSWUTree.SuspendLayout();
            this.toolStripMain.SuspendLayout();
            this.menuStripMain.SuspendLayout();
            this.gbResetDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.epSWUpgrade)).BeginInit();
            this.SuspendLayout();
            // 
            // txRelease
            // 
            this.txRelease.Location = new System.Drawing.Point(178, 26);
            this.txRelease.Name = "txRelease";
            this.txRelease.ReadOnly = true;
            this.txRelease.Size = new System.Drawing.Size(255, 20);
            this.txRelease.TabIndex = 3;
            this.txRelease.TabStop = false;
            // 
            // txDescription
            // 
            this.txDescription.Location = new System.Drawing.Point(178, 52);
            this.txDescription.Name = "txDescription";
            this.txDescription.ReadOnly = true;
            this.txDescription.Size = new System.Drawing.Size(255, 20);
            this.txDescription.TabIndex = 5;
            this.txDescription.TabStop = false;
            // 
            // treeGVJobs
            // 
            this.treeGVJobs.AllowUserToAddRows = false;
            this.treeGVJobs.AllowUserToDeleteRows = false;
            this.treeGVJobs.AllowUserToResizeRows = false;
            this.treeGVJobs.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.treeGVJobs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.treeGVJobs.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.treeGVJobs.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken;
            this.treeGVJobs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.treeGVJobs.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colLinkName,
            this.colIPAddress,
            this.colSiteName,
            this.colRelease,
            this.colProgressBar,
            this.colStatus,
            this.colError,
            this.colLinkType,
            this.colRemoteIPAddress,
            this.colMacAddress,
            this.colAgentVersion,
            this.colCPUId,
            this.colSessionId,
            this.colSSID});
            this.treeGVJobs.ContextMenuStrip = this.contextMenuSWUTree;
            this.treeGVJobs.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke;
            this.treeGVJobs.ImageList = null;
            this.treeGVJobs.Location = new System.Drawing.Point(3, 19);
            this.treeGVJobs.Name = "treeGVJobs";
            this.treeGVJobs.RowHeadersVisible = false;
            this.treeGVJobs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.treeGVJobs.ShowLines = false;
            this.treeGVJobs.Size = new System.Drawing.Size(912, 313);
            this.treeGVJobs.TabIndex = 13;
            this.treeGVJobs.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.treeGVJobs_CellDoubleClick);
            // 
            // colLinkName
            // 
            this.colLinkName.DefaultNodeImage = null;
            this.colLinkName.FillWeight = 96.88179F;
            this.colLinkName.HeaderText = "Link Name";
            this.colLinkName.Name = "colLinkName";
            this.colLinkName.ReadOnly = true;
            this.colLinkName.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.colLinkName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colLinkName.ToolTipText = "The Link Names of each devices";
            this.colLinkName.Width = 160;
            // 
            // colIPAddress
            // 
            this.colIPAddress.FillWeight = 96.88179F;
            this.colIPAddress.HeaderText = "IP Address";
            this.colIPAddress.Name = "colIPAddress";
            this.colIPAddress.ReadOnly = true;
            this.colIPAddress.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // colSiteName
            // 
            this.colSiteName.FillWeight = 96.88179F;
            this.colSiteName.HeaderText = "Site Name";
            this.colSiteName.Name = "colSiteName";
            this.colSiteName.ReadOnly = true;
            this.colSiteName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colSiteName.Width = 109;
            // 
            // colRelease
            // 
            this.colRelease.FillWeight = 96.88179F;
            this.colRelease.HeaderText = "Current Release";
            this.colRelease.Name = "colRelease";
            this.colRelease.ReadOnly = true;
            this.colRelease.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colRelease.ToolTipText = "The Current release number";
            this.colRelease.Width = 150;
            // 
            // colProgressBar
            // 
            this.colProgressBar.FillWeight = 96.88179F;
            this.colProgressBar.HeaderText = "Progress";
            this.colProgressBar.Name = "colProgressBar";
            this.colProgressBar.ReadOnly = true;
            this.colProgressBar.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.colProgressBar.Width = 130;
            // 
            // colStatus
            // 
            this.colStatus.FillWeight = 96.88179F;
            this.colStatus.HeaderText = "Status";
            this.colStatus.Name = "colStatus";
            this.colStatus.ReadOnly = true;
            this.colStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colStatus.Width = 140;
            // 
            // colError
            // 
            this.colError.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Red;
            this.colError.DefaultCellStyle = dataGridViewCellStyle1;
            this.colError.FillWeight = 96.88179F;
            this.colError.HeaderText = "Details";
            this.colError.Name = "colError";
            this.colError.ReadOnly = true;
            this.colError.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // colLinkType
            // 
            this.colLinkType.HeaderText = "Link Type";
            this.colLinkType.Name = "colLinkType";
            this.colLinkType.ReadOnly = true;
            this.colLinkType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colLinkType.Visible = false;
            this.colLinkType.Width = 5;
            // 
            // colRemoteIPAddress
            // 
            this.colRemoteIPAddress.HeaderText = "Remote IP";
            this.colRemoteIPAddress.Name = "colRemoteIPAddress";
            this.colRemoteIPAddress.ReadOnly = true;
            this.colRemoteIPAddress.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colRemoteIPAddress.Visible = false;
            // 
            // colMacAddress
            // 
            this.colMacAddress.HeaderText = "MacAddress";
            this.colMacAddress.Name = "colMacAddress";
            this.colMacAddress.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colMacAddress.Visible = false;
            // 
            // colAgentVersion
            // 
            this.colAgentVersion.HeaderText = "AgentVersion";
            this.colAgentVersion.Name = "colAgentVersion";
            this.colAgentVersion.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colAgentVersion.Visible = false;
            // 
            // colCPUId
            // 
            this.colCPUId.HeaderText = "CPUId";
            this.colCPUId.Name = "colCPUId";
            this.colCPUId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colCPUId.Visible = false;
            // 
            // colSessionId
            // 
            this.colSessionId.HeaderText = "SessionId";
            this.colSessionId.Name = "colSessionId";
            this.colSessionId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colSessionId.Visible = false;
            // 
            // colSSID
            // 
            this.colSSID.HeaderText = "SSID";
            this.colSSID.Name = "colSSID";
            this.colSSID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.colSSID.Visible = false;
            // 
            // contextMenuSWUTree
            // 
            this.contextMenuSWUTree.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuRemoveSelectedFromSWU,
            this.mnuAddGrid,
            this.mnuChangeCommunity});
            this.contextMenuSWUTree.Name = "contextMenuSWUTree";
            this.contextMenuSWUTree.Size = new System.Drawing.Size(191, 70);
            // 
            // mnuRemoveSelectedFromSWU
            // 
            this.mnuRemoveSelectedFromSWU.Image = BrireNor.WinForm.Properties.Resources.DeleteHS;
            this.mnuRemoveSelectedFromSWU.Name = "mnuRemoveSelectedFromSWU";
            this.mnuRemoveSelectedFromSWU.Size = new System.Drawing.Size(190, 22);
            this.mnuRemoveSelectedFromSWU.Text = "Remove from list";
            this.mnuRemoveSelectedFromSWU.Click += new System.EventHandler(this.tsmRemoveSelectedFromSWU_Click);
            // 
            // mnuAddGrid
            // 
            this.mnuAddGrid.Image = BrireNor.WinForm.Properties.Resources.ShowGridlines2HS;
            this.mnuAddGrid.Name = "mnuAddGrid";
            this.mnuAddGrid.Size = new System.Drawing.Size(190, 22);
            this.mnuAddGrid.Text = "Add grid";
            this.mnuAddGrid.Click += new System.EventHandler(this.addGridToolStripMenuItem_Click);
            // 
            // mnuChangeCommunity
            // 
            this.mnuChangeCommunity.Image = BrireNor.WinForm.Properties.Resources.DocumentHS;
            this.mnuChangeCommunity.Name = "mnuChangeCommunity";
            this.mnuChangeCommunity.Size = new System.Drawing.Size(190, 22);
            this.mnuChangeCommunity.Text = "Change Communities";
            this.mnuChangeCommunity.Click += new System.EventHandler(this.mnuChangeCommunity_Click);
            // 
            // txBackUpFolder
            // 
            this.txBackUpFolder.Location = new System.Drawing.Point(178, 79);
            this.txBackUpFolder.Name = "txBackUpFolder";
            this.txBackUpFolder.ReadOnly = true;
            this.txBackUpFolder.Size = new System.Drawing.Size(255, 20);
            this.txBackUpFolder.TabIndex = 8;
            this.txBackUpFolder.TabStop = false;
            // 
            // gbSWUDetails
            // 
            this.gbSWUDetails.Controls.Add(this.rbSnmpAuto);
            this.gbSWUDetails.Controls.Add(this.rbSnmpV3);
            this.gbSWUDetails.Controls.Add(this.rbSnmpV1);
            this.gbSWUDetails.Controls.Add(this.lblSnmpVersion);
            this.gbSWUDetails.Controls.Add(this.pnlDelayedSWUDateTime);
            this.gbSWUDetails.Controls.Add(this.chkIsDelayedSWUEnabled);
            this.gbSWUDetails.Controls.Add(this.btnBackUpFolder);
            this.gbSWUDetails.Controls.Add(this.txBackUpFolder);
            this.gbSWUDetails.Controls.Add(this.chbIsBackUpNeeded);
            this.gbSWUDetails.Controls.Add(this.txDescription);
            this.gbSWUDetails.Controls.Add(this.lblDescription);
            this.gbSWUDetails.Controls.Add(this.txRelease);
            this.gbSWUDetails.Controls.Add(this.lblRelease);
            this.gbSWUDetails.Location = new System.Drawing.Point(12, 63);
            this.gbSWUDetails.MinimumSize = new System.Drawing.Size(350, 120);
            this.gbSWUDetails.Name = "gbSWUDetails";
            this.gbSWUDetails.Size = new System.Drawing.Size(481, 176);
            this.gbSWUDetails.TabIndex = 2;
            this.gbSWUDetails.TabStop = false;
            this.gbSWUDetails.Tag = "swuTxtSwuDetails";
            this.gbSWUDetails.Text = "Software Upgrade details";
            // 
            // rbSnmpAuto
            // 
            this.rbSnmpAuto.AutoSize = true;
            this.rbSnmpAuto.Checked = true;
            this.rbSnmpAuto.Location = new System.Drawing.Point(178, 153);
            this.rbSnmpAuto.Name = "rbSnmpAuto";
            this.rbSnmpAuto.Size = new System.Drawing.Size(47, 17);
            this.rbSnmpAuto.TabIndex = 18;
            this.rbSnmpAuto.TabStop = true;
            this.rbSnmpAuto.Text = "Auto";
            this.rbSnmpAuto.UseVisualStyleBackColor = true;
            this.rbSnmpAuto.CheckedChanged += new System.EventHandler(this.rbSnmp_CheckedChanged);
            // 
            // rbSnmpV3
            // 
            this.rbSnmpV3.AutoSize = true;
            this.rbSnmpV3.Location = new System.Drawing.Point(275, 153);
            this.rbSnmpV3.Name = "rbSnmpV3";
            this.rbSnmpV3.Size = new System.Drawing.Size(38, 17);
            this.rbSnmpV3.TabIndex = 17;
            this.rbSnmpV3.Text = "V3";
            this.rbSnmpV3.UseVisualStyleBackColor = true;
            this.rbSnmpV3.CheckedChanged += new System.EventHandler(this.rbSnmp_CheckedChanged);
            // 
            // rbSnmpV1
            // 
            this.rbSnmpV1.AutoSize = true;
            this.rbSnmpV1.Location = new System.Drawing.Point(231, 153);
            this.rbSnmpV1.Name = "rbSnmpV1";
            this.rbSnmpV1.Size = new System.Drawing.Size(38, 17);
            this.rbSnmpV1.TabIndex = 16;
            this.rbSnmpV1.Text = "V1";
            this.rbSnmpV1.CheckedChanged += new System.EventHandler(this.rbSnmp_CheckedChanged);
            // 
            // lblSnmpVersion
            // 
            this.lblSnmpVersion.AutoSize = true;
            this.lblSnmpVersion.Location = new System.Drawing.Point(21, 155);
            this.lblSnmpVersion.Name = "lblSnmpVersion";
            this.lblSnmpVersion.Size = new System.Drawing.Size(76, 13);
            this.lblSnmpVersion.TabIndex = 15;
            this.lblSnmpVersion.Tag = "swuTxtSnmpVersion";
            this.lblSnmpVersion.Text = "SNMP Version";
            // 
            // pnlDelayedSWUDateTime
            // 
            this.pnlDelayedSWUDateTime.BackColor = System.Drawing.SystemColors.Control;
            this.pnlDelayedSWUDateTime.Controls.Add(this.dtpDateDelayedSWU);
            this.pnlDelayedSWUDateTime.Controls.Add(this.dtpTimeDelayedSWU);
            this.pnlDelayedSWUDateTime.Controls.Add(this.lblTime);
            this.pnlDelayedSWUDateTime.Controls.Add(this.lblDate);
            this.pnlDelayedSWUDateTime.Enabled = false;
            this.pnlDelayedSWUDateTime.Location = new System.Drawing.Point(178, 105);
            this.pnlDelayedSWUDateTime.Name = "pnlDelayedSWUDateTime";
            this.pnlDelayedSWUDateTime.Size = new System.Drawing.Size(255, 41);
            this.pnlDelayedSWUDateTime.TabIndex = 12;
            // 
            // dtpDateDelayedSWU
            // 
            this.dtpDateDelayedSWU.CustomFormat = "MM/dd/yy";
            this.dtpDateDelayedSWU.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtpDateDelayedSWU.Location = new System.Drawing.Point(44, 9);
            this.dtpDateDelayedSWU.Name = "dtpDateDelayedSWU";
            this.dtpDateDelayedSWU.Size = new System.Drawing.Size(83, 20);
            this.dtpDateDelayedSWU.TabIndex = 12;
            this.dtpDateDelayedSWU.ValueChanged += new System.EventHandler(this.DateValuesChanged);
            // 
            // dtpTimeDelayedSWU
            // 
            this.dtpTimeDelayedSWU.CustomFormat = "hh:mm tt ";
            this.dtpTimeDelayedSWU.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtpTimeDelayedSWU.Location = new System.Drawing.Point(180, 9);
            this.dtpTimeDelayedSWU.Name = "dtpTimeDelayedSWU";
            this.dtpTimeDelayedSWU.ShowUpDown = true;
            this.dtpTimeDelayedSWU.Size = new System.Drawing.Size(72, 20);
            this.dtpTimeDelayedSWU.TabIndex = 11;
            this.dtpTimeDelayedSWU.ValueChanged += new System.EventHandler(this.DateValuesChanged);
            // 
            // lblTime
            // 
            this.lblTime.AutoSize = true;
            this.lblTime.Location = new System.Drawing.Point(141, 13);
            this.lblTime.Name = "lblTime";
            this.lblTime.Size = new System.Drawing.Size(30, 13);
            this.lblTime.TabIndex = 13;
            this.lblTime.Tag = "GSSTime";
            this.lblTime.Text = "Time";
            // 
            // lblDate
            // 
            this.lblDate.AutoSize = true;
            this.lblDate.Location = new System.Drawing.Point(5, 13);
            this.lblDate.Name = "lblDate";
            this.lblDate.Size = new System.Drawing.Size(30, 13);
            this.lblDate.TabIndex = 12;
            this.lblDate.Tag = "frmInventoryMsg_Date";
            this.lblDate.Text = "Date";
            // 
            // chkIsDelayedSWUEnabled
            // 
            this.chkIsDelayedSWUEnabled.AutoSize = true;
            this.chkIsDelayedSWUEnabled.ForeColor = System.Drawing.Color.Maroon;
            this.chkIsDelayedSWUEnabled.Location = new System.Drawing.Point(24, 117);
            this.chkIsDelayedSWUEnabled.Name = "chkIsDelayedSWUEnabled";
            this.chkIsDelayedSWUEnabled.Size = new System.Drawing.Size(109, 17);
            this.chkIsDelayedSWUEnabled.TabIndex = 14;
            this.chkIsDelayedSWUEnabled.Tag = "swuDelayedName";
            this.chkIsDelayedSWUEnabled.Text = "Delayed Upgrade";
            this.chkIsDelayedSWUEnabled.UseVisualStyleBackColor = true;
            this.chkIsDelayedSWUEnabled.CheckedChanged += new System.EventHandler(this.chkIsDelayedSWUEnabled_CheckedChanged);
            // 
            // btnBackUpFolder
            // 
            this.btnBackUpFolder.Enabled = false;
            this.btnBackUpFolder.Location = new System.Drawing.Point(439, 78);
            this.btnBackUpFolder.Name = "btnBackUpFolder";
            this.btnBackUpFolder.Size = new System.Drawing.Size(31, 22);
            this.btnBackUpFolder.TabIndex = 9;
            this.btnBackUpFolder.Text = "...";
            this.btnBackUpFolder.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.btnBackUpFolder.UseVisualStyleBackColor = true;
            this.btnBackUpFolder.Click += new System.EventHandler(this.btnBackUpFolder_Click);
            // 
            // chbIsBackUpNeeded
            // 
            this.chbIsBackUpNeeded.AutoSize = true;
            this.chbIsBackUpNeeded.ForeColor = System.Drawing.Color.Maroon;
            this.chbIsBackUpNeeded.Location = new System.Drawing.Point(24, 81);
            this.chbIsBackUpNeeded.Name = "chbIsBackUpNeeded";
            this.chbIsBackUpNeeded.Size = new System.Drawing.Size(141, 17);
            this.chbIsBackUpNeeded.TabIndex = 7;
            this.chbIsBackUpNeeded.Tag = "swuTxtBackupDevice";
            this.chbIsBackUpNeeded.Text = "Backup device software";
            this.chbIsBackUpNeeded.UseVisualStyleBackColor = true;
            this.chbIsBackUpNeeded.CheckedChanged += new System.EventHandler(this.chbIsBackUpNeeded_CheckedChanged);
            // 
            // lblDescription
            // 
            this.lblDescription.AutoSize = true;
            this.lblDescription.Location = new System.Drawing.Point(21, 55);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(60, 13);
            this.lblDescription.TabIndex = 4;
            this.lblDescription.Tag = "frmActiveAlarmsTxt_clmAlarmDescription";
            this.lblDescription.Text = "Description";
            // 
            // lblRelease
            // 
            this.lblRelease.AutoSize = true;
            this.lblRelease.Location = new System.Drawing.Point(21, 29);
            this.lblRelease.Name = "lblRelease";
            this.lblRelease.Size = new System.Drawing.Size(95, 13);
            this.lblRelease.TabIndex = 0;
            this.lblRelease.Tag = "swuTxtAvailableRelease";
            this.lblRelease.Text = "Available  Release";
            // 
            // chbIsResetNeeded
            // 
            this.chbIsResetNeeded.AutoSize = true;
            this.chbIsResetNeeded.ForeColor = System.Drawing.Color.Maroon;
            this.chbIsResetNeeded.Location = new System.Drawing.Point(15, 30);
            this.chbIsResetNeeded.Name = "chbIsResetNeeded";
            this.chbIsResetNeeded.Size = new System.Drawing.Size(285, 17);
            this.chbIsResetNeeded.TabIndex = 6;
            this.chbIsResetNeeded.Tag = "swuTxtResetDevice";
            this.chbIsResetNeeded.Text = "Perform Reset to each device after successful upgrade";
            this.chbIsResetNeeded.UseVisualStyleBackColor = true;
            // 
            // gbSWUTree
            // 
            this.gbSWUTree.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbSWUTree.Controls.Add(this.treeGVJobs);
            this.gbSWUTree.Location = new System.Drawing.Point(12, 239);
            this.gbSWUTree.Name = "gbSWUTree";
            this.gbSWUTree.Size = new System.Drawing.Size(918, 335);
            this.gbSWUTree.TabIndex = 3;
            this.gbSWUTree.TabStop = false;
            this.gbSWUTree.Tag = "swuTxtSwu";
            this.gbSWUTree.Text = "Software Upgrade";
            // 
            // openFileDialogChangeSWU
            // 
            this.openFileDialogChangeSWU.DefaultExt = "swu";
            this.openFileDialogChangeSWU.Filter = "\"Software upgrade (*.swu)|*.swu\"";
            // 
            // toolStripMain
            // 
            this.toolStripMain.BackColor = System.Drawing.SystemColors.Control;
            this.toolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btStartSWU,
            this.btStopUpgrade,
            this.toolStripSeparator1,
            this.btAddSites,
            this.btClearAll,
            this.toolStripSeparator2,
            this.btChangeSWU,
            this.btSaveIPs,
            this.btExit,
            this.toolStripSeparator3});
            this.toolStripMain.Location = new System.Drawing.Point(0, 24);
            this.toolStripMain.Name = "toolStripMain";
            this.toolStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStripMain.Size = new System.Drawing.Size(942, 38);
            this.toolStripMain.TabIndex = 13;
            // 
            // btStartSWU
            // 
            this.btStartSWU.Image = BrireNor.WinForm.Properties.Resources.Play;
            this.btStartSWU.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btStartSWU.Name = "btStartSWU";
            this.btStartSWU.Size = new System.Drawing.Size(83, 35);
            this.btStartSWU.Tag = "swuBtnStart";
            this.btStartSWU.Text = "Start Upgrade";
            this.btStartSWU.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.btStartSWU.Click += new System.EventHandler(this.btStartSWU_Click);
            // 
            // btStopUpgrade
            // 
            this.btStopUpgrade.Image = BrireNor.WinForm.Properties.Resources.Stop;
            this.btStopUpgrade.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btStopUpgrade.Name = "btStopUpgrade";
            this.btStopUpgrade.Size = new System.Drawing.Size(83, 35);
            this.btStopUpgrade.Tag = "swuBtnStop";
            this.btStopUpgrade.Text = "Stop Upgrade";
            this.btStopUpgrade.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.btStopUpgrade.Click += new System.EventHandler(this.btStopUpgrade_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 38);
            // 
            // btAddSites
            // 
            this.btAddSites.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addSingleSiteToolStripMenuItem,
            this.addFromFileToolStripMenuItem});
            this.btAddSites.Image = BrireNor.WinForm.Properties.Resources.AddTableHS;
            this.btAddSites.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btAddSites.Name = "btAddSites";
            this.btAddSites.Size = new System.Drawing.Size(64, 35);
            this.btAddSites.Tag = "swuBtnAddSite";
            this.btAddSites.Text = "Add Site";
            this.btAddSites.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.btAddSites.Visible = false;
            // 
            // addSingleSiteToolStripMenuItem
            // 
            this.addSingleSiteToolStripMenuItem.Image = BrireNor.WinForm.Properties.Resources.DocumentHS;
            this.addSingleSiteToolStripMenuItem.Name = "addSingleSiteToolStripMenuItem";
            this.addSingleSiteToolStripMenuItem.Size = new System.Drawing.Size(153, 22);
            this.addSingleSiteToolStripMenuItem.Tag = "swuBtnAddSingleSite";
            this.addSingleSiteToolStripMenuItem.Text = "Add Single Site";
            this.addSingleSiteToolStripMenuItem.Click += new System.EventHandler(this.btAddIPToSWU_Click);
            // 
            // addFromFileToolStripMenuItem
            // 
            this.addFromFileToolStripMenuItem.Image = BrireNor.WinForm.Properties.Resources.CascadeWindowsHS;
            this.addFromFileToolStripMenuItem.Name = "addFromFileToolStripMenuItem";
            this.addFromFileToolStripMenuItem.Size = new System.Drawing.Size(153, 22);
            this.addFromFileToolStripMenuItem.Tag = "swuBtnAddFromFile";
            this.addFromFileToolStripMenuItem.Text = "Add from File";
            this.addFromFileToolStripMenuItem.Click += new System.EventHandler(this.btAddSitesFromFile_Click);
            // 
            // btClearAll
            // 
            this.btClearAll.Image = BrireNor.WinForm.Properties.Resources.DeleteHS;
            this.btClearAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btClearAll.Name = "btClearAll";
            this.btClearAll.Size = new System.Drawing.Size(53, 35);
            this.btClearAll.Tag = "frmServicesConfigurationTxt_btnDisableAll";
            this.btClearAll.Text = "Clear all";
            this.btClearAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.btClearAll.Click += new System.EventHandler(this.btClearAll_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 38);
            // 
            // btChangeSWU
            // 
            this.btChangeSWU.Image = BrireNor.WinForm.Properties.Resources.ImportXMLHS;
            this.btChangeSWU.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btChangeSWU.Name = "btChangeSWU";
            this.btChangeSWU.Size = new System.Drawing.Size(103, 35);
            this.btChangeSWU.Tag = "swuBtnUpgradePackage";
            this.btChangeSWU.Text = "Upgrade Package";
            this.btChangeSWU.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.btChangeSWU.ToolTipText = "Change the Software Upgrade package";
            this.btChangeSWU.Click += new System.EventHandler(this.btChangeSWU_Click);
            // 
            // btSaveIPs
            // 
            this.btSaveIPs.Enabled = false;
            this.btSaveIPs.Image = BrireNor.WinForm.Properties.Resources.saveHS;
            this.btSaveIPs.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btSaveIPs.Name = "btSaveIPs";
            this.btSaveIPs.Size = new System.Drawing.Size(112, 35);
            this.btSaveIPs.Tag = "swuMnuSaveConfiguration";
            this.btSaveIPs.Text = "Save Configuration";
            this.btSaveIPs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.btSaveIPs.Click += new System.EventHandler(this.btSaveIPs_Click);
            // 
            // btExit
            // 
            this.btExit.Image = ((System.Drawing.Image)(resources.GetObject("btExit.Image")));
            this.btExit.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btExit.Name = "btExit";
            this.btExit.Size = new System.Drawing.Size(40, 35);
            this.btExit.Tag = "genTxt_tbtnClose";
            this.btExit.Text = "Close";
            this.btExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.btExit.Click += new System.EventHandler(this.btExit_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 38);
            // 
            // menuStripMain
            // 
            this.menuStripMain.BackColor = System.Drawing.SystemColors.Control;
            this.menuStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuFile,
            this.mnuActions,
            this.mnuHelp});
            this.menuStripMain.Location = new System.Drawing.Point(0, 0);
            this.menuStripMain.Name = "menuStripMain";
            this.menuStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.menuStripMain.Size = new System.Drawing.Size(942, 24);
            this.menuStripMain.TabIndex = 14;
            // 
            // mnuFile
            // 
            this.mnuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuOpenUpgradePackage,
            this.mnuClearAllSites,
            this.mnuSaveConfiguration});
            this.mnuFile.Name = "mnuFile";
            this.mnuFile.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.F)));
            this.mnuFile.Size = new System.Drawing.Size(37, 20);
            this.mnuFile.Tag = "genTxt_mnuFile";
            this.mnuFile.Text = "File";
            // 
            // mnuOpenUpgradePackage
            // 
            this.mnuOpenUpgradePackage.Name = "mnuOpenUpgradePackage";
            this.mnuOpenUpgradePackage.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O)));
            this.mnuOpenUpgradePackage.ShowShortcutKeys = false;
            this.mnuOpenUpgradePackage.Size = new System.Drawing.Size(191, 22);
            this.mnuOpenUpgradePackage.Tag = "swuMnuOpenPackage";
            this.mnuOpenUpgradePackage.Text = "Open Upgrade Package";
            this.mnuOpenUpgradePackage.Click += new System.EventHandler(this.btChangeSWU_Click);
            // 
            // mnuClearAllSites
            // 
            this.mnuClearAllSites.Name = "mnuClearAllSites";
            this.mnuClearAllSites.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.C)));
            this.mnuClearAllSites.ShowShortcutKeys = false;
            this.mnuClearAllSites.Size = new System.Drawing.Size(191, 22);
            this.mnuClearAllSites.Tag = "swuMnuClearSites";
            this.mnuClearAllSites.Text = "Clear All Sites";
            this.mnuClearAllSites.Click += new System.EventHandler(this.btClearAll_Click);
            // 
            // mnuSaveConfiguration
            // 
            this.mnuSaveConfiguration.Name = "mnuSaveConfiguration";
            this.mnuSaveConfiguration.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S)));
            this.mnuSaveConfiguration.ShowShortcutKeys = false;
            this.mnuSaveConfiguration.Size = new System.Drawing.Size(191, 22);
            this.mnuSaveConfiguration.Tag = "swuMnuSaveConfiguration";
            this.mnuSaveConfiguration.Text = "Save Configuration";
            this.mnuSaveConfiguration.Click += new System.EventHandler(this.btSaveIPs_Click);
            // 
            // mnuActions
            // 
            this.mnuActions.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuStartSoftwareUpgrade,
            this.mnuStopSoftwareUpgrade,
            this.mnuAddSite,
            this.addSiteFromFileToolStripMenuItem});
            this.mnuActions.Name = "mnuActions";
            this.mnuActions.Size = new System.Drawing.Size(59, 20);
            this.mnuActions.Tag = "frmSpectrumViewTxt_mnuActions";
            this.mnuActions.Text = "&Actions";
            // 
            // mnuStartSoftwareUpgrade
            // 
            this.mnuStartSoftwareUpgrade.Name = "mnuStartSoftwareUpgrade";
            this.mnuStartSoftwareUpgrade.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.S)));
            this.mnuStartSoftwareUpgrade.ShowShortcutKeys = false;
            this.mnuStartSoftwareUpgrade.Size = new System.Drawing.Size(188, 22);
            this.mnuStartSoftwareUpgrade.Tag = "swuMnuStart";
            this.mnuStartSoftwareUpgrade.Text = "Start Software Upgrade";
            this.mnuStartSoftwareUpgrade.Click += new System.EventHandler(this.btStartSWU_Click);
            // 
            // mnuStopSoftwareUpgrade
            // 
            this.mnuStopSoftwareUpgrade.Name = "mnuStopSoftwareUpgrade";
            this.mnuStopSoftwareUpgrade.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.T)));
            this.mnuStopSoftwareUpgrade.ShowShortcutKeys = false;
            this.mnuStopSoftwareUpgrade.Size = new System.Drawing.Size(188, 22);
            this.mnuStopSoftwareUpgrade.Tag = "swuMnuStop";
            this.mnuStopSoftwareUpgrade.Text = "Stop Software Upgrade";
            this.mnuStopSoftwareUpgrade.Click += new System.EventHandler(this.btStopUpgrade_Click);
            // 
            // mnuAddSite
            // 
            this.mnuAddSite.Name = "mnuAddSite";
            this.mnuAddSite.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.A)));
            this.mnuAddSite.ShowShortcutKeys = false;
            this.mnuAddSite.Size = new System.Drawing.Size(188, 22);
            this.mnuAddSite.Tag = "swuMnuAddSingleSite";
            this.mnuAddSite.Text = "Add Single Site...";
            this.mnuAddSite.Visible = false;
            this.mnuAddSite.Click += new System.EventHandler(this.btAddIPToSWU_Click);
            // 
            // addSiteFromFileToolStripMenuItem
            // 
            this.addSiteFromFileToolStripMenuItem.Name = "addSiteFromFileToolStripMenuItem";
            this.addSiteFromFileToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.F)));
            this.addSiteFromFileToolStripMenuItem.ShowShortcutKeys = false;
            this.addSiteFromFileToolStripMenuItem.Size = new System.Drawing.Size(188, 22);
            this.addSiteFromFileToolStripMenuItem.Tag = "swuMnuAddSiteFormFile";
            this.addSiteFromFileToolStripMenuItem.Text = "Add Site from File...";
            this.addSiteFromFileToolStripMenuItem.Visible = false;
            this.addSiteFromFileToolStripMenuItem.Click += new System.EventHandler(this.btAddSitesFromFile_Click);
            // 
            // mnuHelp
            // 
            this.mnuHelp.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuAppHelp});
            this.mnuHelp.Name = "mnuHelp";
            this.mnuHelp.Size = new System.Drawing.Size(44, 20);
            this.mnuHelp.Tag = "genTxt_mnuHelp";
            this.mnuHelp.Text = "&Help";
            // 
            // mnuAppHelp
            // 
            this.mnuAppHelp.Name = "mnuAppHelp";
            this.mnuAppHelp.ShortcutKeys = System.Windows.Forms.Keys.F1;
            this.mnuAppHelp.ShowShortcutKeys = false;
            this.mnuAppHelp.Size = new System.Drawing.Size(130, 22);
            this.mnuAppHelp.Text = "<Manager>";
            this.mnuAppHelp.Click += new System.EventHandler(this.mnuAppHelp_Click);
            // 
            // openFileDialogAddSites
            // 
            this.openFileDialogAddSites.Filter = "Text files (*.txt)|*.txt";
            // 
            // saveFileDialogSaveConfiguration
            // 
            this.saveFileDialogSaveConfiguration.Filter = "Text files (*.txt)|*.txt";
            // 
            // chbIsResetNeededAfterAllDone
            // 
            this.chbIsResetNeededAfterAllDone.AutoSize = true;
            this.chbIsResetNeededAfterAllDone.ForeColor = System.Drawing.Color.Maroon;
            this.chbIsResetNeededAfterAllDone.Location = new System.Drawing.Point(15, 56);
            this.chbIsResetNeededAfterAllDone.Name = "chbIsResetNeededAfterAllDone";
            this.chbIsResetNeededAfterAllDone.Size = new System.Drawing.Size(382, 17);
            this.chbIsResetNeededAfterAllDone.TabIndex = 10;
            this.chbIsResetNeededAfterAllDone.Tag = "swuTxtResetDeviceAfterAll";
            this.chbIsResetNeededAfterAllDone.Text = "Perform Reset to each device after all selected targets successful upgraded";
            this.chbIsResetNeededAfterAllDone.UseVisualStyleBackColor = true;
            // 
            // chbNoResetNeeded
            // 
            this.chbNoResetNeeded.AutoSize = true;
            this.chbNoResetNeeded.Checked = true;
            this.chbNoResetNeeded.ForeColor = System.Drawing.Color.Maroon;
            this.chbNoResetNeeded.Location = new System.Drawing.Point(15, 82);
            this.chbNoResetNeeded.Name = "chbNoResetNeeded";
            this.chbNoResetNeeded.Size = new System.Drawing.Size(238, 17);
            this.chbNoResetNeeded.TabIndex = 11;
            this.chbNoResetNeeded.TabStop = true;
            this.chbNoResetNeeded.Tag = "swuTxtNOResetDevice";
            this.chbNoResetNeeded.Text = "Do not reset devices after SWU is completed";
            this.chbNoResetNeeded.UseVisualStyleBackColor = true;
            // 
            // gbResetDetails
            // 
            this.gbResetDetails.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbResetDetails.Controls.Add(this.chbNoResetNeeded);
            this.gbResetDetails.Controls.Add(this.chbIsResetNeeded);
            this.gbResetDetails.Controls.Add(this.chbIsResetNeededAfterAllDone);
            this.gbResetDetails.Location = new System.Drawing.Point(499, 63);
            this.gbResetDetails.Name = "gbResetDetails";
            this.gbResetDetails.Size = new System.Drawing.Size(431, 176);
            this.gbResetDetails.TabIndex = 15;
            this.gbResetDetails.TabStop = false;
            this.gbResetDetails.Tag = "swuTxtResetDetails";
            this.gbResetDetails.Text = "Reset Details";
            // 
            // tmrDelayedSWUTimer
            // 
            this.tmrDelayedSWUTimer.Tick += new System.EventHandler(this.tmrDelayedSWUTimer_Tick);
            // 
            // epSWUpgrade
            // 
            this.epSWUpgrade.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.epSWUpgrade.ContainerControl = this;
            // 
            // frmSoftwareUpgradeMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.toolStripMain);
            this.Controls.Add(this.menuStripMain);
            this.Controls.Add(this.gbSWUTree);
            this.Controls.Add(this.gbSWUDetails);
            this.Controls.Add(this.gbResetDetails);
            this.Name = "frmSoftwareUpgradeMain";
            this.Size = new System.Drawing.Size(942, 586);
            this.Tag = "swuTxtSwuTitle";
            this.Load += new System.EventHandler(this.frmSoftwareUpgradeMain_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmSoftwareUpgradeMain_KeyDown);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.frmSoftwareUpgradeMain_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.treeGVJobs)).EndInit();
            this.contextMenuSWUTree.ResumeLayout(false);
            this.gbSWUDetails.ResumeLayout(false);
            this.gbSWUDetails.PerformLayout();
            this.pnlDelayedSWUDateTime.ResumeLayout(false);
            this.pnlDelayedSWUDateTime.PerformLayout();
            this.gbSWUTree.ResumeLayout(false);
            this.toolStripMain.ResumeLayout(false);
            this.toolStripMain.PerformLayout();
            this.menuStripMain.ResumeLayout(false);
            this.menuStripMain.PerformLayout();
            this.gbResetDetails.ResumeLayout(false);
            this.gbResetDetails.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.epSWUpgrade)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
