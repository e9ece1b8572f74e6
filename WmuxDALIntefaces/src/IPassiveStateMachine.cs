/*
 * A disposable state machine driven by Execute and by Send, which takes an int event id and
 * arguments. It exposes the current state id, a TransitionCompleted event and a manager object.
 */
using System;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IPassiveStateMachine : IDisposable
    {
        void Execute();
        void Send(int eventID,params object[] args);
        int CurrentStateID{get;}
        event TransitionCompletedEventHandler TransitionCompleted;
        object Manager { get; }
    }
}
