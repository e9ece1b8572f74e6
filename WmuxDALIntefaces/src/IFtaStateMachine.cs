using System;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Represents State machine for FTA process
    /// </summary>
    public interface IFtaStateMachine : IPassiveStateMachine, IDisposable
    {
        /// <summary>
        /// Raised with the FTA event ID once an FTA transition completes.
        /// </summary>
        event Action<FtaEventIds> FtaTransitionCompleted;

        event TransitionCompletedEventHandler TransitionCompleted;
    }
}
