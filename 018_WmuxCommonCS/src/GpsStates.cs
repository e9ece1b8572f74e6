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
    }

}
