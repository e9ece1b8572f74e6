/*
 * Starts periodic logging, exposes a finished event and offers cleanup.
 */
using System;

namespace WmuxDALIntefaces.RW_Tools
{
    public interface IPeriodicLoggerManager
    {
        void StartLoggingProcess();
        event System.Action OnTaskFinished;
        void Cleanup();
    }
}
