using System;

namespace WmuxCommonCS
{
    /// <summary>
    /// Log level flags
    /// </summary>
    [Flags]
    public enum LogLevel
    {
        /// <summary>
        /// Powers of two, so levels combine: LL_INFO | LL_ERROR is 5.
        /// </summary>
        LL_INFO = 1,
        LL_USER = 2,
        LL_ERROR = 4,
        LL_EXCEPTION = 8
    };
}
