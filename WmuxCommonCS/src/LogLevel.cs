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
        LL_EXCEPTION = 8,
        // Names that 012 logs with, joined to the levels above.
        Error = LL_ERROR,
        Notice = LL_INFO,
        INFO = LL_INFO,
        APP_TRACE = LL_INFO,
        Trace = LL_INFO,
        Info = LL_INFO,
        Debug = LL_INFO,
        DEBUG = LL_INFO,
        DetailedInfo = LL_INFO,
        Minor = LL_INFO,
        Event = LL_USER,
        Warning = LL_USER,
        WARNING = LL_USER,
        ERROR = LL_ERROR,
        LOG_ERROR = LL_ERROR,
        DEBUG_ERROR = LL_ERROR,
        iERROR_LEVEL = LL_ERROR,
        WRITE_TO_FILE = 16,
        // Names that 022 logs with.
        info = LL_INFO,
        warn = LL_USER,
        // Names that 019 logs with.
        LOG_LEVEL_INFO = LL_INFO,
        logTRACE = LL_INFO,
        Level_1 = LL_INFO,
        LOG_LEVEL_ERROR = LL_ERROR,
        eERROR = LL_ERROR,
        Level_3 = LL_ERROR,
        // Names that 013 and 017 log with.
        CRITICAL = LL_ERROR,
        CriticalError = LL_ERROR,
        LERROR = LL_ERROR,
        FullDebug = LL_INFO,
        // Names that 016 logs with.
        ErrorPopup = LL_ERROR,
        Low = LL_INFO,
        eError = LL_ERROR,
    };
}
