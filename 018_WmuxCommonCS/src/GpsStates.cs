namespace WmuxCommonCS
{
    /// <summary>
    /// Possible GPS states
    /// </summary>
    public enum GpsStates
    {
        /// <summary>
        /// Later states count up from 1, so Synchronized is 6. Inserting a member shifts all later
        /// values.
        /// </summary>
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
        UsingInternalOn,
    }

}
