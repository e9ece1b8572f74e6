/*
 * Builds a hierarchical link state machine on PassiveStateMachine. It has seven states, identified
 * by StateID: TDMOn, EthernetOn, NoServices and InstallOn sit under LinkOn, and the machine starts
 * in ConnectionOff. The constructor wires every transition as a target state plus one
 * CODUReflectionManager action, stored in the source state's table under the integer value of an
 * EventID. Which manager method runs therefore depends on both the current state and the event
 * number. State-change events move between states, while property-change events are
 * self-transitions that only run an action. The internal action methods report through
 * ActionResult, set either to an EventID or to the args array.
 */
using System;
using WmuxDALCommon;


namespace WmuxBusinessLogic
{
    public class CBLStateMachine : PassiveStateMachine
    {	
        /// <summary>
        /// Values 0 to 6 announce state changes and 7 to 15 announce property changes. The
        /// transition tables are keyed by the int value of these members, so renumbering one
        /// changes which transition its event reaches.
        /// </summary>
        public enum EventID
        {
            //State Change Notifications
            EIDLinkOn = 0,
            EIDLinkOff = 1,
            EIDConnectionOff = 2,
            EIDTDMOn = 3,
            EIDEthernetOn = 4,
            EIDNoServices = 5,
            EIDInstallOn = 6,
            //Property Change Notifications
            EIDTDMChanged = 7,
            EIDProductIDChanged = 8,
            EIDAgentVersionChanged = 9,
            EIDOperationModeChanged = 10,
            EIDVersionMismatchChanged = 11,
            EIDRemoteNotResponding = 12,
            EIDRemoteWakedUp = 13,
            EIDReadOnlyStateChanged = 14,
            EIDEcCounterChanged = 15,
            // The names 026's wizard managers and radio view give these notifications.
            eOpEvent_CONNECT = EIDLinkOff, eOpEvent_START = EIDConnectionOff, eOpEvent_STOP = EIDNoServices,
            /// <summary>
            /// Each alias takes the value of the member it is set to, so raising it is the same as
            /// raising that member. For example, eOpEvent_CONNECT equals EIDLinkOff, value 1: in
            /// ConnectionOff it runs m_manager.LinkOff and moves to LinkOff. Many names share a
            /// value, so ToString on such a value may return any of them; compare values, not
            /// names.
            /// </summary>
            eOpEvent_SWITCH_2_NORMAL_MODE = EIDLinkOn, eOpEvent_OM_SEND_LINK_PARAMS = EIDTDMChanged,
            eOpEvent_INSTALLED = EIDInstallOn, eOpEvent_SWITCH_2_EXTENDED_MODE = EIDOperationModeChanged,
            eOpEvent_SWITCH_2_TX_CONSTEL_TEST_SIGNAL_MODE = EIDEthernetOn, eOpEvent_SWITCH_TDM_BACKUP_MODE = EIDTDMOn,
            eOpEvent_SWITCH_2_LOOPBACK_TEST = EIDProductIDChanged, eOpEvent_RETEST = EIDRemoteWakedUp,
            eOpEvent_RF_DRIVER_CONFIG_CHANGE = EIDReadOnlyStateChanged,
            evTxOut = EIDConnectionOff, evOperationFaild = EIDLinkOff, evActivateLink = EIDLinkOn,
            evSetTxAntennaGain = EIDAgentVersionChanged, evMuteLink = EIDNoServices, evUnMuteLink = EIDEthernetOn,
            evSetTdmParams = EIDTDMChanged, evAsyncDeInit = EIDVersionMismatchChanged, evSpawnProbe = EIDProductIDChanged,
            evProbeReply = EIDRemoteWakedUp, evProbeTimeout = EIDRemoteNotResponding, evSetServices = EIDTDMOn,
            evInstallationDone = EIDInstallOn, evStartMonitor = EIDOperationModeChanged,
            evACConnectLink = EIDRemoteNotResponding, evACDisconnectLink = EIDConnectionOff,
            e_PowerOffLocal = EIDConnectionOff, e_PowerOffRemote = EIDRemoteNotResponding,
            // Events that 025 raises on the link state machine.
            AppShutdown = 100, BL2BL_IS_DISCONNECTED, BL2BL_LINK_BROKEN_IND, ComboBandOperationFinished, DisconnectLink,
            /// <summary>
            /// Numbering restarts at 100 so these stay clear of 0 to 15. Each following name takes
            /// the next integer, so BL2BL_IS_DISCONNECTED is 101, DisconnectLink is 104 and
            /// RemoteCommDisconnected is 112.
            /// </summary>
            DisconnectedFromUnit, DisconnectionDetected, LinkOffExecuted, LinkOnExecuted, OperatingStateIndependent,
            OperatingStateMaster, ReconnectSucceeded, RemoteCommDisconnected
        }

