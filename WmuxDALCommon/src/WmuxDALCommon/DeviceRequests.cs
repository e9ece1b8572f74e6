// The project's own small types that the device classes (DeviceBase and its 008/009 subclasses),
// the upgrade services and the telnet RADIUS login use but that no file declared. Written from
// their callers, only the members called.
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>A GetDataRequest that waits while the device's SNMP link is busy (DeviceBase.m_requestQueue).</summary>
    public class RequestItem
    {
        public RequestItem(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int index)
        {
            Interrupt = interrupt;
            Callback = callback;
            Index = index;
        }

        public BLConsts.eMPBLInterrupts Interrupt { get; private set; }
        public ResultCallback<IUIResponse> Callback { get; private set; }
        public int Index { get; private set; }
    }

    /// <summary>The answer of a device request that DeviceBase hands to the caller's callback.</summary>
    public class UIResponse : IUIResponse
    {
        public UIResponse(object dataObject, GlobalConsts.eCommunityType community, BLConsts.eMPBLInterrupts interrupt,
                          string sessionId, GlobalConsts.ErrorStatusSNMP errorStatus)
        {
            DataObject = dataObject;
            Community = community;
            Interrupt = interrupt;
            SessionID = sessionId;
            ErrorStatus = errorStatus;
        }

        public string SessionID { get; private set; }
        public int SnmpMsgID { get; set; }
        public BLConsts.eMPBLInterrupts Interrupt { get; private set; }
        public GlobalConsts.eCommunityType Community { get; private set; }
        public GlobalConsts.ErrorStatusSNMP ErrorStatus { get; private set; }
        public object DataObject { get; private set; }
    }

    /// <summary>CTimer.Fire: an action of the sequence is due.</summary>
    public delegate void FireEventHandler(object sender, FireEventArgs e);

    /// <summary>
    /// The state of a unit's Linux (ULC) software-command state machine, as the ulcSwStatus MIB
    /// attribute reports it (SwuDeviceUlcBase casts the number).
    /// </summary>
    public enum UlcSmStatuses
    {
        None = 0,
        InProccess = 1,
        Error = 2,
        PendingReset = 3
    }
}

namespace WmuxDALCommon.Services
{
    /// <summary>Outcome of the telnet RADIUS login (TelnetAuthentificationService); the other names are those its users (009, 019) give the same outcomes.</summary>
    public enum TesnetAuthentificationStatus
    {
        /// <summary>"RADIUS authentication ok" with read/write access.</summary>
        Success,
        /// <summary>No answer, "Login incorrect" or no positive status line.</summary>
        Reject,
        /// <summary>"Sorry, session limit reached."</summary>
        Busy,
        /// <summary>"Maximum number of allowed users reached"</summary>
        TooManyUsers,
        /// <summary>Logged in, but the status line says read-only.</summary>
        InsufficientAccessLevel,

        // 009's RADIUS renewal logs off on Ok, which the telnet login never reports.
        Ok = InsufficientAccessLevel + 1,
        Succeeded = Success,
        AccessRejected = Reject,
        Fail = Reject,
        ActiveSessionExists = Busy,
        ConnectionLimitReached = Busy,
        UsersLimitReached = TooManyUsers,
        GeneralUserLogedIn = InsufficientAccessLevel
    }
}

namespace WmuxDALCommon.SoftwareUpgrade
{
    /// <summary>What a device's recovery needs (013 SwuDeviceRecoveryViewModel), kept per discovered IP.</summary>
    public class RecoveryDataItem
    {
        public RecoveryDataItem(string ip, string serialNumber, string freqId, string sectorId, int channelBandwidth, GlobalConsts.eCPUId cpuId)
        {
            Ip = ip;
            SerialNumber = serialNumber;
            FreqId = freqId;
            SectorId = sectorId;
            ChannelBandwidth = channelBandwidth;
            CpuId = cpuId;
        }

        public string Ip { get; private set; }
        public string SerialNumber { get; private set; }
        public string FreqId { get; private set; }
        public string SectorId { get; private set; }
        public int ChannelBandwidth { get; private set; }
        public GlobalConsts.eCPUId CpuId { get; private set; }
    }
}
