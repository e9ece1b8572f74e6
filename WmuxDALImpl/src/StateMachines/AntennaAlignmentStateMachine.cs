/*
 * Drives the antenna alignment workflow as a table of states and event-triggered transitions. Each
 * transition moves to a target state and calls one callback on the alignment element passed in.
 * The constructor builds eight states with no-op enter and exit handlers, registers every
 * transition, and only then calls Initialize with Init as the start. A full pass runs Init,
 * Aiming, Fixation, Measuring, back to Aiming, then LastAiming, LastFixation and LastMeasuring to
 * Finish. ResetAlignment returns every state except Init to Init and calls OnInitialState.
 */
using WmuxDALCommon;
using WmuxDALIntefaces.AntennaAlignment;

namespace WmuxDALImpl.StateMachines
{
    internal class AntennaAlignmentStateMachine : PassiveStateMachine
    {
        //states
        private readonly State _init;
        private readonly State _measuring;
        private readonly State _aiming;
        private readonly State _lastAiming;
        private readonly State _lastMeasuring;
        private readonly State _lastFixation;
        private readonly State _finished;
        private readonly State _fixation;

        //states ID
        private enum StateId
        {
            Init,
            Measuring,
            Aiming,
            LastAiming,
            LastMeasuring,
            LastFixation,
            Finish,
            Fixation
        };

        /// <summary>
        /// Callback target for every transition action; the same object is also assigned to Manager
        /// in the constructor.
        /// </summary>
        private readonly IAntennaAlignmentElement _element;

        public AntennaAlignmentStateMachine(IAntennaAlignmentElement element)
            : base()
        {
            _element = element;
            Manager = element;

            _init = new State((int)StateId.Init, EmptyEnter, EmptyExit);
            _measuring = new State((int)StateId.Measuring, EmptyEnter, EmptyExit);
            _aiming = new State((int)StateId.Aiming, EmptyEnter, EmptyExit);
            _lastAiming = new State((int)StateId.LastAiming, EmptyEnter, EmptyExit);
            _lastMeasuring = new State((int)StateId.LastMeasuring, EmptyEnter, EmptyExit);
            _lastFixation = new State((int)StateId.LastFixation, EmptyEnter, EmptyExit);
            _finished = new State((int)StateId.Finish, EmptyEnter, EmptyExit);
            _fixation = new State((int)StateId.Fixation, EmptyEnter, EmptyExit);

            // Transitions reference the state fields, so all states must exist before this call.
            InitializeWorkingProcedures();
        }

