using System;

namespace WmuxDALIntefaces
{
    public enum LicenseTypes
    {
        Unknown = 0,
        SubBandActivation = 1,
        OduSpecific = 2,
        Aggregation = 3,
        Aes256 = 4,
        Sync1588 = 5,
        SyncE = 6,
        PointMultiPointHsu = 7,
        HsuFtaActivation = 8,
        HsuClients32 = 9,
        Invalid,
        LifeTimeWith2WeeksEvalPeriod,
        Lifetime,
        Temporary,
    }

    public enum LinkConnectionTypes
    {
        Unknown = 0,
        Direct = 1,
        OverTheAir = 2
    }

    public enum MapProviderType
    {
        BingProvider = 0,
        OpenStreetMapProvider = 1
    }

    public enum MeasuringPoints
    {
        Meters = 0,
        Miles = 1
    }

    public enum PerfMonSite
    {
        eUnknown = 0,
        eUpLink = 1,
        eUpLinkAir = 2,
        eUpLinkLan1 = 3,
        eUpLinkLan2 = 4,
        eDownLink = 5,
        eDownLinkAir = 6,
        eDownLinkLan1 = 7,
        eDownLinkLan2 = 8,
        EthernetCpeIn,
        EthernetCpeOut,
        EthernetNetworkIn,
        EthernetNetworkIn2,
        EthernetNetworkOut2,
        OnAir,
        OnCounter,
        OnNetwork,
        OnRemote,
        RfCpeIn,
        RfSystemIn,
        RfSystemOut,
    }

    public enum PmInterval
    {
        eCurrent = 0,
        e15Minutes = 1,
        e24Hours = 2,
        Current = eCurrent,
        Daily = e24Hours,
        OverallNow,
    }

    public enum RadiusServerConnectivityStatus
    {
        NotTested = 0,
        Success = 1,
        NoResponce = 2,
        NoServer = 3,
        Testing = 4,
        BadSecret = 5,
        Timeout = 6,
        Unknown,
    }

    public enum RadiusServerType
    {
        Radius = 0,
        RadiusAuthentication = 1,
        RadiusAuthenticationDotx = 2,
        RadiusAccounting = 3,
        RadiusAccountingDotx = 4,
        Accounting,
        Authentication,
        Dot_x_Accounting,
        Dot_x_Authentication,
        Dotx,
        HBSServicedotXAcctType,
        HBSServicedotXType,
        RADIUS,
        RADIUS_AUTHENTICATION,
        RADIUS_DOTX,
        RadiuAcctServerType,
        RadiusAuthenticationForUser,
        RadiusServerType,
        UserAuthenticationRadiusServerType,
    }

    public enum ReAlignmentModes
    {
        Off = 1,
        On = 2,
        AUTO_IMMEDIATE,
    }

    public enum SwFeature
    {
        All = 0,
        AutoReAlignment = 1,
        RemoteTrapMode = 2,
        DynamicChannelBandwidth = 3,
        Ttl = 4,
        DhcpRelay = 5,
        IpV6 = 6,
        SnmpV3 = 7,
        Security = 8,
        TurboGain = 9,
        Wifi = 10,
        Lan1PortConfig = 11,
        Lan2PortConfig = 12,
        Gps = 13,
        Tc1588 = 14,
        SyncE = 15,
        Hss = 16,
        Atpc = 17,
        Buzzer = 18,
        Dfs = 19,
        Aes256 = 20,
        HsuPoe = 21,
        Mobility = 22,
        SingleHsuMode = 23,
        SSH = 24,
        SFP = 25,
        LinuxSwu = 26,
        PPpoeDhcpFilter = 27,
        SwUpgradeIndirectMode = 28,
        Sha1Supported = 29,
        Igmp = 30,
        Https = 31,
        NomadicFreqShortList = 32,
        RadiusAutorizationAccounting = 33,
        RadiusAuthenticationDotxAccounting = 34,
        RadiusAuthenticationDotx = 35,
        LinkQualityIndicator = 36,
        StormControl = 37,
        AccurateSpectrumAnalyzer = 38,
        SysLog = 39,
        RadiusTcl = 40,
        DhcpConcatenatedSources = 41,
        LimitedEhss = 42,
        AirInterfaceUtilization = 43,
        TwoStepLinuxSwu = 44,
        SyncTypeSecured = 45,
        SecuredSwuEnabled = 46,
        StrictHttps = 47,
        Snmpv3PrivacyMode = 48
    }

    /// <summary>
    /// Marked as flags, but the options are alternatives; NotDefined = 0 means no option was
    /// chosen.
    /// </summary>
    [Flags]
    public enum SwuResetOption
    {
        /// <summary>
        /// 0 is the default value of an unset field, so it has to mean that no choice was made.
        /// </summary>
        NotDefined = 0,
        ResetEachDevice = 1,
        ResetAllDevices = 2,
        DoNotReset = 4
    }

