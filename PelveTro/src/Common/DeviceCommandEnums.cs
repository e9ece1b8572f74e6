using WmuxDALIntefaces.AntennaAlignment;

namespace PelveTro
{
    // The values that 016's screens write to the device (SetAttributeData) or compare with what it
    // reports, named as the callers name them; nobody else in the repo declares them.

    /// <summary>The unit's two-state MIB switches (2 = disabled, 1 = enabled, as SNMP TruthValue).</summary>
    public enum TriState { TriStateEnabled = 1, TriStateDisabled = 2 }

    /// <summary>Base-station operation modes written to MibAttributes.BtsOpMode.</summary>
    public enum BtsOpMode { Notop = 0, Active = 1, Standby = 2 }

    /// <summary>The modes of MibAttributes.BtsOpMode that the point-to-point toolbar offers.</summary>
    public enum eAvailableBtsModes { Active = 1, Standby = 2 }

    /// <summary>How a set is sent: OnlyHot writes the scalar (index 0) at once.</summary>
    public static class eSnmpSetMode { public const int OnlyHot = 0; }

    /// <summary>Bridging flavour written with the bridging state of the Ethernet page.</summary>
    public enum eBridgingFlavors { CpeBridgingFlavor = 1, BtsBridgingFlavor = 2 }

    /// <summary>Commands of MibAttributes.AlignmentCmd (the alignment dialog).</summary>
    public enum AlignmentUserCommand { StartAlignment = 1, StartMeasuring = 2, FinishProcess = 3, AbortAlignmentNoWrite = 4 }

    /// <summary>The alignment states of a remote unit, as IAntenna.AntennaAlignmentState reports them.</summary>
    public static class AntennaAligmentState
    {
        public const DeviceAlignmentStatuses NotAligned = DeviceAlignmentStatuses.AlignmentRequiredFirst;
        public const DeviceAlignmentStatuses Aligning = DeviceAlignmentStatuses.AlignmentInProcessFirst;
    }

    /// <summary>Ethernet port settings of the unit.</summary>
    public static class EthernetIpAddress
    {
        /// <summary>The supported-mode value of SwFeature.SecondaryManagementInterface.</summary>
        public enum SecondardyManagementVlanLanModes { OnlyDisabled = 0, CanControlAutoNegotiation = 1, CanControlAutoNegotiationAnd1GigFd = 2, AutoNegotiationOnly = 3 }
    }

    /// <summary>Text rules of the device dialogs.</summary>
    public static class DevicesConsts
    {
        /// <summary>Characters that a site name or location may not hold (the device's own separators).</summary>
        public static readonly char[] ForbiddenSymbolsForSiteName = { ',', ';', '"', '\'', '\\' };
    }
}
