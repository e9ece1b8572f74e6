/*
 * Holds the application's user settings as a data-contract object, exposes them through
 * change-notifying properties and tracks unsaved edits. Community strings and SNMP passwords live
 * in plain fields at run time, and only their CAESCrypto-encrypted copies are serialized.
 * OnSerializing fills the encrypted fields. OnDeserialized decrypts them and fills defaults for
 * anything missing, because the serializer doesn't run the constructor. Edits follow
 * IEditableObject: BeginEdit pushes a Clone snapshot and the current IsDirty flag, every
 * PropertyChanged recomputes IsDirty against that snapshot by member comparison, and CancelEdit
 * restores values through UpdateFrom. UpdateFromInfoFile reads ProjectType and SubProjectType, so
 * it needs them set before it derives FamilyName and the other info-file and registry values.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows;
using System.Windows.Media;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxDALImpl.Classes.Helpers;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using ColumnNames = WmuxCommonCS.GlobalConsts.ColumnNames;
using MapProviderType = WmuxDALIntefaces.MapProviderType;
using Str = WmuxCommonCS.GlobalResource;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// The KnownType entries let the serializer read and write the concrete classes stored behind
    /// interface-typed or polymorphic members, such as IGeoInformation, IMapBackgroundProvider and
    /// the trap colour list.
    /// </summary>
    [DataContract]
    [KnownType(typeof(TrapSeverityColor))]
    [KnownType(typeof(GeoInformation))]
    [KnownType(typeof(MapBackgroundProvider))]
    [KnownType(typeof(MonitorFileColumn))]
    public class RuntimeSettings : LogoFX.Data.Model, IRuntimeSettings
    {
        #region [ Constants ]
        /// <summary>
        /// Default pin assigned by the constructor, and by OnDeserialized whenever the stored pin
        /// is null or empty.
        /// </summary>
        private const string FTA_DEFAULT_PIN_CODE = "123456";

        /// <summary>
        /// Initial SwuLimitDevices for a new instance; UpdateFromInfoFile replaces it with the
        /// registry value.
        /// </summary>
        private const int SWU_LIMIT_DEVICES = 10;

        /// <summary>
        /// Seconds; the constructor multiplies by 1000, so CheckSecurityInterval holds 30000 until
        /// UpdateFromInfoFile reloads it from the registry with the same conversion.
        /// </summary>
        private const int CHECK_SECURITY_INTERVAL = 30; // [sec] = 1/2 min...

        private const int DELAY_BEFORE_SWU_BACK_RESTORE = 180000; // 3 min;

        /// <summary>
        /// Fallback for Timeout, applied only by OnDeserialized when the stored value is 0.
        /// </summary>
        private const int DEFAULT_TIMEOUT = 2000;
        #endregion

        #region [ Private fields ]
        /// <summary>
        /// Nullable so that "never stored" differs from false; UpdateFromInfoFile fills it from the
        /// registry only while it has no value.
        /// </summary>
        [DataMember(Name = "CheckUpdates")]
        private bool? m_checkUpdates;

        /// <summary>
        /// The Name strings, not the field names, are what stored settings contain, so changing one
        /// makes existing files lose that value on load.
        /// </summary>
        [DataMember(Name = "EnableRssBalanceMobility")]
        private bool? m_enableRssBalanceIndication;

        [DataMember(Name = "DianosticsFile")]
        private string m_diagnosticsFilePath;

        /// <summary>
        /// Not serialized; UpdateFromInfoFile chooses it from ProjectType, SubProjectType and the
        /// product id.
        /// </summary>
        private string m_familyName;

        [DataMember(Name = "Ip")]
        private string m_ipAddress;

        [DataMember(Name = "LogFile")]
        private string m_logFilePath;

        /// <summary>
        /// LogToFile, MonitorToFile and UtilizationToFile are not data members, so they start false
        /// on every load.
        /// </summary>
        private bool m_logToFile;

        private int m_loggerBackColorSer;

        [DataMember(Name = "LoggerBackColor")]
        private Color m_loggerBackColor;

        [DataMember(Name = "MonitorFile")]
        private string m_monitorFilePath;

        [DataMember(Name = "MonitorInterval")]
        private int m_monitorInterval;

        [DataMember(Name = "UtilizationFile")]
        private string m_utilizationFilePath;

        [DataMember(Name = "SpectrumScanInputFolderPath")]
        private string m_inputFolderPath;

        /// <summary>
        /// Field initializers run only for constructed instances. DataContractSerializer runs
        /// neither initializers nor constructors on load, so a file without this member reads it as
        /// false.
        /// </summary>
        [DataMember(Name = "RateUnitsInMbps")]
        private bool m_rateUnitsIsMbps = true;

        /// <summary>
        /// The same applies to both IP display enums; OnDeserialized maps a NoIPv6 value of either
        /// one to these defaults.
        /// </summary>
        [DataMember(Name = "PreferredIpDisplay")]
        private GlobalConsts.PreferredIpDisplay _preferredIpDisplay = GlobalConsts.PreferredIpDisplay.ShortIPv6;

        [DataMember(Name = "IPv6AddressFormat")]
        private GlobalConsts.IPv6AddressFormat _ipv6AddressFormat = GlobalConsts.IPv6AddressFormat.FullIPv6;

        private bool m_monitorToFile;
        private bool m_utilizationToFile;

        /// <summary>
        /// Encrypted copy written by OnSerializing; the plain m_readOnlyCommunity below is not
        /// serialized and is rebuilt by OnDeserialized.
        /// </summary>
        [DataMember(Name = "ReadOnlyCommunity")]
        private string m_readOnlyCommunitySer;

        private string m_readOnlyCommunity;

        [DataMember(Name = "ReadWriteCommunity")]
        private string m_readWriteCommunitySer;

        private string m_readWriteCommunity;

        [DataMember(Name = "SnmpUserName")]
        private string _snmpUserName;

        /// <summary>
        /// Same pattern for the SNMP passwords: _snmpPassword and _snmpPasswordStored hold plain
        /// text only in memory, while the Ser fields are what gets stored.
        /// </summary>
        [DataMember(Name = "SnmpPassword")]
        private string _snmpPasswordSer;

        private string _snmpPassword;

        private string _snmpPasswordStored;

        [DataMember(Name = "Timeout")]
        private int m_timeout;

        [DataMember(Name = "GeoInformationDataStorage")]
        private Dictionary<string, Dictionary<GeoInformationStorageKey, IGeoInformation>> _geoInformationDataStorage;

        [DataMember(Name = "SwuConfigFolder")]
        private string m_swuConfigFolder;

        [DataMember(Name = "IsRssExtended")]
        private bool m_enableRssExtendedView;

        [DataMember(Name = "FTA_ProjectId")]
        private int _ftaProjectId;

        [DataMember(Name = "FTA_ProjectName")]
        private string _ftaProjectName;

        [DataMember(Name = "FTA_ProjectNames")]
        private Dictionary<string, string> _ftaProjectNames;

        [DataMember(Name = "FTA_MeasuringPoints")]
        private MeasuringPoints _ftaMeasuringPoints;

        [DataMember(Name = "FTA_PinCode")]
        private string _ftaPinCode;

        [DataMember(Name = "IsTxRxExtendedModeEnabled")]
        private bool _isTxRxExtendedModeEnabled;

        [DataMember(Name = "FtpFileTransferring")]
        private bool? m_ftpFileTransferring;

        /// <summary>
        /// The stored user name is serialized as plain text, unlike the stored password, which goes
        /// through _snmpPasswordStoredSer.
        /// </summary>
        [DataMember(Name = "SnmpUserNameStored")]
        private string _snmpUserNameStored;

        [DataMember(Name = "SnmpPasswordStored")]
        private string _snmpPasswordStoredSer;

        [DataMember(Name = "TrapColors")]
        private List<TrapSeverityColor> m_trapColors;

        [DataMember(Name = "TrapCommunity")]
        private string m_trapCommunity;

        [DataMember(Name = "MonitorFilePeriod")]
        private int m_monitorFilePeriod;

        [DataMember(Name = "ProxyIp")]
        private string m_proxyIpAddress;

        [DataMember(Name = "RecentIps")]
        private IList<string> m_recentIpAddresses;

        /// <summary>
        /// Unknown is replaced with Advanced on load.
        /// </summary>
        [DataMember(Name = "UserType")]
        private GlobalConsts.eUserType m_userType;

        private GlobalConsts.eUserType m_userTypePriorSwu;

        /// <summary>
        /// A missing or Unknown value becomes V1 on load, while a new instance starts at V3.
        /// </summary>
        [DataMember(Name = "LoginSnmpVersion")]
        private GlobalConsts.SnmpMode m_loginSnmpVersion;

        [DataMember(Name = "SwuSnmpVersion")]
        private GlobalConsts.SnmpMode m_swuSnmpVersion;

        [DataMember(Name = "IndirectSoftwareUpgrade")]
        private bool m_indirectSoftwareUpgrade;

        [DataMember(Name = "IndirectBackup")]
        private bool m_indirectBackup;

        [DataMember(Name = "IsWithProxy")]
        private bool m_withProxy;

        /// <summary>
        /// May be null after loading a file without it; SavedMessages creates the dictionary on
        /// first read.
        /// </summary>
        [DataMember(Name = "SavedMessages")]
        private Dictionary<GlobalConsts.eSavedMessages, MessageBoxResult> _savedMessages;

        private GlobalConsts.eProjectType m_projectType;

        private GlobalConsts.SubProjectTypes m_subProjectType;

        [DataMember(Name = "Language")]
        private string m_language;

        [DataMember(Name = "SpectrumCharts")]
        private Dictionary<string, List<BLConsts.SpectrumChartsStorage>> _spectrumCharts;

        [DataMember(Name = "SpectrumGlobalData")]
        private SpectrumGlobalStorage _spectrumGlobalData;

        /// <summary>
        /// Parallel stacks: each BeginEdit pushes one entry onto both, and EndEdit or CancelEdit
        /// pops one from both, so their counts stay equal.
        /// </summary>
        private Stack<bool> _dirtyStack;

        /// <summary>
        /// Snapshots are Clone results, so they carry only the members Clone copies.
        /// </summary>
        private Stack<RuntimeSettings> _versionStack;

        [DataMember(Name = "MapBackgroundStorage")]
        private IMapBackgroundProvider _mapBackgroundProvider;

        [DataMember(Name = "ConfigurationFilePath")]
        private string _configurationFilePath;

        [DataMember(Name = "SwuPackagePath")]
        private string _swuPackagePath;

        [DataMember(Name = "SwuBackupFolderPath")]
        private string _swuBackupFolderPath;

        [DataMember(Name = "CpeCardViews")]
        private CpeCardViews _cpeViewMode;

        private GlobalConsts.eConnectionTypes m_connectionType;

        [DataMember(Name = "TrapUser")]
        private string _trapUser;

        [DataMember(Name = "TrapPassword")]
        private string _trapPassword;

        [DataMember(Name = "BulkBakupFolder")]
        private string _bulkBakupFolder;

        private SFamilyNames m_familyNames;

        /// <summary>
        /// The grid column dictionaries are created on first access by their properties.
        /// </summary>
        [DataMember(Name = "GridColumns")]
        private Dictionary<string, IGridColumn> _gridColumns;

        [DataMember(Name = "SectorMonitorHeaders")]
        private Dictionary<ColumnNames, IGridColumn> _sectorMonitorHeaders;

        [DataMember(Name = "LinkMonitorHeaders")]
        private Dictionary<ColumnNames, IGridColumn> _linkMonitorHeaders;

        [DataMember(Name = "SyncMonitorHeaders")]
        private Dictionary<ColumnNames, IGridColumn> _syncMonitorHeaders;

        [DataMember(Name = "IsUnicodeEnabled")]
        private bool _enableUnicode;

        [DataMember(Name = "PrivacyMode")]
        private GlobalConsts.SnmpV3PrivacyMode _privacyMode;

        [DataMember(Name = "AuthenticationMode")]
        private GlobalConsts.AuthenticationMode _authenticationMode;

        /// <summary>
        /// Written by the UserType setter on every assignment.
        /// </summary>
        private bool m_isReadOnlyMode;

        private string m_version;

        private bool m_withLoginMode;

        private string m_urlAddress;

        private string m_managerName;

        private string m_build;

        private string m_companyName;
        #endregion

        /// <summary>
        /// Runs just before serialization and re-encrypts the current plain values, so the stored
        /// copies always match the latest edits rather than what was loaded.
        /// </summary>
        [OnSerializing]
        private void OnSerializing(StreamingContext context)
        {
            m_readWriteCommunitySer = CAESCrypto.EncryptString(m_readWriteCommunity);
            m_readOnlyCommunitySer = CAESCrypto.EncryptString(m_readOnlyCommunity);
            _snmpPasswordSer = CAESCrypto.EncryptString(_snmpPassword);
            _snmpPasswordStoredSer = CAESCrypto.EncryptString(_snmpPasswordStored);
        }

        /// <summary>
        /// The serializer builds this object without the constructor, so this method redoes the
        /// constructor's wiring and defaults the members that are absent or empty. The handler is
        /// subscribed first so later property assignments here pass through it; with no edit open,
        /// it leaves IsDirty alone.
        /// </summary>
        [OnDeserialized]
        private void OnDeserialized(StreamingContext context)
        {
            PropertyChanged += RuntimeSettingsPropertyChanged;

            // A file without trap colours gets the six defaults and a white logger background; a
            // file with colours keeps its stored LoggerBackColor.
            if (m_trapColors == null)
            {
                m_trapColors = GetDefaultColors();
                this.LoggerBackColor = Colors.White;
            }

            // Deserialized TrapSeverityColor objects have no subscribers, so each one is hooked up
            // here and a colour change can recompute IsDirty.
            m_trapColors.ForEach(a => a.PropertyChanged += RuntimeSettingsPropertyChanged);

            if (m_userType == GlobalConsts.eUserType.Unknown)
            {
                m_userType = GlobalConsts.eUserType.Advanced;
            }

            if (LoginSnmpVersion == GlobalConsts.SnmpMode.Unknown)
            {
                m_loginSnmpVersion = GlobalConsts.SnmpMode.V1;
            }

            if (m_proxyIpAddress == null)
            {
                m_proxyIpAddress = string.Empty;
            }

            // Decryption runs before the null checks below, so a stored encrypted value wins and
            // the fallbacks apply only when nothing was stored.
            if (m_readOnlyCommunitySer != null)
            {
                m_readOnlyCommunity = CAESCrypto.DecryptString(m_readOnlyCommunitySer);
            }

            if (m_readWriteCommunitySer != null)
            {
                m_readWriteCommunity = CAESCrypto.DecryptString(m_readWriteCommunitySer);
            }

            if (_snmpPasswordSer != null)
            {
                _snmpPassword = CAESCrypto.DecryptString(_snmpPasswordSer);
            }

            if (_snmpPasswordStoredSer != null)
            {
                _snmpPasswordStored = CAESCrypto.DecryptString(_snmpPasswordStoredSer);
            }

            // Fallback community used only when the file held no encrypted value; a new instance
            // uses empty strings instead.
            if (m_readOnlyCommunity == null)
            {
                m_readOnlyCommunity = "public-bru1";
            }

            if (m_readWriteCommunity == null)
            {
                m_readWriteCommunity = "public-bru1";
            }

            // File paths default into the Personal folder, the same locations the constructor
            // uses.
            if (m_diagnosticsFilePath == null)
            {
                m_diagnosticsFilePath = GetPersonalFolder + "\\Diagnostics Information.txt";
            }

            // Zero counts as absent, so a stored 0 also becomes 1000; Timeout and MonitorInterval
            // below follow the same rule.
            if (m_monitorFilePeriod == 0)
            {
                m_monitorFilePeriod = 1000;
            }

            if (m_monitorFilePath == null)
            {
                m_monitorFilePath = GetPersonalFolder + "\\Monitor.txt";
            }

            if (m_logFilePath == null)
            {
                m_logFilePath = GetPersonalFolder + "\\EventsLog.txt";
            }

            if (m_utilizationFilePath == null)
            {
                m_utilizationFilePath = GetPersonalFolder + "\\Utilization.txt";
            }

            // The property creates the list if the file lacked it, and the broadcast entry is
            // seeded only when the list is empty.
            if (RecentIpAddresses.Count == 0)
            {
                RecentIpAddresses.Add(GlobalConsts.WmuxBroadcast);
            }
            
            if (this.m_language == null)
            {
                this.m_language = "";
            }

            if (m_timeout == 0)
            {
                m_timeout = DEFAULT_TIMEOUT;
            }

            if (m_monitorInterval == 0)
            {
                m_monitorInterval = 1000;
            }

            // A null or empty backup folder falls back to GlobalMethods.MyDocFolder.
            if (string.IsNullOrEmpty(_swuBackupFolderPath))
            {
                _swuBackupFolderPath = GlobalMethods.MyDocFolder;
            }

            // Null or whitespace-only trap credentials become empty strings, which keeps the
            // Equals calls in IsMembersEquals from meeting null here.
            if (string.IsNullOrWhiteSpace(this.TrapUser))
            {
                this._trapUser = string.Empty;
            }

            if (string.IsNullOrWhiteSpace(this.TrapPassword))
            {
                this._trapPassword = string.Empty;
            }

            // Assigned through the property, so a change notification is raised.
            if (string.IsNullOrEmpty(BulkBakupFolder))
            {
                BulkBakupFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }

            // Back Compatibility - Sunrise Release
            if (this._ipv6AddressFormat == GlobalConsts.IPv6AddressFormat.NoIPv6)
            {
                // A stored NoIPv6 is treated as unset and replaced with the default format.
                this._ipv6AddressFormat = GlobalConsts.IPv6AddressFormat.FullIPv6;
            }

            if (this._preferredIpDisplay == GlobalConsts.PreferredIpDisplay.NoIPv6)
            {
                this._preferredIpDisplay = GlobalConsts.PreferredIpDisplay.ShortIPv6;
            }

            // An empty stored pin is replaced with the default constant.
            if (string.IsNullOrEmpty(this._ftaPinCode))
            {
                this._ftaPinCode = FTA_DEFAULT_PIN_CODE;
            }

            if (this._ftaProjectNames == null)
            {
                this._ftaProjectNames = new Dictionary<string, string>();
            }

            // Null nullable flags get explicit values on load: RSS balance indication false,
            // WinTouch start-up true, and FTP file transfer true further down.
            if (m_enableRssBalanceIndication == null)
            {
                m_enableRssBalanceIndication = false;
            }

            if (this.ShowWinTouchAppOnStartup == null)
            {
                this.ShowWinTouchAppOnStartup = true;
            }

            if (string.IsNullOrEmpty(this.SpectrumScanInputFolderPath))
            {
                this.SpectrumScanInputFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }

            // Back Compatibility - Seaflower Release
            if (this.m_ftpFileTransferring == null)
            {
                // While FtpFileTransferring is null or false, IndirectSoftwareUpgrade and
                // IndirectBackup both read false, so this default also re-enables their stored
                // flags.
                this.m_ftpFileTransferring = true;
            }

            // Back Compatibility - Aqua Release
            if (this._privacyMode == GlobalConsts.SnmpV3PrivacyMode.NoAes)
            {
                // NoAes becomes Aes256, and NoAlgorithm below becomes Md5.
                this._privacyMode = GlobalConsts.SnmpV3PrivacyMode.Aes256;
            }

            if (this._authenticationMode == GlobalConsts.AuthenticationMode.NoAlgorithm)
            {
                this._authenticationMode = GlobalConsts.AuthenticationMode.Md5;
            }
        }

        /// <summary>
        /// Builds a new settings object with defaults. The handler is subscribed first; the setters
        /// below raise PropertyChanged, but no snapshot exists yet, so IsDirty stays false.
        /// </summary>
        public RuntimeSettings()
        {
            PropertyChanged += RuntimeSettingsPropertyChanged;
            
            // The default colours are assigned first and then subscribed once each.
            this.TrapSeverityColors = GetDefaultColors();
            this.RecentIpAddresses.Add(GlobalConsts.WmuxBroadcast);
            this.TrapSeverityColors.ForEach(a => a.PropertyChanged += RuntimeSettingsPropertyChanged);
            this.LoggerBackColor = Colors.White;
            this.UserType = GlobalConsts.eUserType.Advanced;
            // New instances use SNMP V3 for both login and software upgrade.
            this.LoginSnmpVersion = GlobalConsts.SnmpMode.V3;
            this.SwuSnmpVersion = GlobalConsts.SnmpMode.V3;
            this.ProxyIpAddress = string.Empty;
            // A new instance gets empty credentials; only OnDeserialized substitutes the fallback
            // community.
            this.ReadOnlyCommunity = string.Empty;
            this.ReadWriteCommunity = string.Empty;
            this.SnmpUserName = string.Empty;
            this.SnmpPassword = string.Empty;
            this.DiagnosticsFilePath = this.GetPersonalFolder + "\\Diagnostics Information.txt";
            this.MonitorFilePeriod = 1000;
            this.MonitorFilePath = this.GetPersonalFolder + "\\Monitor.txt";
            this.LogFilePath = this.GetPersonalFolder + "\\EventsLog.txt";
            this.UtilizationFilePath = this.GetPersonalFolder + "\\Utilization.txt";
            this.Language = String.Empty;
            // These members are set through their fields, so they raise no notification.
            this._trapUser = String.Empty;
            this._trapPassword = String.Empty;
            this.IPv6AddressFormat = GlobalConsts.IPv6AddressFormat.FullIPv6;
            this._preferredIpDisplay = GlobalConsts.PreferredIpDisplay.ShortIPv6;
            this.m_enableRssBalanceIndication = false;
            this._ftaPinCode = FTA_DEFAULT_PIN_CODE;
            this._ftaProjectNames = new Dictionary<string, string>();
            this.ShowWinTouchAppOnStartup = true;
            this.IsFtpLogerOn = false;
            this.SwuLimitDevices = SWU_LIMIT_DEVICES;
            // 30 seconds × 1000 = 30000.
            this.CheckSecurityInterval = CHECK_SECURITY_INTERVAL * 1000;
            this.m_ftpFileTransferring = true;
        }

        /// <summary>
        /// Returns a new list of six colours in the order Critical, Major, Minor, Warning, Normal,
        /// Info, each with a localised name and a fixed foreground colour. Every call creates fresh
        /// instances with no subscribers, so callers subscribe RuntimeSettingsPropertyChanged
        /// themselves. CompareColors matches colours by index, so this order is the order lists are
        /// compared in.
        /// </summary>
        private static List<TrapSeverityColor> GetDefaultColors()
        {
            return new List<TrapSeverityColor>
                       {
                           new TrapSeverityColor
                               {
                                   Name = GlobalResource.frmOptionsMsg_Critical, 
                                   Severity = GlobalConsts.eTrapType.Critical, 
                                   ForeColor = Colors.Red
                               }, 
                           new TrapSeverityColor
                               {
                                   Name = GlobalResource.frmOptionsMsg_Major, 
                                   Severity = GlobalConsts.eTrapType.Major, 
                                   ForeColor = Colors.Maroon
                               }, 
                           new TrapSeverityColor
                               {
                                   Name = GlobalResource.frmOptionsMsg_Minor, 
                                   Severity = GlobalConsts.eTrapType.Minor, 
                                   ForeColor = Colors.Magenta
                               }, 
                           new TrapSeverityColor
                               {
                                   Name = GlobalResource.frmOptionsMsg_Warning, 
                                   Severity = GlobalConsts.eTrapType.Warning, 
                                   ForeColor = Colors.Blue
                               }, 
                           new TrapSeverityColor
                               {
                                   Name = GlobalResource.frmOptionsMsg_Normal, 
                                   Severity = GlobalConsts.eTrapType.Normal, 
                                   ForeColor = Colors.Green
                               }, 
                           new TrapSeverityColor
                               {
                                   Name = GlobalResource.frmOptionsMsg_Info, 
                                   Severity = GlobalConsts.eTrapType.Info, 
                                   ForeColor = Colors.Black
                               }
                       };
        }

        #region [ Properties ]
        /// <summary>
        /// Most setters in this class return on an unchanged value, store the new one and raise
        /// PropertyChanged, which also recomputes IsDirty while an edit is open.
        /// </summary>
        public string ManagerName { get { return m_managerName; } set { if (value == m_managerName) { return; } m_managerName = value; OnPropertyChanged(() => ManagerName); } }

        public string CompanyName { get { return m_companyName; } set { if (value == m_companyName) { return; } m_companyName = value; OnPropertyChanged(() => CompanyName); } }

        /// <summary>
        /// Plain auto-property data member: it raises no notification, and OnDeserialized gives it
        /// no default.
        /// </summary>
        [DataMember(Name = "DefaultView")]
        public GlobalConsts.MainDefaultViewOption DefaultView { get; set; }

        /// <summary>
        /// Null is a distinct state here; OnDeserialized turns a missing stored value into true.
        /// </summary>
        public bool? FtpFileTransferring { get { return this.m_ftpFileTransferring; } set { if (value == this.m_ftpFileTransferring) { return; } this.m_ftpFileTransferring = value; this.OnPropertyChanged(() => this.FtpFileTransferring); } }

        /// <summary>
        /// True only when neither indirect mode is on and SNMP RADIUS authentication is required.
        /// For example, IndirectBackup true gives false in every case, while both indirect flags
        /// false with IsSnmpRadiusAuthenticationRequired true gives true.
        /// </summary>
        public bool IsIndirectForSnmpRadius
        {
            get
            {
                bool isIndirect = this.IndirectBackup || this.IndirectSoftwareUpgrade;
                return !isIndirect && this.IsSnmpRadiusAuthenticationRequired;
            }
        }

        [DataMember(Name = "ShowWinTouchAppOnStartup")]
        public bool? ShowWinTouchAppOnStartup { get; set; }

        /// <summary>
        /// Both names are raised because RateUnitsIsFps is derived from the same field and has no
        /// setter.
        /// </summary>
        public bool RateUnitsIsMbps { get { return this.m_rateUnitsIsMbps; } set { if (value == this.m_rateUnitsIsMbps) { return; } this.m_rateUnitsIsMbps = value; this.OnPropertyChanged(() => this.RateUnitsIsMbps); this.OnPropertyChanged(() => this.RateUnitsIsFps); } }

        public bool RateUnitsIsFps { get { return !this.m_rateUnitsIsMbps; } }

        public GlobalConsts.PreferredIpDisplay PreferredIpDisplay { get { return this._preferredIpDisplay; } set { if (this._preferredIpDisplay == value) { return; } this._preferredIpDisplay = value; this.NotifyOfPropertyChange(() => this.PreferredIpDisplay); } }

        /// <summary>
        /// Raises PropertyChanged on every assignment, even when the address is unchanged.
        /// </summary>
        public string IpAddress { get { return this.m_ipAddress; } set { this.m_ipAddress = value; this.OnPropertyChanged(() => this.IpAddress); } }

        /// <summary>
        /// Created on first read, so callers never get null; OnDeserialized relies on this before
        /// seeding the broadcast entry.
        /// </summary>
        public IList<string> RecentIpAddresses { get { return this.m_recentIpAddresses ?? (this.m_recentIpAddresses = new List<string>()); } }

        public GlobalConsts.eUserType UserType
        {
            get { return this.m_userType; }
            set
            {
                // Refreshed before the equality check, so assigning the current type still resets
                // IsReadOnlyMode; it is true only for ReadOnly.
                this.IsReadOnlyMode = value == GlobalConsts.eUserType.ReadOnly;

                if (value == this.m_userType) { return; }

                this.m_userType = value;
                this.OnPropertyChanged(() => this.UserType);
            }
        }

        public GlobalConsts.eUserType UserTypePriorSwu { get { return this.m_userTypePriorSwu; } set { if (value == this.m_userTypePriorSwu) { return; } this.m_userTypePriorSwu = value; this.OnPropertyChanged(() => this.UserTypePriorSwu); } }

        /// <summary>
        /// No equality check, so every assignment notifies.
        /// </summary>
        public GlobalConsts.SnmpMode LoginSnmpVersion { get { return this.m_loginSnmpVersion; } set { this.m_loginSnmpVersion = value; this.NotifyOfPropertyChange(() => this.LoginSnmpVersion); } }

        public GlobalConsts.eProjectType ProjectType { get { return this.m_projectType; } set { if (value == this.m_projectType) { return; } this.m_projectType = value; this.OnPropertyChanged(() => this.ProjectType); } }

        public GlobalConsts.SubProjectTypes SubProjectType { get { return this.m_subProjectType; } set { if (value == this.m_subProjectType) { return; } this.m_subProjectType = value; this.OnPropertyChanged(() => this.SubProjectType); } }

        /// <summary>
        /// These credential and mode setters store the value without raising PropertyChanged, so
        /// changing them doesn't trigger the IsDirty recomputation; IsMembersEquals doesn't compare
        /// them either.
        /// </summary>
        public string ReadWriteCommunity { get { return this.m_readWriteCommunity; } set { this.m_readWriteCommunity = value; } }

        public string ReadOnlyCommunity { get { return this.m_readOnlyCommunity; } set { this.m_readOnlyCommunity = value; } }

        public string SnmpUserName { get { return this._snmpUserName; } set { this._snmpUserName = value; } }

        public string SnmpUserNameStored { get { return this._snmpUserNameStored; } set { this._snmpUserNameStored = value; } }

        public string SnmpPassword { get { return this._snmpPassword; } set { this._snmpPassword = value; } }

        public string SnmpPasswordStored { get { return this._snmpPasswordStored; } set { this._snmpPasswordStored = value; } }

        public GlobalConsts.SnmpV3PrivacyMode PrivacyMode { get { return this._privacyMode; } set { this._privacyMode = value; } }

        /// <summary>
        /// Returns early on an equal value but raises no notification.
        /// </summary>
        public string TrapCommunity { get { return this.m_trapCommunity; } set { if (value == this.m_trapCommunity) { return; } this.m_trapCommunity = value; } }

        public bool IsChangeSnmpParametersVisible { get; set; }

        public bool IsExpanded { get; set; }

        public bool WithProxy { get { return this.m_withProxy; } set { if (value == this.m_withProxy) { return; } this.m_withProxy = value; this.OnPropertyChanged(() => this.WithProxy); } }

        public bool LogToFile { get { return this.m_logToFile; } set { if (value == this.m_logToFile) { return; } this.m_logToFile = value; this.OnPropertyChanged(() => this.LogToFile); } }

        public string LogFilePath { get { return this.m_logFilePath; } set { if (value == this.m_logFilePath) { return; } this.m_logFilePath = value; this.OnPropertyChanged(() => this.LogFilePath); } }

        public bool MonitorToFile { get { return this.m_monitorToFile; } set { if (value == this.m_monitorToFile) { return; } this.m_monitorToFile = value; this.OnPropertyChanged(() => this.MonitorToFile); } }

        public string MonitorFilePath { get { return this.m_monitorFilePath; } set { if (value == this.m_monitorFilePath) { return; } this.m_monitorFilePath = value; this.OnPropertyChanged(() => this.MonitorFilePath); } }

        public bool UtilizationToFile { get { return this.m_utilizationToFile; } set { if (value == this.m_utilizationToFile) { return; } this.m_utilizationToFile = value; this.OnPropertyChanged(() => this.UtilizationToFile); } }

        public string UtilizationFilePath { get { return this.m_utilizationFilePath; } set { if (value == this.m_utilizationFilePath) { return; } this.m_utilizationFilePath = value; this.OnPropertyChanged(() => this.UtilizationFilePath); } }

        public string SpectrumScanInputFolderPath { get { return this.m_inputFolderPath; } set { this.m_inputFolderPath = value; this.OnPropertyChanged(() => this.SpectrumScanInputFolderPath); } }

        public CpeCardViews CpeViewMode { get { return this._cpeViewMode; } set { this._cpeViewMode = value; this.NotifyOfPropertyChange(() => this.CpeViewMode); } }

        /// <summary>
        /// The change is announced only while MonitorToFile is true; with file monitoring off, a
        /// new period is stored silently.
        /// </summary>
        public int MonitorFilePeriod { get { return this.m_monitorFilePeriod; } set { if (value == this.m_monitorFilePeriod) { return; } this.m_monitorFilePeriod = value; if (this.MonitorToFile) { this.OnPropertyChanged(() => this.MonitorFilePeriod); } } }

        public string DiagnosticsFilePath
        {
            get
            {
                return m_diagnosticsFilePath;
            }
            set
            {
                // Equal values, including both null, leave the path unchanged and raise nothing.
                if (value == m_diagnosticsFilePath)
                {
                    return;
                }

                if (!string.IsNullOrEmpty(m_diagnosticsFilePath) && m_diagnosticsFilePath.Equals(value))
                {
                    return;
                }

                m_diagnosticsFilePath = value;
                OnPropertyChanged(() => DiagnosticsFilePath);
            }
        }

        public Color LoggerBackColor { get { return this.m_loggerBackColor; } set { if (value == this.m_loggerBackColor) { return; } this.m_loggerBackColor = value; this.OnPropertyChanged(() => this.LoggerBackColor); } }

        public bool WithLoginMode { get { return this.m_withLoginMode; } set { if (value == this.m_withLoginMode) { return; } this.m_withLoginMode = value; this.OnPropertyChanged(() => this.WithLoginMode); } }

        public GlobalConsts.eConnectionTypes ConnectionType { get { return m_connectionType; } set { if (value == m_connectionType) { return; } m_connectionType = value; OnPropertyChanged(() => ConnectionType); } }

        /// <summary>
        /// The explicit interface member returns the concrete list typed as an IEnumerable of the
        /// interface.
        /// </summary>
        IEnumerable<ITrapSeverityColor> IRuntimeSettings.TrapSeverityColors { get { return this.TrapSeverityColors; } }

        /// <summary>
        /// Compares by reference, so a different list with equal contents still raises
        /// PropertyChanged; the setter doesn't change subscriptions on the list's items.
        /// </summary>
        public List<TrapSeverityColor> TrapSeverityColors { get { return this.m_trapColors; } set { if (ReferenceEquals(value, this.m_trapColors)) { return; } this.m_trapColors = value; this.OnPropertyChanged(() => this.TrapSeverityColors); } }

        public bool? CheckUpdates { get { return this.m_checkUpdates; } set { if (value == this.m_checkUpdates) { return; } this.m_checkUpdates = value; this.OnPropertyChanged(() => this.CheckUpdates); } }

        public int MonitorInterval { get { return this.m_monitorInterval; } set { if (value == this.m_monitorInterval) { return; } this.m_monitorInterval = value; this.OnPropertyChanged(() => this.MonitorInterval); } }

        public int TempMonitorInterval { get; set; }

        public int Timeout { get { return this.m_timeout; } set { if (value == this.m_timeout) { return; } this.m_timeout = value; this.OnPropertyChanged(() => this.Timeout); } }

        /// <summary>
        /// Unsubscribes the current colours before replacing them, so the discarded objects no
        /// longer call back into this instance, then subscribes the new default set. Assigning the
        /// list raises PropertyChanged, which recomputes IsDirty during an edit.
        /// </summary>
        public void ResetTrapColors()
        {
            if (this.TrapSeverityColors != null)
            {
                this.TrapSeverityColors.ForEach(a => a.PropertyChanged -= RuntimeSettingsPropertyChanged);
            }

            this.TrapSeverityColors = GetDefaultColors();
            this.TrapSeverityColors.ForEach(a => a.PropertyChanged += RuntimeSettingsPropertyChanged);
        }

        /// <summary>
        /// Compares by position over this instance's list and stops at the first pair whose Equals
        /// fails; an empty list counts as equal. Only IsMembersEquals calls it.
        /// </summary>
        private bool CompareColors(List<TrapSeverityColor> otherColors)
        {
            bool result = true;

            for (int i = 0; i < TrapSeverityColors.Count; i++)
            {
                if (!this.TrapSeverityColors[i].Equals(otherColors[i]))
                {
                    result = false;
                    break;
                }
            }

            return result;
        }

        /// <summary>
        /// True once UpdateFromInfoFile has loaded a non-empty UpdateURL.
        /// </summary>
        public bool CheckUpdatesSupported { get { return !string.IsNullOrEmpty(m_urlAddress); } }

        /// <summary>
        /// Loads product-specific values from GlobalConsts.m_Info and the registry. Family names
        /// are read first, then FamilyName is chosen by ProjectType; project types not listed leave
        /// FamilyName as it was. The update URL, licence site, FTP log flag, SWU delays and limit,
        /// and security interval are refreshed on every call.
        /// </summary>
        public void UpdateFromInfoFile(string productId)
        {
            var familyNames = new SFamilyNames
                                  {
                                      Access = GlobalConsts.m_Info.GetKey("AccessFamilyName", 1),
                                      VsAccess = GlobalConsts.m_Info.GetKey("VSFamilyName", 1),
                                      WL1000 = GlobalConsts.m_Info.GetKey("WL1KFamilyName", 1),
                                      EVNELIA2000 = GlobalConsts.m_Info.GetKey("RW2KFamilyName", 1),
                                      GSS = GlobalConsts.m_Info.GetKey("GSUFamilyName", 1),
                                      EVNELIA5000 = GlobalConsts.m_Info.GetKey("RW5KFamilyName", 1),
                                      EVNELIA5000Jet = GlobalConsts.m_Info.GetKey("RW5KJFamilyName", 1),
                                      EVNELIA5000JetPtp = GlobalConsts.m_Info.GetKey("RW5KJPtPFamilyName ", 1)
                                  };

            FamilyNames = familyNames;

            switch (ProjectType)
            {
                // Gps and Sync use the GSS name and also set IsOsuProduct from the product id,
                // which GetDeviceTitle reads.
                case GlobalConsts.eProjectType.Gps:
                case GlobalConsts.eProjectType.Sync:
                    FamilyName = familyNames.GSS;
                    this.SetOsuProduct(productId);
                    break;

                case GlobalConsts.eProjectType.RpCpeRpCpe:
                case GlobalConsts.eProjectType.RpCpes:
                case GlobalConsts.eProjectType.BalancedRpCpeRpCpe:
                case GlobalConsts.eProjectType.BalancedRpCpes:
                    // For FTA and WinLink sub-projects, three substring tests are checked in
                    // order. "A-PTP" is PtP but not Jet, giving EVNELIA2000. "5KJ-PTP" is Jet and
                    // PtP without "SW", giving EVNELIA5000JetPtp. "SW-PTP" is Jet through "SW" and
                    // also SW, so it falls to EVNELIA5000Jet. "A" gives EVNELIA5000.
                    if (SubProjectType == GlobalConsts.SubProjectTypes.FtaProject || SubProjectType == GlobalConsts.SubProjectTypes.WinLinkProject) // FTA or "WinLink Replacement" Projects
                    {
                        if (!IsJetProduct(productId) && IsPtPProduct(productId))
                        {
                            FamilyName = familyNames.EVNELIA2000; // RapidWaveTX2000 Series.
                        }
                        else if (IsJetProduct(productId) && IsPtPProduct(productId) && !IsSwProduct(productId))
                        {
                            FamilyName = familyNames.EVNELIA5000JetPtp; // RapidWaveTX5000 Series.
                        }
                        else if (IsJetProduct(productId))
                        {
                            FamilyName = familyNames.EVNELIA5000Jet;
                        }
                        else
                        {
                            FamilyName = familyNames.EVNELIA5000;
                        }
                    }
                    else if (IsJetProduct(productId))
                    {
                        FamilyName = familyNames.EVNELIA5000Jet;
                    }
                    else
                    {
                        FamilyName = familyNames.EVNELIA5000; // RapidWaveTX5000 Series.
                    }

                    break;
                // PtpLink always gets the 2000-series name, whatever the product id.
                case GlobalConsts.eProjectType.PtpLink: FamilyName = familyNames.EVNELIA2000; break;
            }

            UrlAddress = GlobalConsts.m_Info.GetKey("UpdateURL", 1);
            this.LicenseKeySiteUrl = GlobalConsts.m_Info.GetKey("LicenseKeySiteUrl", 1);
            this.IsFtpLogerOn = GlobalMethods.CanWriteToFtpLog();
            this.DelayTimeBeforeSwuBackRestore = GlobalMethods.GetDelayTimeBeforeSwuBackRestoreFromReg();
            this.DelayOfFregmentedPackets = GlobalMethods.GetDelayOfFregmentedPacketsFromReg();
            this.SwuLimitDevices = GlobalMethods.GetSwuLimitDevicesFromReg();
            // Multiplied by 1000 as the constructor does, so the registry value and the constant
            // share one unit.
            this.CheckSecurityInterval = GlobalMethods.GetCheckSecurityIntervalFromReg() * 1000;

            // Fills CheckUpdates only when it has no value, so a choice from the settings file
            // wins over the registry. Exactly "Yes" gives true; any other or missing value gives
            // false. The field is written directly, so no PropertyChanged is raised.
            if (!m_checkUpdates.HasValue)
            {
                var updateCheckFlag = GlobalMethods.GetLocalRegistryValue("CheckUpdates");
                if (!string.IsNullOrEmpty(updateCheckFlag) && updateCheckFlag.Equals("Yes"))
                {
                    m_checkUpdates = true;
                }
                else
                {
                    m_checkUpdates = false;
                }
            }
        }

        /// <summary>
        /// The private setters mean only UpdateFromInfoFile assigns FamilyNames and FamilyName.
        /// </summary>
        public SFamilyNames FamilyNames { get { return this.m_familyNames; } private set { if (value.Equals(this.m_familyNames)) { return; } this.m_familyNames = value; this.OnPropertyChanged(() => this.FamilyNames); } }

        public string FamilyName { get { return this.m_familyName; } private set { if (value == this.m_familyName) { return; } this.m_familyName = value; this.OnPropertyChanged(() => this.FamilyName); } }

        public string UrlAddress { get { return this.m_urlAddress; } set { if (value == this.m_urlAddress) { return; } this.m_urlAddress = value; this.OnPropertyChanged(() => this.UrlAddress); } }

        public string Version { get { return this.m_version; } set { if (value == this.m_version) { return; } this.m_version = value; this.OnPropertyChanged(() => this.Version); } }

        public string Build { get { return this.m_build; } set { if (value == this.m_build) { return; } this.m_build = value; this.OnPropertyChanged(() => this.Build); } }

        public string ProxyIpAddress { get { return this.m_proxyIpAddress; } set { if (value == this.m_proxyIpAddress) { return; } this.m_proxyIpAddress = value; this.OnPropertyChanged(() => this.ProxyIpAddress); } }

        public bool IsProxySopported { get; set; }

        /// <summary>
        /// These dictionaries are created on first read, since the fields may be null after loading
        /// an older file.
        /// </summary>
        public Dictionary<GlobalConsts.eSavedMessages, MessageBoxResult> SavedMessages { get { return this._savedMessages ?? (this._savedMessages = new Dictionary<GlobalConsts.eSavedMessages, MessageBoxResult>()); } }

        public Dictionary<string, List<BLConsts.SpectrumChartsStorage>> SpectrumCharts { get { return this._spectrumCharts ?? (this._spectrumCharts = new Dictionary<string, List<BLConsts.SpectrumChartsStorage>>()); } }

        /// <summary>
        /// The first read creates storage with all five display flags switched on.
        /// </summary>
        public ISpectrumGlobalStorage SpectrumGlobalData { get { return this._spectrumGlobalData ?? (this._spectrumGlobalData = new SpectrumGlobalStorage { ShowAverage = true, ShowCbw = true, ShowDfs = true, ShowMax = true, ShowPoints = true }); } }

        public Dictionary<string, Dictionary<GeoInformationStorageKey, IGeoInformation>> GeoInformationDataStorage { get { return this._geoInformationDataStorage ?? (this._geoInformationDataStorage = new Dictionary<string, Dictionary<GeoInformationStorageKey, IGeoInformation>>()); } }

        public bool IsRadiusAuthenticationActive { get; set; }

        [DataMember(Name = "IsTelnetAuthenticationRequired")]
        public bool IsTelnetAuthenticationRequired { get; set; }

        public int RadiusSessionTimeOut { get; set; }

        public bool IsFtpLogerOn { get; set; }

        public int SwuLimitDevices { get; set; }

        public int DelayTimeBeforeSwuBackRestore { get; set; }

        public int DelayOfFregmentedPackets { get; set; }

        public bool IsSnmpRadiusAuthenticationRequired { get; set; }

        public int CheckSecurityInterval { get; set; }

        /// <summary>
        /// The first read creates a default provider: no map provider type, the default image, and
        /// an OpenStreetMap view. The setter always notifies.
        /// </summary>
        public IMapBackgroundProvider MapBackgroundStorage
        {
            get
            {
                return this._mapBackgroundProvider ?? (this._mapBackgroundProvider = new MapBackgroundProvider
                                                                                        {
                                                                                            IsMapProvider = true,
                                                                                            MapProviderType = MapProviderType.None,
                                                                                            MapBackgroundPath = "Default Image",
                                                                                            DefaultMapMode = GlobalConsts.MapDefaultViewOption.OpenStreetMap
                                                                                        });
            }
            set
            {
                this._mapBackgroundProvider = value;
                this.NotifyOfPropertyChange(() => this.MapBackgroundStorage);
            }
        }

        public GlobalConsts.AuthenticationMode AuthenticationMode { get { return this._authenticationMode; } set { this._authenticationMode = value; } }

        public bool IsOsuProduct { get; private set; }

        /// <summary>
        /// A product id containing "OSU" (case-sensitive) sets the flag. The notification is raised
        /// here because the auto-property's private setter raises none.
        /// </summary>
        private void SetOsuProduct(string productId)
        {
            this.IsOsuProduct = productId.Contains("OSU");
            this.NotifyOfPropertyChange(() => this.IsOsuProduct);
        }

        #endregion

        #region IClonable<IRuntimeSettings> Members

        IRuntimeSettings IClonable<IRuntimeSettings>.Clone()
        {
            // Delegates to the public Clone, so interface callers get the same snapshot copy.
            return Clone();
        }

        #endregion

        /// <summary>
        /// Created on first use; both stacks stay empty until BeginEdit.
        /// </summary>
        private Stack<bool> DirtyStack { get { return this._dirtyStack = this._dirtyStack ?? new Stack<bool>(); } }

        private Stack<RuntimeSettings> VersionStack { get { return this._versionStack = this._versionStack ?? new Stack<RuntimeSettings>(); } }

        /// <summary>
        /// Opens one nested edit level by saving the current dirty flag and a snapshot. The Clone
        /// is taken before any change, so it holds the pre-edit values that
        /// RuntimeSettingsPropertyChanged compares against.
        /// </summary>
        void IEditableObject.BeginEdit()
        {
            this.DirtyStack.Push(this.IsDirty);
            this.VersionStack.Push(this.Clone());
        }
        #region ICanBeDirty Members

        private bool _isDirty;

        /// <summary>
        /// Always notifies; RuntimeSettingsPropertyChanged ignores this property name.
        /// </summary>
        public bool IsDirty { get { return this._isDirty; } set { this._isDirty = value; this.NotifyOfPropertyChange(() => this.IsDirty); } }

        public void ClearDirty()
        {
            this.IsDirty = false;
        }

        #endregion

        /// <summary>
        /// Accepts the edit: current values stay, the snapshot is dropped and the dirty flag saved
        /// by BeginEdit comes back. With no open edit, Stack.Pop throws InvalidOperationException,
        /// so calls must pair with BeginEdit.
        /// </summary>
        void IEditableObject.EndEdit()
        {
            this.IsDirty = this.DirtyStack.Pop();
            this.VersionStack.Pop();
        }

        /// <summary>
        /// Rolls back one edit level; with no snapshot it returns without effect.
        /// </summary>
        void IEditableObject.CancelEdit()
        {
            if (this.VersionStack.Count == 0) { return; }

            // The snapshot is popped before UpdateFrom runs, so notifications raised while
            // restoring compare against the next outer snapshot, or do nothing if none is left.
            // The saved flag then overwrites IsDirty in any case.
            var original = this.VersionStack.Pop();

            // ... If field was changed....
            if (this.IsDirty)
            {
                // Runs only when IsDirty is true, that is, when the last recomputation found a
                // compared member that differed.
                this.UpdateFrom(original);
            }

            this.IsDirty = this.DirtyStack.Pop();

        }

        #region [ Properties ]
        /// <summary>
        /// Set only by UpdateFromInfoFile.
        /// </summary>
        public string LicenseKeySiteUrl { get; private set; }

        /// <summary>
        /// Also written by the UserType setter; always notifies.
        /// </summary>
        public bool IsReadOnlyMode { get { return this.m_isReadOnlyMode; } set { this.m_isReadOnlyMode = value; this.OnPropertyChanged(() => this.IsReadOnlyMode); } }

        public int ConnectionTypeCpeId { get; set; }

        public string Language { get { return this.m_language; } set { if (value == this.m_language) { return; } this.m_language = value; this.OnPropertyChanged(() => this.Language); } }

        public GlobalConsts.SnmpMode SnmpWorkingMode { get; set; }

		/// <summary>
		/// The constructor and OnDeserialized keep both trap credentials non-null, and
		/// IsMembersEquals compares them with string Equals.
		/// </summary>
		public string TrapUser
		{
			get
			{ 
                return this._trapUser;
			}
			set { if (value == this._trapUser) { return; } this._trapUser = value; this.OnPropertyChanged(() => this.TrapUser); }
		}

		public string TrapPassword
		{
			get
			{ 
                return this._trapPassword;
			}
			set { if (value == this._trapPassword) { return; } this._trapPassword = value; this.OnPropertyChanged(() => this.TrapPassword); }
		}

        /// <summary>
        /// Maps the enum to a lower-case protocol name. Any value other than Sha1, NoAlgorithm
        /// included, yields "md5". Uses no instance state.
        /// </summary>
        public string GetAuthProtocol(GlobalConsts.AuthenticationMode mode)
        {
            switch (mode)
            {
                case GlobalConsts.AuthenticationMode.Md5:
                    return "md5";

                case GlobalConsts.AuthenticationMode.Sha1:
                    return "sha1";

                default: return "md5";
            }
        }

        public GlobalConsts.IPv6AddressFormat IPv6AddressFormat
        {
            get
            {
                return this._ipv6AddressFormat;
            }
            set
            {
                if (value == this._ipv6AddressFormat) { return; }

                this._ipv6AddressFormat = value;
                this.OnPropertyChanged(() => this.IPv6AddressFormat);
            }
        }

        /// <summary>
        /// These path setters always notify, even for equal values.
        /// </summary>
        public string ConfigurationFilePath { get { return this._configurationFilePath; } set { this._configurationFilePath = value; this.NotifyOfPropertyChange(() => this.ConfigurationFilePath); } }

        public string SwuPackagePath { get { return this._swuPackagePath; } set { this._swuPackagePath = value; this.NotifyOfPropertyChange(() => this.SwuPackagePath); } }

        public string SwuBackupFolderPath { get { return this._swuBackupFolderPath; } set { this._swuBackupFolderPath = value; this.NotifyOfPropertyChange(() => this.SwuBackupFolderPath); } }

        public string SwuConfigFolder { get { return this.m_swuConfigFolder; } set { this.m_swuConfigFolder = value; this.NotifyOfPropertyChange(() => this.SwuConfigFolder); } }

        /// <summary>
        /// Unknown is ignored, so this setter can't reset the version to Unknown; there is no
        /// equality check.
        /// </summary>
        public GlobalConsts.SnmpMode SwuSnmpVersion { get { return this.m_swuSnmpVersion; } set { if (value == GlobalConsts.SnmpMode.Unknown) { return; } this.m_swuSnmpVersion = value; this.NotifyOfPropertyChange(() => this.SwuSnmpVersion); } }

        /// <summary>
        /// Reads true only when the stored flag is set and FtpFileTransferring is exactly true. The
        /// setter stores the raw flag, so re-enabling FTP transfer brings the stored value back.
        /// </summary>
        public bool IndirectSoftwareUpgrade { get { return this.m_indirectSoftwareUpgrade && this.m_ftpFileTransferring == true; } set { this.m_indirectSoftwareUpgrade = value; this.NotifyOfPropertyChange(() => this.IndirectSoftwareUpgrade); } }

        public bool IndirectBackup { get { return this.m_indirectBackup && this.m_ftpFileTransferring == true; } set { this.m_indirectBackup = value; this.NotifyOfPropertyChange(() => this.IndirectBackup); } }

        public string BulkBakupFolder { get { return this._bulkBakupFolder; } set { this._bulkBakupFolder = value; this.NotifyOfPropertyChange(() => this.BulkBakupFolder); } }

        /// <summary>
        /// Null-aware comparison behind == and !=: two nulls are equal, exactly one null is not,
        /// and otherwise the instance overload decides.
        /// </summary>
        public static bool IsMembersEquals(RuntimeSettings left, RuntimeSettings right)
        {
            if (!ReferenceEquals(left, null))
            {
                if (ReferenceEquals(right, null)) { return false; }
                return left.IsMembersEquals(right);
            }

            if (ReferenceEquals(right, null)) { return true; }

            return false;
        }

        /// <summary>
        /// Compares only the members listed here and the trap colours. IpAddress, UserType,
        /// communities, SNMP credentials and FTA values are not part of it, so changing them never
        /// makes IsDirty true.
        /// </summary>
        public bool IsMembersEquals(RuntimeSettings other)
        {
            if (ReferenceEquals(other, null)) { return false; }
            if (ReferenceEquals(this, other)) { return true; }

            var retValue = true;

            retValue &= other.m_checkUpdates.Equals(this.m_checkUpdates);
            retValue &= object.Equals(other.m_diagnosticsFilePath, this.m_diagnosticsFilePath);
            retValue &= object.Equals(other.m_logFilePath, this.m_logFilePath);
            retValue &= other.m_logToFile.Equals(this.m_logToFile);
            retValue &= other.m_loggerBackColorSer == this.m_loggerBackColorSer;
            retValue &= object.Equals(other.m_loggerBackColor, this.m_loggerBackColor);
            retValue &= object.Equals(other.m_monitorFilePath, this.m_monitorFilePath);
            retValue &= other.m_monitorInterval == this.m_monitorInterval;
            retValue &= other.m_monitorToFile.Equals(this.m_monitorToFile);
            retValue &= other.m_rateUnitsIsMbps.Equals(this.m_rateUnitsIsMbps);
            retValue &= other._preferredIpDisplay.Equals(this._preferredIpDisplay);
            retValue &= other.IPv6AddressFormat.Equals(this._ipv6AddressFormat);
            // Timeout and the colour list are combined in one term; the colours are compared by
            // position through CompareColors.
            retValue &= other.m_timeout == this.m_timeout && this.CompareColors(other.m_trapColors);
            retValue &= other.m_monitorFilePeriod == this.m_monitorFilePeriod;
            retValue &= other.m_language.Equals(this.m_language);
            retValue &= other.m_enableRssBalanceIndication.Equals(m_enableRssBalanceIndication);
            retValue &= other.TrapUser.Equals(this.TrapUser);
            retValue &= other.TrapPassword.Equals(this.TrapPassword);
            retValue &= other.m_enableRssExtendedView.Equals(this.m_enableRssExtendedView);
            retValue &= other._enableUnicode.Equals(this._enableUnicode);
            retValue &= other._isTxRxExtendedModeEnabled.Equals(this._isTxRxExtendedModeEnabled);
            retValue &= other.m_ftpFileTransferring.Equals(this.m_ftpFileTransferring);
            return retValue;
        }

        /// <summary>
        /// Because == and != are overloaded, comparing two RuntimeSettings with them tests these
        /// members, not identity; use ReferenceEquals where identity matters, as this class does.
        /// </summary>
        public static bool operator ==(RuntimeSettings left, RuntimeSettings right)
        {
            return IsMembersEquals(left, right);
        }

        public static bool operator !=(RuntimeSettings left, RuntimeSettings right)
        {
            return !IsMembersEquals(left, right);
        }

        /// <summary>
        /// Builds a new instance through the constructor, so its defaults and its own handler
        /// subscription come first, and the listed properties are then copied through their
        /// setters. Anything not listed keeps the constructor default. Trap colours and the map
        /// background are copied through their own Clone methods.
        /// </summary>
        public RuntimeSettings Clone()
        {
            return new RuntimeSettings
            {
                ManagerName = ManagerName,
                CompanyName = CompanyName,
                RateUnitsIsMbps = RateUnitsIsMbps,
                PreferredIpDisplay = PreferredIpDisplay,
                IpAddress = IpAddress,
                UserType = UserType,
                LoginSnmpVersion = LoginSnmpVersion,
                ProjectType = ProjectType,
                ReadWriteCommunity = ReadWriteCommunity,
                ReadOnlyCommunity = ReadOnlyCommunity,
                SnmpUserName = SnmpUserName,
                SnmpPassword = SnmpPassword,
                TrapCommunity = TrapCommunity,
                WithProxy = WithProxy,
                LogToFile = LogToFile,
                LogFilePath = LogFilePath,
                MonitorToFile = MonitorToFile,
                MonitorFilePath = MonitorFilePath,
                UtilizationToFile = UtilizationToFile,
                UtilizationFilePath = UtilizationFilePath,
                MonitorFilePeriod = MonitorFilePeriod,
                LoggerBackColor = LoggerBackColor,
                WithLoginMode = WithLoginMode,
                ConnectionType = ConnectionType,
                TrapSeverityColors = TrapSeverityColors.Select(trapSeverityColor => trapSeverityColor.Clone()).ToList(),
                CheckUpdates = CheckUpdates,
                MonitorInterval = MonitorInterval,
                Timeout = Timeout,
                MapBackgroundStorage = MapBackgroundStorage.Clone(),
                IsRssBalanceIndicationEnabled = IsRssBalanceIndicationEnabled,
                IsRssExtended = IsRssExtended,
                TrapUser = TrapUser,
                TrapPassword = TrapPassword,
                CpeViewMode = CpeViewMode,
                IPv6AddressFormat = IPv6AddressFormat,
                IsUnicodeEnabled = IsUnicodeEnabled,
                FtaProjectId = FtaProjectId,
                FtaProjectName = FtaProjectName,
                FtaMeasuringPoints = FtaMeasuringPoints,
                FtaPinCode = FtaPinCode,
                IsTxRxExtendedModeEnabled = this.IsTxRxExtendedModeEnabled,
                FtpFileTransferring = this.FtpFileTransferring,
            };
        }

        /// <summary>
        /// Copies values back from a snapshot during CancelEdit through the setters, so listeners
        /// get notifications. It sets a subset of what Clone copies; identity fields such as
        /// ManagerName, UserType and the FTA values are left as they are.
        /// </summary>
        private void UpdateFrom(RuntimeSettings other)
        {
            RateUnitsIsMbps = other.RateUnitsIsMbps;
            PreferredIpDisplay = other.PreferredIpDisplay;
            IpAddress = other.IpAddress;
            ReadWriteCommunity = other.ReadWriteCommunity;
            ReadOnlyCommunity = other.ReadOnlyCommunity;
            SnmpUserName = other.SnmpUserName;
            SnmpPassword = other.SnmpPassword;
            TrapCommunity = other.TrapCommunity;
            WithProxy = other.WithProxy;
            LogToFile = other.LogToFile;
            LogFilePath = other.LogFilePath;
            MonitorToFile = other.MonitorToFile;
            MonitorFilePath = other.MonitorFilePath;
            UtilizationToFile = other.UtilizationToFile;
            UtilizationFilePath = other.UtilizationFilePath;
            MonitorFilePeriod = other.MonitorFilePeriod;
            LoggerBackColor = other.LoggerBackColor;
            WithLoginMode = other.WithLoginMode;
            ConnectionType = other.ConnectionType;
            // The list is cloned so the snapshot and this object never share TrapSeverityColor
            // instances. The old instances are unsubscribed and the new ones subscribed to
            // RuntimeSettingsPropertyChanged, so later recolouring them updates IsDirty.
            TrapSeverityColors.ForEach(a => a.PropertyChanged -= RuntimeSettingsPropertyChanged);
            TrapSeverityColors = other.TrapSeverityColors.Select(trapSeverityColor => trapSeverityColor.Clone()).ToList();
            TrapSeverityColors.ForEach(a => a.PropertyChanged += RuntimeSettingsPropertyChanged);
            CheckUpdates = other.CheckUpdates;
            MonitorInterval = other.MonitorInterval;
            Timeout = other.Timeout;
            MapBackgroundStorage = other.MapBackgroundStorage.Clone();
            IsRssBalanceIndicationEnabled = other.IsRssBalanceIndicationEnabled;
            IsRssExtended = other.IsRssExtended;
            TrapUser = other.TrapUser;
            FtpFileTransferring = other.FtpFileTransferring;
            TrapPassword = other.TrapPassword;
            IPv6AddressFormat = other.IPv6AddressFormat;
            IsUnicodeEnabled = other.IsUnicodeEnabled;
            IsTxRxExtendedModeEnabled = other.IsTxRxExtendedModeEnabled;
        }
        
        #endregion

        #region [ Privates ]
        /// <summary>
        /// Recomputes IsDirty on each change of this object or of a subscribed trap colour while an
        /// edit is open, comparing the top snapshot with the current state through the overloaded
        /// != operator. Changes to IsDirty itself are skipped, so the assignment doesn't set off
        /// another comparison.
        /// </summary>
        private void RuntimeSettingsPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (this.VersionStack.Count > 0 && e.PropertyName != "IsDirty") { this.IsDirty = this.VersionStack.Peek() != this; }
        }

        /// <summary>
        /// Re-evaluated on every read rather than cached.
        /// </summary>
        private string GetPersonalFolder
        {
            get
            {
                return Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }
        }
        #endregion

        #region [ Properties ]

        /// <summary>
        /// Nullable; OnDeserialized sets false when the stored value is missing.
        /// </summary>
        public bool? IsRssBalanceIndicationEnabled { get { return this.m_enableRssBalanceIndication; } set { if (value == this.m_enableRssBalanceIndication) { return; } this.m_enableRssBalanceIndication = value; this.OnPropertyChanged(() => this.IsRssBalanceIndicationEnabled); } }

        public bool IsRssExtended { get { return this.m_enableRssExtendedView; } set { if (this.m_enableRssExtendedView == value) { return; } this.m_enableRssExtendedView = value; this.OnPropertyChanged(() => this.IsRssExtended); } }

        public Dictionary<string, IGridColumn> GridColumns { get { return this._gridColumns ?? (this._gridColumns = new Dictionary<string, IGridColumn>()); } }

        public Dictionary<ColumnNames, IGridColumn> SectorMonitorHeaders { get { return this._sectorMonitorHeaders ?? (this._sectorMonitorHeaders = new Dictionary<ColumnNames, IGridColumn>()); } }

        public Dictionary<ColumnNames, IGridColumn> LinkMonitorHeaders { get { return this._linkMonitorHeaders ?? (this._linkMonitorHeaders = new Dictionary<ColumnNames, IGridColumn>()); } }

        public Dictionary<ColumnNames, IGridColumn> SyncMonitorHeaders { get { return this._syncMonitorHeaders ?? (this._syncMonitorHeaders = new Dictionary<ColumnNames, IGridColumn>()); } }

        /// <summary>
        /// The checks run in order and the first matching interface wins, so a device that
        /// implements both IBtsPtp and IBts gets the PtP HBS name. Null yields an empty string, and
        /// a device matching none of them is titled "HSU". Internet sync devices use IsOsuProduct,
        /// which UpdateFromInfoFile sets only for Gps and Sync projects.
        /// </summary>
        public string GetDeviceTitle(IDevice device)
        {
            if (device == null) { return string.Empty; }
            if (device is IBtsPtp) { return Str.PtPHbsName; }
            if (device is IBts) { return "HBS"; }
            if (device is ICpePtp) { return Str.PtPHsuName; }
            if (device is IInternetSyncDevice) { return this.IsOsuProduct ? "OSU" : "ISU"; }
            if (device is IGeoposiotionSyncDevice) { return "GSU"; }
            return "HSU";
        }

        private bool IsJetProduct(string productId)
        {
            // Case-sensitive substring tests; since "SW" counts as Jet, every id that passes
            // IsSwProduct also passes this one.
            return productId.Contains("5KJ") || productId.Contains("SW");
        }

        private bool IsPtPProduct(string productId)
        {
            return productId.Contains("PTP");
        }

        private bool IsSwProduct(string productId)
        {
            return productId.Contains("SW");
        }

        /// <summary>
        /// Compared by IsMembersEquals and copied by both Clone and UpdateFrom, so toggling it
        /// affects IsDirty.
        /// </summary>
        public bool IsUnicodeEnabled { get { return _enableUnicode; } set { if (this._enableUnicode == value) { return; } this._enableUnicode = value; this.OnPropertyChanged(() => this.IsUnicodeEnabled); } }

        public int FtaProjectId { get { return this._ftaProjectId; } set { this._ftaProjectId = value; this.NotifyOfPropertyChange(() => this.FtaProjectId); } }

        public string FtaProjectName { get { return _ftaProjectName; } set { this._ftaProjectName = value; this.NotifyOfPropertyChange(() => this.FtaProjectName); } }

        /// <summary>
        /// Read-only reference whose entries callers add; the constructor and OnDeserialized both
        /// make sure it isn't null.
        /// </summary>
        public Dictionary<string, string> FtaProjectNames { get { return this._ftaProjectNames; } }

        public MeasuringPoints FtaMeasuringPoints { get { return this._ftaMeasuringPoints; } set { this._ftaMeasuringPoints = value; this.NotifyOfPropertyChange(() => this.FtaMeasuringPoints); } }

        /// <summary>
        /// Raises no notification; OnDeserialized replaces an empty stored value with the default
        /// pin.
        /// </summary>
        public string FtaPinCode { get { return this._ftaPinCode; } set { this._ftaPinCode = value; } }

        public bool IsTxRxExtendedModeEnabled
        {
            get
            {
                return _isTxRxExtendedModeEnabled;
            }
            set
            {
                // Returns on an equal value, so only real changes notify and recompute IsDirty.
                if (_isTxRxExtendedModeEnabled == value)
                {
                    return;
                }

                _isTxRxExtendedModeEnabled = value;
                NotifyOfPropertyChange(() => IsTxRxExtendedModeEnabled);
            }
        }
        #endregion
    }
}
