using System;
using System.Linq;
using WmuxDALCommon;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// State machine for a directly managed subscriber unit. Transceiving holds the link substates
    /// LinkOn, LinkOff and NoService, and it enters NoService first.
    /// </summary>
    class CpeDirectStateMachine : PassiveStateMachine
    {
        #region Private Data

        //- Cpe Link States
        //- Creates the Cpe Link Context
        private State m_linkOn;
        private State m_linkOff;
        private State m_noService;

        private State m_connectionOff;
        private State m_transceiving;
        private State m_bitFailed;
        private State m_spectrum;

        CCpeManagerDirect m_cpe;

        /// <summary>
        /// The values are used as state ids, and the order must follow the parent-before-child rule
        /// below.
        /// </summary>
        public enum StateID
        {
            // Parent and root states must be listed
            // in the same order in which they are
            // instantiated in the constructor.

            // Parents before children.
            ConnectionOff = 0,
            Transceiving = 1,
            BitFailed = 2,
            Spectrum = 3,
            LinkOn = 4,
            LinkOff = 5,
            NoService = 6
        }

        #endregion

        #region Constructor
        public CpeDirectStateMachine(CCpeManagerDirect cpe)
        {
            // Create the fsm
            m_cpe = cpe;
            // The transition actions call into the manager, so it has to be assigned before the
            // transitions are built.
            Manager = m_cpe;

            // Define the types of each state (prior to their construction).
            m_connectionOff = new State((int)StateID.ConnectionOff,
                // Action Handlers
                new EntryHandler(EnterConnectionOff),
                new ExitHandler(ExitConnectionOff));

            m_transceiving = new State((int)StateID.Transceiving,
                // Action Handlers
                new EntryHandler(EnterTransceivingOn),
                new ExitHandler(ExitTransceivingOn));

            m_bitFailed = new State((int)StateID.BitFailed,
                // Action Handlers
                new EntryHandler(EnterBitFailed),
                new ExitHandler(ExitBitFailed));

            m_spectrum = new State((int)StateID.Spectrum,
                // Action Handlers
                new EntryHandler(EnterSpectrum),
                new ExitHandler(ExitSpectrum));

            m_linkOn = new State((int)StateID.LinkOn,
                // Action Handlers                
                new EntryHandler(EnterLinkOn),
                new ExitHandler(ExitLinkOn));

            m_linkOff = new State((int)StateID.LinkOff,
                // Action Handlers                
                new EntryHandler(EnterLinkOff),
                new ExitHandler(ExitLinkOff));

            m_noService = new State((int)StateID.NoService,
                // Action Handlers
                new EntryHandler(EnterNoService),
                new ExitHandler(ExitNoService));

            // Inline state construction of Transceiving substates
            m_transceiving.Substates.Add(m_linkOn);
            m_transceiving.Substates.Add(m_linkOff);
            m_transceiving.Substates.Add(m_noService);
            // Every entry into Transceiving starts in NoService until a link on or link off event
            // arrives.
            m_transceiving.InitialState = m_noService;

            // Add explicit Transitions
            Transition t = new Transition(m_transceiving);
            t.Actions.Add(m_cpe.TransceivingOn);
            m_connectionOff.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.ttransceivingOn, t);

            t = new Transition(m_bitFailed);
            t.Actions.Add(m_cpe.BitFailed);
            m_connectionOff.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.bitFailed, t);

            t = new Transition(m_spectrum);
            t.Actions.Add(m_cpe.Spectrum);
            m_connectionOff.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.startSpectrum, t);

            // Transceiving can move to ConnectionOff.
            t = new Transition(m_connectionOff);
            t.Actions.Add(m_cpe.ConnectionOff);
            m_transceiving.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.ttransceivingOff, t);

            // Add start spectrum event to cpe
            t = new Transition(m_spectrum);
            t.Actions.Add(m_cpe.Spectrum);
            // Spectrum can start from either top-level state. It returns to Transceiving on end or
            // to ConnectionOff on transceiving off.
            m_transceiving.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.startSpectrum, t);

            // The Cpe BIt failure, and spectrum events
            t = new Transition(m_connectionOff);
            t.Actions.Add(m_cpe.ConnectionOff);
            m_bitFailed.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.ttransceivingOff, t);


            // The Cpe will return to ConnectionOff
            t = new Transition(m_connectionOff);
            t.Actions.Add(m_cpe.ConnectionOff);
            m_spectrum.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.ttransceivingOff, t);

            // Add end spectrum event
            t = new Transition(m_transceiving);
            t.Actions.Add(m_cpe.TransceivingOn);
            m_spectrum.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.endSpectrum, t);

            // Add transition from noService to link on
           t= new Transition(m_linkOn);
           t.Actions.Add(m_cpe.LinkOn);
            m_noService.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.linkOn, t);

            // Add transition from noService to link off
            t= new Transition(m_linkOff);
            t.Actions.Add(m_cpe.LinkOff);
            m_noService.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.linkOff, t);

            // Add transition from link on to link off
            t = new Transition(m_linkOff);
            t.Actions.Add(m_cpe.LinkOff);
            m_linkOn.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.linkOff, t);

            // Add transition from link off to link on
            t = new Transition(m_linkOn);
            t.Actions.Add(m_cpe.LinkOn);
            m_linkOff.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.linkOn, t);

            // Add transition from connectionOff to itself
            t = new Transition(m_connectionOff);
            t.Actions.Add(m_cpe.ConnectionOff);
            // A repeated transceiving-off event while already off is accepted and runs the
            // ConnectionOff action again, instead of going unhandled.
            m_connectionOff.Transitions.Add((int)CBLDeviceCpeEvents.CpeEvents.ttransceivingOff, t);

            //Parent, initial state
            Initialize(m_connectionOff);
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Only drops the manager reference. The transitions already hold delegates bound to it.
        /// </summary>
        public override void Dispose()
        {
            // Important to prevent unecessary method dispatches
            // at destruction of GC destruction
            m_cpe = null;
        }
        #endregion

        #region State Entry/Exit methods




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

        private void EnterBitFailed()
        {
        }
        private void ExitBitFailed()
        {
        }

        private void EnterSpectrum()
        {
        }
        private void ExitSpectrum()
        {
        }

        private void EnterLinkOn()
        {

        }
        private void ExitLinkOn()
        {
        }

        private void EnterLinkOff()
        {
        }
        private void ExitLinkOff()
        {
        }

        private void EnterNoService()
        {

        }
        private void ExitNoService()
        {
        }
        #endregion
    }
}
