/*
 * Keeps one shared instance that periodically builds a query URL from device and link values,
 * checks it over HTTP on a background worker and, when the server answers, navigates a WebBrowser
 * there. CreateWebUpdates must run first: it stores the browser, adapter and sync object and
 * creates an hourly timer, a 5-second start timer and the worker. Each refresh requests uptime and
 * UAS values by asynchronous SNMP, and the reply or no-reply events call ContinueRefreshData,
 * which fills the URL and starts the worker. The worker's completion is handled on the sync
 * object's thread, which navigates, hides the browser or opens the updates form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Net;
using System.IO;
using System.Text;
using System.Reflection;
using WmuxDALIntefaces;
using WmuxCommonCS;
using WmuxBusinessLogic;
using eServerParams = WmuxCommonCS.GlobalConsts.eServerParams;

namespace BraveRo
{
    /// <summary>
    /// Instance state is private and callers use only the static members, which all go through
    /// GetInstance, so even reading Enabled creates the instance.
    /// </summary>
    public sealed class CWebUpdates : IDisposable
    {
        #region Construction

        /// <summary>
        /// Both data holders exist from construction so the SNMP handlers and UpdateValuesList can
        /// read them before any reply arrives.
        /// </summary>
        private CWebUpdates()
        {
            m_localData = new CCfuData();
            m_remoteData = new CCfuData();
        }

        /// <summary>
        /// Stops the browser, unhooks and disposes every timer and the worker, then clears
        /// m_instance so the next GetInstance call builds a fresh object that needs
        /// CreateWebUpdates again. The m_disposed flag makes a second call on the same object do
        /// nothing; exceptions are logged, not thrown.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (!m_disposed)
                {
                    if (m_browser != null)
                    {
                        m_browser.Stop();
                        m_browser = null;
                    }

                    if (m_timer != null)
                    {
                        m_timer.Enabled = false;
                        m_timer.Tick -= new EventHandler(m_timer_Tick);
                        m_timer.Dispose();
                        m_timer = null;
                    }

                    if (m_startTimer != null)
                    {
                        m_startTimer.Enabled = false;
                        m_startTimer.Tick -= new EventHandler(m_startTimer_Tick);
                        m_startTimer.Dispose();
                        m_startTimer = null;
                    }

                    RemoveTimeoutTimer();

                    if (m_worker != null)
                    {
                        m_worker.DoWork -= new DoWorkEventHandler(m_worker_DoWork);
                        m_worker.RunWorkerCompleted -= new RunWorkerCompletedEventHandler(m_worker_RunWorkerCompleted);
                        m_worker.Dispose();
                        m_worker = null;
                    }
                    m_syncObject = null;
                    m_disposed = true;
                    m_instance = null;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion


        #region Singelton

        // singelton
        private static CWebUpdates m_instance = null;
        /// <summary>
        /// Creates the instance lazily on the first call and returns that same object until Dispose
        /// sets m_instance back to null.
        /// </summary>
        private static CWebUpdates GetInstance()
        {
            if (m_instance == null)
            {
                m_instance = new CWebUpdates();
            }
            return m_instance;
        }

        #endregion


        #region Fields

        private bool m_disposed;
        /// <summary>
        /// Hourly refresh timer, enabled as soon as Create builds it.
        /// </summary>
        private Timer m_timer;
        /// <summary>
        /// One-minute watchdog for the worker, built in AddTimeoutTimer and disposed when it fires
        /// or on Dispose.
        /// </summary>
        private Timer m_timeoutTimer;
        /// <summary>
        /// Enabled only by RefreshUrl(true); delays the first refresh by five seconds.
        /// </summary>
        private Timer m_startTimer;
        /// <summary>
        /// Matches the RunWorkerCompleted signature so the completion handler can re-post itself
        /// through BeginInvoke.
        /// </summary>
        private delegate void RunWorkerCompletedType(object source, RunWorkerCompletedEventArgs e);

        /// <summary>
        /// Inserted as the NewURL value by UpdateValuesList, so the later String.Format calls write
        /// "connect" or "info" there as well as into any other {0} in the address.
        /// </summary>
        private const String QUERY_PARAM = "{0}";
        /// <summary>
        /// Keys read from the server's key=value reply; NewURL replaces the part of the address
        /// before the query string, the other three fill SUpdatesData.
        /// </summary>
        private const string NEW_URL = "NewURL";
        private const string LATEST_VERSION = "LatestManager";
        private const string LATEST_URL = "LatestManagerURL";
        private const string LATEST_NOTIFY = "LatestManagerNotify";
        /// <summary>
        /// Sent for numeric parameters that have no value, such as Distance or Ports when no link
        /// is available.
        /// </summary>
        private const string DEFAULT_VALUE = "-1";
        /// <summary>
        /// SNMP variable names matched in m_clAdapter_AsynchResponseUI and requested with a "|0"
        /// suffix in RetrieveOduData.
        /// </summary>
        private const string ATTR_SYS_UP_TIME = "sysUpTime";
        private const string ATTR_AIR_ACC_UAS = "winlink1000OduAirAccumulatedUAS";
        private const String NA = "n/a";
        private WebBrowser m_browser;
        private bool m_enabled = false;
        /// <summary>
        /// Parameter values keyed by eServerParams, rebuilt from scratch on every UpdateValuesList
        /// call.
        /// </summary>
        private Dictionary<eServerParams, string> m_values;
        private BackgroundWorker m_worker;
        /// <summary>
        /// Object whose thread owns the browser; completion results are moved onto it. It is null
        /// after Dispose, which makes a late completion return early.
        /// </summary>
        private ISynchronizeInvoke m_syncObject;
        private ICommunicationAdapter m_clAdapter;
        /// <summary>
        /// Kept between Refresh and ContinueRefreshData because the SNMP reply comes back through
        /// an event; set to false once the worker has been started.
        /// </summary>
        private bool m_firstTime;
        /// <summary>
        /// Local (ODUAir1) and remote (ODUAir2) uptime and UAS values; their Initialized flags
        /// record which SNMP reply has been handled.
        /// </summary>
        private CCfuData m_localData;
        private CCfuData m_remoteData;
        /// <summary>
        /// Key=value pairs from the last HTTP reply, filled on the worker thread by
        /// ReadHttpWebConnectionResponce and read later on the UI thread by Navigate.
        /// </summary>
        private Dictionary<string, string> m_responceDataList;
        /// <summary>
        /// Static so the completion handler and outside callers reach it through UpdatesData;
        /// replaced on each reply with at least three pairs and cleared when the reply is missing
        /// or cannot be read.
        /// </summary>
        private static SUpdatesData m_updatesData;
        private static readonly char[] VALUE_DELIMITER = new char[] { '=' };

        #endregion


        #region Properties

        /// <summary>
        /// Refresh and ContinueRefreshData do nothing while this is false, and it starts out false,
        /// so a caller has to set it before any URL is loaded.
        /// </summary>
        public static bool Enabled
        {
            get { return GetInstance().m_enabled; }
            set { GetInstance().m_enabled = value; }
        }

        public static SUpdatesData UpdatesData
        {
            get { return m_updatesData; }
        }

        /// <summary>
        /// Checked and cleared by the completion handler, so the updates form opens at most once
        /// each time this is set to true.
        /// </summary>
        public static bool IsStartUp { get; set; }

        
        #endregion


        #region Methods

        /// <summary>
        /// Runs on the worker thread. Formats a local copy of the address with "connect", so the
        /// caller's string keeps its {0}, performs a request with a 10-second timeout and parses
        /// the reply into m_responceDataList. Returns whether a response arrived; any exception,
        /// including the WebException GetResponse raises for an HTTP error status, is logged and
        /// gives false.
        /// </summary>
        private bool IsAddressValid(String p_address)
        {
            bool isValid = false;
            try
            {
                p_address = String.Format(p_address, "connect");
                var req = (HttpWebRequest)WebRequest.Create(p_address);
                req.Timeout = 10000;    // 10 seconds timeout
                var res = (HttpWebResponse)req.GetResponse();
                isValid = req.HaveResponse;
                if (isValid && ReadHttpWebConnectionResponce(res))
                {
                    // Fewer than three pairs leaves m_updatesData as it was; any three keys
                    // qualify, and a key that is absent leaves that field at its new default.
                    if (m_responceDataList.Count >= 3)
                    {
                        m_updatesData = new SUpdatesData();
                        if (m_responceDataList.ContainsKey(LATEST_VERSION)) { m_updatesData.ManagerVersion = m_responceDataList[LATEST_VERSION]; }
                        if (m_responceDataList.ContainsKey(LATEST_URL)) { m_updatesData.ManagerURL = m_responceDataList[LATEST_URL]; }
                        if (m_responceDataList.ContainsKey(LATEST_NOTIFY))
                        {
                            // Only the exact lowercase "yes" turns notification on; any other
                            // value, "Yes" included, turns it off.
                            if (m_responceDataList[LATEST_NOTIFY].Equals("yes"))
                            {
                                m_updatesData.Notify = true;
                            }
                            else
                            {
                                m_updatesData.Notify = false;
                            }
                        }
                    }
                }
                else
                {
                    // Reached when the response flag is not set or the body could not be read.
                    m_updatesData.Clear();
                }
                res.Close();
                return isValid;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return isValid;
            }
        }

        /// <summary>
        /// Runs on the UI thread after a successful check. Ignores an empty or about:blank address,
        /// swaps the part before the query string for a server-supplied NewURL if one was sent,
        /// adds an http scheme when none is present and fills {0} with "info".
        /// </summary>
        private void Navigate(String p_address)
        {
            if (String.IsNullOrEmpty(p_address)) { return; }
            if (p_address.Equals("about:blank")) { return; }
            // target address replacement
            if (m_responceDataList.ContainsKey(NEW_URL) && !String.IsNullOrEmpty(m_responceDataList[NEW_URL]))
            {
                p_address = p_address.Replace(p_address.Substring(0, p_address.IndexOf("?")), m_responceDataList[NEW_URL]);
            }

            // The scheme check comes after the replacement so a NewURL without a scheme also gets
            // one.
            if (!p_address.StartsWith("http://") && !p_address.StartsWith("https://"))
            {
                p_address = "http://" + p_address;
            }
            try
            {
                p_address = String.Format(p_address, "info");
                m_browser.Navigate(new Uri(p_address));
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                m_browser.Url = new Uri("");
            }
        }

        /// <summary>
        /// Shared entry point for both timers and RefreshUrl. When the SNMP queries go out, the
        /// rest of the work continues from the reply handlers; when they cannot be sent, the URL is
        /// built at once with the uptime and UAS values left from the previous run.
        /// </summary>
        private void Refresh(bool p_firstTime)
        {
            try
            {
                if (Link.LocalProductId != null && m_browser != null && this.m_enabled)
                {
                    m_firstTime = p_firstTime;
                    if (!RetrieveOduData())
                    {
                        ContinueRefreshData();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Can be called again: the browser, adapter and sync object are replaced, but existing
        /// timers and the worker are kept. The hourly timer starts at once, while the start timer
        /// stays off until RefreshUrl(true) enables it.
        /// </summary>
        private void Create(ref WebBrowser l_browser, ICommunicationAdapter p_clAdapter, ISynchronizeInvoke p_syncObject)
        {
            m_browser = l_browser;
            m_syncObject = p_syncObject;
            m_clAdapter = p_clAdapter;

            if (m_timer == null)
            {
                m_timer = new Timer();
                m_timer.Tick += new EventHandler(m_timer_Tick);
                m_timer.Interval = 3600000; // 1 hour
                m_timer.Enabled = true;
            }

            if (m_worker == null)
            {
                m_worker = new BackgroundWorker();
                m_worker.WorkerSupportsCancellation = true;
                m_worker.DoWork += new DoWorkEventHandler(m_worker_DoWork);
                m_worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(m_worker_RunWorkerCompleted);
            }

            if (m_startTimer == null)
            {
                m_startTimer = new Timer();
                m_startTimer.Tick += new EventHandler(m_startTimer_Tick);
                m_startTimer.Interval = 5000;   // 5 seconds
            }
        }

        /// <summary>
        /// For each enum name found in the address, inserts its value one character after the name,
        /// which lands after a separator such as "=": "?Language=&amp;ODUId=" with Language "en-US"
        /// becomes "?Language=en-US&amp;ODUId=". IndexOf takes the first place the name occurs as a
        /// substring. A name at the very end of the address makes Insert throw, which is logged and
        /// skips the remaining names.
        /// </summary>
        private void FillAddressWithParams(ref String p_address)
        {
            try
            {
                foreach (eServerParams enumValue in Enum.GetValues(typeof(eServerParams)))
                {
                    String name = Enum.GetName(typeof(eServerParams), enumValue);
                    if (p_address.Contains(name) && m_values.ContainsKey(enumValue) && m_values[enumValue] != null)
                    {
                        p_address = p_address.Insert(p_address.IndexOf(name) + name.Length + 1, m_values[enumValue]);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }
        
        /// <summary>
        /// Rebuilds m_values from the device and link data in Link and from the two CCfuData
        /// objects. Each key may be added only once, since Dictionary.Add throws on a duplicate;
        /// any exception is logged and leaves the dictionary holding only the values added before
        /// it.
        /// </summary>
        private void UpdateValuesList()
        {
            try
            {
                bool idu = true;
                bool isSerialNo = false;
                m_values = new Dictionary<eServerParams, string>();
                string mngrVers = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                string[] vers = mngrVers.Split('.');

                // replace the 4th with the letter "b" so build number will be displayed correctly
                if (vers.Length == 4)
                {
                    if (vers[2].Length == 1)
                    {
                        vers[2] = "0" + vers[2];
                    }
                    mngrVers = vers[0] + "." + vers[1] + "." + vers[2] + "_b" + vers[3];
                }
                m_values.Add(eServerParams.ManagerVersion, mngrVers);

                // A value taken from the current time, so requests made at different times carry
                // different IDs.
                m_values.Add(eServerParams.RequestID, DateTime.Now.Ticks.ToString());
                m_values.Add(eServerParams.NewURL, QUERY_PARAM);
                m_values.Add(eServerParams.Language, GlobalResource.Culture.Name);
                m_values.Add(eServerParams.ODUId, Link.LocalDeviceReflector.ProductID);
                m_values.Add(eServerParams.ODUSWVersion, Link.LocalDeviceReflector.ODUObj.ODUSWRevision);
                m_values.Add(eServerParams.ODUHWVersion, Link.LocalDeviceReflector.ODUObj.ODUHWRevision);
                m_values.Add(eServerParams.DISCAgent, Link.LocalProductId.AgentVersion.ToString());
                if (Link.LocalDeviceReflector.IDUObj == null) { idu = false; }
                // Serial numbers are sent for SLink, ETSI, and DLink devices that support them; in
                // other cases, or when no usable serial is found, SelectedODUSN falls back to a
                // MAC address below.
                if (Link.LinkType == GlobalConsts.eProjectType.SLink ||
                   (Link.LinkType == GlobalConsts.eProjectType.DLink && Link.LocalProductId.SerialNumberSupported) ||
                   Link.LinkType == GlobalConsts.eProjectType.ETSI)
                {
                    m_values.Add(eServerParams.ODUSN, Link.LocalDeviceReflector.ODUObj.ODUSerialNumber);
                    if (idu)
                    {
                        m_values.Add(eServerParams.IDUSN, Link.LocalSiteReflector.IDUObj.IDUSerialNumber);
                    }
                    // With a link up the selected unit is the master site's ODU, otherwise the
                    // local device's.
                    if (LinkAvailable)
                    {
                        if (!String.IsNullOrEmpty(Link.MasterSiteReflector.ODUObj.ODUSerialNumber) && !Link.MasterSiteReflector.ODUObj.ODUSerialNumber.Equals(GlobalConsts.SerialNumberEmpty))
                        {
                            m_values.Add(eServerParams.SelectedODUSN, Link.MasterSiteReflector.ODUObj.ODUSerialNumber);
                            isSerialNo = true;
                        }
                    }
                    else
                    {
                        if (!String.IsNullOrEmpty(Link.LocalDeviceReflector.ODUObj.ODUSerialNumber) && !Link.LocalDeviceReflector.ODUObj.ODUSerialNumber.Equals(GlobalConsts.SerialNumberEmpty))
                        {
                            m_values.Add(eServerParams.SelectedODUSN, Link.LocalDeviceReflector.ODUObj.ODUSerialNumber);
                            isSerialNo = true;
                        }
                    }
                }
                // Fallback that makes sure SelectedODUSN is set: the master ODU's MAC address with
                // a link, the local ODU's without.
                if (!isSerialNo)
                {
                    if (LinkAvailable)
                    {
                        m_values.Add(eServerParams.SelectedODUSN, Link.MasterSiteReflector.ODUObj.ODUMacAddress);
                    }
                    else
                    {
                        m_values.Add(eServerParams.SelectedODUSN, Link.LocalDeviceReflector.ODUObj.ODUMacAddress);
                    }
                }
                if (Link.LocalProductId.ComboProductsSupported)
                {
                    m_values.Add(eServerParams.SelectedODUId, Link.LocalSiteReflector.SwitchSubBand);
                }
                else
                {
                    m_values.Add(eServerParams.SelectedODUId, Link.LocalDeviceReflector.ProductID);
                }
                // HSS values are sent when the product on the master community side supports HSS,
                // or for ETSI; for ETSI they come from the local device and only when its state is
                // not Normal, otherwise no HSSState key is added at all.
                if (Link.LocalProductId.HSSSupported && Link.LocalSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.ODUAir1 ||
                   (LinkAvailable && Link.RemoteProductId.HSSSupported && Link.LocalSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.ODUAir2) ||
                    Link.LinkType == GlobalConsts.eProjectType.ETSI)
                {
                    if (Link.LinkType != GlobalConsts.eProjectType.ETSI)
                    {
                        m_values.Add(eServerParams.HSSState, Link.MasterSiteReflector.HSSState.CurrentOperatingState.ToString());
                        if (Enum.IsDefined(typeof(GlobalConsts.eHSSExtPulseTypes), Link.MasterSiteReflector.HSSState.ExternalPulseType) && Link.MasterSiteReflector.HSSState.ExternalPulseType != GlobalConsts.eHSSExtPulseTypes.NA)
                        {
                            // PulseTypeNames is indexed by the enum's integer value, so only
                            // defined pulse types other than NA are looked up.
                            m_values.Add(eServerParams.PulseType, GlobalConsts.PulseTypeNames[(int)Link.MasterSiteReflector.HSSState.ExternalPulseType]);
                        }
                    }
                    else if (Link.LocalDeviceReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.Normal)
                    {
                        m_values.Add(eServerParams.HSSState, Link.LocalDeviceReflector.HSSState.CurrentOperatingState.ToString());
                        if (Enum.IsDefined(typeof(GlobalConsts.eHSSExtPulseTypes), Link.LocalDeviceReflector.HSSState.ExternalPulseType) && Link.LocalDeviceReflector.HSSState.ExternalPulseType != GlobalConsts.eHSSExtPulseTypes.NA)
                        {
                            m_values.Add(eServerParams.PulseType, GlobalConsts.PulseTypeNames[(int)Link.LocalDeviceReflector.HSSState.ExternalPulseType]);
                        }
                    }
                }
                else
                {
                    m_values.Add(eServerParams.HSSState, DEFAULT_VALUE);
                    m_values.Add(eServerParams.PulseType, NA);
                }
                m_values.Add(eServerParams.SysUpTimeLocal, m_localData.SysUpTime);
                if (Link.LocalProductId.AccumulatedUasSupported)
                {
                    m_values.Add(eServerParams.AccumulatedUasLocal, m_localData.AccumulatedUAS);
                }
                if (idu)
                {
                    m_values.Add(eServerParams.IDUSWVersion, Link.LocalSiteReflector.IDUObj.IDUSWRevision);
                    m_values.Add(eServerParams.IDUHWVersion, Link.LocalSiteReflector.IDUObj.IDUHWRevision);
                    m_values.Add(eServerParams.IDUName, Link.LocalSiteReflector.IDUObj.Name);
                    m_values.Add(eServerParams.IDUType, Link.LocalSiteReflector.IDUObj.TrunksTypeDesc);
                }
                // Link figures come from the master site and the live monitors; with no link they
                // get DEFAULT_VALUE or NA.
                if (LinkAvailable)
                {
                    m_values.Add(eServerParams.Distance, Link.MasterSiteReflector.LinkDistance.ToString());
                    m_values.Add(eServerParams.Ports, Link.BasicDataObj.CurrentTrunksNbr.ToString());
                    // 12.34 rounds to 12.3 and prints "12.3", while 12.0 prints "12" because "#"
                    // drops a zero digit.
                    m_values.Add(eServerParams.EthRate, String.Format("{0:0.#}", Math.Round(Link.LocalMonitor.CurrentEthThroughput, 1)));
                    if (Link.LinkType == GlobalConsts.eProjectType.SLink)
                    {
                        m_values.Add(eServerParams.RSSBalance, Link.LocalMonitor.MonitorDataObj.RSSBalance.ToString());
                    }
                    else
                    {
                        m_values.Add(eServerParams.RSSBalance, NA);
                    }

                    if (Link.LocalProductId.AtddSupported && Link.RemoteProductId.AtddSupported && Link.MasterSiteReflector.AtddMasterObj != null && Link.MasterSiteReflector.AtddMasterObj.Supported)
                    {
                        m_values.Add(eServerParams.ATPC, Link.MasterSiteReflector.AtddMasterObj.Current.ToString());
                    }
                    else
                    {
                        // A fixed 500 is sent when ATPC is not supported on both ends.
                        m_values.Add(eServerParams.ATPC, 500.ToString());
                    }
                }
                else
                {
                    m_values.Add(eServerParams.Distance, DEFAULT_VALUE);
                    m_values.Add(eServerParams.Ports, DEFAULT_VALUE);
                    m_values.Add(eServerParams.EthRate, DEFAULT_VALUE);
                    m_values.Add(eServerParams.RemoteEthRate, DEFAULT_VALUE);
                    m_values.Add(eServerParams.RSSBalance, NA);
                    // Without a link, non-ETSI projects get NA, ETSI devices with a local ATPC
                    // object get its current value, and ETSI devices without one get no ATPC key.
                    if (Link.LinkType != GlobalConsts.eProjectType.ETSI)
                    {
                        m_values.Add(eServerParams.ATPC, NA);
                    }
                    else if (Link.LocalDeviceReflector.AtddMasterObj != null)
                    {
                        m_values.Add(eServerParams.ATPC, Link.LocalDeviceReflector.AtddMasterObj.Current.ToString());
                    }
                }
                if (Link.LinkType != GlobalConsts.eProjectType.ETSI)
                {
                    // Bandwidth value divided by 1000; not sent for ETSI.
                    m_values.Add(eServerParams.CHBandwidthLocal, Convert.ToString(Link.LocalSiteReflector.CurrentChannelBandwidthValue / 1000));
                }

                // Remote-side values are added only with a link; idu is reused here to mean the
                // remote site has an IDU.
                if (LinkAvailable)
                {
                    idu = true;
                    m_values.Add(eServerParams.RemoteODUId, Link.RemoteSiteReflector.ProductID);
                    if (Link.RemoteSiteReflector.ODUObj != null)
                    {
                        m_values.Add(eServerParams.RemoteODUSWVersion, Link.RemoteSiteReflector.ODUObj.ODUSWRevision);
                        m_values.Add(eServerParams.RemoteODUHWVersion, Link.RemoteSiteReflector.ODUObj.ODUHWRevision);
                    }
                    m_values.Add(eServerParams.RemoteDISCAgent, Link.RemoteProductId.AgentVersion.ToString());
                    if (Link.RemoteSiteReflector.IDUObj == null) { idu = false; }
                    if (Link.LinkType == GlobalConsts.eProjectType.SLink || Link.LinkType == GlobalConsts.eProjectType.DLink && Link.RemoteProductId.SerialNumberSupported)
                    {
                        if (Link.RemoteSiteReflector.ODUObj != null)
                        {
                            m_values.Add(eServerParams.RemoteODUSN, Link.RemoteSiteReflector.ODUObj.ODUSerialNumber);
                        }
                        if (idu)
                        {
                            m_values.Add(eServerParams.RemoteIDUSN, Link.RemoteSiteReflector.IDUObj.IDUSerialNumber);
                        }
                    }
                    if (idu)
                    {
                        m_values.Add(eServerParams.RemoteIDUSWVersion, Link.RemoteSiteReflector.IDUObj.IDUSWRevision);
                        m_values.Add(eServerParams.RemoteIDUHWVersion, Link.RemoteSiteReflector.IDUObj.IDUHWRevision);
                        m_values.Add(eServerParams.RemoteIDUName, Link.RemoteSiteReflector.IDUObj.Name);
                        m_values.Add(eServerParams.RemoteIDUType, Link.RemoteSiteReflector.IDUObj.TrunksTypeDesc);
                    }
                    m_values.Add(eServerParams.RemoteEthRate, String.Format("{0:0.#}", Math.Round(Link.RemoteMonitor.CurrentEthThroughput, 1)));
                    m_values.Add(eServerParams.SysUpTimeRemote, m_remoteData.SysUpTime);
                    if (Link.RemoteProductId.AccumulatedUasSupported)
                    {
                        m_values.Add(eServerParams.AccumulatedUasRemote, m_remoteData.AccumulatedUAS);
                    }
                    if (Link.LinkType == GlobalConsts.eProjectType.SLink && Link.RemoteMonitor.MonitorDataObj != null)
                    {
                        m_values.Add(eServerParams.RSSBalanceRemote, Link.RemoteMonitor.MonitorDataObj.RSSBalance.ToString());
                    }
                    else
                    {
                        m_values.Add(eServerParams.RSSBalanceRemote, NA);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Starts, or restarts from zero, the one-minute watchdog for the worker; Stop followed by
        /// Start resets the count.
        /// </summary>
        private void AddTimeoutTimer()
        {
            if (m_timeoutTimer == null)
            {
                m_timeoutTimer = new Timer();
                m_timeoutTimer.Interval = 60000;   // 1 minute
                m_timeoutTimer.Tick += new EventHandler(m_timeoutTimer_Tick);
            }
            else
            {
                m_timeoutTimer.Stop();
            }
            m_timeoutTimer.Start();
        }

        /// <summary>
        /// Also called from the watchdog's own Tick, so it fires at most once per AddTimeoutTimer
        /// call.
        /// </summary>
        private void RemoveTimeoutTimer()
        {
            if (m_timeoutTimer != null)
            {
                m_timeoutTimer.Enabled = false;
                m_timeoutTimer.Tick -= new EventHandler(m_timeoutTimer_Tick);
                m_timeoutTimer.Dispose();
                m_timeoutTimer = null;
            }
        }

        /// <summary>
        /// A query that got no answer is treated as answered, so the refresh still finishes with
        /// whatever values the CCfuData objects already hold. With a link it waits until both sides
        /// are marked, by either handler, before continuing.
        /// </summary>
        private void m_clAdapter_NoResponseUI(object sender, NoResponseEventArgs e)
        {
            if (e.QueryStage == GlobalConsts.eQueryStages.GetODUData)
            {
                if (LinkAvailable)
                {
                    if (e.Community == GlobalConsts.eCommunityType.ODUAir1)
                    {
                        m_localData.Initialized = true;
                    }
                    else
                    {
                        m_remoteData.Initialized = true;
                    }
                    if (m_localData.Initialized && m_remoteData.Initialized)
                    {
                        ContinueRefreshData();
                    }
                }
                else
                {
                    ContinueRefreshData();
                }
            }
        }

        /// <summary>
        /// Stores the parsed uptime and UAS in the CCfuData of the answering community; a value
        /// that is not a valid unsigned integer is skipped and the old one kept.
        /// </summary>
        private void m_clAdapter_AsynchResponseUI(object sender, ResponseEventArgs p_response)
        {
            if (p_response.QueryStage == GlobalConsts.eQueryStages.GetODUData)
            {
                bool isValid = true;
                CCfuData cfuData;
                if (p_response.Community == GlobalConsts.eCommunityType.ODUAir1)
                {
                    cfuData = m_localData;
                }
                else
                {
                    cfuData = m_remoteData;
                }
                try
                {
                    if (p_response.Results != null && p_response.Results.Count > 0 && p_response.ErrorStatus == GlobalConsts.ErrorStatusSNMP.noError)
                    {
                        foreach (SNMPVariable snmpRes in p_response.Results)
                        {
                            switch (snmpRes.Name)
                            {
                                case ATTR_SYS_UP_TIME:
                                    uint sysUpTime;
                                    isValid = uint.TryParse(snmpRes.Value, out sysUpTime);
                                    // continue moves on to the next SNMP variable, skipping
                                    // SetSystemUpTime.
                                    if (!isValid) { continue; }
                                    cfuData.SetSystemUpTime(sysUpTime);
                                    break;
                                case ATTR_AIR_ACC_UAS:
                                    uint accUas;
                                    isValid = uint.TryParse(snmpRes.Value, out accUas);
                                    if (isValid)
                                    {
                                        cfuData.AccumulatedUAS = accUas.ToString();
                                    }
                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                    // Marked even on an error status or an empty result, so the refresh is not
                    // held up.
                    cfuData.Initialized = true;
                    // With a link, only the ODUAir2 reply moves on to the next step; the ODUAir1
                    // reply just records its data.
                    if (!LinkAvailable || p_response.Community == GlobalConsts.eCommunityType.ODUAir2)
                    {
                        ContinueRefreshData();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    // Continue anyway so a bad reply does not stall the refresh.
                    ContinueRefreshData();
                }
            }
        }

        /// <summary>
        /// Sends one asynchronous SNMP query for the local ODU and, with a link, a second for the
        /// remote one. Returns false when there is no adapter or device manager or a send throws;
        /// Refresh then builds the URL without waiting.
        /// </summary>
        private bool RetrieveOduData()
        {
            bool isSuccess = false;
            try
            {
                if (m_clAdapter != null && Link.DeviceManager != null)
                {
                    // Removing before adding keeps exactly one subscription of each handler even
                    // when an earlier refresh never reached ContinueRefreshData.
                    RemoveSnmpEvents();
                    AddSnmpEvents();
                    // Reset so the handlers can tell which of the two replies are still
                    // outstanding.
                    m_localData.Initialized = false;
                    m_remoteData.Initialized = false;
                    List<String> variablesList1 = new List<string>();
                    List<String> variablesList2 = new List<string>();

                    variablesList1.Add(ATTR_SYS_UP_TIME + "|0");
                    if (Link.LocalProductId.AccumulatedUasSupported)
                    {
                        variablesList1.Add(ATTR_AIR_ACC_UAS + "|0");
                    }
                    m_clAdapter.GetDataAsynch(new SSNMPCommunication
                    {
                        Variables = variablesList1,
                        CommunityType = GlobalConsts.eCommunityType.ODUAir1,
                        BLType = GlobalConsts.eBusinessLogicTypes.Device,
                        QueryStage = GlobalConsts.eQueryStages.GetODUData
                    });
                    
                    if (LinkAvailable)
                    {
                        variablesList2.Add(ATTR_SYS_UP_TIME + "|0");
                        if (Link.RemoteProductId.AccumulatedUasSupported)
                        {
                            variablesList2.Add(ATTR_AIR_ACC_UAS + "|0");
                        }
                        m_clAdapter.GetDataAsynch(new SSNMPCommunication
                        {
                            Variables = variablesList2,
                            CommunityType = GlobalConsts.eCommunityType.ODUAir2,
                            BLType = GlobalConsts.eBusinessLogicTypes.Device,
                            QueryStage = GlobalConsts.eQueryStages.GetODUData
                        });
                    }
                    isSuccess = true;
                }
                return isSuccess;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // Unhook so a reply to a query already sent does not start a second refresh after
                // Refresh continues on its own.
                RemoveSnmpEvents();
                return false;
            }
        }

        /// <summary>
        /// Last step of a refresh, reached either from Refresh or from an SNMP handler. Unhooks the
        /// SNMP events first so late replies are ignored, then builds the address, arms the
        /// watchdog and starts the worker.
        /// </summary>
        private void ContinueRefreshData()
        {
            try
            {
                RemoveSnmpEvents();
                string address = String.Empty;
                if (Link.LocalProductId != null && m_browser != null && this.m_enabled)
                {
                    address = Link.LocalProductId.UrlAddress;
                    UpdateValuesList();
                    FillAddressWithParams(ref address);
                    AddTimeoutTimer();
                    // RunWorkerAsync throws InvalidOperationException while the previous check is
                    // still running; that is logged, this refresh is dropped and m_firstTime keeps
                    // its value.
                    m_worker.RunWorkerAsync(new CArgument(address, m_firstTime));
                    m_firstTime = false;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void AddSnmpEvents()
        {
            if (m_clAdapter != null)
            {
                m_clAdapter.NoResponseUI += new EventHandler<NoResponseEventArgs>(m_clAdapter_NoResponseUI);
                m_clAdapter.AsynchResponseUI += new EventHandler<ResponseEventArgs>(m_clAdapter_AsynchResponseUI);
            }
        }

        private void RemoveSnmpEvents()
        {
            if (m_clAdapter != null)
            {
                m_clAdapter.NoResponseUI -= new EventHandler<NoResponseEventArgs>(m_clAdapter_NoResponseUI);
                m_clAdapter.AsynchResponseUI -= new EventHandler<ResponseEventArgs>(m_clAdapter_AsynchResponseUI);
            }
        }

        /// <summary>
        /// Reads the body line by line as Windows-1252 text and keeps only lines with exactly one
        /// "=": "LatestManager=2.1" yields key "LatestManager" and value "2.1", with only the key
        /// trimmed. A value holding another "=" is dropped, and a repeated key makes Add throw, so
        /// the method logs and returns false keeping the pairs read so far.
        /// </summary>
        private bool ReadHttpWebConnectionResponce(HttpWebResponse p_responce)
        {
            try
            {
                if (m_responceDataList == null)
                {
                    m_responceDataList = new Dictionary<string, string>(4);
                }
                else
                {
                    m_responceDataList.Clear();
                }
                Encoding encoding = System.Text.Encoding.GetEncoding(1252); // Code page for: Western European (Windows)

                StreamReader sr = new StreamReader(p_responce.GetResponseStream(), encoding);
                while (!sr.EndOfStream)
                {
                    String line = sr.ReadLine();
                    String[] values = line.Split(VALUE_DELIMITER);
                    if (values.Length == 2)
                    {
                        m_responceDataList.Add(values[0].Trim(), values[1]);
                    }
                }
                sr.Close();
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        private bool LinkAvailable
        {
            get 
            {
                // A link counts as available only for SLink or DLink projects whose link manager
                // reports it up; ETSI is always treated as having no link.
                return (Link.LinkType == GlobalConsts.eProjectType.SLink || Link.LinkType == GlobalConsts.eProjectType.DLink) && Link.LinkManager.LinkAvailable; 
            }
        }

        #endregion


        #region Events

        /// <summary>
        /// Hourly refresh; a Windows Forms timer raises Tick on the UI thread.
        /// </summary>
        private void m_timer_Tick(object sender, EventArgs e)
        {
            Refresh(false);
        }

        /// <summary>
        /// Re-posts itself to the sync object's thread when needed, since the browser and form must
        /// be used there. A cancelled run hides the browser, a reachable server shows it and
        /// navigates, a failed first check hides it, and a failed later check leaves it as it was.
        /// </summary>
        private void m_worker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                if (m_syncObject == null) { return; }
                if (m_syncObject.InvokeRequired)
                {
                    m_syncObject.BeginInvoke(new RunWorkerCompletedType(m_worker_RunWorkerCompleted), new object[] { sender, e });
                }
                else
                {
                    if (e.Cancelled)
                    {
                        m_browser.Visible = false;
                    }
                    else
                    {
                        if (e.Result == null) { return; }
                        CResult r = (CResult)e.Result;
                        if (r.Result)
                        {
                            m_browser.Visible = true;
                            Navigate(r.Argument.Address);
                        }
                        else if (r.Argument.FirstTime)
                        {
                            m_browser.Visible = false;
                        }
                        // Opens the updates form only after the first check following start-up,
                        // and clears IsStartUp so it is not opened again.
                        if (CWebUpdates.UpdatesData.Notify && r.Argument.FirstTime && CWebUpdates.IsStartUp)
                        {
                            CWebUpdates.IsStartUp = false;
                            frmUpdates frmU = new frmUpdates(true, CWebUpdates.UpdatesData.ManagerVersion, CWebUpdates.UpdatesData.ManagerURL);
                            frmU.Show();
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
        /// Runs on a pool thread. Cancellation is checked only before the HTTP check starts, so a
        /// CancelAsync during the request does not stop it and the run still ends with a result.
        /// </summary>
        private void m_worker_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                BackgroundWorker worker = sender as BackgroundWorker;
                if (worker.CancellationPending == true)
                {
                    e.Cancel = true;
                }
                else
                {
                    // A null argument leaves e.Result null, which the completion handler ignores.
                    if (e.Argument == null) { return; }
                    CArgument arg = (CArgument)e.Argument;
                    if (IsAddressValid(arg.Address))
                    {
                        e.Result = new CResult(true, arg);
                    }
                    else
                    {
                        e.Result = new CResult(false, arg);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// One-shot watchdog: removes itself, then asks a still-running worker to cancel.
        /// </summary>
        private void m_timeoutTimer_Tick(object sender, EventArgs e)
        {
            RemoveTimeoutTimer();
            // Remove background thread if still runs at 60 sec timeout
            if (m_worker != null && m_worker.IsBusy)
            {
                m_worker.CancelAsync();
            }
        }

        /// <summary>
        /// Turns itself off so the delayed first refresh runs once per RefreshUrl(true).
        /// </summary>
        private void m_startTimer_Tick(object sender, EventArgs e)
        {
            this.m_startTimer.Enabled = false;
            Refresh(true);
        }

        #endregion


        #region Static Methods

        /// <summary>
        /// Must be called before RefreshUrl; like the other static wrappers it logs exceptions
        /// instead of throwing them.
        /// </summary>
        public static void CreateWebUpdates(ref WebBrowser l_browser, ICommunicationAdapter p_clAdapter, ISynchronizeInvoke p_syncObject)
        {
            try
            {
                GetInstance().Create(ref l_browser, p_clAdapter, p_syncObject);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Afterwards CreateWebUpdates has to be called again before refreshes work, because
        /// Dispose drops the shared instance.
        /// </summary>
        public static void AbortWebUpdates()
        {
            try
            {
                GetInstance().Dispose();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// A first-time refresh is delayed five seconds by the start timer; later ones run at once
        /// on the caller's thread. Calling with true before CreateWebUpdates hits a null start
        /// timer, which is logged.
        /// </summary>
        public static void RefreshUrl(bool p_firstTime)
        {
            try
            {
                if (p_firstTime)
                {
                    GetInstance().m_startTimer.Enabled = true;
                }
                else
                {
                        GetInstance().Refresh(p_firstTime);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion
    }
}
