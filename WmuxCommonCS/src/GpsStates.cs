/*
 * Lists GPS state values in two ranges. The members from Undefined through UsingInternalOn take
 * consecutive values starting at 1, and the external-GPS group starts at 1000, so the two ranges
 * never overlap.
 */
namespace WmuxCommonCS
{
    /// <summary>
    /// Possible GPS states
    /// </summary>
    public enum GpsStates
    {
        Undefined = 1,
        NotSynchronized,
        Fixed,
        ShortCircuit,
        Faulty,
        Synchronized,
        SynchronizedGlonass,
        SynchronizedBeidu,
        Acquired2D,
        Acquired3D,
        DeadReckoning,
        Disabled,
        Enable,
        Fix,
        Fix3D,
        FixOn,
        GpsStateCmdPps,
        GpsStateCmdPpsOnly,
        GpsStateGpsPps,
        GpsStateNoPps,
        GpsStateNotConfigured,
        GpsStateNotReady,
        GpsStatePpsOnly,
        GpsStateReady,
        Invalid,
        NA,
        NOT_SUPPORTED,
        Rtk,
        StatusNoFix,
        UsingInternal,
        /// <summary>
        /// UsingInternalOn is 31, being the 31st member counted from Undefined = 1; a member
        /// inserted above it shifts every later value in this run.
        /// </summary>
        UsingInternalOn,
        // Members 016 names (their own values, after the device values).
        EXTERNAL_GPS_NOT_CONNECTED = 1000,
        EXTERNAL_GPS_STATE_INIT_NOT_EXIST = 1001,
        EXTERNAL_GPS_SYNCHRONIZED = 1002,
        EXTERNAL_GPS_SYNCHRONIZED_GPS_U1 = 1003,
        EXTERNAL_GPS_SYNCHRONIZED_GPS_V1 = 1004,
        EXTERNAL_GPS_SYNCHRONIZED_GPS_V2 = 1005,
        EnabledNotSync = 1006,
        NotConnected = 1007,
    }

}