        /// <summary>
        /// Each block creates a fresh Transition before adding it, so reassigning trans never
        /// alters one already registered. Event keys are cast to int to match the transition
        /// tables. Every action ignores its args array.
        /// </summary>
        private void InitializeWorkingProcedures()
        {
            //init
            Transition trans = new Transition(_aiming);
            // Init accepts only AlignmentStarted, which begins the first aiming loop through
            // OnAimingProcess.
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnAimingProcess();
                }
                );
            _init.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.AlignmentStarted,
                                  trans);

            //aiming
            trans = new Transition(_init);
            
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnInitialState();
                }
                );
            _aiming.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.ResetAlignment,
                                    trans);

            trans = new Transition(_lastAiming);
            
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnMoveToBest();
                }
                );
            // SelectedBestIfAvailable leaves the first aiming loop for the final LastAiming phase,
            // calling OnMoveToBest on the way.
            _aiming.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.SelectedBestIfAvailable, trans);

            trans = new Transition(_fixation);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnFixation();
                }
                );
            // AntennaFixed means a different move in each state. It goes from Aiming to Fixation
            // here, from Fixation to Measuring, and from LastAiming to LastFixation. In
            // LastFixation it stays put and calls OnLockRequired.
            _aiming.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.AntennaFixed, trans);

            //fixation
            trans = new Transition(_init);
            trans.Actions.Add(
                delegate
                {
                    _element.OnInitialState();
                }
                );
            _fixation.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.ResetAlignment,
                                      trans);

            trans = new Transition(_measuring);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnMeasuringProcess();
                }
                );
            _fixation.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.AntennaFixed, trans);

            trans = new Transition(_aiming);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnAimingProcess();
                }
                );
            // AlignmentStarted from Fixation goes back to aiming without taking a measurement.
            _fixation.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.AlignmentStarted, trans);

            //measuring
            trans = new Transition(_aiming);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnMeasuringFinished();
                }
                );
            // Both a finished and an aborted measurement return to Aiming; only the callback
            // differs, OnMeasuringFinished or OnMeasuringAborted.
            _measuring.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.MeasuringFinished,
                                       trans);

            trans = new Transition(_aiming);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnMeasuringAborted();
                }
                );
            _measuring.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.MeasuringAborted,
                                       trans);

            trans = new Transition(_init);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnInitialState();
                }
                );
            _measuring.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.ResetAlignment,
                                       trans);

            // Self-transition: the machine stays in Measuring and only reports the
            // unstable-antenna abort through OnAbortedUnstableAnt.
            trans = new Transition(_measuring);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnAbortedUnstableAnt();
                }
                );
            _measuring.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.AntToAbortedUnstab, trans);

            trans = new Transition(_aiming);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnStabilizedAnt();
                }
                );
            // MovingToMeasuring in this state leads back to Aiming and calls OnStabilizedAnt.
            _measuring.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.MovingToMeasuring, trans);

            //lastAiming
            trans = new Transition(_init);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnInitialState();
                }
                );
            _lastAiming.Transitions.Add((int)StateMachines.session.Events.AlignmentStateMachine.Events.ResetAlignment, trans);

            trans = new Transition(_lastFixation);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnLastFixation();
                }
                );
            _lastAiming.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.AntennaFixed, trans);

            trans = new Transition(_finished);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnNoBestDetected();
                }
                );
            // NoBestDetect ends the run from LastAiming straight at Finish, skipping the last
            // fixation and measurement.
            _lastAiming.Transitions.Add((int)StateMachines.session.Events.AlignmentStateMachine.Events.NoBestDetect, trans);

            //lastMeasuring
            trans = new Transition(_finished);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnAlignmentFinished();
                }
                );
            _lastMeasuring.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.MeasuringFinished,
                                           trans);

            trans = new Transition(_finished);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnLastMeasuringAborted();
                }
                );
            _lastMeasuring.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.MeasuringAborted
                                           , trans);

            trans = new Transition(_init);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnInitialState();
                }
                );
            _lastMeasuring.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.ResetAlignment,
                                           trans);

            // As in Measuring, an unstable antenna keeps the machine in LastMeasuring.
            // MovingToMeasuring returns it to LastAiming through OnLastStabilizedAnt.
            trans = new Transition(_lastMeasuring);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnAbortedUnstableAnt();
                }
                );
            _lastMeasuring.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.AntToAbortedUnstab, trans);

            trans = new Transition(_lastAiming);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnLastStabilizedAnt();
                }
                );
            _lastMeasuring.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.MovingToMeasuring, trans);

            //lastFixation
            trans = new Transition(_init);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnInitialState();
                }
                );
            _lastFixation.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.ResetAlignment,
                                          trans);

            trans = new Transition(_lastMeasuring);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnLastMeasuring();
                }
                );
            // Apart from its own self-transition, LastMeasuring is reachable only from here, on
            // AntennaStabelized.
            _lastFixation.Transitions.Add(
                (int) StateMachines.session.Events.AlignmentStateMachine.Events.AntennaStabelized, trans);

            trans = new Transition(_lastFixation);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnLockRequired();
                }
                );
            // A repeated AntennaFixed while in LastFixation keeps the same state and calls
            // OnLockRequired each time.
            _lastFixation.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.AntennaFixed,
                                          trans);

            trans = new Transition(_lastAiming);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnLastAiming();
                }
                );
            // AlignmentStarted restarts the final aiming from LastFixation via OnLastAiming, not
            // the first aiming loop.
            _lastFixation.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.AlignmentStarted,
                                          trans);

            //finish
            trans = new Transition(_init);
            trans.Actions.Add(
                delegate(object[] args)
                {
                    _element.OnInitialState();
                }
                );
            // Finish accepts only ResetAlignment, so the next run must start again from Init with
            // AlignmentStarted.
            _finished.Transitions.Add((int) StateMachines.session.Events.AlignmentStateMachine.Events.ResetAlignment,
                                      trans);

            // Called after the whole table is built, so the machine starts in Init with all
            // transitions already in place.
            Initialize(_init);
        }

        /// <summary>
        /// No-op handler shared by every state. All work happens in transition actions, so entering
        /// or leaving a state has no side effect of its own.
        /// </summary>
        private void EmptyExit()
        {
            //empty exit function
        }

        /// <summary>
        /// Entry counterpart of EmptyExit, equally a no-op.
        /// </summary>
        private void EmptyEnter()
        {
            //empty enter function
        }
    }
}