    /// <summary>
    /// Values are sent as numbers, so members must keep their numbers and new ones go at the end.
    /// </summary>
    public enum SwuStatus
    {
        NoError = 0,
        ConnectivityProblem = 1,
        NotSupportedDevice = 2,
        Backup = 3,
        BackupFailed = 4,
        InternalError = 5,
        ExternalError = 6,
        FailedDownloadConfigFiles = 7,
        ResetDone = 8,
        ReadWriteCommunityInvalid = 9,
        NoFtpConnection = 10,
        DeviceIsNotInSnmpcDb = 11,
        PackageIncompatible = 12,
        FiledToDownloadFirmwarePackage = 13,
        InProcess = 14,
        SwuFinishedSuccessfully = 15,
        DownloadFailedDoeToTimeout = 16,
        Canceled = 17,
        ProductIncompatible = 18,
        UploadingFiles = 19,
        UploadSwuFailed = 20,
        DownloadConfigFiles = 21,
        ErrorReadingInstalledVersionRelease = 22,
        GoingToReset = 23,
        SwLoaded = 24,
        ValidatingSw = 25,
        AuthorizationError = 26,
        SnmpV3ReadOnly = 27,
        SwuFinishedSuccessfullyWithWarning = 28,
        FailedToCopyHighlinkDirectory = 29,
        Gen4UpgradeCompWarning = 30,
        NoUlcPackageError = 31,
        FailedToStartFtpServer = 32,
        FailedToUploadPackagetoFtpServer = 33,
        IndirectNotSupported = 34,
        IndirectNotSupportedUnregisteredHsu = 35,
        DirectOperationIsNotApplicableInInDirectMode = 36,
        IndirectNotSupportedHbs = 37,
        IndirectBaseIpV6NotSupported = 38,
        OduSetModeReadOnly = 39,
        OduSetModeReadOnlyBeforeReset = 40,
        SwUpgrading = 41,
        FailedToGenerateConfigFiles = 42,
        FailedToCompressConfig = 43,
        FailedUpdatingSwuFile = 44,
        FailedDownloadFile = 45
    }

    /// <summary>
    /// Stored numerically; the order matters because values are compared by number.
    /// </summary>
    public enum SwuUlcEventIds
    {
        Start = 0,
        StartWithBackup = 1,
        None = 2,
        Timeout = 3,
        SamePackage = 4,
        NotSamePackage = 5,
        PendingReset = 6,
        ErrorOccured = 7,
        TransferringFile = 8,
        Restrat = 9,
        TransferDone = 10,
        TransferDoneFinish = 11,
        DeleteDone = 12,
        BackupDone = 13,
        Validate = 14,
        RestoreWithoutDownload = 15,
        RestoreWithDownload = 16,
        DownloadingBackupFinished = 17,
        ResetCancelled = 18
    }

    public enum SyncEventID
    {
        ConnectionOff = 0,
        TransceivingOn = 1,
        E_NO_CONNECTION = ConnectionOff,
        ReceivedStrangeResponse,
    }

    /// <summary>
    /// Powers of two, so several false radar types can be reported in one value; None means no type
    /// was found.
    /// </summary>
    [Flags]
    public enum eFalseRadarType
    {
        None = 0,
        ZeroPulseWidth = 1,
        Fixed = 2,
        Variable = 4,
        Staggered = 8,
        Long = 16,
        GENERIC = 32,
    }

    /// <summary>
    /// Powers of two, so a device can be in several read-only states at once; there is no zero
    /// member.
    /// </summary>
    [Flags]
    public enum eReadOnlyStates
    {
        ReadOnlyMode = 1,
        NewerVersion = 2,
        SwuRequired = 4,
        DeviceInRoModeSwu = 8,
        DeviceAfterSwu = 16,
        DeviceInRoModeSpectrum = 32,
        DeviceUpdateConfiguration = 64,
        SiteSurveyTputTest = 128,
        RemoteDeviceAfterSwu = 256,
        Default = 0,
        None = 0,
        ReadWrite = 0,
        AgentVersion = 512,
        AgentVersionMismatch = 1024,
        DeviceInReadOnlyMode = ReadOnlyMode,
        NotOperationalLinkPhase = 2048,
        OduSetModeDistantDevice = 4096,
        OduSetModeFrequencyOnly = 8192,
        OduSetModeIfEquipped = 16384,
        OduSetModeMinimalPower = 32768,
        OduSetModeSingle = 65536,
        OduSetModeStandalone = 131072,
        Operator = 262144,
        ReadOnlyByOduModeError = 524288,
        ReadOnlyByOduModeMissing = 1048576,
        ReadOnlyByOduModeOnlyWbd = 2097152,
        ReadOnlyByOduModeUnknown = 4194304,
        ReadOnlyByOduModeVersionOlder = 8388608,
        ReadOnlyByUser = 16777216,
        ReadOnlyByVersion = 33554432,
        SetModeAntenna = 67108864,
        SetModeDualPort = 134217728,
        SetModePower = 268435456,
        SetModeSerial = 536870912,
        SetModeUnknown = 1073741824,
    }
}
