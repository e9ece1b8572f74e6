/*
 * Runs one SNMP management session for the user interface, from start-up to logout.
 * InitApplication loads the runtime settings, the info file, the culture, the help paths and the
 * start-up login values. Login checks the parameters, builds the adapter, project detector and
 * trap catcher through Init, then waits for the detector's success or failure event before it
 * answers through the callback. On success a data layer matching the detected project type is
 * created, and the typed properties expose it by casting. Logout releases every session object and
 * also runs inside Init. Because nearly every method uses the settings object set in
 * InitApplication, InitApplication must run first.
 */
namespace WmuxBusinessLogic
{
    using Caliburn.Micro;

    using LogoFX.Async;

    using Microsoft.Win32;

    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Threading;

    using WmuxBusinessLogic.Modules.Classes.Helpers;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALCommon.SoftwareUpgrade;
    using WmuxDALCommon.Utilites;
    using WmuxDALImpl;
    using WmuxDALImpl.BulkConfig;
    using WmuxDALImpl.Classes.Managers;
    using WmuxDALImpl.Fta;

    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Fta;
    using WmuxDALIntefaces.Interfaces;
    using WmuxSnmpMng;

    /// <summary>
    /// Implements IDataAccess for the presentation layer and raises a change notification for
    /// IsConnected whenever a data layer reports a disconnection.
    /// </summary>
    public sealed class CBLController : NotifyPropertyChangedBase<CBLController>, IDataAccess, IDisposable
    {
        private const string UserTypeRegKey = "usertype";
        /// <summary>
        /// Keys looked up in the info file (GlobalConsts.m_Info) to fill the object-identifier
        /// prefixes of SBLControllerParams; CreateBlService and CreateBlParams read the same set of
        /// keys.
        /// </summary>
        private const string GeneralPrefix = "GeneralMIBPrefix";
        private const string Wl1KAttr = "ProductsMIBPrefix";
        private const string Wl2KAttr = "RENRELOR2000ProductPrefix";
        private const string GssAttr = "GSUProductPrefix";
        private const string Evnelia3KPrefixBts = "PMPBSProductPrefix";
        private const string Evnelia3KPrefixCpe = "PMPSUProductPrefix";
        private const string SyncUnitAttr = "SyncUnitPrefix";
        /// <summary>
        /// Both suffixes are appended to the value of the one sync-unit key, so ObjectIDISU and
        /// ObjectIDGSU come from a single info entry and differ only in their last part.
        /// </summary>
        private const string ISU_SUFFIX = ".2.1";
        private const string GSU_SUFFIX = ".2.2";
        private const string USER_INSTALLER = "Installer";
        private const string USER_OPERATOR = "Operator";
        private const string USER_OBSERVER = "Observer";
        /// <summary>
        /// Upper bound on the recent-address list kept by SetIpValues; an add that takes the count
        /// above it drops one entry.
        /// </summary>
        private const int MAX_NUMBER_IPS = 10;
        /// <summary>
        /// Name of the environment variable that holds the path of the INI file GetVendorHelpPath
        /// reads.
        /// </summary>
        private const string SYSTEM_VARIABLE = "MNG164_INIFILENAME";

        private bool m_disposed;
        /// <summary>
        /// Session adapter owned by this controller: Init creates or replaces it, and Logout and
        /// Dispose dispose it and set it to null. Several public members read it without a null
        /// check, so they need an active session.
        /// </summary>
        private ICommunicationAdapter m_BLCLAdapter;
        /// <summary>
        /// Detects the device's project type and connection details; Init creates it over a service
        /// wrapping the session adapter, and Logout disposes it.
        /// </summary>
        private IProjectDetect m_ProjectDetector;
        private CTrapCatcherManager m_TrapCatcherManager;
        private CMpTrapCatcherManager m_mpTrapCatcherManager;
        /// <summary>
        /// Runtime settings from the IoC container, set in InitApplication; Logout and most other
        /// methods read or write it without a null check.
        /// </summary>
        private IRuntimeSettings m_settings;
        private IOutFile m_outFile;
        /// <summary>
        /// Current data layer, whose concrete type CreateDataLayer picks from the detected project
        /// type; the typed views below cast this one field.
        /// </summary>
        private IUserDataLayer m_dataLayer;

        /// <summary>
        /// Service used only for BTS upload configurations; it is created on first use and released
        /// by DisposeUploadService.
        /// </summary>
        private CBLService _uploadBtsblService;

        private IFtaProcessController _ftaController;

        public ICTrapCatcherManager TrapCatcherManager
        {
            get { return this.m_TrapCatcherManager; }
        }

