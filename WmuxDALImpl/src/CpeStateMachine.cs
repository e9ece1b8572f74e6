/*
 * Builds a hierarchical state machine for a remote device. LinkOn has Registered, Unregistered and
 * NoService as substates, while LinkOff and Init stand beside it, and the machine starts in Init.
 * Transitions are keyed by EventMessage values, and each one runs one of the device's remote
 * actions for link on, link off, service on or service off. The hook object must implement
 * IRemoteStateDriven; otherwise the constructor returns without building any state. All enter and
 * exit handlers are empty, so the machine's effects come only from the transition actions.
 */
namespace WmuxDALImpl
{
    using WmuxDALCommon;
    using WmuxDALIntefaces;

    public class CpeStateMachine : PassiveStateMachine, IRemoteDeviceStateMachine
    {
        #region StateId enum

        /// <summary>
        /// The numeric values of these members serve as the state ids passed to each State.
        /// </summary>
        public enum StateID
        {
            LinkOn,
            LinkOff,
            Registered,
            Init,
            Unregistered,
            NoService,
        }

        #endregion

        #region StateMachine members

        private State m_linkOn;
        private State m_linkOff;
        private State m_registered;
        private State m_unregistered;
        private State m_init;
        private State m_noService;

        #endregion 
        /// <summary>
        /// This is the device whose remote actions the transitions run; it also becomes Manager,
        /// and Dispose clears it.
        /// </summary>
        private IRemoteStateDriven _device;//Cpe

        public CpeStateMachine(object hook)
        {
            _device = hook as IRemoteStateDriven;
            // With a hook of the wrong type, Manager and all states stay unset and Initialize is
            // never called.
            if (_device == null)
                return;
            Manager = _device;

            m_linkOn = new State((int)StateID.LinkOn, EnterLinkOn, ExitLinkOn);
            m_linkOff = new State((int)StateID.LinkOff, EnterLinkOff, ExitLinkOff);
            m_registered = new State((int)StateID.Registered, EnterRegistered, ExitRegistered);
            m_unregistered = new State((int)StateID.Unregistered, EnterUnregistered, ExitUnregistered);
            m_init = new State((int)StateID.Init, EnterInit, ExitInit);
            m_noService = new State((int)StateID.NoService, EnterNoService, ExitNoService);

            m_linkOn.Substates.Add(m_registered);
            m_linkOn.Substates.Add(m_unregistered);
            m_linkOn.Substates.Add(m_noService);

            // Entering LinkOn lands in NoService until a SERVICE_ON or SERVICE_OFF event moves it
            // on.
            m_linkOn.InitialState = m_noService;

            // Wiring: LINK_OFF leads from LinkOn or Init to LinkOff. LINK_ON leads from LinkOff or
            // Init to LinkOn. SERVICE_ON leads from NoService or Unregistered to Registered.
            // SERVICE_OFF leads from NoService or Registered to Unregistered.
            Transition transition = new Transition(m_linkOff);
            transition.Actions.Add(_device.LinkOffStateRemoteAction);
            m_linkOn.Transitions.Add((int)EventMessage.LINK_OFF, transition);
            // The variable is reused, but each assignment is a new Transition, so transitions
            // registered earlier are not changed.
            transition = new Transition(m_linkOn);
            transition.Actions.Add(_device.LinkOnStateRemoteAction);
            m_linkOff.Transitions.Add((int)EventMessage.LINK_ON, transition);
            transition = new Transition(m_linkOn);
            transition.Actions.Add(_device.LinkOnStateRemoteAction);
            m_init.Transitions.Add((int)EventMessage.LINK_ON, transition);
            transition = new Transition(m_linkOff);
            transition.Actions.Add(_device.LinkOffStateRemoteAction);
            m_init.Transitions.Add((int)EventMessage.LINK_OFF, transition);
            transition = new Transition(m_registered);
            transition.Actions.Add(_device.ServiceOnStateRemoteAction);
            m_noService.Transitions.Add((int)EventMessage.SERVICE_ON, transition);
            transition = new Transition(m_unregistered);
            transition.Actions.Add(_device.ServiceOffStateRemoteAction);
            m_noService.Transitions.Add((int)EventMessage.SERVICE_OFF, transition);
            transition = new Transition(m_registered);
            transition.Actions.Add(_device.ServiceOnStateRemoteAction);
            m_unregistered.Transitions.Add((int)EventMessage.SERVICE_ON, transition);
            transition = new Transition(m_unregistered);
            transition.Actions.Add(_device.ServiceOffStateRemoteAction);
            m_registered.Transitions.Add((int)EventMessage.SERVICE_OFF, transition);
            transition = new Transition(m_linkOn);
            transition.Actions.Add(_device.LinkOffStateRemoteAction);
            m_linkOn.Transitions.Add((int)EventMessage.NOT_FETCHED, transition);
            // The machine is started in Init only after every state and transition has been wired.
            Initialize(m_init);
        }

        /// <summary>
        /// Only the device reference is dropped; the states and transitions stay as built.
        /// </summary>
        public override void Dispose()
        {
            _device = null;
        }
        #region State machine missing logic
        void EnterLinkOn()
        {
        }

        void ExitLinkOn()
        {
        }

        void EnterLinkOff()
        {
        }

        void ExitLinkOff()
        {
        }

        void EnterRegistered()
        {
        }

        void ExitRegistered()
        {
        }

        void EnterUnregistered()
        { }
        void ExitUnregistered()
        {
        }

        void EnterInit()
        {
        }

        void ExitInit()
        {
        }

        void EnterNoService()
        {
        }

        void ExitNoService()
        {
        }
        #endregion State machine missing logic
    }
}
