using System;

namespace WmuxDALImpl
{
    /// <summary>
    /// specify modes in which timer runs
    /// </summary>
    [Flags]
    public enum TimerModes
    {
        /// <summary>
        /// not running
        /// </summary>
        None = 0,
        /// <summary>
        /// ticks are blocking other tick events
        /// </summary>
        Blocking = 1,
        /// <summary>
        /// ticks are not blocking other tick events
        /// </summary>
        Continuous = 2,
        /// <summary>
        /// use existing caller thread
        /// </summary>
        OnCallerThread = 4,
        /// <summary>
        /// fires once and is dropped (the names 008's schedulers use)
        /// </summary>
        SingleShot = None,
        /// <summary>
        /// fires every interval until unregistered
        /// </summary>
        Repeat = Continuous
    }
}
