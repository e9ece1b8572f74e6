/*
 * Process-wide singleton that holds the objects for one link between a local and a remote site and
 * exposes them through static properties used by the business-logic models. Instance creates it
 * lazily under a lock; the private constructor only resolves a file writer through IoC and sets up
 * a monitor timer. Init must run with a communication adapter before the static accessors return
 * anything useful: it builds product ids, a link manager, site reflectors, monitors and helper
 * managers for the adapter's project type, stores them and marks the link initialized. Dispose
 * releases those objects and clears the singleton, so the next access creates a fresh,
 * uninitialized Link.
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections.Generic;
    using System.Threading;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Interfaces;
    using WmuxMVCInterfaces;
    using LogoFX.Async;
    using Caliburn.Micro;

    public sealed class Link : ILink, IUserDataLayer, IDisposable
    {
        /// <summary>
        /// Guards only the first creation of m_instance inside Instance; Init uses syncPoint
        /// instead.
        /// </summary>
        private static object m_lockObj = new object();
        /// <summary>
        /// 0 when no Init is running and 1 while one is; taken with Interlocked.CompareExchange and
        /// reset in Init's finally block.
        /// </summary>
        private static int syncPoint = 0;
        /// <summary>
        /// Set to null by Dispose; the next Instance access then builds a new Link that needs Init
        /// again.
        /// </summary>
        private static Link m_instance;
        private bool m_disposed;
        /// <summary>
        /// True only after Init has stored every object; Dispose does not reset it on the old
        /// object but drops that object entirely.
        /// </summary>
        private bool m_isInitialized;
        private GlobalConsts.eProjectType m_linkType;

        /// <summary>
        /// The objects from here down are filled by Init; for the eGSS project type the remote,
        /// monitor and helper manager fields stay null.
        /// </summary>
        private IDeviceReflectionManager m_linkManager;
        private CDeviceReflection m_localSiteReflector;
        private CDeviceReflection m_remoteSiteReflector;
        private CMonitorReflectionObj m_localMonitor;
        private CMonitorReflectionObj m_remoteMonitor;
        private CProductID m_localProductId;
        private CProductID m_remoteProductId;
        private CLimitedStatesManager m_limitedStateManager;
        private CFrequencyManager m_frequencyManager;
        private ICommunicationAdapter m_adapter;

        private  IMonitorDataCollectorModel _monitorDataCollector;
        private readonly IOutFile _fileWriterSurveyorMonitor;
        /// <summary>
        /// Created in the constructor with a 1000 ms interval; StopSurveyorMonitor disables it.
        /// </summary>
        private System.Timers.Timer _monitorTimer;

        public event Action OnInitialized;

        /// <summary>
        /// The constructor is private, so GetLink and the static accessors are the only ways to
        /// reach the object, all of them through Instance.
        /// </summary>
        private Link()
        {
            m_isInitialized = false;


            // Resolves IDataAccess through Caliburn.Micro's IoC, so the container must be
            // configured before the first Instance access.
            _fileWriterSurveyorMonitor = IoC.Get<IDataAccess>().OutFileWriter.GetFileWriter();
            _monitorDataCollector = new CMonitorDataCollectorModel();
            //create timer
            InitMonitorTimer();
        }

        private static Link Instance
        {
            get
            {
                // Double-checked locking: the outer test skips the lock once the instance exists,
                // and the inner test stops two threads that both passed the outer test from
                // creating two instances.
                if (m_instance == null)
                {
                    lock (m_lockObj)
                    {
                        if (m_instance == null)
                        {
                            m_instance = new Link();
                        }
                    }
                }

                return m_instance;
            }
        }

        /// <summary>
        /// Returns the singleton, creating it without initializing it if needed.
        /// </summary>
        public static Link GetLink()
        {
            return Instance;
        }

        public bool IsInitialized
        {
            get { return m_isInitialized; }
        }

        #region User Data Layer

        /// <summary>
        /// The hard cast throws InvalidCastException if the stored manager does not implement
        /// IODUReflectionManager, while a null manager passes through as null; DeviceManager
        /// returns the same object uncast.
        /// </summary>
        public static IODUReflectionManager LinkManager
        {
            get { return (IODUReflectionManager)Instance.m_linkManager; }
        }
        public static IDeviceReflectionManager DeviceManager
        {
            get { return Instance.m_linkManager; }
        }

        /// <summary>
        /// These casts succeed on null, so before Init both site reflector properties return null.
        /// </summary>
        public static CODUReflectionObj LocalSiteReflector
        {
            get { return (CODUReflectionObj)Instance.m_localSiteReflector; }
        }

        public static CODUReflectionObj RemoteSiteReflector
        {
            get { return (CODUReflectionObj)Instance.m_remoteSiteReflector; }
        }

        public static CDeviceReflection LocalDeviceReflector
        {
            get { return Instance.m_localSiteReflector; }
        }

        public static CDeviceReflection RemoteDeviceReflector
        {
            get { return Instance.m_remoteSiteReflector; }
        }

        public static CMonitorReflectionObj LocalMonitor
        {
            get { return Instance.m_localMonitor; }
        }

        public static CMonitorReflectionObj RemoteMonitor
        {
            get { return Instance.m_remoteMonitor; }
        }

        public static CBasicDataObj BasicDataObj
        {
            // This is the only accessor that guards a null manager rather than passing a null
            // through or throwing.
            get { return Instance.m_linkManager != null ? Instance.m_linkManager.BasicDataObj : null; }
        }

        public static CProductID LocalProductId
        {
            get
            {
                return Instance.m_localProductId;
            }
        }

        public static CProductID RemoteProductId
        {
            get
            {
                return Instance.m_remoteProductId;
            }
        }

        public static CProductID MasterProductId
        {
            get
            {
                // The local reflector is asked first: if it names eSNMPLocal as master the local
                // id is returned, otherwise the remote reflector is checked for eSNMPRemote; if
                // neither holds, or the reflectors are null, the result is null.
                if (Instance.m_localSiteReflector != null &&
                    ((CODUReflectionObj)Instance.m_localSiteReflector).MasterCommunityType == GlobalConsts.eCommunityType.eSNMPLocal)
                {
                    return Instance.m_localProductId;
                }
                if (Instance.m_remoteSiteReflector != null &&
                    ((CODUReflectionObj)Instance.m_remoteSiteReflector).MasterCommunityType == GlobalConsts.eCommunityType.eSNMPRemote)
                {
                    return Instance.m_remoteProductId;
                }
                return null;
            }
        }

        public static CLimitedStatesManager LimitedStatesManager
        {
            get { return Instance.m_limitedStateManager; }
        }

        public static GlobalConsts.eProjectType LinkType
        {
            get { return Instance.m_linkType; }
        }

        public static CODUReflectionObj MasterSiteReflector
        {
            get
            {
                // Uses the same master test as MasterProductId, returning the reflector instead of
                // the product id.
                if (Instance.m_localSiteReflector != null && ((CODUReflectionObj)Instance.m_localSiteReflector).MasterCommunityType == GlobalConsts.eCommunityType.eSNMPLocal)
                    return (CODUReflectionObj)Instance.m_localSiteReflector;
                if (Instance.m_remoteSiteReflector != null && ((CODUReflectionObj)Instance.m_remoteSiteReflector).MasterCommunityType == GlobalConsts.eCommunityType.eSNMPRemote)
                    return (CODUReflectionObj)Instance.m_remoteSiteReflector;
                return null;
            }
        }

        public static CODUReflectionObj SlaveSiteReflector
        {
            get
            {
                // Returns the reflector opposite the master found by the same test, which can be
                // null, for example for eGSS where no remote reflector is built.
                if (Instance.m_localSiteReflector != null && ((CODUReflectionObj)Instance.m_localSiteReflector).MasterCommunityType == GlobalConsts.eCommunityType.eSNMPLocal)
                    return (CODUReflectionObj)Instance.m_remoteSiteReflector;
                if (Instance.m_remoteSiteReflector != null && ((CODUReflectionObj)Instance.m_remoteSiteReflector).MasterCommunityType == GlobalConsts.eCommunityType.eSNMPRemote)
                    return (CODUReflectionObj)Instance.m_localSiteReflector;
                return null;
            }
        }

        public static CFrequencyManager FrequencyManager
        {
            get { return Instance.m_frequencyManager; }
        }

        /// <summary>
        /// Reads the same flag as the IsInitialized instance property, but through Instance.
        /// </summary>
        public static bool Initialized
        {
            get { return Instance.m_isInitialized; }
        }

        public static ICommunicationAdapter BLCLAdapter
        {
            get { return Instance.m_adapter; }
        }

        public WmuxDALIntefaces.SiteSurveyor.ISiteSurveyor SiteSurveyor
        {
            get { throw new NotImplementedException(); }
        }

        /// <summary>
        /// The interface members from here down do nothing and return null or empty values unless
        /// they throw.
        /// </summary>
        public void ActivateDevice(IDevice device, string licenseKey, Action<AsyncResponceEventArgs<IActivationData>> callback)
        {
     
        }
    
        public void ActivateKeyFile(string path , Action<AsyncResponceEventArgs<IList<IActivationData>>> callback)
        {
         
        }   
        public IEnumerable<string> GetDevicesProperties(Predicate<IDevice> predicate, Func<IDevice, string> returnPropertyFunc)
        {
            return null;
        }

        public void GetBands(Action<AsyncResponceEventArgs<IList<IBand>>> resultCallback)
        {

        }

        public void UpdateBand(IBand selectedBand, Action<Boolean> resultCallback)
        {

        }

        public void ChangeBand(IBand selectedBand, Action<AsyncResponceEventArgs<IChangeBandResponse>> resultCallback)
        {
            
        }

        public void ResetDevice(IList<IDevice> devices, ResultCallback<IUIResponse> callback)
        {
          
        }

        public void FilterDevicesToReSyncAndReSyncThem(IEnumerable<IActivationData> listOfActivationDataFromSummary)
        {
            throw new NotImplementedException("Implemented in CDataLayerBase");
        }

        public List<Action> AfterResetActions
        {
            get { return null; }
        }

        public IConfigurationUploadProvider ConfigurationUploadProvider
        {
            get { return null; }
        }

        public void CollectFixDevicesSettings(Action<IFixDevices> callback)
        {
            throw new NotImplementedException();
        }

        #endregion

        #region IDisposable

        /// <summary>
        /// Objects are released in a fixed order, helper managers and product ids first and the
        /// link manager last, and each field is nulled after its Dispose call.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (m_instance != null && !m_instance.m_disposed)
                {
                    RemoveEvents();

                    // Cleared on this object rather than through m_instance.
                    m_adapter = null;

                    if (m_instance.m_frequencyManager != null)
                    {
                        m_instance.m_frequencyManager.Dispose();
                        m_instance.m_frequencyManager = null;
                    }

                    if (m_instance.m_limitedStateManager != null)
                    {
                        m_instance.m_limitedStateManager.Dispose();
                        m_instance.m_limitedStateManager = null;
                    }

                    if (m_instance.m_remoteProductId != null)
                    {
                        m_instance.m_remoteProductId.Dispose();
                        m_instance.m_remoteProductId = null;
                    }

                    if (m_instance.m_localProductId != null)
                    {
                        m_instance.m_localProductId.Dispose();
                        m_instance.m_localProductId = null;
                    }

                    if (m_instance.m_remoteSiteReflector != null)
                    {
                        m_instance.m_remoteSiteReflector.Dispose();
                        m_instance.m_remoteSiteReflector = null;
                    }

                    if (m_instance.m_localSiteReflector != null)
                    {
                        m_instance.m_localSiteReflector.Dispose();
                        m_instance.m_localSiteReflector = null;
                    }

                    if (m_instance.m_remoteMonitor != null)
                    {
                        m_instance.m_remoteMonitor.Dispose();
                        m_instance.m_remoteMonitor = null;
                    }

                    if (m_instance.m_localMonitor != null)
                    {
                        m_instance.m_localMonitor.Dispose();
                        m_instance.m_localMonitor = null;
                    }

                    if (m_instance.m_linkManager != null)
                    {
                        m_instance.m_linkManager.Dispose();
                        m_instance.m_linkManager = null;
                    }

                    // After this, any static accessor creates a new Link through Instance, which
                    // is uninitialized until Init runs again.
                    m_instance.m_disposed = true;
                    m_instance = null;
                }
            }
            catch(Exception e)
            {
                // If a release step throws, the remaining objects are not disposed; the instance
                // is still marked disposed and dropped, and the error is logged.
                Instance.m_disposed = true;
                m_instance = null;
                ErrorLogger.addToLog(e.StackTrace, e.Message);

            }
        }

        #endregion

        #region Private Methods

        private void AddEvents()
        {
        }

        private void Disconnect()
        {
            
            // OnDisconnected is raised synchronously on the calling thread after the flag is
            // cleared.
            IsConnected = false;
            InvokeOnDisconnected(new EventArgs());
        }

        private void RemoveEvents()
        {
        }

        public void Init (ICommunicationAdapter snmpAdapter)
        {
            // Only the caller that moves syncPoint from 0 to 1 runs the body; a concurrent caller
            // only writes a trace line and returns at once without waiting, so it may return
            // before the link is initialized.
            if ( Interlocked.CompareExchange(ref syncPoint, 1, 0) == 0 ) 
            {
                try
                {
                    // Set before the initialized check, so a repeat call after a successful Init
                    // still marks the link connected.
                    IsConnected = true;

                    // A later Init after a successful one changes nothing else until Dispose has
                    // cleared the singleton; this access to Instance also guarantees m_instance
                    // exists before the writes below.
                    if (Instance.m_isInitialized)
                    {
                        return;
                    }
                
                    // The user type is fetched once and passed to each product id's Init.
                    GlobalConsts.eUserType userMode = IoC.Get<IRuntimeSettings>().UserType;

                    CLimitedStatesManager limitedStateManager = null;
                    CProductID localProductId = null;
                    CProductID remoteProductId = null;
                    CDeviceManagerBase linkManager = null;
                    CDeviceReflection localReflector = null;
                    CDeviceReflection remoteReflector = null;
                    CMonitorReflectionObj localMonitor = null;
                    CMonitorReflectionObj remoteMonitor = null;
            
                    CFrequencyManager frequencyManager = null;

                    // The local objects receive isLocal and the remote ones its negation, so each
                    // reflector and monitor knows which site it represents.
                    bool isLocal = true;

                    // e2000FlexX and e1000 build full local and remote sets with the same
                    // structure; eGSS builds only a local product id, its manager and a local
                    // reflector; any other project type leaves everything null but still marks the
                    // link initialized.
                    if (snmpAdapter.ProjectType == GlobalConsts.eProjectType.e2000FlexX)
                    {
                        localProductId = new CProductID2000();
                        remoteProductId = new CProductID2000();

                        linkManager = new CODULinkManager2000(snmpAdapter, localProductId, remoteProductId);
                        localReflector = new CODUSiteReflection2000((CODUReflectionManager)linkManager,isLocal);
                        remoteReflector = new CODUSiteReflection2000((CODUReflectionManager)linkManager,!isLocal);
                        localMonitor = new CMonitorReflection2000((CODUReflectionManager)linkManager,isLocal);
                        remoteMonitor = new CMonitorReflection2000((CODUReflectionManager)linkManager, !isLocal);

                        // Product ids are initialized only after their reflectors exist, because
                        // each one is given its site reflector.
                        localProductId.Init((CODUReflectionObj)localReflector, userMode);
                        remoteProductId.Init((CODUReflectionObj)remoteReflector, userMode);

                        limitedStateManager = new CLimitedStatesManager(localProductId, remoteProductId);
                        frequencyManager = new CFrequencyManager((CODUReflectionObj)localReflector, localProductId, (CODUReflectionObj)remoteReflector, remoteProductId);
                    }
                    else if (snmpAdapter.ProjectType == GlobalConsts.eProjectType.e1000)
                    {
                        localProductId = new CProductID1000();
                        remoteProductId = new CProductID1000();

                        linkManager = new CODULinkManager1000(snmpAdapter, localProductId, remoteProductId);
                        localReflector = new CODUSiteReflection1000((CODUReflectionManager)linkManager,isLocal);
                        remoteReflector = new CODUSiteReflection1000((CODUReflectionManager)linkManager,!isLocal);
                        localMonitor = new CMonitorReflection1000((CODUReflectionManager)linkManager,isLocal);
                        remoteMonitor = new CMonitorReflection1000((CODUReflectionManager)linkManager, !isLocal);

                        localProductId.Init((CODUReflectionObj)localReflector, userMode);
                        remoteProductId.Init((CODUReflectionObj)remoteReflector, userMode);

                        limitedStateManager = new CLimitedStatesManager(localProductId, remoteProductId);
                        frequencyManager = new CFrequencyManager((CODUReflectionObj)localReflector, localProductId, (CODUReflectionObj)remoteReflector, remoteProductId);
                    }
                    else if (snmpAdapter.ProjectType == GlobalConsts.eProjectType.eGSS)
                    {
                        // No remote product id is created here, so RemoteProductId stays null for
                        // this project type.
                        localProductId = new CProductID1000();

                        linkManager = new CGSSManager(snmpAdapter);
                        localReflector = new CGSSReflection(linkManager);
                    }

                    m_instance.m_linkManager = linkManager;
                    m_instance.m_localSiteReflector = localReflector;
                    m_instance.m_remoteSiteReflector = remoteReflector;
                    m_instance.m_localMonitor = localMonitor;
                    m_instance.m_remoteMonitor = remoteMonitor;
                    m_instance.m_localProductId = localProductId;
                    m_instance.m_remoteProductId = remoteProductId;
                    m_instance.m_limitedStateManager = limitedStateManager;
                    m_instance.m_frequencyManager = frequencyManager;

                    m_instance.m_adapter = snmpAdapter;

                    // Only the two project types that build a frequency manager reach its Init.
                    if (frequencyManager != null)
                    {
                        frequencyManager.Init();
                    }

                    m_instance.m_linkType = snmpAdapter.ProjectType;
                    // Set only after all fields are stored; an exception before this point is
                    // logged, leaves the flag false, and a later Init can retry because syncPoint
                    // is reset in finally.
                    m_instance.m_isInitialized = true;
                    m_instance.m_disposed = false;

                   
                    System.Diagnostics.Trace.WriteLine("");
                    System.Diagnostics.Trace.WriteLine("[" + System.DateTime.Now.ToString() + "]->  Link was created !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!");
                    System.Diagnostics.Trace.WriteLine("");

                  
                    AddEvents();
                }
                catch (Exception e)
                {
                    ErrorLogger.addToLog(e.StackTrace, e.Message);
                }
                finally
                {
                    // Runs on every path, including the early return when already initialized, so
                    // the next Init call is never blocked.
                    syncPoint = 0;
                }
            }
            else 
            {
                System.Diagnostics.Trace.WriteLine("CreateLink() - Reentrancy occurred!!!");
            }
        }

        #endregion

        /// <summary>
        /// Check if the data layer is connected
        /// </summary>
        public bool IsConnected { get; private set; }

        /// <summary>
        /// OnDisconnected event
        /// </summary>
        public event EventHandler OnDisconnected;
        public event Action MonitorDataUpdated;

        /// <summary>
        /// Raise OnDisconnected
        /// </summary>
        /// <param name="e">Event arguments</param>
        public void InvokeOnDisconnected(EventArgs e)
        {
            // The null test avoids a NullReferenceException when no handler is subscribed.
            if (OnDisconnected != null)
            {
                OnDisconnected(this, e);
            }
        }

        /// <summary>
        /// Refresh the values in the device configuration screens and the display screen
        /// </summary>
        public void RefreshRuntimeSettings()
        {
        }

        /// <summary>
        /// The change band progress reporter object
        /// </summary>
        public IProgressReporter ChangeBandProgressReporter
        {
            get { return null; }
        }

        public string GetTrapLocation(string ipAddress, string ipv6Address)
        {
            return string.Empty;
        }

        /// <summary>
        /// The diagnostic manager object
        /// </summary>
        public IDiagnosticManager DiagnosticMngr { get; set; }

        public IWebUpdatesManager WebUpdatesMngr { get; set; }

        /// <summary>
        /// Get the monitor diagnostics data
        /// </summary>
        /// <param name="textDelimiter">what is the delimiter for shortest line</param>
        /// <param name="callback">a callback that gets the completion with error code and the log data</param>
        public void GetMonitorDiagnosticData(string textDelimiter, ResultCallback<string> callback)
        {
          
        }

        public void AddUpdatesToScheduler()
        {
           
        }

        public void AddWifiWarningToScheduler()
        {
           
        }

        /// <summary>
        /// reset the unit
        /// </summary>
        /// <param name="devices">the devices to reset</param>
        public void ResetDevice(IList<IDevice> devices)
        {
         
        }

        /// <summary>
        /// Gets the performance monitor manager
        /// </summary>
        /// <param name="device">The device to retrieve the informatio about</param>
        /// <returns>The performance monitor manager</returns>
        public IPerfMonitorManager GetPerfMonitorManager(IDevice device)
        {
            return null;
        }

        /// <summary>
        /// Gets the multi alerts data object
        /// </summary>
        /// <param name="deviceType">The device type</param>
        /// <returns>the multi alerts data object</returns>
        public IMultipleAlertsManager GetMultiAlertManager(string deviceType)
        {
            return null;
        }

        private void InitMonitorTimer()
        {
            if (_monitorTimer == null)
            {
                //the interval between snmp monitor udpdates is hardcorded
                _monitorTimer = new System.Timers.Timer(Convert.ToDouble(1000));
                _monitorTimer.Elapsed +=new System.Timers.ElapsedEventHandler(MonitorTimerOnElapsed);
            }
        }

        private void MonitorTimerOnElapsed(object sender, System.Timers.ElapsedEventArgs elapsedEventArgs)
        {
            // The tick does work only when a link manager exists and reports the link available.
            if (Link.LinkManager != null && Link.LinkManager.LinkAvailable)
            {
                SaveFile();
            }
        }

        private void SaveFile()
        {
        }

        public List<string> GetDevicesForSWU()
        {
            return null;
        }

        /// <summary>
        /// Disconnect the link
        /// </summary>
        public static void DisconnectLink()
        {
            // Static entry point; if no Link exists yet, Instance creates one just to run
            // Disconnect.
            Instance.Disconnect();
        }

        public void StartSurveyorMonitor(string path)
        {
        }

        public void StopSurveyorMonitor()
        {
            // The timer is disabled before the file is closed so no further tick reaches the
            // writer after it has closed.
            _monitorTimer.Enabled = false;
            _fileWriterSurveyorMonitor.CloseFile();
        }

        public void ChangeTarget(string newIpAddress)
        {
        }

        public void ResetAllowableChannels()
        {
        }

        public void ResetAllDevices()
        {
            throw new NotImplementedException();
        }

        public IMonitorFileHelper MonitorFileHelper
        {
            get { return null; }
        }

        public List<IDevice> DevicesWithAutoRealignmentEnabled()
        {
            throw new NotImplementedException();
        }

        public int GetRegisteredCpeIdFromName(string name)
        {
            throw new NotImplementedException();
        }

        public string GetRegisteredCpeNameFromId(int cpeId)
        {
            throw new NotImplementedException();
        }

        public List<string> GetHsusSyncEServiceNoSupport()
        {
            throw new System.NotImplementedException();
        }

        public List<string> GetHsus1588ServiceNoSupport()
        {
            throw new System.NotImplementedException();
        }

        public string MatchFreqIdToBandDescription(int freq, List<IBand> bandData, out string status)
        {
            throw new NotImplementedException();
        }

        public event Action<WmuxDALIntefaces.SiteSurveyor.ILocalDeviceMonitorData> MoitorDataUpdated;

        public WmuxDALIntefaces.AntennaAlignment.IAntennaAlignmentElement AntAlignmnetElement
        {
            get { return null; }
        }

        public void ClearAntAlignmnetElement()
        {
        }

        public void SetRemoteRequest(string serviceCommandStr, string toString, ResultCallback<IUIResponse> callback)
        {
            // Always throws, whatever the arguments.
            throw new System.InvalidOperationException("Current Data layer cannot perform remote requests");
        }

        public ILocalDevice LocalDevice
        {
            get { return null; }
        }

        public void PerformSitesurveyActivation(List<string> listofFtaDevices, Action<string> callBack)
        {
            // Completes at once by passing an empty string to the callback, if one is given.
            if (callBack != null)
            {
                callBack.Invoke(string.Empty);
            }
        }

        public bool IsAutoReAlignmentSupported(IDevice device)
        {
            return false;
        }

        public void CleanQueuedQueries(BLConsts.eMPBLInterrupts interrupt)
        {
            throw new System.NotImplementedException();
        }
    }
}