        /// <summary>
        /// Handles OnDisconnected from whichever data layer raised it. The handler unhooks itself
        /// and disposes that sender, and the finally block raises the IsConnected notification even
        /// when disposal throws, so listeners re-read the connection state.
        /// </summary>
        private void OnDisconnected(object sender, EventArgs e)
        {
            try
            {
                // A sender that is not a data layer is left alone, though the notification below
                // still fires.
                var isUserDataLayer = sender as IUserDataLayer != null;
                if (isUserDataLayer)
                {
                    ((IUserDataLayer)sender).OnDisconnected -= this.OnDisconnected;
                    ((IUserDataLayer)sender).Dispose();
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Data layer disconnection failed", "OnDisconnected" + exc.Message);
            }
            finally
            {
                this.OnPropertyChanged(() => this.IsConnected);
            }
        }

        /// <summary>
        /// Stops the upload service and drops it so the next GetBtsUploadConfigurationList builds a
        /// fresh one; StopWork is called without a null check, so a service must exist.
        /// </summary>
        public void DisposeUploadService()
        {
            _uploadBtsblService.StopWork();
            _uploadBtsblService = null;
        }

        public IMpTrapCollection MpTrapCatcherManager
        {
            get
            {
                // Built lazily from the current trap catcher and the adapter's prefix.
                // ClearMpObjects and Logout dispose it and set it to null, so the first read after
                // either builds one tied to the new session's objects; reading it needs
                // m_BLCLAdapter to be set.
                return this.m_mpTrapCatcherManager ??
                       (this.m_mpTrapCatcherManager =
                           new CMpTrapCatcherManager(this.m_TrapCatcherManager, this.m_BLCLAdapter.Prefix));            
            }
        }

        public ILink Link
        {
            // Each typed view casts the single data layer with as, so only views whose interface
            // the current layer implements return an object and the rest return null.
            get { return this.m_dataLayer as ILink; }
        }

        public ISector Sector
        {
            get { return this.m_dataLayer as ISector; }
        }

        public ICpeDataLayer CpeDataLayer
        {
            get { return this.m_dataLayer as ICpeDataLayer; }
        }

        public IPtpDataLayer PtpDataLayer
        {
            get { return this.m_dataLayer as IPtpDataLayer; }
        }

        public ISyncDataLayer SyncDataLayer
        {
            get { return this.m_dataLayer as ISyncDataLayer; }
        }

        public IUserDataLayer DataLayer
        {
            get { return this.m_dataLayer; }
        }

        public bool IsConnected
        {
            // False when no data layer exists, for example before login, after Logout or after
            // KillLink.
            get { return this.DataLayer != null && this.DataLayer.IsConnected; }
        }

        public IOutFile OutFileWriter
        {
            // Created on first read; Logout disposes it, so the next read after logout creates a
            // new writer.
            get { return this.m_outFile ?? (this.m_outFile = new OutputFile()); }
        }

        public ISoftwareUpgradeProvider SwuProvider
        {
            get
            {                
                // Every read builds a new service and adapter in upgrade mode, with the empty
                // communities set by CreateBlService, so each read returns an unrelated provider.
                var blService = this.CreateBlService(true);
                // The RADIUS provider is chosen when the settings demand telnet authentication;
                // both providers are flagged as needing a community.
                if (this.m_settings.IsTelnetAuthenticationRequired)
                {
                    return new SoftwareUpgradeProviderRadius(blService)
                    {
                        IsCommunityRequired = true
                    };
                }

                return new SoftwareUpgradeProvider(blService) { IsCommunityRequired = true };
            }
        }

        public ICommunicationAdapter CreateCommunicationAdapter(SBLControllerParams controllerParams, GlobalConsts.eProjectType projectType, bool swuMode = false)
        {
            // The adapter returned here is separate from the session adapter; this controller
            // neither keeps nor disposes it.
            return new CBLCommunicationAdapter(controllerParams, swuMode) {ProjectType = projectType};
        }
        
        public void UpdateCommunities(string readCommunity, string writeCommunity)
        {
            // With no session adapter the call does nothing.
            if (this.m_BLCLAdapter == null)
            {
                return;
            }
            // A null argument leaves that community as it is, while an empty string is applied and
            // clears it.
            if (readCommunity != null)
            {
                this.m_BLCLAdapter.ReadOnlyCommunity = readCommunity;
            }
            if (writeCommunity != null)
            {
                this.m_BLCLAdapter.ReadWriteCommunity = writeCommunity;
            }
        }

        public void ChangeTarget(string newIpAddress)
        {
            if (this.m_BLCLAdapter == null)
            {
                return;
            }
            // The switch happens only when the adapter accepts the new address. Then the data
            // layer follows, and the address becomes the newest entry of the recent list: for
            // example, [a, b, c] with b gives [a, c, b], and with d gives [a, b, c, d].
            if (this.m_BLCLAdapter.ChangeTarget(newIpAddress))
            {
                if (this.m_dataLayer != null)
                {
                    this.m_dataLayer.ChangeTarget(newIpAddress);
                }
                if (this.m_settings.RecentIpAddresses.Contains(newIpAddress))
                {
                    this.m_settings.RecentIpAddresses.Remove(newIpAddress);
                    this.m_settings.RecentIpAddresses.Add(newIpAddress);
                }
                else
                {
                    this.m_settings.RecentIpAddresses.Add(newIpAddress);
                }
                this.m_settings.IpAddress = newIpAddress;
            }
        }

        #region Readonly values

        /// <summary>
        /// These read straight from the adapter and throw NullReferenceException when there is no
        /// session, before Init or after Logout.
        /// </summary>
        public string ObjectID2K
        {
            get { return this.m_BLCLAdapter.ObjectID2K; }
        }

        public string IpAddress
        {
            get { return this.m_BLCLAdapter.IpAddress; }
        }

        public string MACAddress
        {
            // Empty when no detector exists rather than null.
            get { return this.m_ProjectDetector != null ? this.m_ProjectDetector.MACAddress : string.Empty; }
        }
        #endregion

        public ICommunicationAdapter BLCLAdapter
        {
            get { return this.m_BLCLAdapter; }
        }

        public IProjectDetect ProjectDetector
        {
            get { return this.m_ProjectDetector; }
        }

        public IFtaProcessController FtaController
        {
            get { return this._ftaController ?? (this._ftaController = new FtaProcessController()); }
        }

        public IBulkConfigurationProcessController BulkConfigController
        {
            // Builds a new controller from the current data layer's local device on every read, so
            // a data layer must already exist.
            get { return new BulkConfigurationProcessController(this.DataLayer.LocalDevice); }
        }

        #region Contructor

        /// <summary>
        /// Does no setup; InitApplication has to be called before Login, Logout or any member that
        /// touches the settings.
        /// </summary>
        public CBLController()
        {
        }

        #endregion

        #region IDisposable Members

        /// <summary>
        /// Only the adapter and the project detector are disposed here; the data layer, trap
        /// managers and output file are released by Logout.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }

        private void Dispose(bool disposing)
        {
            try
            {
                // The m_disposed flag turns repeat calls into no-ops; any exception during
                // disposal is logged, not rethrown.
                if (!this.m_disposed)
                {
                    if (disposing)
                    {
                        if (this.m_BLCLAdapter != null)
                        {
                            this.m_BLCLAdapter.Dispose();
                            this.m_BLCLAdapter = null;
                        }
                        if (this.m_ProjectDetector != null)
                        {
                            this.m_ProjectDetector.Dispose();
                            this.m_ProjectDetector = null;
                        }
                    }
                    // Indicate that the instance has been disposed.
                    this.m_disposed = true;
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        #endregion

        #region Private methods
        
        /// <summary>
        /// Resolves the two help paths read from the info file into HelpUtility, replacing
        /// placeholders with the install folder; exceptions are logged and leave whatever has been
        /// assigned so far.
        /// </summary>
        private void InitHelp()
        {
            try
            {
                HelpUtility.HelpPath = GlobalConsts.m_Info.GetKey("HelpPath");
                HelpUtility.HelpPath5K = GlobalConsts.m_Info.GetKey("HelpPath2");
                string company = this.m_settings.CompanyName;
                // For one company name both paths get a file-existence check with a fallback; any
                // other name gets only placeholder substitution. The loop runs twice: pass 0
                // stores the resolved main path and loads HelpPath5K into path, and pass 1 stores
                // the resolved second path.
                if (company == "Example Telecom Ltd")
                {
                    string path = HelpUtility.HelpPath;
                    for (int i = 0; i < 2; i++)
                    {
                        if (path != "<NoFile>")
                        {
                            // The placeholder becomes the application base folder and doubled
                            // backslashes collapse, e.g. base C:\App\ with
                            // "<InstallPath>\Help\h.html" gives C:\App\\Help\h.html, which becomes
                            // C:\App\Help\h.html.
                            path = path.Replace("<InstallPath>", AppDomain.CurrentDomain.BaseDirectory).Replace("\\\\", "\\");

                            if (!File.Exists(path))
                            {
                                // A missing file falls back to the path built from the INI file,
                                // which is empty when that lookup finds nothing.
                                path = GetVendorHelpPath();
                            }
                        }
                        else
                        {
                            // The "<NoFile>" marker means no help file and becomes an empty path.
                            path = string.Empty;
                        }
                        if (i == 0)
                        {

                            HelpUtility.HelpPath = path;
                            path = HelpUtility.HelpPath5K;
                        }
                        else
                        {
                            HelpUtility.HelpPath5K = path;
                        }
                    }
                }
                else
                {
                    // Same substitution as above, without the existence check or the fallback.
                    HelpUtility.HelpPath = HelpUtility.HelpPath == "<NoFile>" ? string.Empty : HelpUtility.HelpPath.Replace("<InstallPath>", AppDomain.CurrentDomain.BaseDirectory).Replace("\\\\", "\\");
                    HelpUtility.HelpPath5K = HelpUtility.HelpPath5K == "<NoFile>" ? string.Empty : HelpUtility.HelpPath5K.Replace("<InstallPath>", AppDomain.CurrentDomain.BaseDirectory).Replace("\\\\", "\\");
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Reads the INI file named by the environment variable, takes PATH from its SHELL section
        /// and appends a fixed help sub-path; returns an empty string when the variable or the PATH
        /// entry is empty.
        /// </summary>
        private string GetVendorHelpPath()
        {
            var helpPath = string.Empty;
            var ini = Environment.GetEnvironmentVariable(SYSTEM_VARIABLE);
            if (ini != "")
            {
                CIniFile file = new CIniFile();
                var shPath = file.ProfileGetItem("SHELL", "PATH", "", ini);
                if (shPath != "")
                {
                    helpPath = shPath + @"\HELPDIR\TDM\Airmux200\mng164_airmux200_Frame.html";
                }
            }

            return helpPath;
        }
        
        /// <summary>
        /// Records the login address in the recent list, which is kept oldest first with the
        /// broadcast entry at index 0. Exceptions are logged and the list is left as it was at that
        /// point.
        /// </summary>
        private void SetIpValues(LoginParams loginParams)
        {
            try
            {
                // Moving an existing address to the end keeps the newest address last, which
                // InitApplication relies on when it offers Last() as the default.
                if (this.m_settings.RecentIpAddresses.Contains(loginParams.IpAddress))
                {
                    this.m_settings.RecentIpAddresses.Remove(loginParams.IpAddress);
                    this.m_settings.RecentIpAddresses.Add(loginParams.IpAddress);
                }
                else
                {
                    this.m_settings.RecentIpAddresses.Add(loginParams.IpAddress);
                }
                // Only one entry is dropped per call, and index 1 is the oldest real address
                // because index 0 holds the broadcast entry. Example: [B, a1..a9] plus new x gives
                // 11 entries, and removing index 1 leaves [B, a2..a9, x].
                if (this.m_settings.RecentIpAddresses.Count > MAX_NUMBER_IPS)
                {
                    this.m_settings.RecentIpAddresses.RemoveAt(1);
                }
                // Unless the login itself used the broadcast address, that entry is moved to index
                // 0; a broadcast login leaves it at the end instead.
                if (loginParams.IpAddress.Equals(GlobalConsts.WmuxBroadcast) == false)
                {
                    this.m_settings.RecentIpAddresses.Remove(GlobalConsts.WmuxBroadcast);
                    this.m_settings.RecentIpAddresses.Insert(0, GlobalConsts.WmuxBroadcast);
                }                
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Builds a service over a new adapter with empty communities, no endpoint and the same
        /// info-file prefixes as CreateBlParams; it serves SwuProvider and the upload list, not the
        /// login session.
        /// </summary>
        private CBLService CreateBlService(bool swuMode = false)
        {
            var blParams = new SBLControllerParams
                               {
                                   ReadOnlyCommunity = string.Empty,
                                   ReadWriteCommunity = string.Empty,
                                   SynchronizeObject = null,
                                   Prefix = GlobalConsts.m_Info.GetKey(GeneralPrefix),
                                   ObjectID = GlobalConsts.m_Info.GetKey(Wl1KAttr),
                                   ObjectID2K = GlobalConsts.m_Info.GetKey(Wl2KAttr),
                                   ObjectIDGSS = GlobalConsts.m_Info.GetKey(GssAttr),
                                   ObjectIdBts = GlobalConsts.m_Info.GetKey(Evnelia3KPrefixBts),
                                   ObjectIdCpe = GlobalConsts.m_Info.GetKey(Evnelia3KPrefixCpe),
                                   ObjectIDISU = GlobalConsts.m_Info.GetKey(SyncUnitAttr) + ISU_SUFFIX,
                                   ObjectIDGSU = GlobalConsts.m_Info.GetKey(SyncUnitAttr) + GSU_SUFFIX
                               };

            var snmpAdapter = new CBLCommunicationAdapter(blParams, swuMode);
            return new CBLService(snmpAdapter);
        }

        /// <summary>
        /// Makes sure HKCU\SOFTWARE\&lt;company&gt;\&lt;manager name without spaces&gt; exists; for
        /// example, a manager name "A B" gives the subkey "AB". CreateSubKey opens a key that
        /// already exists, so the chained calls reuse existing parents. When SOFTWARE itself is
        /// missing, only SOFTWARE is created on this call.
        /// </summary>
        private void CreateUserCompanyRegistry()
        {
            try
            {
                if (Registry.CurrentUser.OpenSubKey("SOFTWARE") == null)
                {
                    Registry.CurrentUser.CreateSubKey("SOFTWARE");
                }
                else
                {
                    if (Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(this.m_settings.CompanyName) == null)
                    {
                        Registry.CurrentUser.CreateSubKey("SOFTWARE").CreateSubKey(this.m_settings.CompanyName).CreateSubKey(this.m_settings.ManagerName.Replace(" ", ""));
                    }
                    else if (Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(this.m_settings.CompanyName).OpenSubKey(this.m_settings.ManagerName.Replace(" ", "")) == null)
                    {
                        Registry.CurrentUser.CreateSubKey("SOFTWARE").CreateSubKey(this.m_settings.CompanyName).CreateSubKey(this.m_settings.ManagerName.Replace(" ", ""));
                    }
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Picks the data layer type from the project and sub-project types in the settings. It
        /// keeps the current layer when it already has that type and creates one otherwise, then
        /// hooks OnDisconnected and calls Init with the session adapter. Any exception is logged
        /// and returns false, which Login and ContinueLogin report as "Data layer not created!".
        /// </summary>
        private bool CreateDataLayer()
        {
            try
            {
                IUserDataLayer dataLayer;
                // BTS and BS2K projects get a point-to-point layer over IBtsPtp for the PTP
                // sub-type and a sector layer otherwise.
                if (this.m_settings.ProjectType == GlobalConsts.eProjectType.TypeBTS || this.m_settings.ProjectType == GlobalConsts.eProjectType.BS2K)
                {
                    if (this.m_settings.SubProjectType == GlobalConsts.SubProjectTypes.PTP)
                    {
                        if ((this.m_dataLayer as PointToPointDataLayer<IBtsPtp>) == null)
                        {
                            this.m_dataLayer = new PointToPointDataLayer<IBtsPtp>(this.m_BLCLAdapter);
                        }
                    }
                    else
                    {
                        if ((this.m_dataLayer as SectorDataLayer) == null)
                        {
                            this.m_dataLayer = new SectorDataLayer();
                        }
                    }
                    dataLayer = this.m_dataLayer;
                }
                else if (this.m_settings.ProjectType == GlobalConsts.eProjectType.TypeCPE || this.m_settings.ProjectType == GlobalConsts.eProjectType.Asn2K)
                {
                    if (this.m_settings.SubProjectType == GlobalConsts.SubProjectTypes.PTP_CpeProjectType)
                    {
                        if ((this.m_dataLayer as PointToPointDataLayer<ICpePtp>) == null)
                        {
                            this.m_dataLayer = new PointToPointDataLayer<ICpePtp>(this.m_BLCLAdapter);
                        }
                    }
                    else
                    {
                        if ((this.m_dataLayer as CpeDataLayer) == null)
                        {
                            this.m_dataLayer = new CpeDataLayer();
                        }
                    }
                    dataLayer = this.m_dataLayer;
                }
                else if (this.m_settings.ProjectType == GlobalConsts.eProjectType.SyncUnit)
                {
                    if ((this.m_dataLayer as SyncDataLayer<IInternetSyncDevice>) == null)
                    {
                        this.m_dataLayer = new SyncDataLayer<IInternetSyncDevice>(this.m_BLCLAdapter);
                    }
                    dataLayer = this.m_dataLayer;
                }
                else if (this.m_settings.ProjectType == GlobalConsts.eProjectType.GeoSynchronizationUnit)
                {
                    if ((this.m_dataLayer as SyncDataLayer<IGeoposiotionSyncDevice>) == null)
                    {
                        this.m_dataLayer = new SyncDataLayer<IGeoposiotionSyncDevice>(this.m_BLCLAdapter);
                    }

                    dataLayer = this.m_dataLayer;
                }
                else
                {
                    // Any other project type uses the shared link from the Link class, after the
                    // multipoint trap manager is disposed so it is rebuilt on next access. The
                    // type name is qualified because inside this class Link means the Link
                    // property.
                    this.ClearMpObjects();
                    dataLayer = this.m_dataLayer = WmuxBusinessLogic.Link.GetLink();
                }
                // The handler is added on every call, including when an existing layer is kept.
                dataLayer.OnDisconnected += OnDisconnected;
                dataLayer.Init(this.m_BLCLAdapter);                    
                return true;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                return false;
            }
        }

        /// <summary>
        /// Disposes the multipoint trap manager and clears it so MpTrapCatcherManager creates a new
        /// one on next read.
        /// </summary>
        private void ClearMpObjects()
        {
            if (this.m_mpTrapCatcherManager != null)
            {
                this.m_mpTrapCatcherManager.Dispose();
                this.m_mpTrapCatcherManager = null;
            }
        }

        /// <summary>
        /// Applies the language settings to the resource culture, the current thread and the
        /// localization manager, falling back to the default culture when building the culture
        /// fails.
        /// </summary>
        private void SetGlobalCulture()
        {
            try
            {
                GlobalMethods.SetDefaultCulture(GlobalConsts.DefaultCulture);
                string lang = string.IsNullOrEmpty(this.m_settings.Language) ? GlobalMethods.GetLocalRegistryValue("Language") : this.m_settings.Language;
                lang = "en-US"; // disable other languages and use English as default always.
                if (!string.IsNullOrEmpty(lang))
                {
                    try
                    {
                        // The new culture takes the number format of the invariant culture (new
                        // CultureInfo(string.Empty)), so only text follows the language, and the
                        // thread's formatting culture is set to the default culture.
                        CultureInfo culture = new CultureInfo(lang) { NumberFormat = new CultureInfo(string.Empty).NumberFormat};
                        GlobalResource.Culture = culture;
                        Thread.CurrentThread.CurrentUICulture = culture;
                        Thread.CurrentThread.CurrentCulture = GlobalConsts.DefaultCulture;
                        // The localization manager gets the invariant culture when the chosen
                        // culture has the default culture's name, and the chosen culture
                        // otherwise.
                        LogoFX.Localization.LocalizationManager.Instance.CurrentCulture = culture.Name.Equals(GlobalConsts.DefaultCulture.Name) ? CultureInfo.InvariantCulture : culture;
                    }
                    catch (Exception exp)
                    {
                        GlobalResource.Culture = GlobalConsts.DefaultCulture;
                        Thread.CurrentThread.CurrentUICulture = GlobalConsts.DefaultCulture;
                        Thread.CurrentThread.CurrentCulture = GlobalConsts.DefaultCulture;
                        LogoFX.Localization.LocalizationManager.Instance.CurrentCulture = CultureInfo.InvariantCulture;
                        ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                    }
                }
                else
                {
                    GlobalResource.Culture = GlobalConsts.DefaultCulture;
                    Thread.CurrentThread.CurrentUICulture = GlobalConsts.DefaultCulture;
                    Thread.CurrentThread.CurrentCulture = GlobalConsts.DefaultCulture;
                    LogoFX.Localization.LocalizationManager.Instance.CurrentCulture = CultureInfo.InvariantCulture;
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Reads TrapCatcherPort from the Advanced registry section; an empty or non-numeric value
        /// gives a manager built with its parameterless constructor.
        /// </summary>
        private CTrapCatcherManager InitTrapCatcherManager()
        {
            string trapcathcerPort = string.Empty;
            GlobalMethods.GetRegistryValues("TrapCatcherPort", ref trapcathcerPort, "Advanced");
            if (!GlobalMethods.IsNumeric(trapcathcerPort))
            {
                return new CTrapCatcherManager();
            }
            return new CTrapCatcherManager(int.Parse(trapcathcerPort));
        }

        /// <summary>
        /// Builds the session objects for a first-time login. Once the parameters are built, Logout
        /// releases the previous session; then the adapter, detector and trap catcher are created,
        /// communities applied and credentials and the recent-address list stored. Failures are
        /// reported through result with an error icon rather than thrown.
        /// </summary>
        private void Init(LoginParams loginParams, LoginResult result)
        {
            try
            {
                SBLControllerParams blParams;
                if (CreateBlParams(loginParams, result, out blParams))
                {
                    Logout();
                    if (this.m_BLCLAdapter == null)
                    {
                        this.m_BLCLAdapter = new CBLCommunicationAdapter(blParams, false);
                    }
                    else
                    {
                        // An existing adapter is replaced when a proxy is used or the target
                        // address family (IPv4 or IPv6) differs from the adapter's endpoint;
                        // otherwise its parameters are updated in place.
                        if (loginParams.WithProxy || this.m_BLCLAdapter.BLControllerParams.ODUIPENDPoint.AddressFamily != IPAddress.Parse(this.m_settings.IpAddress).AddressFamily)
                        {
                            this.m_BLCLAdapter.Dispose();
                            this.m_BLCLAdapter = new CBLCommunicationAdapter(blParams, false);
                            var blService = new CBLService(this.m_BLCLAdapter);
                            this.m_ProjectDetector = new ProjectDetector(blService);
                        }
                        else
                        {
                            this.m_BLCLAdapter.UpdateControllerParams(blParams);
                        }
                    }
                    if (this.m_ProjectDetector == null)
                    {
                        var blService = new CBLService(this.m_BLCLAdapter);
                        this.m_ProjectDetector = new ProjectDetector(blService);
                    }
                    if (this.m_TrapCatcherManager == null)
                    {
                        this.m_TrapCatcherManager = this.InitTrapCatcherManager();
                    }
                    // An end user gets only the read community on the adapter, so it cannot write,
                    // while the settings still keep the write community as entered.
                    if (loginParams.UserType != GlobalConsts.eUserType.ENDUSER)
                    {
                        this.m_BLCLAdapter.ReadOnlyCommunity = loginParams.ReadOnlyCommunity;
                        this.m_BLCLAdapter.ReadWriteCommunity = loginParams.ReadWriteCommunity;
                    }
                    else
                    {
                        this.m_BLCLAdapter.ReadOnlyCommunity = loginParams.ReadOnlyCommunity;
                        this.m_BLCLAdapter.ReadWriteCommunity = string.Empty;
                    }
                    this.m_settings.ReadOnlyCommunity = loginParams.ReadOnlyCommunity;
                    this.m_settings.ReadWriteCommunity = loginParams.ReadWriteCommunity;
                    this.m_settings.SnmpUserName = loginParams.SnmpUserName;
                    this.m_settings.SnmpPassword = loginParams.SnmpPassword;
                    this.SetIpValues(loginParams);
                }
                else
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalResource.erCreateBlCtrlFailed;
                    result.ErrorType = GlobalConsts.eNotifyIcon.NET_ICON_ERROR;
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                result.HasError = true;
                result.ErrorMessage = GlobalResource.erCreateBlCtrlFailed;
                result.ErrorType = GlobalConsts.eNotifyIcon.NET_ICON_ERROR;
            }
        }

        /// <summary>
        /// Fills only empty settings with defaults: the default communities when they exist, user
        /// name "admin" and the default admin password; a missing default yields an empty string.
        /// </summary>
        private void InitCommunities()
        {
            if (string.IsNullOrEmpty(this.m_settings.ReadOnlyCommunity))
            {
                this.m_settings.ReadOnlyCommunity = !string.IsNullOrEmpty(GlobalConsts.m_defaultReadOnlyCommunity) ? GlobalConsts.m_defaultReadOnlyCommunity : "";
            }
            if (string.IsNullOrEmpty(this.m_settings.ReadWriteCommunity))
            {
                this.m_settings.ReadWriteCommunity = !string.IsNullOrEmpty(GlobalConsts.m_defaultReadWriteCommunity) ? GlobalConsts.m_defaultReadWriteCommunity : "";
            }
            if (string.IsNullOrEmpty(this.m_settings.SnmpUserName))
            {
                this.m_settings.SnmpUserName = "admin";
            }
            if (string.IsNullOrEmpty(this.m_settings.SnmpPassword))
            {
                this.m_settings.SnmpPassword = !string.IsNullOrEmpty(GlobalConsts._defaultAdminPassword) ? GlobalConsts._defaultAdminPassword : "";
            }
        }

        /// <summary>
        /// Builds the adapter parameters from the settings, the registry and the login values. It
        /// returns false after logging when any step throws, for example when IPAddress.Parse
        /// rejects the stored or proxy address.
        /// </summary>
        private bool CreateBlParams(LoginParams loginParams, ILoginResult validationResult, out SBLControllerParams blParams)
        {
            blParams = new SBLControllerParams();
            try
            {
                bool writeSnmpTimeouts = false;
                int defaultTimeout = 0;
                int defaultRetries = 0;
                int maxSnmpRetries = 0;
                int simPackets = 0;
                // When the stored SNMP values cannot be read, fixed values of 3 retries and 4
                // simultaneous packets are used and written back at the end, so later calls find
                // them. The timeout and monitor interval come from the settings either way.
                if (GlobalMethods.GetSNMPIntervals(ref defaultTimeout, ref defaultRetries, ref maxSnmpRetries, ref simPackets))
                {
                    blParams.ShortInterval = this.m_settings.Timeout;
                    blParams.BackgroundInterval = this.m_settings.MonitorInterval;
                    blParams.MaxNumberOfSNMPRetries = maxSnmpRetries;
                    blParams.NumberOfSimultaneousPackets = simPackets;
                }
                else
                {
                    writeSnmpTimeouts = true;
                    blParams.ShortInterval = this.m_settings.Timeout;
                    blParams.BackgroundInterval = this.m_settings.MonitorInterval;
                    blParams.MaxNumberOfSNMPRetries = 3;
                    blParams.NumberOfSimultaneousPackets = 4;
                }
                string remotePort = string.Empty;
                GlobalMethods.GetRegistryValues("RemotePort", ref remotePort, "Advanced");
                // A numeric RemotePort registry value overrides the login's port; otherwise a port
                // of 0 means the standard SNMP port 161.
                if (GlobalMethods.IsNumeric(remotePort))
                {
                    blParams.ODUIPENDPoint = new IPEndPoint(IPAddress.Parse(this.m_settings.IpAddress), Convert.ToInt32(remotePort));
                }
                else
                {
                    int port = loginParams.OduEndPointPort == 0 ? 161 : loginParams.OduEndPointPort;
                    blParams.ODUIPENDPoint = new IPEndPoint(IPAddress.Parse(this.m_settings.IpAddress), port);
                }
                // A proxy endpoint is set only when the login asks for one and the validation
                // result does not mark it as unchecked; its port 0 also becomes 161.
                if (loginParams.WithProxy && !validationResult.UncheckWithProxy)
                {
                    int port = loginParams.ProxyPort == 0 ? 161 : loginParams.ProxyPort;
                    blParams.ProxyIPENDPoint = new IPEndPoint(IPAddress.Parse(loginParams.ProxyIpAddress), port);
                }
                else
                {
                    blParams.ProxyIPENDPoint = null;
                }
                blParams.ReadOnlyCommunity = loginParams.ReadOnlyCommunity;
                blParams.ReadWriteCommunity = loginParams.ReadWriteCommunity;
                blParams.SynchronizeObject = null;
                blParams.Prefix = GlobalConsts.m_Info.GetKey(GeneralPrefix);
                blParams.ObjectID = GlobalConsts.m_Info.GetKey(Wl1KAttr);
                blParams.ObjectID2K = GlobalConsts.m_Info.GetKey(Wl2KAttr);
                blParams.ObjectIDGSS = GlobalConsts.m_Info.GetKey(GssAttr);
                blParams.ObjectIdBts = GlobalConsts.m_Info.GetKey(Evnelia3KPrefixBts);
                blParams.ObjectIdCpe = GlobalConsts.m_Info.GetKey(Evnelia3KPrefixCpe);
                blParams.ObjectIDISU = GlobalConsts.m_Info.GetKey(SyncUnitAttr) + ISU_SUFFIX;
                blParams.ObjectIDGSU = GlobalConsts.m_Info.GetKey(SyncUnitAttr) + GSU_SUFFIX;
                string port2 = string.Empty;
                GlobalMethods.GetRegistryValues("ManagerPort", ref port2, "Advanced");
                // ManagerPort is set only when the registry holds a numeric value.
                if (GlobalMethods.IsNumeric(port2))
                {
                    blParams.ManagerPort = Convert.ToInt32(port2);
                }
                if (writeSnmpTimeouts)
                {
                    GlobalMethods.SetSNMPIntervals(blParams.ShortInterval, blParams.BackgroundInterval, blParams.MaxNumberOfSNMPRetries, blParams.NumberOfSimultaneousPackets);
                }
                return true;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                return false;
            }
        }

        /// <summary>
        /// Reads the detector's outcome after detection and records warnings, read-only mode, proxy
        /// and connection type. It returns true on every path, so callers see its effects only
        /// through result and the settings.
        /// </summary>
        private bool ValidateResponceData(LoginParams loginParams, LoginResult result, bool oneTime)
        {
            result.Warnings = new List<string>();
            if (!string.IsNullOrEmpty(result.ErrorMessage))
            {
                // Error text is turned into warnings only on a first-time login and when its icon
                // is the attention icon; an error icon passes through unchanged.
                if (result.ErrorType == GlobalConsts.eNotifyIcon.NET_ICON_ATTENSION && !string.IsNullOrEmpty(result.ErrorMessage) && oneTime)
                {
                    // A rejected write community switches the session to read-only and lowers the
                    // icon to information; any other attention message marks the IP as invalid.
                    if (result.ErrorMessage.Equals(GlobalConsts.WmuxInValidReadWriteCommunity))
                    {
                        result.IsReadWriteCommunityValid = false;
                        this.m_settings.IsReadOnlyMode = true;
                        result.ErrorType = GlobalConsts.eNotifyIcon.NET_ICON_INFORMATION;
                    }
                    else
                    {
                        result.IsIpValid = false;
                    }
                    result.Warnings.Add(result.ErrorMessage);
                }
            }
            else if (loginParams.UserType != GlobalConsts.eUserType.ENDUSER && !this.BLCLAdapter.ReadOnlyMode)
            {
                this.m_settings.ReadWriteCommunity = loginParams.ReadWriteCommunity;
            }
            if (this.m_settings.IsReadOnlyMode)
            {
                this.m_BLCLAdapter.ReadWriteCommunity = string.Empty;
            }
            this.m_settings.WithProxy = loginParams.WithProxy;
            this.m_settings.ProxyIpAddress = loginParams.ProxyIpAddress;
            // Reads the connection type from the detector, so a detector must exist.
            this.m_settings.ConnectionType = this.m_ProjectDetector.ConnectionType;
            // An indirect connection on a first-time login puts its alert at the top of the
            // warnings and also lowers the icon to information.
            if (this.m_settings.ConnectionType == GlobalConsts.eConnectionTypes.wmuxInDirectConnection && oneTime)
            {
                result.IsOtaConnection = true;
                result.Warnings.Insert(0, GlobalResource.connectionMsgWmuxInDirectConnectionAlert);
                result.ErrorType = GlobalConsts.eNotifyIcon.NET_ICON_INFORMATION;
            }
            return true;
        }
        /// <summary>
        /// Replaces null credential fields with empty strings; fields that are already empty stay
        /// empty.
        /// </summary>
        internal void InitNullLoginParams(PreLoginResult preLoginResult)
        {
            if (string.IsNullOrEmpty(preLoginResult.SnmpUserName))
            {
                preLoginResult.SnmpUserName = string.Empty;
            }
            if (string.IsNullOrEmpty(preLoginResult.SnmpPassword))
            {
                preLoginResult.SnmpPassword = string.Empty;
            }
            if (string.IsNullOrEmpty(preLoginResult.ReadOnlyCommunity))
            {
                preLoginResult.ReadOnlyCommunity = string.Empty;
            }
            if (string.IsNullOrEmpty(preLoginResult.ReadWriteCommunity))
            {
                preLoginResult.ReadWriteCommunity = string.Empty;
            }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Disposes the shared link if it was created, clears the detected project type and drops
        /// the data layer reference, so the typed views return null and IsConnected turns false.
        /// </summary>
        public void KillLink()
        {
            try
            {
                if (WmuxBusinessLogic.Link.Initialized)
                {
                    WmuxBusinessLogic.Link.GetLink().Dispose();
                }
                if (this.m_ProjectDetector != null)
                {
                    this.m_ProjectDetector.ClearProjectType();
                }
                this.m_dataLayer = null;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }
        
        /// <summary>
        /// Two handlers are built as closures over result, operation and callback, and each removes
        /// both handlers from the detector before doing anything else. Validation and Init errors
        /// are answered at once on the calling thread; detection results are posted later from the
        /// handlers.
        /// </summary>
        public void Login(LoginParams loginParams, bool oneTime, Action<AsyncResponceEventArgs<ILoginResult>> callback)
        {
            // Captures the caller's synchronization context, so replies posted from the detector's
            // events run on that context, such as the UI thread.
            var operation = AsyncOperationManager.CreateOperation(null);
            Action detectedEh = null;
            Action failedEh = null;

            var result = new LoginResult { HasError = false, IsIpValid = true, IsReadWriteCommunityValid = true };

            detectedEh = () =>
            {
                this.m_ProjectDetector.ProjectDetectionFailed -= failedEh;
                this.m_ProjectDetector.OnProjectDetected -= detectedEh;

                this.m_BLCLAdapter.ProjectType = this.m_settings.ProjectType;

                GlobalConsts.LocalConnectionModes mode;
                if (m_ProjectDetector.IsLocalConnectionModesFromAttributeSupported)
                {
                    mode = this.m_ProjectDetector.LocalConnectionMode;
                }
                else
                {
                    mode = (this.m_settings.IpAddress.Equals("255.255.255.255") ? GlobalConsts.LocalConnectionModes.Yes : GlobalConsts.LocalConnectionModes.No);                    
                }

                // This new result replaces the one created above; the closure variable is
                // reassigned, so later code sees the detector's values.
                result = new LoginResult
                {
                    IsIpValid = true,
                    IsReadWriteCommunityValid = true,
                    ErrorMessage = this.m_ProjectDetector.ErrorMessage,
                    ErrorType = this.m_ProjectDetector.ErrorIcon,
                    LocalIpAddress = this.m_ProjectDetector.LocalOduIpAddress,
                    ConnectionErrorType = this.m_ProjectDetector.ConnectionErrorType,
                    LocalConnectionMode = mode
                };

                ValidateResponceData(loginParams, result, oneTime);
                
                AsyncResponceEventArgs<ILoginResult> resp;
                if (result.HasError)
                {
                    resp = new AsyncResponceEventArgs<ILoginResult>(result.ErrorMessage, null) { Responce = result };
                }
                else
                {
                    // The reply carries the result only when there is something to show, such as
                    // warnings or a local connection mode; otherwise it is empty.
                    if ((result.Warnings != null && result.Warnings.Count > 0) ||
                        result.LocalConnectionMode != GlobalConsts.LocalConnectionModes.No)
                    {
                        resp = new AsyncResponceEventArgs<ILoginResult>(result);
                    }
                    else
                    {
                        resp = new AsyncResponceEventArgs<ILoginResult>();
                    }

                    bool rv = true;
                    // When validation lowered the icon to information (read-only fallback or
                    // indirect connection), no data layer is created here and ContinueLogin
                    // creates it later.
                    if (result.ErrorType != GlobalConsts.eNotifyIcon.NET_ICON_INFORMATION)
                    {
                        rv = this.CreateDataLayer();
                    }
                    if (!rv)
                    {
                        resp = new AsyncResponceEventArgs<ILoginResult>("Data layer not created!", null);
                        ErrorLogger.addToLog("Data layer not created!", "Login()", LogLevel.Error);
                    }
                    else
                    {
                        // Trap credentials are stored only after a data layer was created, with
                        // null turned into an empty string.
                        this.m_settings.TrapUser = loginParams.TrapUser ?? string.Empty;
                        this.m_settings.TrapPassword = loginParams.TrapPassword ?? string.Empty;
                    }
                }
                if (callback != null)
                {
                    operation.Post(
                        (state) => { callback(resp); }, null);
                }
            };

            // Reports the detector's error with the IP marked invalid; it is attached only on
            // first-time logins.
            failedEh = () =>
            {
                this.m_ProjectDetector.OnProjectDetected -= detectedEh;
                this.m_ProjectDetector.ProjectDetectionFailed -= failedEh;

                this.m_BLCLAdapter.ProjectType = this.m_settings.ProjectType;

                result = new LoginResult
                {
                    HasError = true,
                    ErrorMessage = this.m_ProjectDetector.ErrorMessage,
                    ErrorType = this.m_ProjectDetector.ErrorIcon,
                    ConnectionErrorType = this.m_ProjectDetector.ConnectionErrorType,
                    IsIpValid = false
                };

                var resp = new AsyncResponceEventArgs<ILoginResult>(result.ErrorMessage, null) { Responce = result };
                if (callback != null)
                {
                    operation.Post(
                        (state) => { callback(resp); }, null);
                }
            };

            if (oneTime)
            {
                // The target address is stored before Init because CreateBlParams builds the
                // endpoint from the settings' address, not from loginParams.
                this.CreateUserCompanyRegistry();
                this.m_settings.IpAddress = loginParams.IpAddress;
                // Parameter errors stop the login before any session object is built; the callback
                // runs directly, not posted.
                AccessHelper.ValidateLoginParameters(loginParams, result);
                if (result.HasError)
                {
                    if (callback != null)
                    {
                        callback(new AsyncResponceEventArgs<ILoginResult>()
                        {
                            Error = new Error(result.ErrorMessage, null),
                            Responce = result
                        });
                    }
                    return;
                }                
                // AUTO and any unlisted mode select SNMPv3; only an explicit V2 selects SNMPv2.
                switch (loginParams.LoginSnmpVersion)
                {
                    case GlobalConsts.SnmpMode.AUTO:
                    case GlobalConsts.SnmpMode.V3:
                        this.m_settings.SnmpWorkingMode = GlobalConsts.SnmpMode.V3;
                        break;
                    case GlobalConsts.SnmpMode.V2:
                        m_settings.SnmpWorkingMode = GlobalConsts.SnmpMode.V2;
                        break;
                    default:
                        this.m_settings.SnmpWorkingMode = GlobalConsts.SnmpMode.V3;
                        break;
                }

                this.Init(loginParams, result);
                if (result.HasError)
                {
                    if (callback != null)
                    {
                        callback(new AsyncResponceEventArgs<ILoginResult>()
                                     {
                                         Error = new Error(result.ErrorMessage, null),
                                         Responce = result
                                     });
                    }
                    return;
                }                
                this.m_ProjectDetector.ProjectDetectionFailed -= failedEh;
                this.m_ProjectDetector.OnProjectDetected -= detectedEh;

                this.m_ProjectDetector.ProjectDetectionFailed += failedEh;
                this.m_ProjectDetector.OnProjectDetected += detectedEh;

                // The detector starts with telnet authentication when the settings demand it, or
                // with the initial handshake otherwise; its events then call one of the handlers
                // above.
                if (this.m_settings.IsTelnetAuthenticationRequired)
                {
                    this.m_ProjectDetector.TelnetAuthentication();
                }
                else
                {
                    this.m_ProjectDetector.PerformInitialHandshakeAndContinue();
                }
            }
            else
            {
                // Re-runs detection on the detector of an earlier first-time login without
                // rebuilding the session, so a detector must exist; only the success handler is
                // attached here.
                this.m_ProjectDetector.OnProjectDetected -= detectedEh;
                this.m_ProjectDetector.OnProjectDetected += detectedEh;
                this.m_ProjectDetector.IsProjectDetected = false;
                this.m_ProjectDetector.DetectProject();
            }
        }

        /// <summary>
        /// Releases the detector, data layer, adapter, trap managers and output file, resets the
        /// project type to unknown and reapplies the culture. It reads the settings without a
        /// check, so it can only run after InitApplication.
        /// </summary>
        public void Logout()
        {
            if (this.m_ProjectDetector != null)
            {
                this.m_ProjectDetector.Dispose();
                this.m_ProjectDetector = null;
            }
            
            if (this.DataLayer != null)
            {
                // The handler is removed before disposal, so a disconnection raised while
                // disposing does not reach OnDisconnected.
                this.DataLayer.OnDisconnected -= this.OnDisconnected;
                this.m_dataLayer.Dispose();
                this.m_dataLayer = null;
            }
            
            if (this.m_BLCLAdapter != null)
            {
                this.m_BLCLAdapter.Dispose();
                this.m_BLCLAdapter = null;
            }
            this.m_settings.ProjectType = GlobalConsts.eProjectType.UnknownProject;
            if (this.m_TrapCatcherManager != null)
            {
                this.m_TrapCatcherManager.Dispose();
                this.m_TrapCatcherManager = null;
            }
            if (this.m_mpTrapCatcherManager != null)
            {
                this.m_mpTrapCatcherManager.Dispose();
                this.m_mpTrapCatcherManager = null;
            }
            if (this.m_outFile != null)
            {
                this.m_outFile.Dispose();
                this.m_outFile = null;
            }
            this.SetGlobalCulture();
        }

        /// <summary>
        /// Finishes a login whose data layer was not created in the detection handler: it builds
        /// the data layer and, for read-only, clears the adapter's write community and sets
        /// read-only mode. A failed data layer still goes on to the read-only step, and the reply
        /// is posted to the caller's context.
        /// </summary>
        public void ContinueLogin(ContinueLoginParams userParams, Action<AsyncResponceEventArgs<ILoginResult>> callback)
        {
            var operation = AsyncOperationManager.CreateOperation(null);
            var resp = new AsyncResponceEventArgs<ILoginResult>();
            bool rv = this.CreateDataLayer();
            if (!rv)
            {
                resp = new AsyncResponceEventArgs<ILoginResult>("Data layer not created!", null);
                ErrorLogger.addToLog("Data layer not created!", "Login()", LogLevel.Error);                
            }
            
            if (userParams.ReadOnly)
            {
                this.m_BLCLAdapter.ReadWriteCommunity = string.Empty;
                this.m_settings.IsReadOnlyMode = true;
            }
            
            if (callback != null)
            {
                operation.Post(
                    (state) => { callback(resp); }, null);
            }
        }

        public void InitApplication(string[] args, ResultCallback<IPreLoginResult> callback)
        {
            try
            {                
                // The settings object is resolved from the IoC container here and is used by
                // nearly every other member.
                this.m_settings = IoC.Get<IRuntimeSettings>();
                // Timeout changes reach the adapter through OnSettingsPropertyChanged.
                this.m_settings.PropertyChanged += this.OnSettingsPropertyChanged;

                // Parses the command line the caller gives (the program's callers, 004 and 009's field
                // tool, pass the process command line; null reads it here); a null result means the
                // options could not be parsed and start-up stops with a command-line error.
                NMSParams nmsParams = GlobalMethods.GetNMSParams(args ?? Environment.GetCommandLineArgs());
                if (nmsParams == null)
                {
                    // Error replies from this method go straight to the callback on the calling
                    // thread, with an error icon in the result.
                    callback(new AsyncResponceEventArgs<IPreLoginResult>()
                                 {
                                     Error = new Error(GlobalResource.modApplicationMsg_CmdLineOptions, null),
                                     Responce = new PreLoginResult { ErrorType = GlobalConsts.eNotifyIcon.NET_ICON_ERROR }
                                 });
                    return;
                }
                
                this.m_settings.CompanyName = GlobalConsts.WmuxCompany;
                this.m_settings.ManagerName = GlobalConsts.SeltaVelName;
                // NONE on the command line keeps the stored authentication and privacy modes.
                if (nmsParams.authenticationMode != GlobalConsts.AuthenticationMode.NONE)
                {
                    this.m_settings.AuthenticationMode = nmsParams.authenticationMode;
                }
                if (nmsParams.privacyMode != GlobalConsts.SnmpV3PrivacyMode.NONE)
                {
                    this.m_settings.PrivacyMode = nmsParams.privacyMode;
                }
                // Any stored login version other than V3 resets the user type to operator.
                if (this.m_settings.LoginSnmpVersion != GlobalConsts.SnmpMode.V3)
                {
                    this.m_settings.UserType = GlobalConsts.eUserType.OPERATOR;
                }

                GlobalConsts.eErrorsNumbers infoFileErrorCode = GlobalConsts.eErrorsNumbers.InfoFileRequestErrorsMask;
                bool infoError = false;
                // The info file is named by the first word of the company info name; it fills
                // GlobalConsts.m_Info, which later reads of prefixes and help paths depend on.
                GlobalConsts.m_Info = new Info(GlobalConsts.WmuxCompanyInfoName.Split(' ')[0], ref infoError, ref infoFileErrorCode);
                // An info-file error stops start-up only when the prompt returns a message;
                // otherwise start-up goes on.
                if (infoError)
                {
                    Console.WriteLine("Info file error: " + infoFileErrorCode);
                    string msg = GlobalMethods.promptInfoFileError(infoFileErrorCode);
                    if (!string.IsNullOrEmpty(msg))
                    {
                        callback(new AsyncResponceEventArgs<IPreLoginResult>()
                        {
                            Error = new Error(msg, null),
                            Responce = new PreLoginResult { ErrorType = GlobalConsts.eNotifyIcon.NET_ICON_ERROR }
                        });
                        return;
                    }
                }
                
                ErrorLogger.CreateErrorLogger(GlobalConsts.WmuxCompany, GlobalConsts.SeltaVelName);
                GlobalMethods.GetGSSLocationFormatFromRegistry();
                var result = new PreLoginResult { WithLogin = true, WithProxy = false, QuickLaunchMode = false, UserType = GlobalConsts.eUserType.OPERATOR };
                result.QuickLaunchMode = nmsParams.QuickLaunchMode;
                // An address given on the command line sets WithLogin to false and supplies that
                // address and port.
                if (nmsParams.ODUIPENDPoint != null)
                {
                    result.IpAddresss = nmsParams.ODUIPENDPoint.Address.ToString();
                    result.EndPointPort = nmsParams.ODUIPENDPoint.Port;
                    result.WithLogin = false;
                }
                this.SetGlobalCulture();
                GlobalMethods.SetDefaultCommunities();
                var supportProxy = GlobalConsts.m_Info.GetKey("SupportProxy");
                // Proxy support is on only when the info key is exactly "1"; otherwise the stored
                // proxy choice and address are cleared.
                if (!string.IsNullOrEmpty(supportProxy) && supportProxy.Equals("1"))
                {
                    result.IsProxySopported = true;
                    this.m_settings.IsProxySopported = true;
                }
                else
                {
                    this.m_settings.WithProxy = false;
                    this.m_settings.ProxyIpAddress = string.Empty;
                }
                if (result.WithLogin)
                {
                    // The newest recent address is the default; an empty list makes Last() throw,
                    // which ends in the catch below.
                    result.IpList = this.m_settings.RecentIpAddresses;
                    result.IpAddresss = result.IpList.Last();
                    result.UserType = this.m_settings.UserType;
                    this.InitCommunities();
                    result.ReadOnlyCommunity = this.m_settings.ReadOnlyCommunity;
                    result.ReadWriteCommunity = this.m_settings.ReadWriteCommunity;
                    result.ProxyIpAddress = this.m_settings.ProxyIpAddress;
                    result.WithProxy = this.m_settings.WithProxy;
                }
                else
                {
                    // Without login, each command-line value is used when present, and defaults
                    // fill the rest.
                    if (string.IsNullOrEmpty(nmsParams.ReadCommunity))
                    {
                        result.ReadOnlyCommunity = !string.IsNullOrEmpty(GlobalConsts.m_defaultReadOnlyCommunity) ? GlobalConsts.m_defaultReadOnlyCommunity : "";
                    }
                    else
                    {
                        result.ReadOnlyCommunity = nmsParams.ReadCommunity;
                    }
                    if (string.IsNullOrEmpty(nmsParams.ReadWriteCommunity))
                    {
                        result.ReadWriteCommunity = !string.IsNullOrEmpty(GlobalConsts.m_defaultReadWriteCommunity) ? GlobalConsts.m_defaultReadWriteCommunity : "";
                    }
                    else
                    {
                        result.ReadWriteCommunity = nmsParams.ReadWriteCommunity;
                    }
                    if (string.IsNullOrEmpty(nmsParams.SnmpUserName))
                    {
                        result.SnmpUserName = "admin";
                    }
                    else
                    {
                        result.SnmpUserName = nmsParams.SnmpUserName;
                    }
                    if (string.IsNullOrEmpty(nmsParams.SnmpPassword))
                    {
                        result.SnmpPassword = !string.IsNullOrEmpty(GlobalConsts._defaultAdminPassword) ? GlobalConsts._defaultAdminPassword : "";
                    }
                    else
                    {
                        result.SnmpPassword = nmsParams.SnmpPassword;
                    }
                    // The "-v" check looks at the process arguments, not the args parameter. An
                    // explicit version then takes that version's values from the command line as
                    // given, even when empty, and nulls become empty strings.
                    if (Environment.GetCommandLineArgs().Any(arg => arg.Equals("-v")))
                    {
                        if (nmsParams.SnmpVersion == GlobalConsts.SnmpMode.V2)
                        {
                            result.ReadOnlyCommunity = nmsParams.ReadCommunity;
                            result.ReadWriteCommunity = nmsParams.ReadWriteCommunity;
                        }
                        else if (nmsParams.SnmpVersion == GlobalConsts.SnmpMode.V3)
                        {
                            result.SnmpUserName = nmsParams.SnmpUserName;
                            result.SnmpPassword = nmsParams.SnmpPassword;
                        }
                        this.InitNullLoginParams(result);
                    }
                    this.m_settings.LoginSnmpVersion = nmsParams.SnmpVersion;
                    // A proxy from the command line is used only when the info file enables
                    // proxies.
                    if (nmsParams.ProxyIPENDPoint != null && result.IsProxySopported)
                    {
                        result.ProxyIpAddress = nmsParams.ProxyIPENDPoint.Address.ToString();
                        result.ProxyPort = nmsParams.ProxyIPENDPoint.Port;
                        result.WithProxy = true;
                    }
                }
                this.InitHelp();
                callback(new AsyncResponceEventArgs<IPreLoginResult>() { Responce = result });
            }
            catch (Exception exp)
            {
                // The callback is invoked before the exception is logged, with a generic error
                // text.
                callback(new AsyncResponceEventArgs<IPreLoginResult>() { Error = new Error("Init Application Error", null), Responce = new PreLoginResult { ErrorType = GlobalConsts.eNotifyIcon.NET_ICON_ERROR } });
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Builds one upload configuration per address and community pair, all sharing the one
        /// upload service created on first use. Select is deferred, so nothing is detected until
        /// the sequence is enumerated, and each enumeration builds new objects and runs
        /// DetectProjectType again.
        /// </summary>
        public IEnumerable<IBtsUploadConfiguration> GetBtsUploadConfigurationList(IEnumerable<BLConsts.IpCommunityPair> ipCommunityPairs)
        {
            if (_uploadBtsblService == null)
            {
                _uploadBtsblService = CreateBlService(true);
            }            
            return ipCommunityPairs.Select(pair =>
                                               {
                                                   var tmp = new BtsUploadConfiguration(this._uploadBtsblService)
                                                       {CommunityString = pair.Community};
                                                   tmp.IpParams.IPAddress = pair.Ip;
                                                   tmp.DetectProjectType();
                                                   return tmp;
                                               });
        }

        #endregion

        /// <summary>
        /// Only Timeout is forwarded, as the adapter's short interval; a Timeout change with no
        /// adapter throws NullReferenceException.
        /// </summary>
        private void OnSettingsPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("Timeout"))
            {
                this.m_BLCLAdapter.ShortInterval = this.m_settings.Timeout;
            }
        }
    }
}
