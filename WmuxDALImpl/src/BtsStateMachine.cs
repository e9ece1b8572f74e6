/*
 * Drives a BTS device through five connection and transceiving states, starting in ConnectionOff.
 * The constructor builds one State object per StateID value and then fills each state's
 * Transitions table, keyed by the target state's ID, with a Transition that runs one BtsCommon
 * action from the hook object. ConnectionOff can move to every state, including itself, while
 * BitFailed can only return to ConnectionOff. The enter and exit handlers are all empty, so the
 * work of each state change is in the transition actions.
 */
using System.Security.Cryptography;
using LogoFX.Async;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    class BtsStateMachine : PassiveStateMachine
    {
        /// <summary>
        /// The integer values are the keys under which every transition is registered, so
        /// renumbering a member changes which transition a given ID selects.
        /// </summary>
        private enum StateID : int
        {
            ConnectionOff = 0,
            Inactive = 1,
            TransceivingOff = 2,
            TransceivingOn = 3,
            BitFailed = 4
        }
        private State m_connectionOff;
        private State m_inactive;
        private State m_transceivingOff;
        private State m_transceivingOn;
        private State m_bitFailed;
        /// <summary>
        /// Supplies every transition action; it is set from the constructor's hook and cleared by
        /// Dispose.
        /// </summary>
        private BtsCommon m_bts = null;

        public BtsStateMachine(object hook)
        {
            // hook must be a BtsCommon: the as-cast gives null for anything else, and the first
            // m_bts member access below then throws NullReferenceException.
            m_bts = hook as BtsCommon;
            Manager = m_bts;

            m_connectionOff = new State((int)StateID.ConnectionOff, EnterConnectionOff, ExitConnectionOff);
            m_inactive = new State((int)StateID.Inactive, EnterInactive, ExitInactive);
            m_transceivingOff = new State((int)StateID.TransceivingOff, EnterTransceivingOff, ExitTransceivingOff);
            m_transceivingOn = new State((int)StateID.TransceivingOn, EnterTransceivingOn, ExitTransceivingOn);
            m_bitFailed = new State((int)StateID.BitFailed, EnterBitFailed, ExitBitFailed);
            
            // Transitions out of ConnectionOff lead to Inactive, TransceivingOff, TransceivingOn
            // and BitFailed; entering Inactive runs InactiveOn.
            Transition inactive = new Transition(m_inactive);
            inactive.Actions.Add(m_bts.InactiveOn);
            m_connectionOff.Transitions.Add((int)StateID.Inactive, inactive);

            Transition transceivingOff = new Transition(m_transceivingOff);
            transceivingOff.Actions.Add(m_bts.TransceivingOff);
            m_connectionOff.Transitions.Add((int)StateID.TransceivingOff, transceivingOff);

            Transition transceivingOn = new Transition(m_transceivingOn);
            transceivingOn.Actions.Add(m_bts.TransceivingOn);
            m_connectionOff.Transitions.Add((int)StateID.TransceivingOn, transceivingOn);

            Transition bitFailded = new Transition(m_bitFailed);
            bitFailded.Actions.Add(m_bts.BitFailed);
            m_connectionOff.Transitions.Add((int)StateID.BitFailed, bitFailded);

            // From TransceivingOff the reachable states are Inactive, ConnectionOff and
            // TransceivingOn; there is no direct route to BitFailed.
            Transition inactive1 = new Transition(m_inactive);
            inactive1.Actions.Add(m_bts.InactiveOn);
            m_transceivingOff.Transitions.Add((int)StateID.Inactive, inactive1);

            Transition connectionOff = new Transition(m_connectionOff);
            connectionOff.Actions.Add(m_bts.ConnectionOff);
            m_transceivingOff.Transitions.Add((int)StateID.ConnectionOff, connectionOff);

            Transition transceivingOn1 = new Transition(m_transceivingOn);
            transceivingOn1.Actions.Add(m_bts.TransceivingOn);
            m_transceivingOff.Transitions.Add((int)StateID.TransceivingOn, transceivingOn1);

            // From TransceivingOn the reachable states are Inactive, ConnectionOff and
            // TransceivingOff.
            Transition inactive2 = new Transition(m_inactive);
            inactive2.Actions.Add(m_bts.InactiveOn);
            m_transceivingOn.Transitions.Add((int)StateID.Inactive, inactive2);

            Transition connectionOff2 = new Transition(m_connectionOff);
            connectionOff2.Actions.Add(m_bts.ConnectionOff);
            m_transceivingOn.Transitions.Add((int)StateID.ConnectionOff, connectionOff2);

            Transition transceivingOff2 = new Transition(m_transceivingOff);
            transceivingOff2.Actions.Add(m_bts.TransceivingOff);
            m_transceivingOn.Transitions.Add((int)StateID.TransceivingOff, transceivingOff2);

            // From Inactive the reachable states are TransceivingOn, ConnectionOff and
            // TransceivingOff.
            Transition transceivingOn2 = new Transition(m_transceivingOn);
            transceivingOn2.Actions.Add(m_bts.TransceivingOn);
            m_inactive.Transitions.Add((int)StateID.TransceivingOn, transceivingOn2);

            Transition connectionOff3 = new Transition(m_connectionOff);
            connectionOff3.Actions.Add(m_bts.ConnectionOff);
            m_inactive.Transitions.Add((int)StateID.ConnectionOff, connectionOff3);

            Transition transceivingOff3 = new Transition(m_transceivingOff);
            transceivingOff3.Actions.Add(m_bts.TransceivingOff);
            m_inactive.Transitions.Add((int)StateID.TransceivingOff, transceivingOff3);

            // BitFailed has one exit only, back to ConnectionOff, which runs the ConnectionOff
            // action.
            Transition connectionOff4 = new Transition(m_connectionOff);
            connectionOff4.Actions.Add(m_bts.ConnectionOff);
            m_bitFailed.Transitions.Add((int)StateID.ConnectionOff, connectionOff4);

            // A self-transition on ConnectionOff, so requesting ConnectionOff while already there
            // still runs the ConnectionOff action.
            Transition connectionOff5 = new Transition(m_connectionOff);
            connectionOff5.Actions.Add(m_bts.ConnectionOff);
            m_connectionOff.Transitions.Add((int)StateID.ConnectionOff, connectionOff5);

            // Called last, once every state's transition table is filled, with ConnectionOff as
            // the state passed in.
            Initialize(m_connectionOff);
        }

        /// <summary>
        /// Clears only m_bts; the states and transitions built in the constructor are left as they
        /// are.
        /// </summary>
        public override void Dispose()
        {
            m_bts = null;
        }

        private void EnterConnectionOff()
        {
            
        }
        private void ExitConnectionOff()
        {
            
        }
        private void EnterInactive()         
        {

        }
        private void ExitInactive()
        {

        }
        private void EnterTransceivingOff()
        {
            
        }
        private void ExitTransceivingOff()
        {
            
        }
        private void EnterTransceivingOn()
        {

        }
        private void ExitTransceivingOn()
        {

        }
        private void EnterBitFailed()
        {
            
        }
        private void ExitBitFailed()
        {

        }
    }
}
