/*
 * Abstract base for providers that manage the devices chosen for software upgrade or backup. It
 * holds the device collection, SNMP results keyed per device, and SNMP query definitions per query
 * stage. Its bindable flags raise change notifications, and two of them also raise completion
 * events when set to false. Subclasses add devices through the abstract AddDevicesForSwu
 * overloads; UpdateDevicesStatus then judges each device against a package's project type and
 * version. RemoveDevice, RemoveAllDevices and CleanUp tear that state down in reverse. Protected
 * helpers turn the stored queries into SNMP variable names and parse values back out of result
 * maps.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows.Threading;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;
using WmuxCommonCS;
using WmuxDALIntefaces;
using SNMP_VALUE_TYPE = WmuxCommonCS.GlobalConsts.eMibValueTypes; 
using SWU_STATUS = WmuxDALIntefaces.SwuStatus;
using static WmuxCommonCS.BLConsts;
using GlobalConsts = WmuxCommonCS.GlobalConsts;
using Caliburn.Micro;
using LogoFX.Core;

namespace WmuxDALCommon.SoftwareUpgrade
{
    /// <summary>
    /// Several virtual members throw or return null here, so a subclass must override whichever
    /// ones its flow calls.
    /// </summary>
    public abstract class SoftwareUpgradeProviderBase : LogoFX.Data.Model, ISoftwareUpgradeProvider
    {
        #region Event Definitions

        /// <summary>
        /// ValidateCorrectInput resets IsErrorOccured to false before raising this, so handlers
        /// always start from a cleared error flag.
        /// </summary>
        public event Action OnValidateRequested;
        public event Action OnCancelDelayedSwuRequest;

        /// <summary>
        /// These two are raised by FinishedPeriodicLoggingInit and FinishedDueToConnectivityProblem
        /// with the device passed through; with no subscribers those calls do nothing.
        /// </summary>
        public event Action<ISnmpBasedDeviceForSwu> OnFinishPeriodicLoggingInit;
        public event Action<ISnmpBasedDeviceForSwu> OnFinishedDueToConnectivityProblem;

        /// <summary>
        /// DevicesLoadingFinished is raised by the IsLoadingDevices setter and ProcessFinished by
        /// the IsSwuInProcess setter, each only when the value assigned is false.
        /// </summary>
        public event Action DevicesLoadingFinished;
        public event Action ProcessFinished;


        #endregion

        #region Members
        protected const String MAIN_DEVICE_ID = "0";
        /// <summary>
        /// Logged as a warning when RemoveDevice receives null, in place of throwing.
        /// </summary>
        private const string REMOVE_NULL_DEVICE_ERROR = "ERROR - SoftwareUpgradeProvider::RemoveDevice device is null";

        protected readonly object _lockObject = new Object();

        protected readonly object _resultLockObject = new Object();
        protected const GlobalConsts.eBusinessLogicTypes DATA_SINGLE_BL_TYPE = GlobalConsts.eBusinessLogicTypes.Data;
        protected bool _isAddDeviceEnabled;
        protected bool _isReadyForUpgrade;
        protected bool _isBusy;
        protected string _backupPath;
        protected string _swuPackagePath;
        private bool _isSwuInProcess;
        /// <summary>
        /// Reset to 0 by both RemoveAllDevices and CleanUp.
        /// </summary>
        protected int _devicesCounter;
        protected const GlobalConsts.eCommunityType LOCAL_COMMUNITY = GlobalConsts.eCommunityType.Local;
        protected const long SUPPORT_SNMP_BASIC = (long)GlobalConsts.eSupportSnmpOptions.Basic;
        private bool _isLoadingDevices;
        private bool _isLoadingPackage;
        protected IBLService _snmpService;
        /// <summary>
        /// Outer key is a device IP address, matching how RemoveDevice removes entries; inner maps
        /// are the keyString-to-SNMPVariable results read by the TryExtract helpers.
        /// </summary>
        protected Dictionary<string, Dictionary<string, SNMPVariable>> _resultsDictionary;
        /// <summary>
        /// Per query stage, a keyed set of MIB attributes that BuildVariablesList expands into SNMP
        /// variable names.
        /// </summary>
        protected Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> _queries;
        protected SwuResetOption _resetOption;
        private bool m_isBackupRequired;
        private bool _isDelayedSwuEnabled;
        private bool _delayedSwuInProcess;
        private bool _isAfterSwu;
        
        private bool _delayedSwuInWaitAllDevicesUpTimeMoreThan3Minutes = false;

        
        #endregion

        #region Constructor

        /// <summary>
        /// Every collection is created here, so the results, queries, device list and bases list
        /// start empty rather than null.
        /// </summary>
        protected SoftwareUpgradeProviderBase(IBLService snmpService)
        {
            _snmpService = snmpService;
            _resultsDictionary = new Dictionary<string, Dictionary<string, SNMPVariable>>();
            _queries = new Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>>();
            DevicesForSwu = new ObservableCollection<IDeviceForSwu>();
            BasesList = new List<IDeviceForSwu>();
            IsUlcDeviceExist = false;

        }

        #endregion

        #region Properties

        public ObservableCollection<IDeviceForSwu> DevicesForSwu { get; protected set; }
        public List<IDeviceForSwu> BasesList { get; protected set; }

        public bool IsCompactMode { get; set; }

        public bool IsIndirectMode
        {
            get
            {
                // Settings are read from IoC on each access, so a change takes effect at once; for
                // example, BackupAndRestore mode with IndirectSoftwareUpgrade true but
                // IndirectBackup false yields false, and any other mode yields false.
                return (ProviderMode == GlobalConsts.SwuProviderMode.SoftwareUpgrade && IoC.Get<ISwuSettings>().IndirectSoftwareUpgrade)
                       || (GlobalConsts.SwuProviderMode.BackupAndRestore == ProviderMode && IoC.Get<ISwuSettings>().IndirectBackup);
            }
        }

        public bool IsIndirectSnmpRadius
        {
            get { return IoC.Get<ISwuSettings>().IsIndirectForSnmpRadius; }
        }

        public bool IsAddDeviceEnabled
        {
            get { return _isAddDeviceEnabled; }
            set
            {
                _isAddDeviceEnabled = value;
                NotifyOfPropertyChange(() => IsAddDeviceEnabled);
            }
        }

        public bool IsAfterSwu
        {
            get { return _isAfterSwu; }
            set
            {
                _isAfterSwu = value;
                NotifyOfPropertyChange(() => IsAfterSwu);
            }
        }

        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }
        public bool IsLoadingPackage
        {
            get { return _isLoadingPackage; }
            set
            {
                _isLoadingPackage = value;
                NotifyOfPropertyChange(() => IsLoadingPackage);
            }
        }


        public bool IsLoadingDevices
        {
            get { return _isLoadingDevices; }
            set
            {
                _isLoadingDevices = value;
                NotifyOfPropertyChange(() => IsLoadingDevices);

                // The event follows the notification and fires on every assignment of false, even
                // when the flag was already false.
                if ((!_isLoadingDevices) && (DevicesLoadingFinished != null))
                {
                    DevicesLoadingFinished();
                }
            }
        }

        public string BackupPath
        {
            get { return _backupPath; }
            set
            {
                _backupPath = value;
                NotifyOfPropertyChange(() => BackupPath);
            }
        }

        public string SwuPackagePath
        {
            get { return _swuPackagePath; }
            set
            {
                _swuPackagePath = value;
                NotifyOfPropertyChange(() => SwuPackagePath);
            }
        }

        public SwuResetOption ResetOption
        {
            get { return _resetOption; }
            set
            {
                // NotSet is silently ignored, so the option keeps its last real value; CleanUp
                // therefore resets to Default rather than NotSet.
                if (value == SwuResetOption.NotSet) return;

                _resetOption = value;
                NotifyOfPropertyChange(() => ResetOption);
            }
        }

        public bool IsReadyForUpgrade
        {
            get { return _isReadyForUpgrade; }
            set
            {
                _isReadyForUpgrade = value;
                NotifyOfPropertyChange(() => IsReadyForUpgrade);
            }
        }

        public bool IsSwuInProcess
        {
            get { return _isSwuInProcess; }
            set
            {
                // The user type is restored before notifying and before ProcessFinished, so
                // handlers already see the pre-upgrade user type; setting true leaves UserType
                // unchanged.
                if (!value)
                    IoC.Get<ISwuSettings>().UserType = IoC.Get<ISwuSettings>().UserTypePriorSwu;

                _isSwuInProcess = value;
                NotifyOfPropertyChange(() => IsSwuInProcess);

                if ((!_isSwuInProcess) && (ProcessFinished != null))
                {
                    ProcessFinished();
                }

            }
        }

        public bool DelayedSwuInWaitAllDevicesUpTimeMoreThan3Minutes           
        {
            get { return _delayedSwuInWaitAllDevicesUpTimeMoreThan3Minutes; }
            set
            {
                _delayedSwuInWaitAllDevicesUpTimeMoreThan3Minutes = value;
                NotifyOfPropertyChange(() => DelayedSwuInWaitAllDevicesUpTimeMoreThan3Minutes);
            }
        }

        public string BusyText
        {
            get
            {
                // Loading messages take priority: while devices or a package load, the uptime-wait
                // text is not shown even if that flag is set.
                if (IsLoadingDevices || IsLoadingPackage)
                {
                    return "Processing data...";
                }

                if (DelayedSwuInWaitAllDevicesUpTimeMoreThan3Minutes)
                {
                    return GlobalResource.CheckDevicesUpTimeMoreThan3Minutes;
                }

                return string.Empty;
            }
            // The assigned value is discarded; assigning anything only raises the notification so
            // bound views re-read the computed getter.
            set
            {
                
                NotifyOfPropertyChange(() => BusyText);
            }
            
        }



        public bool IsBackupRequired
        {
            get { return m_isBackupRequired; }
            set
            {
                m_isBackupRequired = value;
                NotifyOfPropertyChange(() => IsBackupRequired);
            }
        }

        public bool IsErrorOccured { get; set; }
        public GlobalConsts.SwuProviderMode ProviderMode { get; set; }

        public bool IsDelayedSwuChosen
        {
            get { return _isDelayedSwuEnabled; }
            set
            {
                _isDelayedSwuEnabled = value;
                NotifyOfPropertyChange(() => IsDelayedSwuChosen);
            }
        }

        public bool DelayedSwuInProcess
        {
            get { return _delayedSwuInProcess; }
            set
            {
                _delayedSwuInProcess = value;
                NotifyOfPropertyChange(() => DelayedSwuInProcess);
            }
        }


        #endregion

        #region Methods

        /// <summary>
        /// Forwards to OnCancelDelayedSwuRequest; it does nothing when no one subscribes.
        /// </summary>
        public void CancelDelayedSwuRequest()
        {
            if (OnCancelDelayedSwuRequest != null)
            {
                OnCancelDelayedSwuRequest();
            }
        }

        /// <summary>
        /// KPI initialisation is unsupported for every provider built on this base, since this
        /// member is not virtual.
        /// </summary>
        public void InitDevicesForKpi(ApiParams apiParams)
        {
            throw new NotSupportedException();
        }

        public abstract bool AddDevicesForSwu(String ipAddress, String community, String snmpUserName, String snmpPassword,
                                              GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privMode,
                                              GlobalConsts.SnmpMode snmpMode = GlobalConsts.SnmpMode.None);

        public abstract bool AddDevicesForSwu(Dictionary<string, IpCommunityPair>  dict);

        public int TimeForDelay { get; set; }

        public bool IsUlcDeviceExist { get; set; }
       
        public bool ContainsReadonlyDevices()
        {
            // Devices whose set mode is Unknown are excluded even when BLMethods.IsSetModeReadonly
            // would count them.
            return DevicesForSwu.Any(device => BLMethods.IsSetModeReadonly(device.OduSetMode) && device.OduSetMode != GlobalConsts.eOduSetModes.Unknown);
        }

        /// <summary>
        /// These default implementations throw, so only subclasses that override them may have them
        /// called.
        /// </summary>
        public virtual void InitDevicesForPeriodicLogging(ApiParams apiParams)
        {
            throw new NotSupportedException();
        }


        public virtual void InitDevicesForSwu()
        {
            throw new InvalidOperationException("Method should not be called from current implementation");
        }

        public virtual void InitDevicesForSwu(List<IpCommunityPair> initials)
        {
            throw new InvalidOperationException("Method should not be called from current implementation");
        }

        /// <summary>
        /// Removes the device's results entry and list entry, recomputes IsUlcDeviceExist over the
        /// remaining devices, then disposes the device; null is logged and ignored.
        /// </summary>
        public void RemoveDevice(IDeviceForSwu device)
        {
            if (device == null)
            {
                ErrorLogger.addToLog(REMOVE_NULL_DEVICE_ERROR, string.Empty, LogLevel.Warning);
                return;
            }

            // Runs only when runtime settings exist, SNMP RADIUS authentication is required, the
            // device's OriginalIp differs from the runtime IpAddress, and the device is addressed
            // directly (IpAddress equals OriginalIp). It then removes every other device reached
            // through this IP, meaning same IpAddress but a different OriginalIp. The ToList
            // snapshot is needed because those devices are removed from DevicesForSwu inside the
            // loop, and enumerating a collection while changing it throws.
            if (IoC.Get<IRuntimeSettings>() != null)
                if (device.OriginalIp != IoC.Get<IRuntimeSettings>().IpAddress && IoC.Get<IRuntimeSettings>().IsSnmpRadiusAuthenticationRequired && device.IpAddress == device.OriginalIp)
                {
                    // If bts was deleted but this BTS is selected as Source Bts for agent, 
                    // we need also to delete agent.
                   foreach (var swuDevice in DevicesForSwu.Where(item => item.IpAddress == device.IpAddress && item.OriginalIp != device.IpAddress).ToList())
                    {
                        if(_resultsDictionary.ContainsKey(swuDevice.IpAddress))
                        {
                            _resultsDictionary.Remove(swuDevice.IpAddress);
                        }

                        if (DevicesForSwu.Contains(swuDevice))
                        {
                            DevicesForSwu.Remove(swuDevice);
                        }

                        swuDevice.Dispose();
                    }
                  
                }

            // Results are keyed by the current IpAddress, so the entry is dropped before the
            // device leaves the list.
            if (_resultsDictionary.ContainsKey(device.IpAddress))
            {
                _resultsDictionary.Remove(device.IpAddress);
            }

            if (DevicesForSwu.Contains(device))
            {
                DevicesForSwu.Remove(device);
            }

            // The flag is rebuilt from scratch because the removed device may have been the only
            // ULC one; an empty list leaves it false.
            IsUlcDeviceExist = false;
            DevicesForSwu.ForEach((item) =>
                                      {
                                          if (item.ProjectType == GlobalConsts.eProjectType.DuoULC_Bts ||
                                              item.ProjectType == GlobalConsts.eProjectType.Ulc_Bts)
                                              IsUlcDeviceExist = true;
                                      });

            // Dispose comes last, after the device is out of the collection and the results map.
            device.Dispose();
        }

        public void RemoveAllDevices()
        {
            _devicesCounter = 0;
            // Iterates over an array copy because RemoveDevice removes items from DevicesForSwu,
            // which would break enumeration of the live collection.
            IDeviceForSwu[] items = new IDeviceForSwu[DevicesForSwu.Count];
            DevicesForSwu.CopyTo(items, 0);
            items.ForEach(RemoveDevice);
            IsUlcDeviceExist = false;
        }

        /// <summary>
        /// Returns false when the package falls in one of two version bands and the device is not a
        /// Duo device or its AgentVersion is outside the band's allowed range; otherwise true. For
        /// example, a Duo device with AgentVersion 3200 fails the 4.9.34 band but passes the
        /// 4.5.32-and-up band.
        /// </summary>
        public bool IsDuoUpgradeValid(ISnmpBasedDeviceForSwu device, VersionNumber packageVersion)
        {
                      // The first flag allows exactly 3182 or 3305 and above. The second reduces
                      // to 3181 and above, since 3182 is already in that range.
                      bool deviceCanBeUpgradedDuo3182 = (device.AgentVersion == 3182) || (device.AgentVersion >= 3305);                       
                      bool deviceCanBeUpgradedDuo4h5 = (device.AgentVersion == 3182) || (device.AgentVersion >= 3181);

                      var cantUpgradeToDuoPackage493x = new VersionNumber(4, 9, 34, 0);

                      var cantUpgradeToDuoPackage453x = new VersionNumber(4, 5, 32, 0);
            
                      bool isPackage493x = BLMethods.VersionEqualNoBuildNumber(packageVersion, cantUpgradeToDuoPackage493x);
            
                      bool isPackage453xAndUp = BLMethods.VersionThirdNumberIsGreaterOrEqual(packageVersion, cantUpgradeToDuoPackage453x);

                      
                      // A package in either band rejects any device that is not a Duo device,
                      // whatever its agent version.
                      if (isPackage493x || isPackage453xAndUp)
                      {
                          if (!device.IsDuoDevice)                                                       
                              return false;                          
                      }

                      // Example: a Duo device with AgentVersion 3300 and a package matching 4.9.34
                      // fails here, since 3300 is neither 3182 nor at least 3305.
                      if ((isPackage493x && (!deviceCanBeUpgradedDuo3182)) ||
                          (isPackage453xAndUp && (!deviceCanBeUpgradedDuo4h5)))
                          {
                              return false;
                          }

                      return true;
        }

        /// <summary>
        /// Does nothing for a NotKnown package. Otherwise it marks the provider ready and lets each
        /// device set its own status. Later checks may then overwrite that status with ULC or Duo
        /// incompatibility.
        /// </summary>
        public void UpdateDevicesStatus(GlobalConsts.eProjectType packageProjectType, bool gen4CompatbilityValidation, bool isUlcPackageExist,bool isUlcDuoPackageExist, VersionNumber packageVersion)
        {
            if (packageProjectType == GlobalConsts.eProjectType.NotKnown)
                return;

            UpdateProviderStatus(packageProjectType);
            // Every device in DevicesForSwu must implement ISnmpBasedDeviceForSwu. The cast for
            // IsDuoUpgradeValid is unconditional, so any other device makes this throw
            // InvalidCastException.
            DevicesForSwu.ForEach(
                    delegate(IDeviceForSwu device)
                        {
                        // This runs first so that the checks below can override the status the
                        // device computed for itself.
                        device.UpdateStatus(packageProjectType);

                        if (gen4CompatbilityValidation)
                        {
                            ((ISnmpBasedDeviceForSwu)device).UpdateGen4UpgradeCompStatus();
                        }
                            
                        if (!isUlcPackageExist)
                        {
                            ((ISnmpBasedDeviceForSwu)device).UpdateUlcPackageStatus(SwuStatus.UlcSwuNotSupportedInPackage);
                        }

                        // Applied after UpdateStatus, so a Valid device becomes
                        // CantUpgradeToDuoRelease when the version bands reject it.
                        if (!IsDuoUpgradeValid((ISnmpBasedDeviceForSwu)device, packageVersion))
                        {
                            device.Status = SwuStatus.CantUpgradeToDuoRelease;
                        }
                                               

                        if (((ISnmpBasedDeviceForSwu)device).IsDuoDevice)
                        {
                            // A Duo device with AgentVersion 3305 or higher is blocked when the
                            // package has no ULC Duo part, even if IsDuoUpgradeValid passed.
                            bool agentVersionIs3305Or3503Supported = ((ISnmpBasedDeviceForSwu)device).AgentVersion >= 3305;

                            if (agentVersionIs3305Or3503Supported && (!isUlcDuoPackageExist))
                                device.Status = SwuStatus.CantUpgradeToDuoRelease;
                        }
                    }
                    );
        }

        /// <summary>
        /// Overwrites the file with one line per device, each taken from that device's ToString, so
        /// an empty list leaves an empty file. Any exception, including one from opening the file,
        /// is logged and reported as false.
        /// </summary>
        public bool SaveDeviceConfiguration(string fileName)
        {

            try
            {
                using (StreamWriter sw = new StreamWriter(fileName, false))
                {

                    foreach (var item in this.DevicesForSwu)
                    {
                        // For all device types
                        var st = item.ToString();
                        sw.WriteLine(st);

                    }
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Called only from UpdateDevicesStatus after its NotKnown check, so the value set there is
        /// true. The setter is passed to Dispatch.OnUiThread so the bound property changes on that
        /// thread.
        /// </summary>
        private void UpdateProviderStatus(GlobalConsts.eProjectType packageProjectType)
        {
            bool readyForUpgrade = (packageProjectType != GlobalConsts.eProjectType.NotKnown);
            Dispatch.OnUiThread(() =>
            {
                IsReadyForUpgrade = readyForUpgrade;
            });
        }

        /// <summary>
        /// Clears the results and queries before removing devices, so the removal loop finds no
        /// results entries left to delete.
        /// </summary>
        public void CleanUp()
        {
            IsAddDeviceEnabled = false;
            IsBackupRequired = false;
            _devicesCounter = 0;
            _resultsDictionary.Clear();
            _queries.Clear();
            // Default is used because the ResetOption setter ignores NotSet.
            ResetOption = SwuResetOption.Default;
            RemoveAllDevices();
        }

        public void ValidateCorrectInput()
        {
            IsErrorOccured = false;
            if (OnValidateRequested != null)
            {
                OnValidateRequested();
            }
        }


        public void FinishedPeriodicLoggingInit(ISnmpBasedDeviceForSwu device)
        {
            if (OnFinishPeriodicLoggingInit != null)
            {
                OnFinishPeriodicLoggingInit(device);
            }

        }

        public void FinishedDueToConnectivityProblem(ISnmpBasedDeviceForSwu device)
        {
            if (OnFinishedDueToConnectivityProblem != null)             
                OnFinishedDueToConnectivityProblem(device);
        }

        public virtual IDeviceForSwu CreateDeviceForSwu(string ipAddress, string community, string snmpUserName, string snmpPassword, GlobalConsts.SnmpMode snmpMode, string sessionId, GlobalConsts.eCommunityType communityType, bool swCapabilityEnabled, GlobalConsts.eProjectType projectType = GlobalConsts.eProjectType.NotKnown, GlobalConsts.AuthenticationMode authMode = GlobalConsts.AuthenticationMode.sha, GlobalConsts.SnmpV3PrivacyMode privacyMode = GlobalConsts.SnmpV3PrivacyMode.aes)
        {
            return null;
        }

        protected IDeviceForSwu CreateDefaultDeviceForSwu(string ipAddress, string community, string snmpUserName,string snmpPassword,
                                                                             string sessionId, GlobalConsts.eCommunityType communityType,string originalIp,string originalComunity,string siteName)
        {
            GlobalMethods.Log("Indirect - Device " + ipAddress + "_" + sessionId + " was create as SwuDeviceDefault", false);
            return new SwuDeviceDefault(ipAddress, community, snmpUserName, snmpPassword,
                                                                              sessionId, communityType)
            {
                OriginalIp = originalIp,
                OriginalCommunity = originalComunity,
                SiteName = siteName
            };
        }

        /// <summary>
        /// Returns an empty list when no queries are stored or the stage is unknown, and logs
        /// either case. If an exception occurs partway, it is logged and the names gathered so far
        /// are returned.
        /// </summary>
        protected List<string> BuildVariablesList(GlobalConsts.eQueryStages queryStage)
        {
            List<string> variablesList = new List<string>();
            try
            {
                CMibAttribute mibAttribute = null;
                if ((null == _queries) || (0 == _queries.Count))
                {
                    ErrorLogger.addToLog("Queries are empty", queryStage.ToString(), LogLevel.Warning);
                    return variablesList;
                }

                Dictionary<string, CMibAttribute> queryToBuild;
                if (_queries.ContainsKey(queryStage))
                {
                    queryToBuild = _queries[queryStage];
                }
                else
                {
                    ErrorLogger.addToLog(String.Format("Not recognized query {0} requested", queryStage), queryStage.ToString(),
                                         LogLevel.Error);

                    return variablesList;
                }


                foreach (string key in queryToBuild.Keys)
                {
                    mibAttribute = queryToBuild[key];
                    // Only attributes that are both Supported and Activated contribute. Each adds
                    // one name per index; for example, three indices give up to three names.
                    if ((mibAttribute.Supported) && (mibAttribute.Activated))
                    {

                        for (int i = 0; i <= mibAttribute.Indices.Count - 1; i++)
                        {
                            string attributeMibString = BLMethods.GetAttribute(mibAttribute.Name, mibAttribute.Indices[i]);
                            // Null or empty names from BLMethods.GetAttribute are skipped rather
                            // than sent.
                            if (!string.IsNullOrEmpty(attributeMibString))
                            {
                                variablesList.Add(attributeMibString);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return variablesList;
        }

        /// <summary>
        /// A missing key returns false with outVal 0 and logs nothing. A present but non-integer
        /// value logs a warning and also returns false.
        /// </summary>
        protected bool TryExtractIntVal(IDictionary<string, SNMPVariable> results, string keyString, out int outVal, string errMsg = null)
        {
            outVal = 0;
            if (results.ContainsKey(keyString))
            {
                int temp = 0;
                if (int.TryParse(results[keyString].Value, out temp))
                {
                    outVal = temp;
                    return true;
                }

                // The ?? binds more loosely than +, so a null errMsg logs keyString followed by
                // the suffix text.
                ErrorLogger.addToLog(errMsg ?? keyString + " Parsing failed\n", Name, LogLevel.Warning);
            }
            return false;
        }

        /// <summary>
        /// A null or empty value counts as a failure and leaves outVal as an empty string. Only a
        /// present key produces a log entry.
        /// </summary>
        protected bool TryExtractStringVal(IDictionary<string, SNMPVariable> results, string keyString, out string outVal, string errMsg = null)
        {
            outVal = string.Empty;
            if (results.ContainsKey(keyString))
            {
                if (!String.IsNullOrEmpty(results[keyString].Value))
                {
                    outVal = results[keyString].Value;
                    return true;
                }
                ErrorLogger.addToLog(errMsg ?? keyString + " String value is Null or Empty/n", Name, LogLevel.Warning);
            }
            return false;
        }

        /// <summary>
        /// Same pattern with uint: negative or non-numeric text fails with outVal 0, and the logged
        /// default text speaks of null or empty values.
        /// </summary>
        protected bool TryExtractUnsignIntVal(IDictionary<string, SNMPVariable> results, string keyString, out uint outVal, string errMsg = null)
        {
            outVal = 0;
            if (results.ContainsKey(keyString))
            {
                uint temp = 0;
                if (uint.TryParse(results[keyString].Value, out temp))
                {
                    outVal = temp;
                    return true;
                }
                ErrorLogger.addToLog(errMsg ?? keyString + " String value is Null or Empty/n", Name, LogLevel.Warning);
            }
            return false;
        }
        #endregion

        #region IDisposable

        public void Dispose()
        {
        }

        #endregion


    }
}