        /// <summary>
        /// Each value equals the EventID of the state-change event that leads into that state;
        /// SIDTDMOn and EIDTDMOn are both 3, SIDNoServices and EIDNoServices both 5.
        /// </summary>
        public enum StateID
        {
            SIDLinkOn = 0,
            SIDLinkOff = 1,
            SIDConnectionOff = 2,
            SIDTDMOn = 3,
            SIDEthernetOn = 4,
            SIDNoServices = 5,
            SIDInstallOn = 6,
        }
        /// <summary>
        /// One State object per StateID, created once in the constructor. The same instance serves
        /// both as a source that owns a transition table and as the target of other states'
        /// transitions.
        /// </summary>
        private State m_stLinkOn;
        private State m_stLinkOff;
        private State m_stConnectionOff;
        private State m_stTDMOn;
        private State m_stEthernetOn;
        private State m_stNoServices;
        private State m_stInstallOn;
        /// <summary>
        /// Owner of every transition action. It is set from the constructor's hook and cleared by
        /// Dispose.
        /// </summary>
        private CODUReflectionManager m_manager;

        /// <summary>
        /// Creates all states, nests the four service states under LinkOn, registers the
        /// transitions and finally calls Initialize with ConnectionOff. The machine therefore
        /// starts disconnected, and its first EIDLinkOn or EIDLinkOff moves it into LinkOn or
        /// LinkOff.
        /// </summary>
        public CBLStateMachine(Object hook) 
        {
            // hook must be a CODUReflectionManager. For any other object the as cast yields null,
            // and binding m_manager.LinkOn to an ActionHandler below throws
            // NullReferenceException, so construction fails.
            m_manager = hook as CODUReflectionManager;
            //States
            m_stLinkOff = new State((int)StateID.SIDLinkOff, new EntryHandler(EnterLinkOff), new ExitHandler(ExitLinkOff));
            m_stLinkOn = new State((int)StateID.SIDLinkOn, new EntryHandler(EnterLinkOn), new ExitHandler(ExitLinkOn));
            m_stConnectionOff = new State((int)StateID.SIDConnectionOff, new EntryHandler(EnterConnectionOff), new ExitHandler(ExitConnectionOff));
            m_stTDMOn = new State((int)StateID.SIDTDMOn, new EntryHandler(EnterTDMOn), new ExitHandler(ExitTDMOn));           
            m_stEthernetOn = new State((int)StateID.SIDEthernetOn, new EntryHandler(EnterEthernetOn), new ExitHandler(ExitEthernetOn));
            m_stNoServices = new State((int)StateID.SIDNoServices, new EntryHandler(NoServicesOn), new ExitHandler(NoServicesOFF));
            m_stInstallOn = new State((int)StateID.SIDInstallOn, new EntryHandler(InstallOn), new ExitHandler(InstallOFF));
            
            //State machine Hierarchy     
            m_stLinkOn.Substates.Add(m_stTDMOn);
            // Only LinkOn has substates; LinkOff and ConnectionOff are top-level. The InitialState
            // assignment below names NoServices as LinkOn's default substate, used when a
            // transition targets LinkOn itself.
            m_stLinkOn.Substates.Add(m_stEthernetOn);
            m_stLinkOn.Substates.Add(m_stNoServices);
            m_stLinkOn.Substates.Add(m_stInstallOn);            
            
            //Default states
            m_stLinkOn.InitialState = m_stNoServices;

            //Transitions
            Transition trn = new Transition(m_stLinkOn);
            // Each transition is created with its target, given one manager action, and added to
            // the source state's table under the event's int value. Here EIDLinkOn, value 0, in
            // LinkOff leads to LinkOn and runs m_manager.LinkOn. trn is replaced by a new object
            // before every Add, so no Transition is shared between tables.
            trn.Actions.Add(new ActionHandler(m_manager.LinkOn));
            m_stLinkOff.Transitions.Add((int)EventID.EIDLinkOn,trn);
            
            trn = new Transition(m_stLinkOn);
            trn.Actions.Add(new ActionHandler(m_manager.LinkOn));
            m_stConnectionOff.Transitions.Add((int)EventID.EIDLinkOn,trn);

            trn = new Transition(m_stLinkOff);
            trn.Actions.Add(new ActionHandler(m_manager.LinkOff));
            // EIDLinkOff and EIDConnectionOff are keyed on the LinkOn superstate only; none of its
            // four substates registers an entry for either event.
            m_stLinkOn.Transitions.Add((int)EventID.EIDLinkOff,trn);

            trn = new Transition(m_stLinkOff);
            trn.Actions.Add(new ActionHandler(m_manager.LinkOff));
            m_stConnectionOff.Transitions.Add((int)EventID.EIDLinkOff, trn);

            trn = new Transition(m_stConnectionOff);
            trn.Actions.Add(new ActionHandler(m_manager.ConnectionOff));
            m_stLinkOff.Transitions.Add((int)EventID.EIDConnectionOff,trn);

            trn = new Transition(m_stConnectionOff);
            trn.Actions.Add(new ActionHandler(m_manager.ConnectionOff));
            m_stLinkOn.Transitions.Add((int)EventID.EIDConnectionOff, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.EthernetOn));
            // The four service substates form a full mesh of twelve entries: each one can reach
            // each of the other three. Every entry runs the manager method named after its target,
            // such as m_manager.TDMOn for a move into TDMOn.
            m_stNoServices.Transitions.Add((int)EventID.EIDEthernetOn,trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.TDMOn));
            m_stNoServices.Transitions.Add((int)EventID.EIDTDMOn,trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.InstallOn));
            m_stNoServices.Transitions.Add((int)EventID.EIDInstallOn,trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.TDMOn));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDTDMOn,trn);

            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.NoServices));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDNoServices, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.InstallOn));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDInstallOn, trn);

            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.NoServices));
            m_stTDMOn.Transitions.Add((int)EventID.EIDNoServices,trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.EthernetOn));
            m_stTDMOn.Transitions.Add((int)EventID.EIDEthernetOn,trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.InstallOn));
            m_stTDMOn.Transitions.Add((int)EventID.EIDInstallOn, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.EthernetOn));
            m_stInstallOn.Transitions.Add((int)EventID.EIDEthernetOn,trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.TDMOn));
            m_stInstallOn.Transitions.Add((int)EventID.EIDTDMOn, trn);

            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.NoServices));
            m_stInstallOn.Transitions.Add((int)EventID.EIDNoServices, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.TDMChanged));
            // EIDTDMChanged is accepted only in TDMOn and leads back to TDMOn, so it runs
            // m_manager.TDMChanged without moving the machine. No other state has an entry for
            // event 7.
            m_stTDMOn.Transitions.Add((int)EventID.EIDTDMChanged, trn);            
           
            //ProductIDChanged
            trn = new Transition(m_stNoServices);
            // From here on, property-change events are self-transitions: source and target are the
            // same State, so only the manager action matters. Every entry and exit handler in this
            // class is empty, so re-entering a state has no effect here. ProductIDChanged is
            // registered in every state except the LinkOn superstate, ConnectionOff included.
            trn.Actions.Add(new ActionHandler(m_manager.ProductIDChanged));
            m_stNoServices.Transitions.Add((int)EventID.EIDProductIDChanged, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.ProductIDChanged)); 
            m_stEthernetOn.Transitions.Add((int)EventID.EIDProductIDChanged, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.ProductIDChanged)); 
            m_stTDMOn.Transitions.Add((int)EventID.EIDProductIDChanged, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.ProductIDChanged)); 
            m_stInstallOn.Transitions.Add((int)EventID.EIDProductIDChanged, trn);

            trn = new Transition(m_stLinkOff);
            trn.Actions.Add(new ActionHandler(m_manager.ProductIDChanged)); 
            m_stLinkOff.Transitions.Add((int)EventID.EIDProductIDChanged, trn);

            trn = new Transition(m_stConnectionOff);
            trn.Actions.Add(new ActionHandler(m_manager.ProductIDChanged));
            m_stConnectionOff.Transitions.Add((int)EventID.EIDProductIDChanged, trn);

            //OperationModeChanged
            trn = new Transition(m_stNoServices);
            // OperationModeChanged, AgentVersionChanged, VersionMismatch, ReadOnlyStateChanged and
            // EcCounterChanged follow the same pattern. Each covers the four substates and
            // LinkOff, but not ConnectionOff. Note that EIDVersionMismatchChanged runs
            // m_manager.VersionMismatch.
            trn.Actions.Add(new ActionHandler(m_manager.OperationModeChanged));
            m_stNoServices.Transitions.Add((int)EventID.EIDOperationModeChanged, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.OperationModeChanged));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDOperationModeChanged, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.OperationModeChanged));
            m_stTDMOn.Transitions.Add((int)EventID.EIDOperationModeChanged, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.OperationModeChanged));
            m_stInstallOn.Transitions.Add((int)EventID.EIDOperationModeChanged, trn);

            trn = new Transition(m_stLinkOff);
            trn.Actions.Add(new ActionHandler(m_manager.OperationModeChanged));
            m_stLinkOff.Transitions.Add((int)EventID.EIDOperationModeChanged, trn);            

            //AgentVersionChanged
            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.AgentVersionChanged));
            m_stNoServices.Transitions.Add((int)EventID.EIDAgentVersionChanged, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.AgentVersionChanged));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDAgentVersionChanged, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.AgentVersionChanged));
            m_stTDMOn.Transitions.Add((int)EventID.EIDAgentVersionChanged, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.AgentVersionChanged));
            m_stInstallOn.Transitions.Add((int)EventID.EIDAgentVersionChanged, trn);

            trn = new Transition(m_stLinkOff);
            trn.Actions.Add(new ActionHandler(m_manager.AgentVersionChanged));
            m_stLinkOff.Transitions.Add((int)EventID.EIDAgentVersionChanged, trn);

            //VersionMismatch
            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.VersionMismatch));
            m_stNoServices.Transitions.Add((int)EventID.EIDVersionMismatchChanged, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.VersionMismatch));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDVersionMismatchChanged, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.VersionMismatch));
            m_stTDMOn.Transitions.Add((int)EventID.EIDVersionMismatchChanged, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.VersionMismatch));
            m_stInstallOn.Transitions.Add((int)EventID.EIDVersionMismatchChanged, trn);

            trn = new Transition(m_stLinkOff);
            trn.Actions.Add(new ActionHandler(m_manager.VersionMismatch));
            m_stLinkOff.Transitions.Add((int)EventID.EIDVersionMismatchChanged, trn);           

            //RemoteNotResponding
            trn = new Transition(m_stNoServices);
            // RemoteNotResponding and RemoteWakedUp are registered only on the four LinkOn
            // substates, neither on LinkOff nor on ConnectionOff.
            trn.Actions.Add(new ActionHandler(m_manager.RemoteNotResponding));
            m_stNoServices.Transitions.Add((int)EventID.EIDRemoteNotResponding, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.RemoteNotResponding));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDRemoteNotResponding, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.RemoteNotResponding));
            m_stTDMOn.Transitions.Add((int)EventID.EIDRemoteNotResponding, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.RemoteNotResponding));
            m_stInstallOn.Transitions.Add((int)EventID.EIDRemoteNotResponding, trn);

            //RemoteWakedUp
            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.RemoteWakedUp));
            m_stNoServices.Transitions.Add((int)EventID.EIDRemoteWakedUp, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.RemoteWakedUp));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDRemoteWakedUp, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.RemoteWakedUp));
            m_stTDMOn.Transitions.Add((int)EventID.EIDRemoteWakedUp, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.RemoteWakedUp));
            m_stInstallOn.Transitions.Add((int)EventID.EIDRemoteWakedUp, trn);

            //ReadOnlyStateChanged
            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.ReadOnlyStateChanged));
            m_stNoServices.Transitions.Add((int)EventID.EIDReadOnlyStateChanged, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.ReadOnlyStateChanged));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDReadOnlyStateChanged, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.ReadOnlyStateChanged));
            m_stTDMOn.Transitions.Add((int)EventID.EIDReadOnlyStateChanged, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.ReadOnlyStateChanged));
            m_stInstallOn.Transitions.Add((int)EventID.EIDReadOnlyStateChanged, trn);

            trn = new Transition(m_stLinkOff);
            trn.Actions.Add(new ActionHandler(m_manager.ReadOnlyStateChanged));
            m_stLinkOff.Transitions.Add((int)EventID.EIDReadOnlyStateChanged, trn);

            //EcCounterChanged
            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.EcCounterChanged));
            m_stNoServices.Transitions.Add((int)EventID.EIDEcCounterChanged, trn);

            trn = new Transition(m_stEthernetOn);
            trn.Actions.Add(new ActionHandler(m_manager.EcCounterChanged));
            m_stEthernetOn.Transitions.Add((int)EventID.EIDEcCounterChanged, trn);

            trn = new Transition(m_stTDMOn);
            trn.Actions.Add(new ActionHandler(m_manager.EcCounterChanged));
            m_stTDMOn.Transitions.Add((int)EventID.EIDEcCounterChanged, trn);

            trn = new Transition(m_stInstallOn);
            trn.Actions.Add(new ActionHandler(m_manager.EcCounterChanged));
            m_stInstallOn.Transitions.Add((int)EventID.EIDEcCounterChanged, trn);

            trn = new Transition(m_stLinkOff);
            trn.Actions.Add(new ActionHandler(m_manager.EcCounterChanged));
            m_stLinkOff.Transitions.Add((int)EventID.EIDEcCounterChanged, trn);

            trn = new Transition(m_stConnectionOff);
            trn.Actions.Add(new ActionHandler(m_manager.ConnectionOff));
            // ConnectionOff registers its own event, so EIDConnectionOff while in ConnectionOff
            // stays there but still runs m_manager.ConnectionOff. NoServices does the same for
            // EIDNoServices below. No other state has an entry for its own state event; for
            // example, TDMOn has none for EIDTDMOn.
            m_stConnectionOff.Transitions.Add((int)EventID.EIDConnectionOff, trn);

            trn = new Transition(m_stNoServices);
            trn.Actions.Add(new ActionHandler(m_manager.NoServices));
            m_stNoServices.Transitions.Add((int)EventID.EIDNoServices, trn);

            //Initial state
            Initialize(m_stConnectionOff);
        
        }

        /// <summary>
        /// Only clears the field. The ActionHandler delegates already stored in the transitions
        /// captured the manager instance when they were created, so they still target it
        /// afterwards.
        /// </summary>
        public override void Dispose()
        {
            this.m_manager = null;
            return;
        }

        //State Actions
        private void EnterLinkOn() { return; }
        /// <summary>
        /// Entry and exit handlers passed to the State constructors. Each returns at once, so a
        /// state change takes effect only through the manager action on its transition.
        /// </summary>
        private void ExitLinkOn() { return; }
        private void EnterLinkOff() { return; }
        private void ExitLinkOff() { return; }
        private void EnterConnectionOff() { return; }
        private void ExitConnectionOff() { return; }
        private void EnterTDMOn() { return; }
        private void ExitTDMOn() { return; }
        private void EnterTDMOff() { return; }
        private void ExitTDMOff() { return; }
        private void EnterEthernetOn() { return; }
        private void ExitEthernetOn() { return; }
        private void NoServicesOn() { return; }
        private void NoServicesOFF() { return; }
        private void InstallOn() { return; }
        private void InstallOFF() { return; }

        //Actions
        internal void LinkOn(Object[] args)
        {
            // This method and the others down to TDMChanged do not read args. Each stores its own
            // EventID, boxed as object, in ActionResult.
            ActionResult = (object)EventID.EIDLinkOn;
        }
        internal void LinkOff(Object[] args)
        {
            ActionResult = (object)EventID.EIDLinkOff;
        }
        internal void ConnectionOff(Object[] args)
        {
            ActionResult = (object)EventID.EIDConnectionOff;
        }
        internal void EthernetOn(Object[] args)
        {
            ActionResult = (object)EventID.EIDEthernetOn;
        }
        internal void TDMOn(Object[] args)
        {
            ActionResult = (object)EventID.EIDTDMOn;
        }
        internal void NoServices(Object[] args)
        {
            ActionResult = (object)EventID.EIDNoServices;
        }
        internal void InstallOn(Object[] args)
        {
            ActionResult = (object)EventID.EIDInstallOn;
        }
        internal void TDMChanged(Object[] args)
        {           
            ActionResult = (object)EventID.EIDTDMChanged;
        }
        //args - notification object
        internal void ProductIDChanged(Object[] args)
        {            
            // Hands the whole args array on as ActionResult. When args is null the assignment is
            // skipped, and ActionResult keeps whatever value it already had; the next three
            // handlers behave the same.
            if (null != args)
                ActionResult = (object)args;
        }
        //args - notification object
        internal void OperationModeChanged(Object[] args)
        {          
            if (null != args)
                ActionResult = (object)args;
        }
        internal void AgentVersionChanged(Object[] args)
        {           
            if (null != args)
                ActionResult = (object)args;
        }
        internal void VersionMismatch(Object[] args)
        {          
            if (null != args)
                ActionResult = (object)args;
        }
        internal void RemoteNotResponding(Object[] args)
        {
            // Unlike the property handlers, this one and RemoteWakedUp ignore args and report a
            // fixed EventID.
            ActionResult = (object)EventID.EIDRemoteNotResponding;
        }
        internal void RemoteWakedUp(Object[] args)
        {            
            ActionResult = (object)EventID.EIDRemoteWakedUp;
        }
        //args - readOnly state
        internal void ReadOnlyStateChanged(Object[] args)
        {           
            if (null != args)
                ActionResult = (object)args;
        }

        internal void EcCounterChanged(Object[] args)
        {           
            // Guarded like ProductIDChanged, so a call with null args leaves ActionResult
            // unchanged.
            if (null != args)
                ActionResult = (object)args;
        }
        
    }
}
