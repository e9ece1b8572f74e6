/*
 * Tracks a two-state connection on PassiveStateMachine, starting in ConnectionOff. Each event is
 * routed through the current state's table, keyed by its EventID integer, to a CGSSManager action.
 * ConnectionOn and ConnectionOff move between the states. ReadOnlyStateChanged in either state,
 * and LinkStatusChanged in ConnectionOn, are self-transitions that only run their action. The
 * action methods set ActionResult to an EventID or to the args array.
 */
using System;
using WmuxDALCommon;

namespace WmuxBusinessLogic
{
    public class CGSSStateMachine : PassiveStateMachine
    {
        /// <summary>
        /// The unnumbered members take 0 to 3 in order, and OperatingStateIndependent is pinned to
        /// 100, clear of them. These int values are the transition keys, so reordering the members
        /// changes the routing.
        /// </summary>
        public enum EventID
        {
            ConnectionOn,
            ConnectionOff,
            ReadOnlyStateChanged,
            LinkStatusChanged,
            // 025: the independent operating state.
            OperatingStateIndependent = 100
        }

        public enum StateID
        { 
            ConnectionOn,
            ConnectionOff
        }

        private State m_stConnectionOn;
        private State m_stConnectionOff;
        private CGSSManager m_manager;

        public CGSSStateMachine(Object hook)
        {
            // hook must be a CGSSManager. Otherwise the cast gives null, and binding
            // m_manager.ConnectionOff below throws NullReferenceException.
            m_manager = hook as CGSSManager;

            m_stConnectionOff = new State((int)StateID.ConnectionOff, new EntryHandler(EnterConnectionOff), new ExitHandler(ExitConnectionOff));
            m_stConnectionOn = new State((int)StateID.ConnectionOn, new EntryHandler(EnterConnectionOn), new ExitHandler(ExitConnectionOn));
            
            Transition trn;            
            trn = new Transition(m_stConnectionOff);
            trn.Actions.Add(new ActionHandler(m_manager.ConnectionOff));
            m_stConnectionOn.Transitions.Add((int)EventID.ConnectionOff, trn);//ConnectionOff

            trn = new Transition(m_stConnectionOn);
            trn.Actions.Add(new ActionHandler(m_manager.ConnectionOn));
            m_stConnectionOff.Transitions.Add((int)EventID.ConnectionOn, trn);//ConnectionOn

            // ConnectionOff is also accepted while already off and reruns m_manager.ConnectionOff,
            // whereas ConnectionOn has no entry in ConnectionOn.
            trn = new Transition(m_stConnectionOff);
            trn.Actions.Add(new ActionHandler(m_manager.ConnectionOff));
            m_stConnectionOff.Transitions.Add((int)EventID.ConnectionOff, trn);//ConnectionOff

            //ReadOnlyStateChanged
            trn = new Transition(m_stConnectionOn);
            trn.Actions.Add(new ActionHandler(m_manager.ReadOnlyStateChanged)); 
            m_stConnectionOn.Transitions.Add((int)EventID.ReadOnlyStateChanged, trn);//ReadOnlyStateChanged

            trn = new Transition(m_stConnectionOff);
            trn.Actions.Add(new ActionHandler(m_manager.ReadOnlyStateChanged));
            m_stConnectionOff.Transitions.Add((int)EventID.ReadOnlyStateChanged, trn);//ReadOnlyStateChanged

            //Link status
            trn = new Transition(m_stConnectionOn);
            // Registered only in ConnectionOn, so ConnectionOff has no entry for event 3.
            trn.Actions.Add(new ActionHandler(m_manager.LinkStatusChanged));
            m_stConnectionOn.Transitions.Add((int)EventID.LinkStatusChanged, trn);

            //Initial state
            Initialize(m_stConnectionOff);

        }
        private void EnterConnectionOff() { return; }
        private void ExitConnectionOff() { return; }
        private void EnterConnectionOn() { return; }
        private void ExitConnectionOn() { return; }
        //Actions
        internal void ConnectionOff(Object[] args)
        {
            // Ignores args and stores the boxed EventID; ConnectionOn below does the same.
            ActionResult = (object)EventID.ConnectionOff;           
        }
        internal void ConnectionOn(Object[] args)
        {
            ActionResult = (object)EventID.ConnectionOn;            
        }
        //args - readOnly state
        internal void ReadOnlyStateChanged(Object[] args)
        {            
            // Null args skip the assignment and leave ActionResult unchanged; otherwise the whole
            // array becomes the result. LinkStatusChanged behaves the same.
            if (null != args)
                ActionResult = (object)args;
        }
        internal void LinkStatusChanged(Object[] args)
        {
            if (null != args)
                ActionResult = (object)args;
        }
    }
}
