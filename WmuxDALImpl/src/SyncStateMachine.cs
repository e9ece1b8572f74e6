using System;
using WmuxDALCommon;

namespace WmuxDALImpl
{
    /// <summary>
    /// Two-state machine: ConnectionOff and TransceivingOn. It starts in ConnectionOff, and each
    /// transition runs the matching SyncDevice action.
    /// </summary>
    internal class SyncStateMachine : PassiveStateMachine
    {
        // State instances
        private State m_connectionOff;
        private State m_transceivingOn;

        // State  IDs
        public enum StateID
        {
            ConnectionOff                       = 0,
            TransceivingOn
        };

        private SyncDevice _syncDevice;

        /// <summary>
        /// The hook must be a SyncDevice. Any other object leaves _syncDevice null, and the
        /// transitions below then fail when their action delegates are bound.
        /// </summary>
        public SyncStateMachine(Object hook)
        {
            _syncDevice = hook as SyncDevice;
            /* To reduce casting of the manager in every action method, it is initialized by the most
            commonly used type and stored in the base class */
            this.Manager = _syncDevice;

            // Define the states in this state machine
            m_connectionOff = new State((int)StateID.ConnectionOff, new EntryHandler(EnterConnectionOff), new ExitHandler(ExitConnectionOff));
            m_transceivingOn = new State((int)StateID.TransceivingOn, new EntryHandler(EnterTransceivingOn), new ExitHandler(ExitTransceivingOn));

            // Create links between states (events)
            Transition setTransceivingOn = new Transition(m_transceivingOn);
            setTransceivingOn.Actions.Add(new ActionHandler(_syncDevice.TransceivingOn));
            // MODE_TX_ON is accepted only from ConnectionOff. In TransceivingOn this event has no
            // transition.
            m_connectionOff.Transitions.Add((int)Feature.FState.MODE_TX_ON, setTransceivingOn);

            Transition setConnectionOff = new Transition(m_connectionOff);
            setConnectionOff.Actions.Add(new ActionHandler(_syncDevice.ConnectionOff));
            // MODE_DISABLED from TransceivingOn returns to ConnectionOff and runs
            // SyncDevice.ConnectionOff.
            m_transceivingOn.Transitions.Add((int)Feature.FState.MODE_DISABLED, setConnectionOff);

            // A separate Transition object is made for the self-loop, so MODE_DISABLED in
            // ConnectionOff still runs ConnectionOff again.
            setConnectionOff = new Transition(m_connectionOff);
            setConnectionOff.Actions.Add(new ActionHandler(_syncDevice.ConnectionOff));
            m_connectionOff.Transitions.Add((int)Feature.FState.MODE_DISABLED, setConnectionOff);

            // Initialize comes last, because both states and all their transitions must exist
            // first.
            Initialize(m_connectionOff);
        }

        /// <summary>
        /// Only the device reference is released here. The states stay, so the machine must not
        /// receive events after Dispose.
        /// </summary>
        public override void Dispose()
        {
            _syncDevice = null;
        }

        // State entry/exit actions
        private void EnterConnectionOff()
        {
        }

        private void ExitConnectionOff()
        {
        }

        private void EnterTransceivingOn()
        {
        }

        private void ExitTransceivingOn()
        {
        }
    }
}
