using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// Event ids that CpeStateMachine's transitions are keyed by. The remote units send
    /// CpeRemoteEventID (cast to int) to the machine, so each name carries the value of that id.
    /// </summary>
    public enum EventMessage
    {
        LINK_ON = CpeRemoteEventID.LinkOn,
        LINK_OFF = CpeRemoteEventID.LinkOff,
        SERVICE_ON = CpeRemoteEventID.RegisteredOn,
        SERVICE_OFF = CpeRemoteEventID.RegisteredOff,
        NOT_FETCHED = CpeRemoteEventID.NoService,
    }

    /// <summary>Event ids of the directly attached unit's machine (CpeDirectStateMachine).</summary>
    public static class CBLDeviceCpeEvents
    {
        /// <summary>CCpeManagerDirect sends CpeDirectEventID (cast to int); each name carries that id's value.</summary>
        public enum CpeEvents
        {
            ttransceivingOn = CpeDirectEventID.TransceivingOn,
            ttransceivingOff = CpeDirectEventID.ConnectionOff,
            bitFailed = CpeDirectEventID.BitFailed,
            startSpectrum = CpeDirectEventID.START_MEASURE,
            endSpectrum = CpeDirectEventID.STOP_MEASURE,
            linkOn = CpeDirectEventID.LinkOn,
            linkOff = CpeDirectEventID.LinkOff,
        }
    }

    /// <summary>Event ids of the sync unit's machine (SyncStateMachine); SyncDevice sends SyncEventID.</summary>
    internal static class Feature
    {
        internal enum FState
        {
            MODE_DISABLED = SyncEventID.ConnectionOff,
            MODE_TX_ON = SyncEventID.TransceivingOn,
        }
    }
}
