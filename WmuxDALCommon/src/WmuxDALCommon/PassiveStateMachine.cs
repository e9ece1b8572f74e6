// The passive state machine that the upgrade, backup, restore and device flows run on (the project's own code).
using System;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public delegate void EntryHandler();
    public delegate void ExitHandler();
    /// <summary>A transition's action; args are those given to Send with the event.</summary>
    public delegate void ActionHandler(object[] args);

    /// <summary>A state: its id, entry and exit handlers, outgoing transitions by event id, and substates.</summary>
    public class State
    {
        private readonly EntryHandler _entry;
        private readonly ExitHandler _exit;

        public State(int id, EntryHandler entry, ExitHandler exit)
        {
            ID = id;
            _entry = entry;
            _exit = exit;
            Transitions = new TransitionCollection();
            Substates = new SubstateCollection(this);
        }

        public int ID { get; private set; }
        public TransitionCollection Transitions { get; private set; }
        public SubstateCollection Substates { get; private set; }
        public State Superstate { get; internal set; }
        /// <summary>The substate entered when this state is entered as a target.</summary>
        public State InitialState { get; set; }

        internal void Enter() { _entry?.Invoke(); }
        internal void Exit() { _exit?.Invoke(); }
    }

    public class SubstateCollection : IEnumerable
    {
        private readonly State _owner;
        private readonly List<State> _states = new List<State>();

        internal SubstateCollection(State owner) { _owner = owner; }

        public void Add(State state)
        {
            state.Superstate = _owner;
            _states.Add(state);
            if (_owner.InitialState == null)
                _owner.InitialState = state;
        }

        public int Count { get { return _states.Count; } }
        public IEnumerator GetEnumerator() { return _states.GetEnumerator(); }
    }

    public class TransitionCollection : IEnumerable
    {
        private readonly Dictionary<int, Transition> _byEvent = new Dictionary<int, Transition>();

        public void Add(int eventId, Transition transition) { _byEvent[eventId] = transition; }

        public Transition this[int eventId]
        {
            get { Transition t; return _byEvent.TryGetValue(eventId, out t) ? t : null; }
        }

        public IEnumerator GetEnumerator() { return _byEvent.Values.GetEnumerator(); }
    }

    /// <summary>A move to Target; its Actions run between leaving the source and entering the target.</summary>
    public class Transition
    {
        public Transition(State target)
        {
            Target = target;
            Actions = new ActionCollection();
        }

        public State Target { get; private set; }
        public ActionCollection Actions { get; private set; }
    }

    /// <summary>
    /// Passive (driven from outside) hierarchical state machine: Send queues an event with its
    /// arguments, Execute handles the queued events in order on the calling thread. An event is
    /// looked up in the current state's transitions, then in its superstates'. Following a
    /// transition exits states up to the common ancestor, runs the actions, enters the target and
    /// its initial substates, and raises TransitionCompleted.
    /// </summary>
    public abstract class PassiveStateMachine : IPassiveStateMachine
    {
        /// <summary>
        /// Event ids of the upgrade machine (SwChangeStateMachine). The services send them as
        /// SwuUlcEventIds (SwChangeServiceBase.SendEvent), so each id is the number of the event
        /// that leads to it.
        /// </summary>
        public enum Event
        {
            CheckFile = SwuUlcEventIds.Start,
            ComparePackage = SwuUlcEventIds.Validate,
            UploadedPackageExists = SwuUlcEventIds.TransferDoneFinish,
            UploadedPackageSame = SwuUlcEventIds.SamePackage,
            UploadedPackageNotSame = SwuUlcEventIds.NotSamePackage,
            DownloadingFinished = SwuUlcEventIds.DownloadingBackupFinished,
            UpgradeFinished = SwuUlcEventIds.PendingReset,
            UpgradingNotWaitForReset = SwuUlcEventIds.ResetCancelled,
            Backup = SwuUlcEventIds.StartWithBackup,
            BackupFinished = SwuUlcEventIds.BackupDone,
            DeleteFinished = SwuUlcEventIds.DeleteDone,
            Success = SwuUlcEventIds.TransferDone,
            Fail = SwuUlcEventIds.ErrorOccured,
            Timeout = SwuUlcEventIds.Timeout,
            ReInit = SwuUlcEventIds.Restrat
        }

        private readonly Queue<KeyValuePair<int, object[]>> _queue = new Queue<KeyValuePair<int, object[]>>();
        private readonly object _sync = new object();
        private State _current;
        private bool _disposed;

        public event TransitionCompletedEventHandler TransitionCompleted;

        /// <summary>The object that the actions work for (set by the subclass).</summary>
        public object Manager { get; protected set; }

        /// <summary>Set by an action; passed on in TransitionCompletedEventArgs.ActionResult.</summary>
        protected object ActionResult { get; set; }

        public int CurrentStateID
        {
            get { return _current == null ? -1 : _current.ID; }
        }

        /// <summary>Enters the initial state (and its initial substates).</summary>
        protected void Initialize(State initial)
        {
            _current = EnterDown(initial, null);
        }

        public void Send(int eventID, params object[] args)
        {
            lock (_sync)
            {
                if (!_disposed)
                    _queue.Enqueue(new KeyValuePair<int, object[]>(eventID, args));
            }
        }

        public void Execute()
        {
            while (true)
            {
                KeyValuePair<int, object[]> next;
                lock (_sync)
                {
                    if (_disposed || _queue.Count == 0)
                        return;
                    next = _queue.Dequeue();
                }
                Dispatch(next.Key, next.Value);
            }
        }

        private void Dispatch(int eventId, object[] args)
        {
            if (_current == null)
                return;
            State source = _current;
            Transition transition = null;
            State owner = source;
            for (; owner != null; owner = owner.Superstate)
            {
                transition = owner.Transitions[eventId];
                if (transition != null)
                    break;
            }
            if (transition == null)
                return;

            State target = transition.Target;
            // Leave the states below the common ancestor; a transition to the owner itself or to
            // one of its ancestors leaves and re-enters it.
            State ancestor = CommonAncestor(owner, target);
            if (ancestor == target || ancestor == owner)
                ancestor = ancestor.Superstate;
            for (State s = source; s != null && s != ancestor; s = s.Superstate)
                s.Exit();

            ActionResult = null;
            Exception error = null;
            foreach (ActionHandler action in transition.Actions)
            {
                try
                {
                    action(args);
                }
                catch (Exception e)
                {
                    error = e;
                    break;
                }
            }

            _current = EnterDown(target, ancestor);
            var community = args != null && args.Length > 0 && args[0] is GlobalConsts.eCommunityType
                ? (GlobalConsts.eCommunityType)args[0]
                : default(GlobalConsts.eCommunityType);
            OnTransitionCompleted(new TransitionCompletedEventArgs(source.ID, eventId, ActionResult, error, community));
        }

        /// <summary>Raises TransitionCompleted after each transition followed.</summary>
        protected virtual void OnTransitionCompleted(TransitionCompletedEventArgs e)
        {
            TransitionCompleted?.Invoke(this, e);
        }

        /// <summary>Enters the states from below 'from' down to target, then target's initial substates; returns the innermost.</summary>
        private static State EnterDown(State target, State from)
        {
            var path = new Stack<State>();
            for (State s = target; s != null && s != from; s = s.Superstate)
                path.Push(s);
            while (path.Count > 0)
                path.Pop().Enter();
            State current = target;
            while (current.InitialState != null)
            {
                current = current.InitialState;
                current.Enter();
            }
            return current;
        }

        private static State CommonAncestor(State a, State b)
        {
            var ancestors = new HashSet<State>();
            for (State s = a; s != null; s = s.Superstate)
                ancestors.Add(s);
            for (State s = b; s != null; s = s.Superstate)
                if (ancestors.Contains(s))
                    return s;
            return null;
        }

        public virtual void Dispose()
        {
            lock (_sync)
            {
                _disposed = true;
                _queue.Clear();
            }
        }
    }
}
