/*
 * Declares the numeric codes the data layer uses for device events, modes, states and feature
 * versions. A member without a value takes the previous member's value plus one, so each alias
 * block that is followed by new members restarts the count explicitly. An alias shares its value
 * with an earlier member. A switch therefore cannot give two aliases separate cases, and
 * Enum.ToString or Enum.GetName may return any of the names that share a value. Inserting or
 * reordering implicit members shifts the number of every later one.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// No member has an explicit value, so Aiming is 0 and NoBestDetected is 10; inserting a member
    /// here renumbers all that follow it.
    /// </summary>
    public enum AlignmentEventIds
    {
        Aiming,
        InRange,
        MoveToBest,
        AntennaLocked,
        MeasuringFinished,
        UnstableAntenna,
        AntennaStabilized,
        Restart,
        LastFinished,
        MeasuringAborted,
        NoBestDetected,
    }

    public enum AtpcModes
    {
        /// <summary>
        /// Numbering starts at 1, giving Static 2, Dynamic 3, NotSupported 4 and MANUAL 5; no
        /// member is 0, so default(AtpcModes) matches no name.
        /// </summary>
        Disabled = 1,
        Static,
        Dynamic,
        NotSupported,
        MANUAL,
        // Members 016 names (their own values, after the device values).
        Dfs = 1000,
        Auto = 1001,
    }

    public enum AtpcStatuses
    {
        /// <summary>
        /// Off is explicitly 0 and the rest follow as Max 1, Min 2, Dynamic 3 and DownDisabled 4;
        /// Disabled further down is a separate value, not DownDisabled.
        /// </summary>
        Off = 0,
        Max,
        Min,
        Dynamic,
        DownDisabled,
        // Members 016 names (their own values, after the device values).
        Disabled = 1000,
    }

    public enum AttachedAntennaTypes
    {
        undefined = 1,
        integrated,
        attached,
        ExternalAntenna,
        // Members 016 names (their own values, after the device values).
        Mimo = 1000,
    }

    public enum BtsEventID
    {
        ConnectionOff,
        InactiveOn,
        TransceivingOff,
        TransceivingOn,
        BitFailed,
        /// <summary>
        /// From here the names are aliases that take the value of the member they name:
        /// TRANSMITTING is 3, and the five names from LinkDown to Timeout are all 0.
        /// </summary>
        TRANSMITTING = TransceivingOn,
        LinkDown = ConnectionOff,
        NoLink = ConnectionOff,
        btsevCommunicationFail = ConnectionOff,
        // 014 (spectrum): the connection to the unit is lost.
        STATE_STATUS_CHANGE_EVENT = ConnectionOff,
        Timeout = ConnectionOff,
        /// <summary>
        /// Set to BitFailed + 1 = 5 on purpose; left implicit it would follow Timeout and take 1,
        /// the value of InactiveOn. NEGOTIATION_READY is then 6, NEGOTIATION_COMPLETED 7, Abort 8
        /// and LicenseViolation 9.
        /// </summary>
        NEGOTIATION_PENDING = BitFailed + 1,
        NEGOTIATION_READY,
        NEGOTIATION_COMPLETED,
        Abort,
        LicenseViolation,
        // Members 016 names (their own values, after the device values).
        DEVICE_UNREACHABLE = 1000,
        DISCONNECTED = 1001,
        DeviceUnreachable = 1002,
        EXIT = 1003,
        MibAccessFailure = 1004,
        ON_STATE_MACHINE_EVENT_ID_SHUTDOWN = 1005,
        RESET = 1006,
        SectorNotAccessible = 1007,
        Unreachable = 1008,
    }

    public enum Cpe2kEventID
    {
        ConnectionOff,
        SpectrumOn,
        BitFailed,
        LinkOn,
        LinkOff,
        NoService,
        InactiveOn
    }

    public enum CpeCardViews
    {
        /// <summary>
        /// SmallView is 0 and LargeView 1; Large and Small below are different values, not aliases
        /// of these two.
        /// </summary>
        SmallView,
        LargeView,
        // Members 016 names (their own values, after the device values).
        Large = 1000,
        Normal = 1001,
        Small = 1002,
    }

    public enum CpeDirectEventID
    {
        ConnectionOff,
        TransceivingOn,
        ResetMonitor,
        BitFailed,
        LinkOn,
        LinkOff,
        NoService,
        SeviceOn,
        /// <summary>
        /// Aliases: BIT_FAILED is 3, TXCVR_ON 1, LINK_ON 4 and Disconnect 0.
        /// </summary>
        BIT_FAILED = BitFailed,
        TXCVR_ON = TransceivingOn,
        LINK_ON = LinkOn,
        Disconnect = ConnectionOff,
        /// <summary>
        /// SeviceOn + 1 = 8; without the explicit value START_MEASURE would follow Disconnect and
        /// become 1, the value of TransceivingOn. The members after it run on to ToDiagnosticMode =
        /// 13.
        /// </summary>
        START_MEASURE = SeviceOn + 1,
        STOP_MEASURE,
        CHANGE_APPLICATION,
        GeneralFailure,
        ToConfigurationMode,
        ToDiagnosticMode,
    }

    public enum CpeRemoteEventID
    {
        /// <summary>
        /// The base values are LinkOn 0, LinkOff 1, RegisteredOn 2, Initialized 3, RegisteredOff 4,
        /// NoService 5 and SessionIdChanged 6; every alias below reuses 0, 1 or 2.
        /// </summary>
        LinkOn,
        LinkOff,
        RegisteredOn,
        Initialized,
        RegisteredOff,
        NoService,
        SessionIdChanged,
        LINK_ON = LinkOn,
        ON = LinkOn,
        OFF = LinkOff,
        SERVICE_ON = RegisteredOn,
        NoLink = LinkOff,
        REMOTE_DEVICE_LINK_LOST = LinkOff,
        CPE_EVT_LINKON = LinkOn,
        CPE_EVT_LINKOFF = LinkOff,
        CPE_EVT_DBLINK = RegisteredOn,
        ConnectionUp = LinkOn,
        ConnectionDown = LinkOff,
        Link = LinkOn,
        LinkUp = LinkOn,
        REMOTE_DEVICE_LINK_CREATED = LinkOn,
        /// <summary>
        /// Restarts the count at SessionIdChanged + 1 = 7, so CPE_EVT_AGENTCHANGE (8) through
        /// ServiceChanged (11) stay clear of the alias values.
        /// </summary>
        CPE_EVT_IRUP = SessionIdChanged + 1,
        CPE_EVT_AGENTCHANGE,
        RESTORE_REMOTE,
        ResetRegisterConfigData,
        ServiceChanged,
        // The sector reads a unit's registration configuration when its machine enters Registered.
        UpdateRegisterConfigIndicies = RegisteredOn,
        // Members 016 names (their own values, after the device values).
        CLOSE_IDU_EVENT = 1000,
        CPE_OP_EVENT = 1001,
        DISCONNECTED = 1002,
        EXIT = 1003,
        HasBeenDisconnected = 1004,
        LinkDisconnection = 1005,
        TO_RESET_EVENT = 1006,
        swLinkDown = 1007,
    }

    public enum CpeWorkingModes
    {
        /// <summary>
        /// Unknown is 1 and Scanning is 13; the aliases below point at the values 3 to 10.
        /// </summary>
        Unknown = 1,
        Normal,
        FullCompatibilityRemoteUpgradeAvailable,
        FullCompatibilityLocalUpgradeAvailable,
        RestrictedCompatibilityRemoteUpgradeRecomended,
        RestrictedCompatibilityLocalUpgradeRecomended,
        SoftwareUpgradeRemoteUpgradeRequired,
        SoftwareUpgradeLocalUpgradeRequired,
        VersionsIncompatibilityRemoteUpgradeRequired,
        VersionsIncompatibilityLocalUpgradeRequired,
        Connected,
        Registered,
        Scanning,
        // Names of the upgrade modes in 006's working-mode converter (DU: the remote side, AU: the local side).
        DU_SW_Upgrade_Available = FullCompatibilityRemoteUpgradeAvailable,
        AU_SW_Upgrade_Available = FullCompatibilityLocalUpgradeAvailable,
        DU_SW_Upgrade_Recommended = RestrictedCompatibilityRemoteUpgradeRecomended,
        AU_SW_Upgrade_Recommended = RestrictedCompatibilityLocalUpgradeRecomended,
        DU_SW_Upgrade_Required_and_Freq_Mismatch = SoftwareUpgradeRemoteUpgradeRequired,
        AU_SW_Upgrade_Required_and_Freq_Mismatch = SoftwareUpgradeLocalUpgradeRequired,
        DU_Freq_Mismatch = VersionsIncompatibilityRemoteUpgradeRequired,
        AU_Freq_Mismatch = VersionsIncompatibilityLocalUpgradeRequired,
    }

    public enum DeviceTypeState
    {
        /// <summary>
        /// Unknown 0, Bts 1, Cpe 2, CpePointToPoint 3, BtsPointToPoint 4, Active 5.
        /// </summary>
        Unknown,
        Bts,
        Cpe,
        CpePointToPoint,
        BtsPointToPoint,
        Active,
        // Names that the upgrade devices (008) give their kind before the unit reports its own.
        UNKNOWN = Unknown,
        /// <summary>
        /// Pelterel shares 1 with Bts, while Hsu, MASTER and CpeODU all share 2 with Cpe, so the
        /// value 2 alone cannot tell which of those names was meant.
        /// </summary>
        Pelterel = Bts,
        Hsu = Cpe,
        MASTER = Cpe,
        // 013: a terminal's outdoor unit (its package tree is the CPE one).
        CpeODU = Cpe,
        // Members 016 names (their own values, after the device values).
        CPESource = 1000,
        CPETarget = 1001,
    }

    public enum EConflictStates
    {
        /// <summary>
        /// none is -1 and None is 5: they differ only in case but are separate values. The explicit
        /// run starts at noConflict = 1, giving conflictSingle 2, conflictDual 3 and CR_ERR 4.
        /// </summary>
        none = -1,
        noConflict = 1,
        conflictSingle,
        conflictDual,
        CR_ERR,
        None,
        // Members 016 names (their own values, after the device values).
        ConflictsDFS = 1000,
        ConflictsHSSDFS = 1001,
    }

    public enum FeatureVersion2K
    {
        eAgentVersion_2085 = 2085,
    }

    public enum FeatureVersion5K
    {
        eAgentVersion_3_0_1_0 = 3010,
        eAgentVersion_3_0_2_0 = 3020,
        eAgentVersion_3_0_2_5 = 3025,
        eAgentVersion_3_0_3_0 = 3030,
        eAgentVersion_3_0_3_5 = 3035,
        eAgentVersion_3_0_4_0 = 3040,
        eAgentVersion_3_0_4_5 = 3045,
        eAgentVersion_3_0_5_0 = 3050,
        eAgentVersion_3_0_5_5 = 3055,
        eAgentVersion_3_0_6_0 = 3060,
        eAgentVersion_3_0_6_5 = 3065,
        eAgentVersion_3_0_7_0 = 3070,
        eAgentVersion_3_0_7_5 = 3075,
        eAgentVersion_3_0_8_0 = 3080,
        eAgentVersion_3_0_8_5 = 3085,
        eAgentVersion_3_0_9_0 = 3090,
        eAgentVersion_3_0_9_5 = 3095,
        eAgentVersion_3_1_0_5 = 3105,
        eAgentVersion_3_1_1_0 = 3110,
        eAgentVersion_3_1_1_5 = 3115,
        eAgentVersion_3_1_2_0 = 3120,
        eAgentVersion_3_1_2_5 = 3125,
        eAgentVersion_3_1_3_0 = 3130,
        eAgentVersion_3_1_3_5 = 3135,
        eAgentVersion_3_1_4_0 = 3140,
        eAgentVersion_3_1_4_5 = 3145,
        eAgentVersion_3_1_5_0 = 3150,
        eAgentVersion_3_1_5_1 = 3151,
        eAgentVersion_3_1_5_2 = 3152,
        eAgentVersion_3_1_5_3 = 3153,
        eAgentVersion_3_1_5_5 = 3155,
        eAgentVersion_3_1_6_0 = 3160,
        eAgentVersion_3_1_7_0 = 3170,
        eAgentVersion_3_1_7_5 = 3175,
        eAgentVersion_3_1_8_0 = 3180,
        eAgentVersion_3_1_8_1 = 3181,
        eAgentVersion_3_1_8_2 = 3182,
        eAgentVersion_3_1_8_5 = 3185,
        eAgentVersion_3_1_9_0 = 3190,
        eAgentVersion_3_2_1_0 = 3210,
        eAgentVersion_3_2_2_0 = 3220,
        eAgentVersion_3_2_2_5 = 3225,
        eAgentVersion_3_2_3_0 = 3230,
        eAgentVersion_3_3_0_5 = 3305,
        eAgentVersion_3_3_1_0 = 3310,
        eAgentVersion_3_3_1_5 = 3315,
        eAgentVersion_3_3_2_0 = 3320,
        /// <summary>
        /// From here the names are aliases or markers: FeatureVersion3050, Version3050 and _3_0_5_0
        /// all equal eAgentVersion_3_0_5_0, and Release35 and Release_3_5_0 are both 3500.
        /// </summary>
        FeatureVersion3050 = 3050,
        FeatureVersion3160 = 3160,
        Release16 = 1600,
        Release35 = 3500,
        Release39 = 3900,
        Release_3_5_0 = 3500,
        Release_4_3_0 = 4300,
        Release_4_6_0 = 4600,
        Release_4_6_5 = 4650,
        Release_4_7_0 = 4700,
        Release_5_1_0 = 5100,
        Release_7_5_17 = 7517,
        Release_8_1_0 = 8100,
        /// <summary>
        /// Soft3_1_3_0 and Version3130 both equal eAgentVersion_3_1_3_0, and Version3065 and
        /// Version_3190 likewise match their eAgentVersion names.
        /// </summary>
        Soft3_1_3_0 = 3130,
        Version3050 = 3050,
        Version3065 = 3065,
        Version3130 = 3130,
        Version_3190 = 3190,
        _3_0_5_0 = 3050,
    }

    public enum FtaEventIds
    {
        /// <summary>
        /// UserLogedIn is 0 and NewProjectEntered is 12; every name from UserAppLogIn on is an
        /// alias of one of these.
        /// </summary>
        UserLogedIn,
        PasswordAccepted,
        ApplicationStopped,
        ProjectExistsNoDeviceConnected,
        ProjectExistsDeviceConnected,
        ProjectNotExistsNoDeviceConnected,
        ProjectNotExistsDeviceConnected,
        ManualModeSelected,
        OrderSelected,
        StartProcessing,
        BackToTaskTable,
        BackToProjectInput,
        NewProjectEntered,
        UserAppLogIn = UserLogedIn,
        PasswordValidated = PasswordAccepted,
        UserAppLogOut = ApplicationStopped,
        /// <summary>
        /// ManualSelectionWhenAnyConnected takes 4 (ProjectExistsDeviceConnected), while
        /// OrderSelectionWhenAnyConnected takes 3 (ProjectExistsNoDeviceConnected).
        /// </summary>
        ManualSelectionWhenAnyConnected = ProjectExistsDeviceConnected,
        OrderSelectionWhenAnyConnected = ProjectExistsNoDeviceConnected,
        OnlyNotExistProjectWhenDeviceDisConnected = ProjectNotExistsNoDeviceConnected,
        ManualSelectionWhenOnlyNotExistDeviceConnected = ProjectNotExistsDeviceConnected,
        ManualSelection = ManualModeSelected,
        BackToStart = BackToTaskTable,
        ChangeProject = BackToProjectInput,
    }

    public enum HbsOperationType
    {
        /// <summary>
        /// The values run from Unknown 0 to IEEE802dot16j 4; HBS below is 1001 and is not the same
        /// value as HBS_BASE (3).
        /// </summary>
        Unknown,
        Carrier,
        Residential,
        HBS_BASE,
        IEEE802dot16j,
        // Members 016 names (their own values, after the device values).
        Broadband = 1000,
        HBS = 1001,
        HCT = 1002,
        HSU = 1003,
        HbsDr = 1004,
        NOT_LEGACY = 1005,
        Paramount = 1006,
        Professional = 1007,
        Ptp = 1008,
        TDD = 1009,
    }
}
