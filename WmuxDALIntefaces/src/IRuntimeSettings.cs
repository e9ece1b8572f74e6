/*
 * Describes the application's runtime settings as one editable model. It covers connection and
 * SNMP credentials, project type, logging and monitoring outputs, UI preferences, stored charts
 * and geo data, grid column layouts, and RADIUS login options. Through IEditableObject and
 * ICanBeDirty, an editor can begin an edit, change properties, then commit or cancel, while the
 * dirty flag marks unsaved changes. A few members are methods: they reset trap colors, update from
 * an info file by product ID, or return an authentication protocol string or a device title.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Media;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// It also extends ISwuSettings, so code needing only those settings can take this object
    /// through that narrower interface.
    /// </summary>
    public interface IRuntimeSettings : IModel, IClonable<IRuntimeSettings>, IEditableObject, ICanBeDirty, ISwuSettings
    {
        bool RateUnitsIsMbps { get; set; }
        bool RateUnitsIsFps { get; }
        string ManagerName { get; set; }
        string CompanyName { get; set; }
        string IpAddress { get; set; }
        /// <summary>
        /// Only a getter is exposed, so the list instance comes from the implementation, yet IList
        /// itself still allows adding and removing entries.
        /// </summary>
        IList<string>  RecentIpAddresses { get; }
        string ReadWriteCommunity { get; set; }
        string ReadOnlyCommunity { get; set; }
        string SnmpUserName { get; set; }
        string SnmpPassword { get; set; }
        string TrapCommunity { get; set; }
        bool IsChangeSnmpParametersVisible { get; set; }
        bool IsExpanded { get; set; }
        GlobalConsts.eUserType UserType { get; set; }
        GlobalConsts.eUserType UserTypePriorSwu { get; set; }
        GlobalConsts.SnmpMode LoginSnmpVersion { get; set; }
        GlobalConsts.eProjectType ProjectType { get; set; }
        GlobalConsts.SubProjectTypes SubProjectType { get; set; }
        bool WithProxy { get; set; }
        bool LogToFile { get; set;}
        string LogFilePath { get; set; }
        Color LoggerBackColor { get; set; }
        bool MonitorToFile { get; set; }
        string MonitorFilePath { get; set; }
        int MonitorFilePeriod { get; set; }
        string DiagnosticsFilePath { get; set; }
        bool WithLoginMode { get; set; }
        /// <summary>
        /// Nullable flag: null is a third state apart from true and false, and consumers must
        /// handle it separately; the same holds for IsRssBalanceIndicationEnabled and
        /// ShowWinTouchAppOnStartup.
        /// </summary>
        bool? CheckUpdates { get; set; }
        int MonitorInterval { get; set; }
        int TempMonitorInterval { get; set; }
        int Timeout { get; set; }
        GlobalConsts.eConnectionTypes ConnectionType { get; set; }
        IEnumerable<ITrapSeverityColor> TrapSeverityColors { get;}
        bool CheckUpdatesSupported { get; }
        void ResetTrapColors();
        string FamilyName { get; }
        SFamilyNames FamilyNames { get; }
        void UpdateFromInfoFile(string productId);
        string UrlAddress { get; set; }
        string Version { get; set; }
        string Build { get; set; }
        string ProxyIpAddress { get; set; }
        bool IsProxySopported { get; set; }
        /// <summary>
        /// Keyed by message kind, so each kind holds at most one saved MessageBoxResult.
        /// </summary>
        Dictionary<GlobalConsts.eSavedMessages, MessageBoxResult> SavedMessages { get; }
        string LicenseKeySiteUrl { get; }
        int ConnectionTypeCpeId { get; set; }
        bool IsReadOnlyMode { get; set; }
        string Language { get; set; }
        Dictionary<string, List<BLConsts.SpectrumChartsStorage>> SpectrumCharts { get; }
        ISpectrumGlobalStorage SpectrumGlobalData { get; }
        /// <summary>
        /// Two-level lookup: a string key selects an inner dictionary from GeoInformationStorageKey
        /// to IGeoInformation, and the outer dictionary has no setter.
        /// </summary>
        Dictionary<string, Dictionary<GeoInformationStorageKey, IGeoInformation>> GeoInformationDataStorage { get; }
        GlobalConsts.MainDefaultViewOption DefaultView { get; set; }
        IMapBackgroundProvider MapBackgroundStorage { get; set; }
        bool? IsRssBalanceIndicationEnabled { get; set; }
        bool UtilizationToFile { get; set; } 
        string UtilizationFilePath { get; set; }
        string SpectrumScanInputFolderPath { get; set; }
        CpeCardViews CpeViewMode { get; set; }
        GlobalConsts.SnmpMode SnmpWorkingMode { get; set; }
        string TrapUser { get;set; }
        string TrapPassword { get; set; }
        /// <summary>
        /// Returns a string for the given mode, so this value is computed per call rather than
        /// stored as a property.
        /// </summary>
        string GetAuthProtocol(GlobalConsts.AuthenticationMode mode);
        GlobalConsts.IPv6AddressFormat IPv6AddressFormat { get; set; }
        GlobalConsts.PreferredIpDisplay PreferredIpDisplay { get; set; }
        string GetDeviceTitle(IDevice device);
        bool IsRssExtended { get; set; }
        /// <summary>
        /// Column layouts are read-only dictionaries: the main grid is keyed by string, while the
        /// sector, link and sync monitor headers are keyed by ColumnNames.
        /// </summary>
        Dictionary<string, Interfaces.IGridColumn> GridColumns { get; }
        Dictionary<GlobalConsts.ColumnNames, Interfaces.IGridColumn> SectorMonitorHeaders { get; }
        Dictionary<GlobalConsts.ColumnNames, Interfaces.IGridColumn> LinkMonitorHeaders { get; }
        Dictionary<GlobalConsts.ColumnNames, Interfaces.IGridColumn> SyncMonitorHeaders { get; }
        bool IsUnicodeEnabled { get; set; }
        int FtaProjectId { get; set; }
        string FtaProjectName { get; set; }
        Dictionary< string, string> FtaProjectNames { get; }
        MeasuringPoints FtaMeasuringPoints { get; set; }
        string FtaPinCode { get; set; }
        bool IsTxRxExtendedModeEnabled { get; set; }
        bool? ShowWinTouchAppOnStartup { get; set; }
        ////RADIUS///
        bool IsRadiusAuthenticationActive { get; set; }
        int RadiusSessionTimeOut { get; set; }
        bool IsTelnetAuthenticationRequired { get; set; }
        bool IsFtpLogerOn { get; set; }
        int SwuLimitDevices { get; set; }
        int CheckSecurityInterval { get; set; }
        bool IsOsuProduct { get; }
        GlobalConsts.AuthenticationMode AuthenticationMode { get; set; }
        int DelayOfFregmentedPackets { get; set; } 
		/// <summary>
		/// SnmpUserNameStored and SnmpPasswordStored form a second, separately settable pair beside
		/// SnmpUserName and SnmpPassword, and this contract derives neither pair from the other.
		/// </summary>
		bool IsSnmpRadiusAuthenticationRequired { get; set; }
        string SnmpUserNameStored { get; set; }
        string SnmpPasswordStored { get; set; }
        GlobalConsts.SnmpV3PrivacyMode PrivacyMode { get; set; }
    }
}
